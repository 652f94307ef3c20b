/* Stand-in for Bmath2.DLL (math library): shared declarations of the expression engine, models and fit. */
#include "../kernel32/k32.h"
#include <stdlib.h>

#define BME_OK 0
#define BME_FPE (-12)
#define BME_FUNCDESCR (-14)
#define BME_PRMDESCR (-15)
#define BME_LOCKFAIL (-16)
#define BME_NOPTS (-20)
#define BME_TOLERANCE (-21)
#define BME_2MANYPRMS (-35)
#define BME_2MANYCRVS (-36)
#define BME_NOTHINGTOEND (-41)
#define BME_RESTARTDESC (-42)
#define BME_NEWTON_RAPHSON (-43)

#define BM_EXPR 1
#define BM_ODE 3
#define BM_RIODE 4

/* Names are matched without regard to case; a name's index is its slot in the value array. */
typedef struct { int n, cap; char **names; } symtab;

typedef struct node { int op; double v; int slot; struct node *a, *b; } node;

int sym_find(const symtab *st, const char *name, int len);
int sym_add(symtab *st, const char *name, int len);
void sym_free(symtab *st);
/* Parses s (with the names of st); on error returns NULL with *errpos and msg (128 chars) set. */
node *expr_parse(const char *s, const symtab *st, int *errpos, char *msg);
double expr_eval(const node *n, const double *v);
void expr_free(node *n);
int is_name_start(int c);
int is_name_char(int c);

/* One "name=expr" list of a RIODE segment, applied from time 'time' on. */
typedef struct { int n, timed; double time; int *slot; node **rhs; } segment;

typedef struct {
	int type;
	symtab st;         /* slot 0 the variable, 1..np parameters, then states, then auxiliaries */
	int np, ns, na;
	double *defaults;  /* parameter values given in the description ("name=value"), else 0 */
	node *out, **deriv, **init, **aux;
	symtab fst;        /* RIODE: names of the fitted parameters the segments use */
	int nseg;          /* RIODE: segment 0 sets the start values, segment k applies from restart point k-1 */
	segment *seg;
	double *v;         /* work values */
} model;

/* Builds a model; desc is the parameter description ("x;a;b" or "t;ka=1;kd=2"), fdesc the fitted
   parameter names of a RIODE model (may be NULL). Returns a BME code; errpos/msg may be NULL. */
int model_build(model *m, int type, const char *text, const char *desc, const char *fdesc, int *errpos, char *msg);
void model_free(model *m);
/* Computes y at the n points x with parameter values prm (RIODE: fitted parameter values), restart
   points rs; comp (ncomp arrays) receives the states of an ODE/RIODE model. */
int model_calc(model *m, const double *prm, int n, const double *x, int nrs, const double *rs, double *y, double **comp, int ncomp);
/* Solves a x = b (n x n, a overwritten; b may be NULL); with inv set, inv receives the inverse. -1 if singular. */
int solve(double *a, double *b, int n, double *inv);

