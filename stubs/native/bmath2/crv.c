/* Stand-in for Bmath2.DLL (math library): curve calculation, curve math and syntax checks on kernel32 array handles. */
#include "bm.h"
#include <math.h>
#include <stdio.h>
#include <string.h>

#define BDT_FLT 1

/* Copies n values of a handle (floats or doubles) into a new double array. */
static double *load(int type, int h, int n)
{
	double *d = malloc((n + 1) * sizeof(double));
	void *p = k32_GlobalLock(h);
	int i;
	if (!p) { free(d); return NULL; }
	for (i = 0; i < n; i++) d[i] = type == BDT_FLT ? ((float *)p)[i] : ((double *)p)[i];
	k32_GlobalUnlock(h);
	return d;
}

static void store(int type, int h, const double *d, int n)
{
	void *p = k32_GlobalLock(h);
	int i;
	if (!p) return;
	for (i = 0; i < n; i++) {
		if (type == BDT_FLT) ((float *)p)[i] = (float)d[i];
		else ((double *)p)[i] = d[i];
	}
	k32_GlobalUnlock(h);
}

/* A new handle of n doubles. */
static int new_array(const double *d, int n)
{
	int h = k32_GlobalAlloc(0, (n + 1) * sizeof(double));
	if (h) store(2, h, d, n);
	return h;
}

/* Calculates a model over the x of hX into a new handle *lphY; the states go to up to *ncomp new handles. */
static int calculate(model *m, const double *prm, int n, int hX, int *lphY, int *ncomp, int *hcomp)
{
	int r, j, nc = ncomp && hcomp ? (*ncomp < m->ns ? *ncomp : m->ns) : 0;
	double *x = load(2, hX, n), *y, **comp;
	if (!x) return BME_LOCKFAIL;
	y = malloc((n + 1) * sizeof(double));
	comp = calloc(nc + 1, sizeof(double *));
	for (j = 0; j < nc; j++) comp[j] = malloc((n + 1) * sizeof(double));
	r = model_calc(m, prm, n, x, 0, NULL, y, comp, nc);
	if (!r) {
		*lphY = new_array(y, n);
		for (j = 0; j < nc; j++) hcomp[j] = new_array(comp[j], n);
		if (ncomp) *ncomp = nc;
	}
	for (j = 0; j < nc; j++) free(comp[j]);
	free(comp); free(x); free(y);
	return r;
}

int mCrvExprCalculate(char **lpszFuncDescr, char **lpszPrmDescr, int nNumPrm, double *lprPrm, int nNumPts, int hX, int *lphY)
{
	model m;
	int r = model_build(&m, BM_EXPR, *lpszFuncDescr, *lpszPrmDescr, NULL, NULL, NULL);
	if (!r) r = calculate(&m, nNumPrm >= m.np ? lprPrm : m.defaults + 1, nNumPts, hX, lphY, NULL, NULL);
	model_free(&m);
	return r;
}

int mCrvODECalculateComp(char **lpszFuncDescr, char **lpszPrmDescr, int nNumPts, int hX, int *lphY, int nMaxComp, int *lphCompArr)
{
	model m;
	int r = model_build(&m, BM_ODE, *lpszFuncDescr, *lpszPrmDescr, NULL, NULL, NULL);
	if (!r) r = calculate(&m, m.defaults + 1, nNumPts, hX, lphY, &nMaxComp, lphCompArr);
	model_free(&m);
	return r;
}

int mCrvRIODECalculateComp(char **lpszModel, int nNumPts, int hX, int *lphY, int *pnComp, int *hCompArr)
{
	model m;
	int r = model_build(&m, BM_RIODE, *lpszModel, NULL, NULL, NULL, NULL);
	if (!r) r = calculate(&m, NULL, nNumPts, hX, lphY, pnComp, hCompArr);
	model_free(&m);
	return r;
}

int mCrvRIODECalculate(char **lpszModel, int nNumPts, int hX, int *lphY)
{
	return mCrvRIODECalculateComp(lpszModel, nNumPts, hX, lphY, NULL, NULL);
}

static int cmpd(const void *a, const void *b)
{
	double d = *(const double *)a - *(const double *)b;
	return (d > 0) - (d < 0);
}

static double median(const double *d, int n)
{
	double *s = malloc(n * sizeof(double)), r;
	memcpy(s, d, n * sizeof(double));
	qsort(s, n, sizeof(double), cmpd);
	r = n % 2 ? s[n / 2] : (s[n / 2 - 1] + s[n / 2]) / 2;
	free(s);
	return r;
}

static const char *chars[] = { "XMin", "XMax", "YMin", "YMax", "XMedian", "YMedian", "YAverage", "XAtYMin",
	"XAtYMax", "YAtXMin", "YAtXMax", NULL };

/* Characteristics of the curve (start values such as YAtXMax), an expression of the names above. */
int mCrvCalcChar(int uiDataType, int nNumPts, int hX, int hY, char **lpszCharExpr, double *prChar)
{
	symtab st = { 0 };
	node *e;
	double v[11], *x, *y;
	int i, ixmin = 0, ixmax = 0, iymin = 0, iymax = 0;
	for (i = 0; chars[i]; i++) sym_add(&st, chars[i], strlen(chars[i]));
	e = expr_parse(*lpszCharExpr, &st, NULL, NULL);
	sym_free(&st);
	if (!e) return BME_FUNCDESCR;
	if (nNumPts == 0 && hX == 0) { expr_free(e); return BME_OK; }
	if (nNumPts < 1) { expr_free(e); return BME_NOPTS; }
	x = load(uiDataType, hX, nNumPts);
	y = load(uiDataType, hY, nNumPts);
	if (!x || !y) { free(x); free(y); expr_free(e); return BME_LOCKFAIL; }
	v[6] = 0;
	for (i = 0; i < nNumPts; i++) {
		if (x[i] < x[ixmin]) ixmin = i;
		if (x[i] > x[ixmax]) ixmax = i;
		if (y[i] < y[iymin]) iymin = i;
		if (y[i] > y[iymax]) iymax = i;
		v[6] += y[i] / nNumPts;
	}
	v[0] = x[ixmin]; v[1] = x[ixmax]; v[2] = y[iymin]; v[3] = y[iymax];
	v[4] = median(x, nNumPts); v[5] = median(y, nNumPts);
	v[7] = x[iymin]; v[8] = x[iymax]; v[9] = y[ixmin]; v[10] = y[ixmax];
	*prChar = expr_eval(e, v);
	free(x); free(y); expr_free(e);
	return isfinite(*prChar) ? BME_OK : BME_FPE;
}

/* Y = expression of X, Y (and Y_Crv2, the values of hY2) at every point. */
static int ymath(int type, int n, int hX, int hY, int hY2, const char *expr)
{
	symtab st = { 0 };
	node *e;
	double v[3], *x, *y, *y2 = NULL;
	int i, r = BME_OK;
	sym_add(&st, "X", 1);
	sym_add(&st, "Y", 1);
	if (hY2) sym_add(&st, "Y_Crv2", 6);
	e = expr_parse(expr, &st, NULL, NULL);
	sym_free(&st);
	if (!e) return BME_FUNCDESCR;
	x = load(type, hX, n);
	y = load(type, hY, n);
	if (hY2) y2 = load(type, hY2, n);
	if (!x || !y || (hY2 && !y2)) r = BME_LOCKFAIL;
	for (i = 0; i < n && !r; i++) {
		v[0] = x[i]; v[1] = y[i]; v[2] = y2 ? y2[i] : 0;
		y[i] = expr_eval(e, v);
		if (!isfinite(y[i])) r = BME_FPE;
	}
	if (!r) store(type, hY, y, n);
	free(x); free(y); free(y2); expr_free(e);
	return r;
}

int mCrvTransform(int uiDataType, int *lpnNumPts, int hX, int hY, char **lpszTransExpr)
{
	return ymath(uiDataType, *lpnNumPts, hX, hY, 0, *lpszTransExpr);
}

int mCrvMath(int uiDataType, int *lpnNumPts, int hX, int hY, int hY2, char **lpszExpr)
{
	return ymath(uiDataType, *lpnNumPts, hX, hY, hY2, *lpszExpr);
}

/* Removes the points with rFromX <= x <= rToX (bMarkAsBad, set by the callers when the range lies inside the curve, marks them bad: here they go too). */
int mCrvZapXRange(int uiDT, int *lpnNumPts, int hX, int hY, int bMarkAsBad, double rFromX, double rToX)
{
	int n = *lpnNumPts, i, k = 0;
	double *x = load(uiDT, hX, n), *y = load(uiDT, hY, n);
	if (!x || !y) { free(x); free(y); return BME_LOCKFAIL; }
	for (i = 0; i < n; i++) {
		int inside = x[i] >= rFromX && x[i] <= rToX;
		if (!inside) { x[k] = x[i]; y[k] = y[i]; k++; }
	}
	store(uiDT, hX, x, k);
	store(uiDT, hY, y, k);
	*lpnNumPts = k;
	free(x); free(y);
	return k ? BME_OK : BME_NOPTS;
}

/* The x in [rXMin, rXMax] where the expression equals rY: a scan for a sign change, then bisection. */
int mExprEstimateX(char **lpszFuncDescr, char **lpszPrmDescr, double rY, double rXMin, double rXMax, double *rX)
{
	model m;
	const int N = 2000;
	double xa, fa, xb, fb;
	int i, r = model_build(&m, BM_EXPR, *lpszFuncDescr, *lpszPrmDescr, NULL, NULL, NULL);
	if (r) { model_free(&m); return r; }
	for (i = 0; i < m.np; i++) m.v[1 + i] = m.defaults[1 + i];
#define F(x) (m.v[0] = (x), expr_eval(m.out, m.v) - rY)
	r = BME_NEWTON_RAPHSON;
	xa = rXMin;
	fa = F(xa);
	for (i = 1; i <= N && r; i++) {
		xb = rXMin + (rXMax - rXMin) * i / N;
		fb = F(xb);
		if (fa == 0) { *rX = xa; r = BME_OK; }
		else if (fb == 0) { *rX = xb; r = BME_OK; }
		else if (isfinite(fa) && isfinite(fb) && (fa < 0) != (fb < 0)) {
			int k;
			for (k = 0; k < 200; k++) {
				double xm = (xa + xb) / 2, fm = F(xm);
				if (fm == 0 || xm == xa || xm == xb) { xa = xb = xm; break; }
				if ((fm < 0) == (fa < 0)) xa = xm, fa = fm; else xb = xm;
			}
			*rX = (xa + xb) / 2;
			r = BME_OK;
		}
		xa = xb;
		fa = fb;
	}
#undef F
	model_free(&m);
	return r;
}

int mExpressionSyntaxCheck(char **lpszExpr, char **lpszPrmDesc, int *pnParsedLen, char **lpszErrMsg, int nMaxLenErrMsg)
{
	model m;
	char msg[128];
	int pos = 0, r = model_build(&m, BM_EXPR, *lpszExpr, *lpszPrmDesc, NULL, &pos, msg);
	model_free(&m);
	if (pnParsedLen) *pnParsedLen = pos;
	if (r && lpszErrMsg && *lpszErrMsg && nMaxLenErrMsg > 0) snprintf(*lpszErrMsg, nMaxLenErrMsg, "%s", msg);
	return r;
}

int mODESyntaxCheck(char **lpszExpr, char **lpszPrmDesc)
{
	model m;
	int r = model_build(&m, BM_ODE, *lpszExpr, *lpszPrmDesc, NULL, NULL, NULL);
	model_free(&m);
	return r;
}

/* The names on the right of the segments' assignments stand for fitted parameters here. */
int mRIODESyntaxCheck(char **lpszModel, int *pnNumRestartPts)
{
	model m;
	symtab names = { 0 };
	const char *s = *lpszModel, *p;
	char *fdesc;
	size_t len = 1;
	int i, r;
	p = strchr(s, '@');
	p = p ? strchr(p + 1, '@') : NULL;
	while (p && *p) {
		if (is_name_start((unsigned char)*p) && (p == s || !is_name_char((unsigned char)p[-1]))) {
			int n = 0;
			while (is_name_char((unsigned char)p[n])) n++;
			if (sym_find(&names, p, n) < 0) sym_add(&names, p, n), len += n + 1;
			p += n;
		} else p++;
	}
	fdesc = calloc(len, 1);
	for (i = 0; i < names.n; i++) strcat(strcat(fdesc, names.names[i]), ";");
	r = model_build(&m, BM_RIODE, s, NULL, fdesc, NULL, NULL);
	if (!r && pnNumRestartPts) *pnNumRestartPts = m.nseg - 1;
	model_free(&m);
	sym_free(&names);
	free(fdesc);
	return r;
}
