/* BData2.DLL stand-in: curves (dCrv*), XY and sampled, with their arrays, points, interpolation, offsets, time corrections and storage. */
#include "bdata2.h"
#include <time.h>
#include <stdint.h>

typedef struct {
	int type, cls, time, linkdep;            /* type 1 sampled (segmented), 2 XY */
	char name[BD_NAMELEN], lbl[2][BD_LBLLEN], unit[2][BD_UNITLEN];
	int n, cap;
	double *x, *y;                           /* raw points; reads apply factor and offset */
	double sx0, sdx;                         /* sampling of the current segment */
	int savg, sone, segstart, segmax;        /* segmax < 0: no limit */
	double ox, oy, fx, fy;
	int ntc;                                 /* time corrections: ntc pairs (from, delta) */
	double *tc;
	int nqm, cqm;                            /* quality markers: raw x where the quality changes */
	double *qmx;
	unsigned *qmq;
} crv;

static htab crvs;
static crv *C(int h) { return h_get(&crvs, h); }
#define X(c, i) ((c)->x[i] * (c)->fx + (c)->ox)
#define Y(c, i) ((c)->y[i] * (c)->fy + (c)->oy)

static void reset(crv *c)
{
	c->n = c->nqm = c->segstart = 0;
	c->segmax = -1;
	c->sx0 = 0; c->sdx = 1; c->sone = 1;
	c->ox = c->oy = 0; c->fx = c->fy = 1;
}

static int grow(crv *c, int need)
{
	double *x, *y;
	int cap = c->cap;
	if (need <= c->cap) return 1;
	while (cap < need) cap = cap ? cap * 2 : 256;
	if (!(x = realloc(c->x, cap * sizeof(double)))) return 0;
	c->x = x;
	if (!(y = realloc(c->y, cap * sizeof(double)))) return 0;
	c->y = y;
	c->cap = cap;
	return 1;
}

static int add_marker(crv *c, double x, unsigned q)
{
	if (c->nqm && c->qmq[c->nqm - 1] == q) return 1;
	if (c->nqm == c->cqm) {
		int cap = c->cqm ? c->cqm * 2 : 16;
		double *mx = realloc(c->qmx, cap * sizeof(double));
		unsigned *mq;
		if (!mx) return 0;
		c->qmx = mx;
		if (!(mq = realloc(c->qmq, cap * sizeof(unsigned)))) return 0;
		c->qmq = mq;
		c->cqm = cap;
	}
	c->qmx[c->nqm] = x;
	c->qmq[c->nqm++] = q;
	return 1;
}

/* Quality in force at point i: that of the last marker at or before its x. */
static unsigned quality_at(crv *c, int i)
{
	unsigned q = 0;
	int k;
	for (k = 0; k < c->nqm && c->qmx[k] <= c->x[i]; k++) q = c->qmq[k];
	return q;
}

static int new_handle(crv *c)
{
	int h = c ? h_new(&crvs, c) : 0;
	if (!h) { free(c); bd_err(BDE_OOM); return 0; }
	bd_err(BDE_OK);
	return h;
}

static crv *crv_new(int type, int cls)
{
	crv *c = calloc(1, sizeof *c);
	if (!c) return NULL;
	c->type = type;
	c->cls = cls;
	c->time = (int)time(NULL);
	reset(c);
	return c;
}

static void crv_free(crv *c)
{
	if (!c) return;
	free(c->x); free(c->y); free(c->tc); free(c->qmx); free(c->qmq);
	free(c);
}

int dCrvGetType(int hCrv)
{
	crv *c = C(hCrv);
	return c ? c->type : bd_err(BDE_CRV);
}

int dCrvSCreate(int lBIAClass, int uiMaxQShifts) { return new_handle(crv_new(1, lBIAClass)); }
int dCrvXYCreate(int lBIAClass, int uiDataType, int uiStyle) { return new_handle(crv_new(2, lBIAClass)); }

int dCrvClear(int hCrv)
{
	crv *c = C(hCrv);
	if (!c) return bd_err(BDE_CRV);
	reset(c);
	return bd_err(BDE_OK);
}

int dCrvShrink(int hCrv)
{
	crv *c = C(hCrv);
	if (!c) return bd_err(BDE_CRV);
	if (c->n && c->n < c->cap) {
		c->x = realloc(c->x, c->n * sizeof(double));
		c->y = realloc(c->y, c->n * sizeof(double));
		c->cap = c->n;
	}
	return bd_err(BDE_OK);
}

static void *dup(const void *p, size_t size)
{
	void *d = size ? malloc(size) : NULL;
	if (d) memcpy(d, p, size);
	return d;
}

/* nDestCrvType 0 keeps the type, lBIAClass 0 keeps the class; without bCloneData the copy is empty. */
int dCrvClone(int hTmplCrv, int nDestCrvType, int lBIAClass, int bCloneData)
{
	crv *t = C(hTmplCrv), *c;
	if (!t) return bd_err(BDE_CRV), 0;
	if (!(c = malloc(sizeof *c))) return bd_err(BDE_OOM), 0;
	*c = *t;
	c->x = c->y = c->tc = c->qmx = NULL;
	c->qmq = NULL;
	c->cap = c->cqm = 0;
	if (nDestCrvType == 1 || nDestCrvType == 2) c->type = nDestCrvType;
	if (lBIAClass) c->cls = lBIAClass;
	c->tc = dup(t->tc, t->ntc * 2 * sizeof(double));
	if (!bCloneData) { reset(c); c->ox = t->ox; c->oy = t->oy; c->fx = t->fx; c->fy = t->fy; }
	else {
		c->x = dup(t->x, t->n * sizeof(double));
		c->y = dup(t->y, t->n * sizeof(double));
		c->cap = t->n;
		c->qmx = dup(t->qmx, t->nqm * sizeof(double));
		c->qmq = dup(t->qmq, t->nqm * sizeof(unsigned));
		c->cqm = t->nqm;
	}
	return new_handle(c);
}

int dCrvDelete(int hCrv)
{
	crv *c = C(hCrv);
	if (!c) return bd_err(BDE_CRV);
	crv_free(c);
	h_del(&crvs, hCrv);
	return bd_err(BDE_OK);
}

int dCrvSetName(int hCrv, char **lpszName)
{
	crv *c = C(hCrv);
	if (!c) return bd_err(BDE_CRV);
	in_copy(lpszName, c->name, BD_NAMELEN);
	return bd_err(BDE_OK);
}

int dCrvGetName(int hCrv, char **lpszName, int uiMaxLen)
{
	crv *c = C(hCrv);
	if (!c) return bd_err(BDE_CRV);
	bd_err(BDE_OK);
	return out_str(lpszName, uiMaxLen, c->name);
}

int dCrvSetAxisLabel(int hCrv, int uiAxId, char **lpszLabel)
{
	crv *c = C(hCrv);
	if (!c) return bd_err(BDE_CRV);
	if (uiAxId != 0 && uiAxId != 1) return bd_err(BDE_PRM2);
	in_copy(lpszLabel, c->lbl[uiAxId], BD_LBLLEN);
	return bd_err(BDE_OK);
}

int dCrvGetAxisLabel(int hCrv, int uiAxId, char **lpszLabel, int uiMaxLen)
{
	crv *c = C(hCrv);
	if (!c) return bd_err(BDE_CRV);
	if (uiAxId != 0 && uiAxId != 1) return bd_err(BDE_PRM2);
	bd_err(BDE_OK);
	return out_str(lpszLabel, uiMaxLen, c->lbl[uiAxId]);
}

int dCrvSetAxisUnit(int hCrv, int uiAxId, char **lpszUnit)
{
	crv *c = C(hCrv);
	if (!c) return bd_err(BDE_CRV);
	if (uiAxId != 0 && uiAxId != 1) return bd_err(BDE_PRM2);
	in_copy(lpszUnit, c->unit[uiAxId], BD_UNITLEN);
	return bd_err(BDE_OK);
}

int dCrvGetAxisUnit(int hCrv, int uiAxId, char **lpszUnit, int uiMaxLen)
{
	crv *c = C(hCrv);
	if (!c) return bd_err(BDE_CRV);
	if (uiAxId != 0 && uiAxId != 1) return bd_err(BDE_PRM2);
	bd_err(BDE_OK);
	return out_str(lpszUnit, uiMaxLen, c->unit[uiAxId]);
}

/* Sampling of the segment being filled: sample k of it lies at rXOfs + k * rDX * storeOneOn. */
int dCrvSSetDataSamp(int hCrv, double rXOfs, double rDX, int uiAvgCnt)
{
	crv *c = C(hCrv);
	if (!c) return bd_err(BDE_CRV);
	if (c->type != 1) return bd_err(BDE_XYCRV);
	c->sx0 = rXOfs;
	c->sdx = rDX;
	c->savg = uiAvgCnt;
	return bd_err(BDE_OK);
}

int dCrvSCreateNewSeg(int hCrv, int uiMaxLen, int uiStoreOneOn)
{
	crv *c = C(hCrv);
	if (!c) return bd_err(BDE_CRV);
	if (c->type != 1) return bd_err(BDE_XYCRV);
	c->segstart = c->n;
	c->segmax = uiMaxLen;
	c->sone = uiStoreOneOn > 0 ? uiStoreOneOn : 1;
	return bd_err(BDE_OK);
}

/* uiDataType 1: arY is float, 2: double. auiQ (one quality per sample) may be absent: callers
 * pass a 32-bit 0 there, so only the low half of the pointer is tested. */
int dCrvSAdd(int hCrv, int uiDataType, void *arY, unsigned *auiQ, int uiCnt)
{
	crv *c = C(hCrv);
	int i;
	if (!c) return bd_err(BDE_CRV);
	if (c->type != 1) return bd_err(BDE_XYCRV);
	if (uiDataType != 1 && uiDataType != 2) return bd_err(BDE_PRM2);
	if ((uint32_t)(uintptr_t)auiQ == 0) auiQ = NULL;
	if (uiCnt <= 0) return bd_err(BDE_OK);
	if (c->segmax >= 0 && c->n - c->segstart + uiCnt > c->segmax) return bd_err(BDE_CRVFULL);
	if (!grow(c, c->n + uiCnt)) return bd_err(BDE_OOM);
	for (i = 0; i < uiCnt; i++) {
		double x = c->sx0 + (double)(c->n - c->segstart) * c->sdx * c->sone;
		c->x[c->n] = x;
		c->y[c->n++] = uiDataType == 1 ? ((float *)arY)[i] : ((double *)arY)[i];
		if (auiQ && !add_marker(c, x, auiQ[i])) return bd_err(BDE_OOM);
	}
	return bd_err(BDE_OK);
}

/* Replaces the points with uiPts values from the arrays behind two GlobalAlloc handles. */
int dCrvXYSetArrays(int hCrv, int uiDataType, int uiPts, int hX, int hY)
{
	crv *c = C(hCrv);
	void *px, *py;
	int i;
	if (!c) return bd_err(BDE_CRV);
	if (uiDataType != 1 && uiDataType != 2) return bd_err(BDE_PRM2);
	if (uiPts < 0) return bd_err(BDE_PRM3);
	if (!grow(c, uiPts)) return bd_err(BDE_OOM);
	px = uiPts ? k32_GlobalLock(hX) : NULL;
	py = uiPts ? k32_GlobalLock(hY) : NULL;
	if (uiPts && (!px || !py)) {
		if (px) k32_GlobalUnlock(hX);
		if (py) k32_GlobalUnlock(hY);
		return bd_err(BDE_LOCKFAIL);
	}
	reset(c);
	for (i = 0; i < uiPts; i++) {
		c->x[i] = uiDataType == 1 ? ((float *)px)[i] : ((double *)px)[i];
		c->y[i] = uiDataType == 1 ? ((float *)py)[i] : ((double *)py)[i];
	}
	c->n = uiPts;
	if (uiPts) { k32_GlobalUnlock(hX); k32_GlobalUnlock(hY); }
	return bd_err(BDE_OK);
}

/* A new GlobalAlloc block holding n values of the data type (1 float, 2 double). */
static int make_array(int type, int n, const double *v)
{
	int h = k32_GlobalAlloc(0, (n > 0 ? n : 1) * (type == 1 ? sizeof(float) : sizeof(double))), i;
	void *p = h ? k32_GlobalLock(h) : NULL;
	if (!p) return 0;
	for (i = 0; i < n; i++)
		if (type == 1) ((float *)p)[i] = (float)v[i];
		else ((double *)p)[i] = v[i];
	k32_GlobalUnlock(h);
	return h;
}

/* The points with rFromX <= x <= rToX (all when both are 0) as two new GlobalAlloc handles. */
int dCrvGetArrays(int hCrv, int uiDataType, int bRemoveBadData, double rFromX, double rToX, int *phX, int *phY, int *puiPts)
{
	crv *c = C(hCrv);
	double lo = rFromX < rToX ? rFromX : rToX, hi = rFromX < rToX ? rToX : rFromX, *vx, *vy;
	int all = rFromX == 0 && rToX == 0, i, n = 0;
	if (!c) return bd_err(BDE_CRV);
	if (uiDataType != 1 && uiDataType != 2) return bd_err(BDE_PRM2);
	vx = malloc((c->n + 1) * sizeof(double));
	vy = malloc((c->n + 1) * sizeof(double));
	if (!vx || !vy) { free(vx); free(vy); return bd_err(BDE_OOM); }
	for (i = 0; i < c->n; i++) {
		double x = X(c, i), y = Y(c, i);
		if (!all && (x < lo || x > hi)) continue;
		if (bRemoveBadData && (!isfinite(y) || quality_at(c, i))) continue;
		vx[n] = x;
		vy[n++] = y;
	}
	*phX = make_array(uiDataType, n, vx);
	*phY = make_array(uiDataType, n, vy);
	*puiPts = n;
	free(vx);
	free(vy);
	if (!*phX || !*phY) return bd_err(BDE_OOM);
	return bd_err(BDE_OK);
}

/* lPtInx -1 is the last point. */
int dCrvGetPt(int hCrv, int lPtInx, double *prX, double *prY)
{
	crv *c = C(hCrv);
	if (!c) return bd_err(BDE_CRV);
	if (!c->n) return bd_err(BDE_NOPTS);
	if (lPtInx == -1) lPtInx = c->n - 1;
	if (lPtInx < 0 || lPtInx >= c->n) return bd_err(BDE_PTINX);
	if (prX) *prX = X(c, lPtInx);
	if (prY) *prY = Y(c, lPtInx);
	return bd_err(BDE_OK);
}

int dCrvGetNoPts(int hCrv)
{
	crv *c = C(hCrv);
	return c ? c->n : bd_err(BDE_CRV);
}

/* The point nearest to rX. */
int dCrvGetPtFromX(int hCrv, double rX, int *plPtInx, double *prX, double *prY)
{
	crv *c = C(hCrv);
	int i, best = 0;
	if (!c) return bd_err(BDE_CRV);
	if (!c->n) return bd_err(BDE_NOPTS);
	for (i = 1; i < c->n; i++)
		if (fabs(X(c, i) - rX) < fabs(X(c, best) - rX)) best = i;
	if (plPtInx) *plPtInx = best;
	if (prX) *prX = X(c, best);
	if (prY) *prY = Y(c, best);
	return bd_err(BDE_OK);
}

/* Linear interpolation between the points around rX (x ascending). */
static int interpolate(crv *c, double rX, double *prY)
{
	int lo = 0, hi = c->n - 1;
	double x0, x1, y0, y1;
	if (!c->n) return BDE_NOPTS;
	if (rX < X(c, 0) || rX > X(c, hi)) return BDE_OUTOFRANGE;
	while (hi - lo > 1) {
		int mid = (lo + hi) / 2;
		if (X(c, mid) <= rX) lo = mid; else hi = mid;
	}
	x0 = X(c, lo); x1 = X(c, hi); y0 = Y(c, lo); y1 = Y(c, hi);
	if (rX == x0) *prY = y0;
	else if (rX == x1) *prY = y1;
	else *prY = y0 + (y1 - y0) * (rX - x0) / (x1 - x0);
	return isfinite(*prY) ? BDE_OK : BDE_BADDATAPT;
}

int dCrvInterpolateY(int hCrv, double rX, double *prY)
{
	crv *c = C(hCrv);
	double y = 0;
	int e;
	if (!c) return bd_err(BDE_CRV);
	e = interpolate(c, rX, &y);
	if (prY) *prY = y;
	return bd_err(e);
}

/* Y at each of uiPts x values (a GlobalAlloc handle) into a new handle; NaN where there is none. */
int dCrvInterpolateYArray(int hCrv, int uiDataType, int uiPts, int hX, int *phY)
{
	crv *c = C(hCrv);
	double *v;
	void *px;
	int i;
	if (!c) return bd_err(BDE_CRV);
	if (uiDataType != 1 && uiDataType != 2) return bd_err(BDE_PRM2);
	if (uiPts < 0) return bd_err(BDE_PRM3);
	if (!(v = malloc((uiPts + 1) * sizeof(double)))) return bd_err(BDE_OOM);
	if (uiPts && !(px = k32_GlobalLock(hX))) { free(v); return bd_err(BDE_LOCKFAIL); }
	for (i = 0; i < uiPts; i++) {
		double x = uiDataType == 1 ? ((float *)px)[i] : ((double *)px)[i];
		if (interpolate(c, x, &v[i])) v[i] = NAN;
	}
	if (uiPts) k32_GlobalUnlock(hX);
	*phY = make_array(uiDataType, uiPts, v);
	free(v);
	return bd_err(*phY ? BDE_OK : BDE_OOM);
}

int dCrvSGetLastPt(int hCrv, int *puiSampleInx, double *prX, double *prY)
{
	crv *c = C(hCrv);
	if (!c) return bd_err(BDE_CRV);
	if (!c->n) return bd_err(BDE_NOPTS);
	if (puiSampleInx) *puiSampleInx = c->n - 1;
	return dCrvGetPt(hCrv, c->n - 1, prX, prY);
}

int dIsBadDbl(double rVal) { return !isfinite(rVal); }

/* Marker uiInx: the x from which on the quality puiQ holds (nonzero is bad data). */
int dCrvSGetQualityMarker(int hCrv, int uiInx, double *prX, int *puiQ)
{
	crv *c = C(hCrv);
	if (!c) return bd_err(BDE_CRV);
	if (uiInx < 0 || uiInx >= c->nqm) return bd_err(BDE_INX);
	if (prX) *prX = c->qmx[uiInx] * c->fx + c->ox;
	if (puiQ) *puiQ = (int)c->qmq[uiInx];
	return bd_err(BDE_OK);
}

/* Extremes of the finite points with lo <= x <= hi (all points when all is set); with at, the x
 * values returned are those where the min and max y lie, else the x range. */
static int minmax(crv *c, int all, double lo, double hi, double *minx, double *maxx, double *miny, double *maxy, int at)
{
	int i, imin = -1, imax = -1;
	double mnx = 0, mxx = 0;
	if (!c) return BDE_CRV;
	for (i = 0; i < c->n; i++) {
		double x = X(c, i), y = Y(c, i);
		if (!isfinite(x) || !isfinite(y) || (!all && (x < lo || x > hi))) continue;
		if (imin < 0 || x < mnx) mnx = x;
		if (imin < 0 || x > mxx) mxx = x;
		if (imin < 0 || y < Y(c, imin)) imin = i;
		if (imax < 0 || y > Y(c, imax)) imax = i;
	}
	if (imin < 0) return c->n ? BDE_OUTOFRANGE : BDE_NOPTS;
	if (minx) *minx = at ? X(c, imin) : mnx;
	if (maxx) *maxx = at ? X(c, imax) : mxx;
	if (miny) *miny = Y(c, imin);
	if (maxy) *maxy = Y(c, imax);
	return BDE_OK;
}

int dCrvGetMinMax(int hCrv, double *prMinX, double *prMaxX, double *prMinY, double *prMaxY)
{
	return bd_err(minmax(C(hCrv), 1, 0, 0, prMinX, prMaxX, prMinY, prMaxY, 0));
}

int dCrvGetMinMaxEx(int hCrv, double *prMinX, double *prMaxX, double *prMinY, double *prMaxY, int uiFlags)
{
	return dCrvGetMinMax(hCrv, prMinX, prMaxX, prMinY, prMaxY);
}

/* Min and max y between the two x values, with the x where each lies. */
int dCrvGetLocalMinMax(int hCrv, int bPositive, double rFromX, double rToX, double *prMinX, double *prMaxX, double *prMinY, double *prMaxY)
{
	double lo = rFromX < rToX ? rFromX : rToX, hi = rFromX < rToX ? rToX : rFromX;
	return bd_err(minmax(C(hCrv), 0, lo, hi, prMinX, prMaxX, prMinY, prMaxY, 1));
}

/* Offset and scale factor replace earlier ones: a read gives raw * factor + offset. */
int dCrvSetOfs(int hCrv, double rXOfs, double rYOfs)
{
	crv *c = C(hCrv);
	if (!c) return bd_err(BDE_CRV);
	c->ox = rXOfs;
	c->oy = rYOfs;
	return bd_err(BDE_OK);
}

int dCrvSetSF(int hCrv, double rXSF, double rYSF)
{
	crv *c = C(hCrv);
	if (!c) return bd_err(BDE_CRV);
	c->fx = rXSF;
	c->fy = rYSF;
	return bd_err(BDE_OK);
}

/* Time corrections: entries (from time, delta) kept in order of the from time. */
int dCrvTimeCorrAdd(int hCrv, double rFromTime, double rDeltaTime)
{
	crv *c = C(hCrv);
	double *t;
	int i;
	if (!c) return bd_err(BDE_CRV);
	for (i = 0; i < c->ntc && c->tc[2 * i] < rFromTime; i++) ;
	if (i < c->ntc && c->tc[2 * i] == rFromTime) { c->tc[2 * i + 1] = rDeltaTime; return bd_err(BDE_OK); }
	if (!(t = realloc(c->tc, (c->ntc + 1) * 2 * sizeof(double)))) return bd_err(BDE_OOM);
	c->tc = t;
	memmove(t + 2 * i + 2, t + 2 * i, (c->ntc - i) * 2 * sizeof(double));
	t[2 * i] = rFromTime;
	t[2 * i + 1] = rDeltaTime;
	c->ntc++;
	return bd_err(BDE_OK);
}

/* The delta of the last entry starting at or before rFromTime; 0 before the first. */
int dCrvTimeCorrGetFromTime(int hCrv, double rFromTime, double *prDeltaTime)
{
	crv *c = C(hCrv);
	double d = 0;
	int i;
	if (!c) return bd_err(BDE_CRV);
	for (i = 0; i < c->ntc && c->tc[2 * i] <= rFromTime; i++) d = c->tc[2 * i + 1];
	if (prDeltaTime) *prDeltaTime = d;
	return bd_err(BDE_OK);
}

int dCrvTimeCorrGetCount(int hCrv)
{
	crv *c = C(hCrv);
	return c ? c->ntc : bd_err(BDE_CRV);
}

int dCrvTimeCorrGetFromIndex(int hCrv, int uiIndex, double *prFromTime, double *prDeltaTime)
{
	crv *c = C(hCrv);
	if (!c) return bd_err(BDE_CRV);
	if (uiIndex < 0 || uiIndex >= c->ntc) return bd_err(BDE_INX);
	if (prFromTime) *prFromTime = c->tc[2 * uiIndex];
	if (prDeltaTime) *prDeltaTime = c->tc[2 * uiIndex + 1];
	return bd_err(BDE_OK);
}

/* The curve's own table (pairs of doubles), valid until the curve changes. */
int dCrvTimeCorrGetArray(int hCrv, int *puiCnt, double **ppArrayReference)
{
	crv *c = C(hCrv);
	if (!c) return bd_err(BDE_CRV);
	if (puiCnt) *puiCnt = c->ntc;
	if (ppArrayReference) *ppArrayReference = c->tc;
	return bd_err(BDE_OK);
}

int dCrvTimeCorrSetArray(int hCrv, int uiCnt, double *pArrayToCopy)
{
	crv *c = C(hCrv);
	double *t = NULL;
	if (!c) return bd_err(BDE_CRV);
	if (uiCnt < 0 || (uiCnt && !pArrayToCopy)) return bd_err(BDE_PRM3);
	if (uiCnt && !(t = dup(pArrayToCopy, uiCnt * 2 * sizeof(double)))) return bd_err(BDE_OOM);
	free(c->tc);
	c->tc = t;
	c->ntc = uiCnt;
	return bd_err(BDE_OK);
}

/* The data server a chart links to for curves of this type (1 sampled, 2 XY). */
int dCrvGetSrvInst(int nObjType)
{
	if (nObjType != 1 && nObjType != 2) return bd_err(BDE_PRM1);
	bd_err(BDE_OK);
	return nObjType;
}

int dCrvSetLinkDependency(int hCrv, int bLinkDependent)
{
	crv *c = C(hCrv);
	if (!c) return bd_err(BDE_CRV);
	c->linkdep = bLinkDependent;
	return bd_err(BDE_OK);
}

int dCrvGetInfo(int hCrv, int *plBIAClass, int *pdwTime)
{
	crv *c = C(hCrv);
	if (!c) return bd_err(BDE_CRV);
	if (plBIAClass) *plBIAClass = c->cls;
	if (pdwTime) *pdwTime = c->time;
	return bd_err(BDE_OK);
}

/* ---------------------------------------------------------------- curves in a storage */

#define CRV_STREAM "\003Curve"
static const char CRV_MAGIC[8] = "BDCRV1\n";

typedef struct { char *p; size_t n, cap; int bad; } buf;

static void put(buf *b, const void *v, size_t n)
{
	if (b->n + n > b->cap) {
		size_t cap = (b->n + n) * 2 + 64;
		char *p = realloc(b->p, cap);
		if (!p) { b->bad = 1; return; }
		b->p = p;
		b->cap = cap;
	}
	memcpy(b->p + b->n, v, n);
	b->n += n;
}

/* Layout: magic, the fixed part of the curve (counts, names, sampling, offsets), then x, y, the
 * quality markers and the time corrections. */
int dCrvSave(int hStg, int hCrv)
{
	crv *c = C(hCrv);
	node *s = stg_node(hStg);
	buf b = {0};
	crv head;
	int e;
	if (!s) return bd_err(BDE_PRM1);
	if (!c) return bd_err(BDE_CRV);
	head = *c;
	head.x = head.y = head.tc = head.qmx = NULL;
	head.qmq = NULL;
	head.cap = head.cqm = 0;
	put(&b, CRV_MAGIC, 8);
	put(&b, &head, sizeof head);
	put(&b, c->x, c->n * sizeof(double));
	put(&b, c->y, c->n * sizeof(double));
	put(&b, c->qmx, c->nqm * sizeof(double));
	put(&b, c->qmq, c->nqm * sizeof(unsigned));
	put(&b, c->tc, c->ntc * 2 * sizeof(double));
	e = b.bad ? BDE_OOM : stm_put(s, CRV_STREAM, b.p, (int)b.n);
	free(b.p);
	return bd_err(e);
}

/* Returns the handle of a new curve read from the storage, 0 on failure (dGetLastErr). */
int dCrvLoad(int hStg)
{
	node *s = stg_node(hStg), *m;
	const char *p;
	crv *c;
	size_t need;
	if (!s) return bd_err(BDE_PRM1), 0;
	if (!(m = node_find(s, CRV_STREAM)) || m->stg) return bd_err(BDE_NEXIST), 0;
	if (m->size < 8 + (int)sizeof(crv) || memcmp(m->data, CRV_MAGIC, 8)) return bd_err(BDE_FCORRUPT), 0;
	if (!(c = malloc(sizeof *c))) return bd_err(BDE_OOM), 0;
	memcpy(c, m->data + 8, sizeof *c);
	need = 8 + sizeof *c + (size_t)c->n * 2 * sizeof(double) + (size_t)c->nqm * (sizeof(double) + sizeof(unsigned)) + (size_t)c->ntc * 2 * sizeof(double);
	if (c->n < 0 || c->nqm < 0 || c->ntc < 0 || need != (size_t)m->size) { free(c); return bd_err(BDE_FCORRUPT), 0; }
	p = (const char *)m->data + 8 + sizeof *c;
	c->x = dup(p, c->n * sizeof(double)); p += c->n * sizeof(double);
	c->y = dup(p, c->n * sizeof(double)); p += c->n * sizeof(double);
	c->qmx = dup(p, c->nqm * sizeof(double)); p += c->nqm * sizeof(double);
	c->qmq = dup(p, c->nqm * sizeof(unsigned)); p += c->nqm * sizeof(unsigned);
	c->tc = dup(p, c->ntc * 2 * sizeof(double));
	c->cap = c->n;
	c->cqm = c->nqm;
	c->name[BD_NAMELEN - 1] = c->lbl[0][BD_LBLLEN - 1] = c->lbl[1][BD_LBLLEN - 1] = 0;
	c->unit[0][BD_UNITLEN - 1] = c->unit[1][BD_UNITLEN - 1] = 0;
	return new_handle(c);
}

/* For result files: fills curve `into` when it is a curve, else a new one; returns its handle. */
int crv_make(int type, int cls, const char *name, const char lbl[2][BD_LBLLEN], const char unit[2][BD_UNITLEN],
	int n, const double *x, const double *y, const unsigned *q, int into)
{
	crv *c = C(into);
	int i, h = into;
	if (c) { reset(c); c->type = type; c->cls = cls; c->ntc = 0; }
	else {
		if (!(c = crv_new(type, cls))) return bd_err(BDE_OOM), 0;
		if (!(h = new_handle(c))) return 0;
	}
	snprintf(c->name, BD_NAMELEN, "%s", name);
	for (i = 0; i < 2; i++) {
		snprintf(c->lbl[i], BD_LBLLEN, "%s", lbl[i]);
		snprintf(c->unit[i], BD_UNITLEN, "%s", unit[i]);
	}
	if (!grow(c, n)) return bd_err(BDE_OOM), 0;
	for (i = 0; i < n; i++) {
		c->x[i] = x[i];
		c->y[i] = y[i];
		if (q && !add_marker(c, x[i], q[i])) return bd_err(BDE_OOM), 0;
	}
	c->n = n;
	bd_err(BDE_OK);
	return h;
}
