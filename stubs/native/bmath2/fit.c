/* Stand-in for Bmath2.DLL (math library): Levenberg-Marquardt fit of one model to several curves (mFit*). */
#include "bm.h"
#include <math.h>
#include <string.h>
#include <time.h>

#define MAX_ITERATIONS 100

typedef struct { int n, nrs; double *x, *y, *ym, *rs, *prm; } curve;
/* A fitted value: parameter j of curve c, or of every curve when c < 0 (global). */
typedef struct { int j, c, positive; } freeprm;

static __thread struct { /* one fit at a time per thread: the callers fit on several threads */
	int active, ncrv, added, nprm, nfree, ntot, iter, done, jac_ok;
	int *flags;
	model m;
	curve *crv;
	freeprm *fp;
	double chi2, lambda, *jac, *yw;
} F;

static void fit_clear(void)
{
	int c;
	if (F.active) model_free(&F.m);
	for (c = 0; c < F.added; c++) {
		free(F.crv[c].x); free(F.crv[c].y); free(F.crv[c].ym); free(F.crv[c].rs); free(F.crv[c].prm);
	}
	free(F.crv); free(F.fp); free(F.flags); free(F.jac); free(F.yw);
	memset(&F, 0, sizeof F);
}

int mFitBegin(int nType, char **lpszFuncDescr, char **lpszPrmDescr, int nNoCrvs, int nNumPrm, int *lpuiFlags)
{
	int r;
	fit_clear();
	if (nNumPrm > 323) return BME_2MANYPRMS;
	if (nNoCrvs > 64) return BME_2MANYCRVS;
	if (nNoCrvs < 1 || nNumPrm < 0) return BME_NOPTS;
	if (nType != BM_EXPR && nType != BM_ODE && nType != BM_RIODE) return BME_FUNCDESCR;
	r = nType == BM_RIODE ? model_build(&F.m, nType, *lpszFuncDescr, NULL, *lpszPrmDescr, NULL, NULL)
		: model_build(&F.m, nType, *lpszFuncDescr, *lpszPrmDescr, NULL, NULL, NULL);
	if (r) { model_free(&F.m); return r; }
	F.active = 1;
	if ((nType == BM_RIODE ? F.m.fst.n : F.m.np) != nNumPrm) { fit_clear(); return BME_PRMDESCR; }
	F.ncrv = nNoCrvs;
	F.nprm = nNumPrm;
	F.flags = calloc(nNumPrm + 1, sizeof(int));
	memcpy(F.flags, lpuiFlags, nNumPrm * sizeof(int));
	F.crv = calloc(nNoCrvs, sizeof(curve));
	return BME_OK;
}

int mFitAdd(int nNumSamples, int hX, int hY, int nNumRestart, double *prRestart, int nNumPrm, double *lprPrm)
{
	curve *c;
	double *x, *y;
	if (!F.active || F.added >= F.ncrv) return BME_2MANYCRVS;
	if (nNumPrm != F.nprm) return BME_PRMDESCR;
	if (nNumSamples < 1) return BME_NOPTS;
	x = k32_GlobalLock(hX);
	y = k32_GlobalLock(hY);
	if (!x || !y) {
		if (x) k32_GlobalUnlock(hX);
		if (y) k32_GlobalUnlock(hY);
		return BME_LOCKFAIL;
	}
	c = &F.crv[F.added++];
	c->n = nNumSamples;
	c->x = malloc(nNumSamples * sizeof(double));
	c->y = malloc(nNumSamples * sizeof(double));
	c->ym = malloc(nNumSamples * sizeof(double));
	memcpy(c->x, x, nNumSamples * sizeof(double));
	memcpy(c->y, y, nNumSamples * sizeof(double));
	k32_GlobalUnlock(hX);
	k32_GlobalUnlock(hY);
	c->nrs = nNumRestart > 0 ? nNumRestart : 0;
	c->rs = malloc((c->nrs + 1) * sizeof(double));
	if (c->nrs) memcpy(c->rs, prRestart, c->nrs * sizeof(double));
	c->prm = malloc((nNumPrm + 1) * sizeof(double));
	if (nNumPrm) memcpy(c->prm, lprPrm, nNumPrm * sizeof(double));
	return BME_OK;
}

static int calc(int c, double *ym)
{
	curve *cv = &F.crv[c];
	return model_calc(&F.m, cv->prm, cv->n, cv->x, cv->nrs, cv->rs, ym, NULL, 0);
}

static double get(const freeprm *f) { return F.crv[f->c < 0 ? 0 : f->c].prm[f->j]; }

static void set(const freeprm *f, double v)
{
	int c;
	for (c = 0; c < F.ncrv; c++) if (f->c < 0 || f->c == c) F.crv[c].prm[f->j] = v;
}

/* Model values and chi2 (sum of squared residuals) at the current parameters. */
static int evaluate(double *chi2)
{
	int c, i, r;
	double s = 0;
	for (c = 0; c < F.ncrv; c++) {
		if ((r = calc(c, F.crv[c].ym))) return r;
		for (i = 0; i < F.crv[c].n; i++) s += (F.crv[c].y[i] - F.crv[c].ym[i]) * (F.crv[c].y[i] - F.crv[c].ym[i]);
	}
	*chi2 = s;
	return isfinite(s) ? BME_OK : BME_FPE;
}

/* Forward-difference Jacobian of the model values, rows all points of all curves, one column per fitted value. */
static int jacobian(void)
{
	int k, c, i, row, r;
	for (k = 0; k < F.nfree; k++) {
		freeprm *f = &F.fp[k];
		double p = get(f), h = 1e-6 * fabs(p);
		if (h == 0) h = 1e-9;
		set(f, p + h);
		for (c = 0, row = 0; c < F.ncrv; row += F.crv[c].n, c++) {
			double *col = F.jac + (size_t)k * F.ntot + row;
			if (f->c >= 0 && f->c != c) { memset(col, 0, F.crv[c].n * sizeof(double)); continue; }
			if ((r = calc(c, F.yw))) { set(f, p); return r; }
			for (i = 0; i < F.crv[c].n; i++) col[i] = (F.yw[i] - F.crv[c].ym[i]) / h;
		}
		set(f, p);
	}
	F.jac_ok = 1;
	return BME_OK;
}

/* Solves a x = b (n x n, a overwritten) by Gauss-Jordan with pivoting; with inv set, a becomes its inverse. */
int solve(double *a, double *b, int n, double *inv)
{
	int i, j, k, p;
	for (i = 0; inv && i < n; i++) for (j = 0; j < n; j++) inv[i * n + j] = i == j;
	for (k = 0; k < n; k++) {
		double best = 0, t;
		for (p = -1, i = k; i < n; i++) if (fabs(a[i * n + k]) > best) best = fabs(a[i * n + k]), p = i;
		if (p < 0 || best < 1e-300) return -1;
		for (j = 0; j < n; j++) {
			t = a[k * n + j]; a[k * n + j] = a[p * n + j]; a[p * n + j] = t;
			if (inv) { t = inv[k * n + j]; inv[k * n + j] = inv[p * n + j]; inv[p * n + j] = t; }
		}
		if (b) { t = b[k]; b[k] = b[p]; b[p] = t; }
		t = a[k * n + k];
		for (j = 0; j < n; j++) { a[k * n + j] /= t; if (inv) inv[k * n + j] /= t; }
		if (b) b[k] /= t;
		for (i = 0; i < n; i++) {
			if (i == k || a[i * n + k] == 0) continue;
			t = a[i * n + k];
			for (j = 0; j < n; j++) { a[i * n + j] -= t * a[k * n + j]; if (inv) inv[i * n + j] -= t * inv[k * n + j]; }
			if (b) b[i] -= t * b[k];
		}
	}
	return 0;
}

/* J'J into a (nfree x nfree) and J'r into g. */
static void normal(double *a, double *g)
{
	int k, l, c, i, row;
	int n = F.nfree;
	for (k = 0; k < n; k++) {
		const double *jk = F.jac + (size_t)k * F.ntot;
		for (l = 0; l <= k; l++) {
			const double *jl = F.jac + (size_t)l * F.ntot;
			double s = 0;
			for (i = 0; i < F.ntot; i++) s += jk[i] * jl[i];
			a[k * n + l] = a[l * n + k] = s;
		}
		if (g) {
			double s = 0;
			for (c = 0, row = 0; c < F.ncrv; row += F.crv[c].n, c++)
				for (i = 0; i < F.crv[c].n; i++) s += jk[row + i] * (F.crv[c].y[i] - F.crv[c].ym[i]);
			g[k] = s;
		}
	}
}

static int start(void)
{
	int j, c, r;
	if (F.added < F.ncrv) return BME_NOPTS;
	F.fp = calloc((size_t)F.nprm * F.ncrv + 1, sizeof(freeprm));
	for (j = 0; j < F.nprm; j++) {
		int mode = F.flags[j] & 0x0F, positive = (F.flags[j] & 0x10) != 0;
		if (mode == 2) F.fp[F.nfree++] = (freeprm){ j, -1, positive };
		else if (mode == 1) for (c = 0; c < F.ncrv; c++) F.fp[F.nfree++] = (freeprm){ j, c, positive };
	}
	/* A global parameter starts from the first curve's value. */
	for (j = 0; j < F.nfree; j++) if (F.fp[j].c < 0) set(&F.fp[j], get(&F.fp[j]));
	for (c = 0; c < F.ncrv; c++) F.ntot += F.crv[c].n;
	for (c = 0, j = 0; c < F.ncrv; c++) if (F.crv[c].n > j) j = F.crv[c].n;
	F.yw = malloc((j + 1) * sizeof(double));
	F.jac = malloc(((size_t)F.nfree * F.ntot + 1) * sizeof(double));
	F.lambda = 1e-3;
	if ((r = evaluate(&F.chi2))) return r;
	if (!F.nfree || F.chi2 == 0) F.done = 1;
	return BME_OK;
}

/* One Levenberg-Marquardt step: tries larger damping until chi2 falls; sets F.done on convergence. */
static int step(void)
{
	int n = F.nfree, k, r, tries;
	double *a = malloc(n * n * sizeof(double)), *g = malloc(n * sizeof(double));
	double *aa = malloc(n * n * sizeof(double)), *d = malloc(n * sizeof(double)), *p0 = malloc(n * sizeof(double));
	double chi2, change;
	if (!F.jac_ok && (r = jacobian())) goto out;
	normal(a, g);
	for (k = 0; k < n; k++) p0[k] = get(&F.fp[k]);
	r = BME_OK;
	for (tries = 0; ; tries++) {
		memcpy(aa, a, n * n * sizeof(double));
		memcpy(d, g, n * sizeof(double));
		for (k = 0; k < n; k++) aa[k * n + k] += F.lambda * (a[k * n + k] > 0 ? a[k * n + k] : 1e-12);
		if (!solve(aa, d, n, NULL)) {
			change = 0;
			for (k = 0; k < n; k++) {
				double v = p0[k] + d[k];
				if (F.fp[k].positive && v <= 0) v = p0[k] / 10;
				if (fabs(v - p0[k]) > change * (fabs(p0[k]) + 1e-300)) change = fabs(v - p0[k]) / (fabs(p0[k]) + 1e-300);
				set(&F.fp[k], v);
			}
			if (!evaluate(&chi2) && chi2 < F.chi2) {
				double rel = (F.chi2 - chi2) / chi2;
				F.chi2 = chi2;
				F.jac_ok = 0;
				if (F.lambda > 1e-12) F.lambda /= 10;
				if (rel < 1e-9 || change < 1e-9) F.done = 1;
				break;
			}
		}
		F.lambda *= 10;
		if (F.lambda > 1e16) {
			/* No step lowers chi2 any more: the best point is the minimum. */
			for (k = 0; k < n; k++) set(&F.fp[k], p0[k]);
			r = evaluate(&chi2);
			F.done = 1;
			break;
		}
	}
out:
	free(a); free(g); free(aa); free(d); free(p0);
	return r;
}

int mFitDoIteration(int *lpnIterations)
{
	int r = BME_OK;
	clock_t t0 = clock();
	if (!F.active) return BME_NOTHINGTOEND;
	if (!F.fp && (r = start())) return r;
	while (!F.done && !r) {
		r = step();
		F.iter++;
		if (F.iter >= MAX_ITERATIONS) F.done = 1;
		if ((double)(clock() - t0) / CLOCKS_PER_SEC > 0.25) break;
	}
	*lpnIterations = F.iter;
	return r ? r : F.done;
}

int mFitGetPrms(int nCrv, int nNumPrm, double *lprPrm)
{
	if (!F.active || nCrv < 0 || nCrv >= F.added) return BME_PRMDESCR;
	memcpy(lprPrm, F.crv[nCrv].prm, (nNumPrm < F.nprm ? nNumPrm : F.nprm) * sizeof(double));
	return BME_OK;
}

/* Standard errors from the covariance s^2 (J'J)^-1, s^2 = chi2 / (points - fitted values). */
int mFitGetStdErr(int nCrv, int nNumPrm, double *lprStderr)
{
	int j, k, n = F.nfree, r;
	double *a, *inv, s2;
	if (!F.active || nCrv < 0 || nCrv >= F.added) return BME_PRMDESCR;
	for (j = 0; j < nNumPrm; j++) lprStderr[j] = 0;
	if (!F.fp || !n) return BME_OK;
	if (!F.jac_ok && (r = jacobian())) return r;
	a = malloc(n * n * sizeof(double));
	inv = malloc(n * n * sizeof(double));
	normal(a, NULL);
	s2 = F.chi2 / (F.ntot > n ? F.ntot - n : 1);
	r = solve(a, NULL, n, inv);
	for (k = 0; k < n; k++) {
		if (F.fp[k].j >= nNumPrm || (F.fp[k].c >= 0 && F.fp[k].c != nCrv)) continue;
		lprStderr[F.fp[k].j] = r ? NAN : sqrt(s2 * fabs(inv[k * n + k]));
	}
	free(a); free(inv);
	return BME_OK;
}

/* Chi2 as the mean square residual per degree of freedom. */
int mFitGetChi2(double *lprChi2)
{
	if (!F.active) return BME_NOTHINGTOEND;
	*lprChi2 = F.chi2 / (F.ntot > F.nfree ? F.ntot - F.nfree : 1);
	return BME_OK;
}

int mFitEnd(int *lpbAborted)
{
	if (lpbAborted) *lpbAborted = F.active && !F.done;
	fit_clear();
	return BME_OK;
}
