/* BData2.DLL stand-in: declarations shared by its curve, storage-file and result-file parts. */
#include "../kernel32/k32.h"
#include <stdio.h>
#include <stdlib.h>
#include <math.h>

int dGetLastErr(void);

/* Everything below is internal to the library (not exported). */
#pragma GCC visibility push(hidden)

/* Error codes the callers test (the same numbers as the BDE_ constants of Bdata2.vb). */
enum {
	BDE_OK = 0, BDE_PRM1 = -1, BDE_PRM2 = -2, BDE_PRM3 = -3, BDE_OOM = -11, BDE_LOCKFAIL = -13, BDE_CRV = -14,
	BDE_CRVFULL = -15, BDE_NOPTS = -21, BDE_PTINX = -23, BDE_XYCRV = -29, BDE_BADDATAPT = -31,
	BDE_OUTOFRANGE = -37, BDE_FCORRUPT = -40, BDE_NEXIST = -42, BDE_EXIST = -43, BDE_BADFMT = -46,
	BDE_NACCESS = -48, BDE_IO = -50, BDE_FOPEN = -57, BDE_EOF = -62, BDE_INX = -66, BDE_MSNGREC = -69,
	BDE_FILETYPE = -73, BDE_NA = -74, BDE_EWRITE = -75
};

#define BD_NAMELEN 32
#define BD_UNITLEN 16
#define BD_LBLLEN 64

/* Handles: small integers, one table per kind of object. Its pages never move, so a lookup on
 * one thread stays valid while another thread adds a handle. */
#define HPAGE 256
typedef struct { void **pg[4096]; int n; } htab;
int h_new(htab *t, void *p);
void *h_get(htab *t, int h);
void h_del(htab *t, int h);

/* Last error (dGetLastErr): bd_err stores the code and returns it. */
int bd_err(int e);

/* Strings. The Declares pass ByRef strings with MarshalAs LPStr: a char ** to a UTF-8 copy of the
 * caller's text, read back after the call. Inside, text is kept as single bytes (Latin-1, as the
 * ANSI text of the original). */
char *in_str(char **pp);                      /* malloc'ed Latin-1 copy (up to the first NUL) */
char *in_path(char **pp);                     /* malloc'ed copy of a file name, as given */
char *in_chars(char **pp, int nchars, int *nbytes); /* the first nchars characters, Latin-1 */
void in_copy(char **pp, char *dst, int cap);  /* into a fixed buffer, cut to cap - 1 */
int out_chars(char **pp, const char *src, int n); /* writes n Latin-1 bytes as the new text */
int out_str(char **pp, int maxlen, const char *src); /* at most maxlen characters; returns the count */
char *xstrdup(const char *s);

/* Storage files: a tree of storages and streams kept in memory, written by dStgFileSave. */
typedef struct {
	char compat[128];
	int compver, hascompat;
	char app[128];
	int appver;
} stginfo;

typedef struct node {
	char *name;
	int stg;                  /* 1 storage, 0 stream */
	unsigned char *data;      /* stream bytes */
	int size;
	struct node **kid;        /* storage entries */
	int nkid;
	stginfo *info;            /* a sub-storage's own class and app info (the root's is in stgroot) */
} node;

typedef struct {
	char *path;
	node *top;
	stginfo info;
	int bia;
} stgroot;

stgroot *stg_load(const char *path, int *err);
int stg_write(stgroot *r, const char *path);
void stg_free(stgroot *r);
node *node_find(node *parent, const char *name);
node *node_add(node *parent, const char *name, int stg);
int stm_put(node *parent, const char *name, const void *data, int size);
node *stg_node(int hStg);

/* Curves, for the result-file part: a new curve filled with points. */
int crv_make(int type, int cls, const char *name, const char lbl[2][BD_LBLLEN], const char unit[2][BD_UNITLEN],
	int n, const double *x, const double *y, const unsigned *q, int into);

/* Result-file descriptions (the text a .blr holds and mkblr reads). */
typedef struct rfile rfile;
rfile *rf_parse(const char *text, char *errmsg, int errlen);
void rf_free(rfile *f);
int rf_version(rfile *f);

#pragma GCC visibility pop
