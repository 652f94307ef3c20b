/* BData2.DLL stand-in: handles, errors, strings and storage files (dStgFile*, dStg*, dStm*) in its own format. */
#include "bdata2.h"
#include <errno.h>

/* ---------------------------------------------------------------- handles, errors, strings */

int h_new(htab *t, void *p)
{
	int i;
	for (i = 0; i < t->n && t->pg[i / HPAGE][i % HPAGE]; i++) ;
	if (i == t->n) {
		if (i / HPAGE >= 4096 || !(t->pg[i / HPAGE] = calloc(HPAGE, sizeof(void *)))) return 0;
		t->n += HPAGE;
	}
	t->pg[i / HPAGE][i % HPAGE] = p;
	return i + 1;
}

void *h_get(htab *t, int h) { return h > 0 && h <= t->n ? t->pg[(h - 1) / HPAGE][(h - 1) % HPAGE] : NULL; }
void h_del(htab *t, int h) { if (h > 0 && h <= t->n) t->pg[(h - 1) / HPAGE][(h - 1) % HPAGE] = NULL; }

/* Like GetLastError, the last error is kept per thread. */
static __thread int lasterr;
int bd_err(int e) { lasterr = e; return e; }

char *xstrdup(const char *s)
{
	char *d = malloc(strlen(s ? s : "") + 1);
	if (d) strcpy(d, s ? s : "");
	return d;
}

/* Decodes up to nchars UTF-8 characters (stopping at a NUL) into Latin-1 bytes. */
char *in_chars(char **pp, int nchars, int *nbytes)
{
	const unsigned char *s = pp && *pp ? (const unsigned char *)*pp : (const unsigned char *)"";
	char *d = malloc(strlen((const char *)s) + 1);
	int n = 0;
	if (!d) return NULL;
	while (*s && n < nchars) {
		unsigned c = *s++;
		if (c >= 0xC0 && (*s & 0xC0) == 0x80) {
			int more = c >= 0xF0 ? 3 : c >= 0xE0 ? 2 : 1;
			c &= 0x3F >> more;
			while (more-- && (*s & 0xC0) == 0x80) c = (c << 6) | (*s++ & 0x3F);
			if (c > 0xFF) c = '?';
		}
		d[n++] = (char)c;
	}
	d[n] = 0;
	if (nbytes) *nbytes = n;
	return d;
}

char *in_str(char **pp) { return in_chars(pp, 0x7FFFFFFF, NULL); }

/* File names stay as the caller's UTF-8; a Windows separator becomes '/' (as MONO_IOMAP does for managed code). */
char *in_path(char **pp)
{
	char *s = xstrdup(pp ? *pp : NULL), *c;
	for (c = s; c && *c; c++) if (*c == '\\') *c = '/';
	return s;
}

void in_copy(char **pp, char *dst, int cap)
{
	char *s = in_str(pp);
	dst[0] = 0;
	if (s) { strncat(dst, s, cap - 1); free(s); }
}

/* Replaces the caller's text with n Latin-1 bytes (as UTF-8); the marshaller reads and frees it. */
int out_chars(char **pp, const char *src, int n)
{
	char *d;
	int i, k = 0;
	if (!pp) return 0;
	d = malloc(2 * n + 1);
	if (!d) return bd_err(BDE_OOM);
	for (i = 0; i < n; i++) {
		unsigned char c = src[i];
		if (c < 0x80) d[k++] = c;
		else { d[k++] = 0xC0 | (c >> 6); d[k++] = 0x80 | (c & 0x3F); }
	}
	d[k] = 0;
	free(*pp);
	*pp = d;
	return n;
}

/* The new text is a buffer of its own, so no room is kept for a terminator: a caller passing its
 * string's length as maxlen gets up to that many characters (after an earlier call the marshaller
 * hands back the text without the padding, so the same string is shorter the second time). */
int out_str(char **pp, int maxlen, const char *src)
{
	int n = (int)strlen(src ? src : "");
	if (maxlen <= 0) return 0;
	if (n > maxlen) n = maxlen;
	return out_chars(pp, src ? src : "", n);
}

static const struct { int code; const char *msg; } msgs[] = {
	{0, "No error"}, {-1, "Bad parameter 1"}, {-2, "Bad parameter 2"}, {-3, "Bad parameter 3"},
	{-4, "Bad parameter 4"}, {-5, "Bad parameter 5"}, {-11, "Out of memory"}, {-13, "Memory lock failed"},
	{-14, "Invalid curve handle"}, {-15, "Curve segment is full"}, {-21, "No points in curve"},
	{-23, "Point index out of range"}, {-29, "Operation not valid for an XY curve"},
	{-31, "Bad data point"}, {-37, "Value out of range"}, {-39, "No min/max available"},
	{-40, "File is corrupt"}, {-42, "Storage or stream does not exist"}, {-43, "Already exists"},
	{-46, "Bad file format"}, {-48, "Access denied"}, {-50, "I/O error"}, {-52, "Path not found"},
	{-57, "Cannot open file"}, {-62, "End of data"}, {-66, "Index out of range"},
	{-69, "Record not found"}, {-73, "Not a result file"}, {-74, "Information not available"},
	{-75, "Write error"}
};

int dGetLastErr(void) { return lasterr; }

int dGetErrMsg(int nErrCode, char **lpszBuffer, int cbBuffer)
{
	char tmp[64];
	unsigned i;
	snprintf(tmp, sizeof tmp, "BData error %d", nErrCode);
	for (i = 0; i < sizeof msgs / sizeof msgs[0]; i++)
		if (msgs[i].code == nErrCode) return out_str(lpszBuffer, cbBuffer, msgs[i].msg);
	return out_str(lpszBuffer, cbBuffer, tmp);
}

/* ---------------------------------------------------------------- the storage tree */

static const char MAGIC[8] = "BDSTG1\n";

static void node_free(node *n)
{
	int i;
	if (!n) return;
	for (i = 0; i < n->nkid; i++) node_free(n->kid[i]);
	free(n->kid);
	free(n->data);
	free(n->name);
	free(n->info);
	free(n);
}

node *node_find(node *parent, const char *name)
{
	int i;
	for (i = 0; parent && i < parent->nkid; i++)
		if (strcmp(parent->kid[i]->name, name) == 0) return parent->kid[i];
	return NULL;
}

node *node_add(node *parent, const char *name, int stg)
{
	node *n = calloc(1, sizeof(node)), **g;
	if (!n || !(n->name = xstrdup(name))) { free(n); return NULL; }
	n->stg = stg;
	if (parent) {
		if (!(g = realloc(parent->kid, sizeof(node *) * (parent->nkid + 1)))) { node_free(n); return NULL; }
		parent->kid = g;
		parent->kid[parent->nkid++] = n;
	}
	return n;
}

int stm_put(node *parent, const char *name, const void *data, int size)
{
	node *n = node_find(parent, name);
	unsigned char *d;
	if (n && n->stg) return BDE_EXIST;
	if (!(d = malloc(size > 0 ? size : 1))) return BDE_OOM;
	if (size > 0) memcpy(d, data, size);
	if (!n && !(n = node_add(parent, name, 0))) { free(d); return BDE_OOM; }
	free(n->data);
	n->data = d;
	n->size = size;
	return BDE_OK;
}

/* File layout: MAGIC, the root's info (compatibility, app), then the tree: each entry is a type
 * byte (1 storage, 2 stream, 3 storage with its own info), its name, the info (type 3), then its
 * bytes (stream) or its entries (storage).
 * Numbers are 32-bit little endian, texts are a length and their bytes. */
static void put32(FILE *f, unsigned v) { unsigned char b[4] = {v, v >> 8, v >> 16, v >> 24}; fwrite(b, 1, 4, f); }
static void putstr(FILE *f, const char *s) { put32(f, strlen(s)); fwrite(s, 1, strlen(s), f); }

static void info_write(FILE *f, stginfo *i)
{
	putstr(f, i->compat);
	put32(f, i->compver);
	put32(f, i->hascompat);
	putstr(f, i->app);
	put32(f, i->appver);
}

static void node_write(FILE *f, node *n)
{
	int i;
	fputc(!n->stg ? 2 : n->info ? 3 : 1, f);
	putstr(f, n->name);
	if (!n->stg) { put32(f, n->size); fwrite(n->data, 1, n->size, f); return; }
	if (n->info) info_write(f, n->info);
	put32(f, n->nkid);
	for (i = 0; i < n->nkid; i++) node_write(f, n->kid[i]);
}

int stg_write(stgroot *r, const char *path)
{
	FILE *f = fopen(path, "wb");
	int bad;
	if (!f) return errno == ENOENT ? -52 : errno == EACCES ? BDE_NACCESS : BDE_FOPEN;
	fwrite(MAGIC, 1, 8, f);
	info_write(f, &r->info);
	put32(f, r->bia);
	node_write(f, r->top);
	bad = ferror(f);
	if (fclose(f) || bad) return BDE_EWRITE;
	return BDE_OK;
}

typedef struct { const unsigned char *p, *end; int bad; } rd;

static unsigned get32(rd *r)
{
	unsigned v;
	if (r->end - r->p < 4) { r->bad = 1; return 0; }
	v = r->p[0] | r->p[1] << 8 | r->p[2] << 16 | (unsigned)r->p[3] << 24;
	r->p += 4;
	return v;
}

static char *getstr(rd *r)
{
	unsigned n = get32(r);
	char *s;
	if (r->bad || (unsigned)(r->end - r->p) < n || !(s = malloc(n + 1))) { r->bad = 1; return NULL; }
	memcpy(s, r->p, n);
	s[n] = 0;
	r->p += n;
	return s;
}

static void info_read(rd *r, stginfo *i)
{
	char *s;
	if ((s = getstr(r))) { snprintf(i->compat, sizeof i->compat, "%s", s); free(s); }
	i->compver = get32(r);
	i->hascompat = get32(r);
	if ((s = getstr(r))) { snprintf(i->app, sizeof i->app, "%s", s); free(s); }
	i->appver = get32(r);
}

static node *node_read(rd *r, node *parent, int depth)
{
	int type = r->p < r->end ? *r->p++ : 0;
	char *name = getstr(r);
	node *n;
	unsigned i, cnt;
	if (r->bad || type < 1 || type > 3 || depth > 64 || !(n = node_add(parent, name, type != 2))) {
		free(name);
		r->bad = 1;
		return NULL;
	}
	free(name);
	if (type == 3 && (n->info = calloc(1, sizeof(stginfo)))) info_read(r, n->info);
	else if (type == 3) { r->bad = 1; return n; }
	cnt = get32(r);
	if (type == 2) {
		if (r->bad || (unsigned)(r->end - r->p) < cnt || !(n->data = malloc(cnt ? cnt : 1))) { r->bad = 1; return n; }
		memcpy(n->data, r->p, cnt);
		n->size = cnt;
		r->p += cnt;
	} else
		for (i = 0; i < cnt && !r->bad; i++) node_read(r, n, depth + 1);
	return n;
}

static unsigned char *read_file(const char *path, long *len, int *err)
{
	FILE *f = fopen(path, "rb");
	unsigned char *buf;
	if (!f) { *err = errno == ENOENT ? BDE_NEXIST : errno == EACCES ? BDE_NACCESS : BDE_FOPEN; return NULL; }
	fseek(f, 0, SEEK_END);
	*len = ftell(f);
	fseek(f, 0, SEEK_SET);
	buf = malloc(*len > 0 ? *len : 1);
	if (!buf || (long)fread(buf, 1, *len, f) != *len) { free(buf); buf = NULL; *err = BDE_IO; }
	fclose(f);
	return buf;
}

stgroot *stg_load(const char *path, int *err)
{
	long len;
	unsigned char *buf = read_file(path, &len, err);
	stgroot *r;
	rd in;
	if (!buf) return NULL;
	if (len < 8 || memcmp(buf, MAGIC, 8)) { free(buf); *err = BDE_BADFMT; return NULL; }
	in.p = buf + 8; in.end = buf + len; in.bad = 0;
	r = calloc(1, sizeof *r);
	info_read(&in, &r->info);
	r->bia = get32(&in);
	r->top = in.bad ? NULL : node_read(&in, NULL, 0);
	free(buf);
	if (in.bad || !r->top || !r->top->stg) { stg_free(r); *err = BDE_FCORRUPT; return NULL; }
	r->path = xstrdup(path);
	return r;
}

void stg_free(stgroot *r)
{
	if (!r) return;
	node_free(r->top);
	free(r->path);
	free(r);
}

/* ---------------------------------------------------------------- storage handles */

typedef struct { stgroot *root; node *node; int isroot; } stgh;
typedef struct { stgroot *root; node *node; int i; } enumh;
static htab stgs, enums;

node *stg_node(int hStg)
{
	stgh *s = h_get(&stgs, hStg);
	return s ? s->node : NULL;
}

/* Each storage keeps its own class and app info: the root's in the file header, a sub-storage's
 * in its entry (made on first use). */
static stginfo *info_of(stgh *s)
{
	if (s->isroot) return &s->root->info;
	if (!s->node->info) s->node->info = calloc(1, sizeof(stginfo));
	return s->node->info;
}

static int open_root(stgroot *r)
{
	stgh *s = calloc(1, sizeof *s);
	int h;
	if (!s) { stg_free(r); return bd_err(BDE_OOM), 0; }
	s->root = r; s->node = r->top; s->isroot = 1;
	if (!(h = h_new(&stgs, s))) { free(s); stg_free(r); bd_err(BDE_OOM); return 0; }
	bd_err(BDE_OK);
	return h;
}

int dStgFileCreate(char **lpszFName, int bBIAFile)
{
	stgroot *r = calloc(1, sizeof *r);
	int e;
	if (!r) return bd_err(BDE_OOM), 0;
	r->path = in_path(lpszFName);
	r->top = node_add(NULL, "", 1);
	r->bia = bBIAFile;
	if ((e = stg_write(r, r->path))) { stg_free(r); bd_err(e); return 0; }
	return open_root(r);
}

int dStgFileOpen(char **lpszFName, int bBIAFile, int uiMode)
{
	char *path = in_path(lpszFName);
	int e = 0;
	stgroot *r = stg_load(path, &e);
	free(path);
	if (!r) return bd_err(e), 0;
	return open_root(r);
}

int dStgFileSave(int hStg, int bSaveAs, char **lpszSaveAsFName)
{
	stgh *s = h_get(&stgs, hStg);
	char *as;
	if (!s) return bd_err(BDE_PRM1);
	/* A sub-storage's entries are already in its file's tree; the root's save writes them. */
	if (!s->isroot) return bd_err(BDE_OK);
	as = bSaveAs ? in_path(lpszSaveAsFName) : NULL;
	if (as && *as) { free(s->root->path); s->root->path = as; as = NULL; }
	free(as);
	return bd_err(stg_write(s->root, s->root->path));
}

/* Closes the file and every storage and enumeration handle that still points into it. */
int dStgFileClose(int hStg)
{
	stgh *s = h_get(&stgs, hStg), *o;
	enumh *e;
	stgroot *r;
	int i;
	if (!s || !s->isroot) return bd_err(BDE_PRM1);
	r = s->root;
	for (i = 1; i <= stgs.n; i++)
		if ((o = h_get(&stgs, i)) && o->root == r) { free(o); h_del(&stgs, i); }
	for (i = 1; i <= enums.n; i++)
		if ((e = h_get(&enums, i)) && e->root == r) { free(e); h_del(&enums, i); }
	stg_free(r);
	return bd_err(BDE_OK);
}

int dStgFileSetAppInfo(int hStg, char **lpszApp, int uiAppVer)
{
	stgh *s = h_get(&stgs, hStg);
	stginfo *i;
	if (!s) return bd_err(BDE_PRM1);
	if (!(i = info_of(s))) return bd_err(BDE_OOM);
	in_copy(lpszApp, i->app, sizeof i->app);
	i->appver = uiAppVer;
	return bd_err(BDE_OK);
}

int dStgFileSetCompability(int hStg, char **lpszType, int uiVer)
{
	stgh *s = h_get(&stgs, hStg);
	stginfo *i;
	if (!s) return bd_err(BDE_PRM1);
	if (!(i = info_of(s))) return bd_err(BDE_OOM);
	in_copy(lpszType, i->compat, sizeof i->compat);
	i->compver = uiVer;
	i->hascompat = 1;
	return bd_err(BDE_OK);
}

/* Returns the length of the class text, or BDE_NA when the file has none. */
int dStgFileGetCompability(int hStg, char **lpszType, int uiMaxLen, int *puiVer)
{
	stgh *s = h_get(&stgs, hStg);
	stginfo *i;
	if (!s) return bd_err(BDE_PRM1);
	i = s->isroot ? &s->root->info : s->node->info;
	if (!i || !i->hascompat) return bd_err(BDE_NA);
	if (puiVer) *puiVer = i->compver;
	bd_err(BDE_OK);
	return out_str(lpszType, uiMaxLen, i->compat);
}

/* uiMode: 0 read (the storage must exist), with bit 2 (create) an absent storage is made. */
int dStgOpen(int hStg, char **lpszName, int uiMode)
{
	stgh *s = h_get(&stgs, hStg), *o;
	char *name;
	node *n;
	int h;
	if (!s) return bd_err(BDE_PRM1), 0;
	name = in_str(lpszName);
	n = node_find(s->node, name);
	if (n && !n->stg) n = NULL, bd_err(BDE_EXIST);
	else if (!n && (uiMode & 2)) n = node_add(s->node, name, 1);
	else if (!n) bd_err(BDE_NEXIST);
	free(name);
	if (!n) return 0;
	if (!(o = calloc(1, sizeof *o)) || !(h = h_new(&stgs, o))) { free(o); return bd_err(BDE_OOM), 0; }
	o->root = s->root;
	o->node = n;
	bd_err(BDE_OK);
	return h;
}

int dStgClose(int hStg)
{
	stgh *s = h_get(&stgs, hStg);
	if (!s) return bd_err(BDE_PRM1);
	if (s->isroot) return dStgFileClose(hStg);
	free(s);
	h_del(&stgs, hStg);
	return bd_err(BDE_OK);
}

int dStgEnumCreate(int hStg)
{
	stgh *s = h_get(&stgs, hStg);
	enumh *e;
	int h;
	if (!s) return bd_err(BDE_PRM1), 0;
	if (!(e = calloc(1, sizeof *e)) || !(h = h_new(&enums, e))) { free(e); return bd_err(BDE_OOM), 0; }
	e->root = s->root;
	e->node = s->node;
	bd_err(BDE_OK);
	return h;
}

/* Returns the length of the next entry's name (type 1 storage, 2 stream), 0 after the last. */
int dStgEnumNext(int hEnum, int *pdwType, int *pdwSize, char **lpszName, int cbMaxLen)
{
	enumh *e = h_get(&enums, hEnum);
	node *n;
	if (!e) return bd_err(BDE_PRM1);
	bd_err(BDE_OK);
	if (e->i >= e->node->nkid) return 0;
	n = e->node->kid[e->i++];
	if (pdwType) *pdwType = n->stg ? 1 : 2;
	if (pdwSize) *pdwSize = n->stg ? 0 : n->size;
	return out_str(lpszName, cbMaxLen, n->name);
}

int dStgEnumDelete(int hEnum)
{
	enumh *e = h_get(&enums, hEnum);
	if (!e) return bd_err(BDE_PRM1);
	free(e);
	h_del(&enums, hEnum);
	return bd_err(BDE_OK);
}

/* ---------------------------------------------------------------- streams */

static node *stream_of(int hStg, char **lpszName, int *err)
{
	node *p = stg_node(hStg), *n;
	char *name;
	if (!p) { *err = BDE_PRM1; return NULL; }
	name = in_str(lpszName);
	n = node_find(p, name);
	free(name);
	if (!n || n->stg) { *err = BDE_NEXIST; return NULL; }
	return n;
}

/* cbWrite counts the caller's characters; each is stored as one byte. */
int dStmSave(int hStg, char **lpszName, char **pv, int cbWrite)
{
	node *p = stg_node(hStg);
	char *name, *data;
	int n, e;
	if (!p) return bd_err(BDE_PRM1);
	if (!(data = in_chars(pv, cbWrite, &n))) return bd_err(BDE_OOM);
	name = in_str(lpszName);
	e = stm_put(p, name, data, n);
	free(name);
	free(data);
	return bd_err(e);
}

int dStmLoad(int hStg, char **lpszName, char **pv, int cbMaxRead, int *pcbRead)
{
	int e = 0, n;
	node *s = stream_of(hStg, lpszName, &e);
	if (!s) return bd_err(e);
	n = s->size < cbMaxRead ? s->size : cbMaxRead > 0 ? cbMaxRead : 0;
	if (pcbRead) *pcbRead = n;
	out_chars(pv, (const char *)s->data, n);
	return bd_err(BDE_OK);
}

int dStmGetSize(int hStg, char **lpszName, int *pdwSize)
{
	int e = 0;
	node *s = stream_of(hStg, lpszName, &e);
	if (!s) return bd_err(e);
	if (pdwSize) *pdwSize = s->size;
	return bd_err(BDE_OK);
}

int dStmCopyStream2File(int hStg, char **pszStreamName, char **pszFileName, int bTxtFile)
{
	int e = 0;
	node *s = stream_of(hStg, pszStreamName, &e);
	char *path;
	FILE *f;
	if (!s) return bd_err(e);
	path = in_path(pszFileName);
	f = fopen(path, "wb");
	free(path);
	if (!f) return bd_err(BDE_FOPEN);
	e = (int)fwrite(s->data, 1, s->size, f) != s->size;
	if (fclose(f) || e) return bd_err(BDE_EWRITE);
	return bd_err(BDE_OK);
}

int dStmCopyFile2Stream(int hStg, char **pszFileName, char **pszStreamName, int bTxtFile)
{
	node *p = stg_node(hStg);
	char *path, *name;
	unsigned char *buf;
	long len;
	int e = 0;
	if (!p) return bd_err(BDE_PRM1);
	path = in_path(pszFileName);
	buf = read_file(path, &len, &e);
	free(path);
	if (!buf) return bd_err(e);
	name = in_str(pszStreamName);
	e = stm_put(p, name, buf, (int)len);
	free(name);
	free(buf);
	return bd_err(e);
}
