/* Stand-in for BChart5.ocx (the BChart chart's flat functions): keeps each chart's curves, points, cursors, selections, axes and zoom stack by chart handle and answers reads and hit tests from them; draws only the plain curves of cChartDraw. */
#include "../kernel32/k32.h"
#include <math.h>
#include <stdio.h>
#include <stdlib.h>
#include <malloc.h>
#include <sys/mman.h>
#include <unistd.h>

#define BCE_OK 0
#define BCE_PRM2 -2
#define BCE_CHARTBLK -10
#define BCE_AXISID -11
#define BCE_MINGTMAX -14
#define BCE_NEGLOG -15
#define BCE_CREATEFILE -22
#define BCE_CURSORID -28
#define BCE_CRVNOTFOUND -33
#define BCE_SELID -35
#define BCE_EMPTY -41
#define BCE_BUFSIZE -56
#define BCO_PI_MARKER 300
#define BCCT_VERT 1
#define BCCT_HORZ 2
#define BCAAS_MARG 0x20
#define BCSA_Y_AREA 3
#define BCSA_X_AREA 4
#define BCHP_MOVE 0x88
#define NAX 16
#define HIT 5 /* pixels */

typedef struct { double min, max, minor, major; int log, method, fmt; } axis_t;
typedef struct {
	int id, kind; /* 0 own points, 1 BData2 curve */
	char name[128];
	double *x, *y; int n, cap;
	int hcrv, usex, xax, yax, show, enable, legend, style, width, color, marker, msize, mcolor, export_, grp;
	int mtype; char *mtext, *mprms; /* a model curve's text, to calculate it again at another curve's x values */
} curve_t;
typedef struct { int id, type, color, show, autocrv; double x, y; } cursor_t;
typedef struct { int id, show, mark, handle, area, hp, ax, ay; double l, t, r, b, ol, ot, or_, ob; } sel_t;
typedef struct { void **vt; } unk_t; /* a COM interface pointer (IbcPointItem) */
typedef struct {
	int used, w, h, nax, actx, acty, errmask, nextcrv, nextcur, nextsel;
	axis_t ax[NAX];
	curve_t *crv; int ncrv;
	cursor_t *cur; int ncur;
	sel_t *sel; int nsel;
	unk_t **pt; int npt;
	axis_t (*zoom)[NAX]; int nzoom;
	char *attr;
} chart_t;
typedef struct { int used, l, t, r, b; axis_t x, y; } cc_t;

static chart_t charts[256];
int cPointRemoveAll(int lCh);

static cc_t ccs[64];

static chart_t *chart(int h) { return h > 0 && h < 256 && charts[h].used ? &charts[h] : NULL; }
#define CH(h) chart_t *c = chart(h); if (!c) return BCE_CHARTBLK

/* ---- BData2 curves are read through libbdata2.so, model curves calculated by libbmath2.so, both from this library's folder ---- */
static void *sibling_sym(const char *file, const char *name)
{
	static const char *files[4];
	static void *libs[4];
	void *lib;
	Dl_info info;
	char path[4096], *slash;
	int i;
	for (i = 0; i < 4 && files[i]; i++) if (!strcmp(files[i], file)) return dlsym(libs[i], name);
	if (!dladdr((void *)sibling_sym, &info) || !info.dli_fname || strlen(info.dli_fname) > sizeof path - 32) return NULL;
	strcpy(path, info.dli_fname);
	slash = strrchr(path, '/');
	strcpy(slash ? slash + 1 : path, file);
	if (!(lib = dlopen(path, RTLD_NOW))) return NULL;
	if (i < 4) { files[i] = file; libs[i] = lib; }
	return dlsym(lib, name);
}
#define bd2_sym(name) sibling_sym("libbdata2.so", name)

static curve_t *find_crv(chart_t *c, int id)
{
	int i;
	for (i = 0; i < c->ncrv; i++) if (c->crv[i].id == id) return &c->crv[i];
	return NULL;
}

static int crv_n(chart_t *c, curve_t *k)
{
	if (k->kind == 1) {
		int (*f)(int) = (int (*)(int))bd2_sym("dCrvGetNoPts");
		int n = f ? f(k->hcrv) : 0;
		return n > 0 ? n : 0;
	}
	return k->n;
}

static void crv_pt(chart_t *c, curve_t *k, int i, double *x, double *y)
{
	curve_t *u;
	if (k->kind == 1) {
		int (*f)(int, int, double *, double *) = (int (*)(int, int, double *, double *))bd2_sym("dCrvGetPt");
		*x = *y = 0;
		if (f) f(k->hcrv, i, x, y);
	} else { *x = k->x[i]; *y = k->y[i]; }
	if (k->usex && (u = find_crv(c, k->usex)) && u != k && !u->usex && i < crv_n(c, u)) {
		double ux, uy;
		crv_pt(c, u, i, &ux, &uy);
		*x = ux;
	}
}

/* ---- coordinates: the plot area inside the control, the axes' scales ---- */
static void plot_rect(int w, int h, int *l, int *t, int *r, int *b)
{
	*l = 60; *t = 20; *r = w - 20; *b = h - 40;
	if (*r <= *l) *r = *l + 1;
	if (*b <= *t) *b = *t + 1;
}

static double frac(const axis_t *a, double v)
{
	if (a->log && a->min > 0 && v > 0) return (log10(v) - log10(a->min)) / (log10(a->max) - log10(a->min));
	return (v - a->min) / (a->max - a->min);
}

static double unfrac(const axis_t *a, double f)
{
	if (a->log && a->min > 0) return pow(10, log10(a->min) + f * (log10(a->max) - log10(a->min)));
	return a->min + f * (a->max - a->min);
}

static void up2dp(int w, int h, const axis_t *ax, const axis_t *ay, double x, double y, double *px, double *py)
{
	int l, t, r, b;
	plot_rect(w, h, &l, &t, &r, &b);
	*px = l + frac(ax, x) * (r - l);
	*py = b - frac(ay, y) * (b - t);
}

static void dp2up(int w, int h, const axis_t *ax, const axis_t *ay, double px, double py, double *x, double *y)
{
	int l, t, r, b;
	plot_rect(w, h, &l, &t, &r, &b);
	*x = unfrac(ax, (px - l) / (r - l));
	*y = unfrac(ay, (b - py) / (b - t));
}

static int axid(chart_t *c, int id) { return id >= 0 && id < c->nax; }

/* ---- charts (made by the AxBchart control) ---- */
int cChartNew(int w, int h)
{
	int i, a;
	for (i = 1; i < 256 && charts[i].used; i++) ;
	if (i == 256) return 0;
	memset(&charts[i], 0, sizeof charts[i]);
	charts[i].used = 1; charts[i].w = w; charts[i].h = h; charts[i].nax = 4; charts[i].acty = 2;
	for (a = 0; a < NAX; a++) { axis_t d = { 0, 100, 5, 10, 0, 0, 0 }; charts[i].ax[a] = d; }
	return i;
}

int cChartSetSize(int lCh, int w, int h) { CH(lCh); c->w = w; c->h = h; return BCE_OK; }

int cChartFree(int lCh)
{
	int i;
	CH(lCh);
	for (i = 0; i < c->ncrv; i++) { free(c->crv[i].x); free(c->crv[i].y); free(c->crv[i].mtext); free(c->crv[i].mprms); }
	cPointRemoveAll(lCh);
	free(c->crv); free(c->cur); free(c->sel); free(c->pt); free(c->zoom); free(c->attr);
	memset(c, 0, sizeof *c);
	return BCE_OK;
}

int cChartMaskErrMsgStatus(int lCh, int mask, int enable)
{
	int old;
	CH(lCh);
	old = c->errmask;
	c->errmask = enable ? c->errmask | mask : c->errmask & ~mask;
	return old;
}

/* Draws the frame and the shown curves into the device rectangle. Mono's Graphics.GetHdc hands out the libgdiplus
   Graphics itself, so the drawing goes through libgdiplus (the context is given back while drawing). */
static void *gp(const char *name)
{
	static void *lib;
	if (!lib && !(lib = dlopen("libgdiplus.so.0", RTLD_NOW)) && !(lib = dlopen("libgdiplus.so", RTLD_NOW))) return NULL;
	return dlsym(lib, name);
}

static void draw_points(chart_t *c, void *g, void *pen, int l, int t, int w, int h);
int cChartDraw(void *hMetaDC, void *hDC, int lCh, void *rcDev, void *rcLog, int bUseCurrentMapping)
{
	int *rc = rcDev, i, j, n, m, l, t, w, h, (*pt)[2];
	void *pen, *back;
	int (*rel)(void *, void *) = gp("GdipReleaseDC"), (*get)(void *, void **) = gp("GdipGetDC");
	int (*mkpen)(unsigned, float, int, void **) = gp("GdipCreatePen1"), (*delpen)(void *) = gp("GdipDeletePen");
	int (*mkbrush)(unsigned, void **) = gp("GdipCreateSolidFill"), (*delbrush)(void *) = gp("GdipDeleteBrush");
	int (*fill)(void *, void *, int, int, int, int) = gp("GdipFillRectangleI"), (*frame)(void *, void *, int, int, int, int) = gp("GdipDrawRectangleI");
	int (*lines)(void *, void *, void *, int) = gp("GdipDrawLinesI");
	CH(lCh);
	if (!rc || !hDC || !rel || !get || !mkpen || !mkbrush || !fill || !frame || !lines || rel(hDC, hDC)) return BCE_OK;
	l = rc[0] + 4; t = rc[1] + 4; w = rc[2] - rc[0] - 9; h = rc[3] - rc[1] - 9;
	if (w > 0 && h > 0 && !mkbrush(0xFFFFFFFF, &back)) {
		fill(hDC, back, rc[0], rc[1], rc[2] - rc[0], rc[3] - rc[1]);
		delbrush(back);
		if (!mkpen(0xFF000000, 1, 0, &pen)) { frame(hDC, pen, l, t, w, h); delpen(pen); }
		for (i = 0; i < c->ncrv; i++) {
			curve_t *k = &c->crv[i];
			double x, y, fx, fy;
			if (!k->show || (n = crv_n(c, k)) <= 0 || !(pt = malloc(sizeof *pt * n))) continue;
			for (j = m = 0; j < n; j++) {
				crv_pt(c, k, j, &x, &y);
				fx = frac(&c->ax[k->xax], x); fy = frac(&c->ax[k->yax], y);
				if (!isfinite(fx) || !isfinite(fy)) continue;
				pt[m][0] = l + (int)lround(fmin(fmax(fx, -1), 2) * w); pt[m++][1] = t + h - (int)lround(fmin(fmax(fy, -1), 2) * h);
			}
			if (!mkpen(0xFF000000 | (k->color & 0xFF) << 16 | (k->color & 0xFF00) | (k->color >> 16 & 0xFF), k->width > 1 ? k->width : 1, 0, &pen)) {
				if (m > 1 && k->style != 5) lines(hDC, pen, pt, m);
				else for (j = 0; j < m; j++) frame(hDC, pen, pt[j][0] - 2, pt[j][1] - 2, 4, 4);
				delpen(pen);
			}
			free(pt);
		}
		if (!mkpen(0xFF000000, 1, 0, &pen)) { draw_points(c, hDC, pen, l, t, w, h); delpen(pen); }
	}
	get(hDC, &hDC);
	return BCE_OK;
}

/* ---- curves ---- */
static curve_t *new_crv(chart_t *c, const char *name, int kind, int style, int width, int color)
{
	curve_t *k, *g = realloc(c->crv, sizeof(curve_t) * (c->ncrv + 1));
	if (!g) return NULL;
	c->crv = g;
	k = &c->crv[c->ncrv++];
	memset(k, 0, sizeof *k);
	k->id = ++c->nextcrv; k->kind = kind; k->xax = c->actx; k->yax = c->acty;
	k->show = k->enable = k->legend = k->export_ = 1;
	k->style = style; k->width = width; k->color = color;
	snprintf(k->name, sizeof k->name, "%s", name ? name : "");
	return k;
}

int cCrvCreate(int lCh, const char *name, int sym, int symsize, int style, int width, int clr)
{
	curve_t *k;
	CH(lCh);
	if (!(k = new_crv(c, name, 0, style, width, clr))) return -30;
	k->marker = sym; k->msize = symsize; k->mcolor = clr;
	return k->id;
}

static int add_pt(curve_t *k, double x, double y)
{
	if (k->n == k->cap) {
		int cap = k->cap ? k->cap * 2 : 64;
		double *nx = realloc(k->x, sizeof(double) * cap), *ny;
		if (!nx) return -30;
		k->x = nx;
		if (!(ny = realloc(k->y, sizeof(double) * cap))) return -30;
		k->y = ny; k->cap = cap;
	}
	k->x[k->n] = x; k->y[k->n++] = y;
	return BCE_OK;
}

int cCrvXYAdd(int lCh, int id, double x, double y)
{
	curve_t *k;
	CH(lCh);
	if (!(k = find_crv(c, id)) || k->kind) return BCE_CRVNOTFOUND;
	return add_pt(k, x, y);
}

/* hX, hY are GlobalAlloc handles holding uiPts floats (type 1) or doubles (type 2). */
int cCrvXYSetArrays(int lCh, int id, int type, int pts, int hX, int hY)
{
	curve_t *k;
	void *px, *py;
	int i, rc = BCE_OK;
	CH(lCh);
	if (!(k = find_crv(c, id)) || k->kind) return BCE_CRVNOTFOUND;
	if (type != 1 && type != 2) return -3;
	px = k32_GlobalLock(hX); py = k32_GlobalLock(hY);
	if (pts > 0 && (!px || !py)) rc = -5;
	else {
		k->n = 0;
		for (i = 0; i < pts && rc == BCE_OK; i++)
			rc = type == 1 ? add_pt(k, ((float *)px)[i], ((float *)py)[i]) : add_pt(k, ((double *)px)[i], ((double *)py)[i]);
	}
	if (px) k32_GlobalUnlock(hX);
	if (py) k32_GlobalUnlock(hY);
	return rc;
}

int cCrvLCreate(int lCh, int hSrvInst, int hCrvObj, int style, int width, int clr, int bQData)
{
	curve_t *k;
	CH(lCh);
	if (!hCrvObj) return BCE_PRM2 - 1;
	if (!(k = new_crv(c, "", 1, style, width, clr))) return -30;
	k->hcrv = hCrvObj;
	return k->id;
}

/* A curve of an expression (type 0: "expression|variable|name=value|..."), ODE (1: text and
   parameter description) or RIODE model (2) text, calculated by Bmath2 at 201 x values from x0 to x1
   (or at another curve's x values, cCrvUseXValuesFromCrv). */
static void model_calc(curve_t *k, const double *xs, int n)
{
	char *copy = strdup(k->mtext), *s1 = copy, *s2 = k->mprms, *bar;
	int i, r = -1, hX, hY = 0;
	double *p;
	k->n = 0;
	if (!copy) return;
	if (k->mtype == 0) {
		s2 = "x";
		if ((bar = strchr(copy, '|'))) {
			*bar = 0;
			s2 = bar + 1;
			while ((bar = strchr(bar + 1, '|'))) *bar = ';';
		}
	}
	if (n < 1 || !(hX = k32_GlobalAlloc(0, n * sizeof(double)))) { free(copy); return; }
	if ((p = k32_GlobalLock(hX))) {
		memcpy(p, xs, n * sizeof(double));
		k32_GlobalUnlock(hX);
		if (k->mtype == 0) {
			int (*f)(char **, char **, int, double *, int, int, int *) = (int (*)(char **, char **, int, double *, int, int, int *))sibling_sym("libbmath2.so", "mCrvExprCalculate");
			if (f) r = f(&s1, &s2, 0, NULL, n, hX, &hY);
		} else if (k->mtype == 1) {
			int (*f)(char **, char **, int, int, int *, int, int *) = (int (*)(char **, char **, int, int, int *, int, int *))sibling_sym("libbmath2.so", "mCrvODECalculateComp");
			if (f) r = f(&s1, &s2, n, hX, &hY, 0, NULL);
		} else {
			int (*f)(char **, int, int, int *) = (int (*)(char **, int, int, int *))sibling_sym("libbmath2.so", "mCrvRIODECalculate");
			if (f) r = f(&s1, n, hX, &hY);
		}
	}
	if (!r && hY && (p = k32_GlobalLock(hY))) {
		for (i = 0; i < n; i++) if (isfinite(p[i])) add_pt(k, xs[i], p[i]);
		k32_GlobalUnlock(hY);
	}
	if (hY) k32_GlobalFree(hY);
	k32_GlobalFree(hX);
	free(copy);
}

static int model_crv(int lCh, const char *name, int type, const char *text, const char *prms, double x0, double x1, int style, int width, int clr)
{
	enum { N = 201 };
	curve_t *k;
	double xs[N];
	int i;
	CH(lCh);
	if (!(k = new_crv(c, name, 0, style, width, clr))) return -30;
	k->mtype = type;
	k->mtext = strdup(text ? text : "");
	k->mprms = strdup(prms ? prms : "");
	if (!k->mtext || !k->mprms) return k->id;
	for (i = 0; i < N; i++) xs[i] = x0 + (x1 - x0) * i / (N - 1);
	model_calc(k, xs, N);
	return k->id;
}

int cCrvExprCreate(int lCh, const char *name, const char *expr, double x0, double x1, int style, int width, int clr)
{ return model_crv(lCh, name, 0, expr, "", x0, x1, style, width, clr); }
int cCrvODECreate(int lCh, const char *name, const char *expr, const char *prms, double x0, double x1, int style, int width, int clr)
{ return model_crv(lCh, name, 1, expr, prms, x0, x1, style, width, clr); }
int cCrvRIODECreate(int lCh, const char *name, const char *model, double x0, double x1, int style, int width, int clr)
{ return model_crv(lCh, name, 2, model, NULL, x0, x1, style, width, clr); }

#define CRV(lCh, id) curve_t *k; CH(lCh); if (!(k = find_crv(c, id))) return BCE_CRVNOTFOUND

int cCrvUseXValuesFromCrv(int lCh, int id, int from)
{
	curve_t *u;
	double *xs, y;
	int i, n;
	CRV(lCh, id);
	if (from && !(u = find_crv(c, from))) return BCE_CRVNOTFOUND;
	if (!from || !k->mtext) { k->usex = from; return BCE_OK; }
	/* a model curve is calculated again at the other curve's x values */
	n = crv_n(c, u);
	if (n > 0 && (xs = malloc(n * sizeof(double)))) {
		for (i = 0; i < n; i++) crv_pt(c, u, i, &xs[i], &y);
		model_calc(k, xs, n);
		free(xs);
	}
	return BCE_OK;
}
int cCrvMapToAxis(int lCh, int id, int xax, int yax) { CRV(lCh, id); if (!axid(c, xax) || !axid(c, yax)) return BCE_AXISID; k->xax = xax; k->yax = yax; return BCE_OK; }
int cCrvShow(int lCh, int id, int show) { CRV(lCh, id); k->show = show != 0; return BCE_OK; }
int cCrvShowInLegend(int lCh, int id, int show) { CRV(lCh, id); k->legend = show != 0; return BCE_OK; }
int cCrvEnable(int lCh, int id, int enable) { CRV(lCh, id); k->enable = enable != 0; return BCE_OK; }
int cCrvSetAllowExport(int lCh, int id, int allow) { CRV(lCh, id); k->export_ = allow != 0; return BCE_OK; }
int cCrvGetAllowExport(int lCh, int id) { CRV(lCh, id); return k->export_; }
int cCrvSetName(int lCh, int id, const char *name) { CRV(lCh, id); snprintf(k->name, sizeof k->name, "%s", name ? name : ""); return BCE_OK; }
int cCrvSetAttr(int lCh, int id, int style, int width, int clr) { CRV(lCh, id); k->style = style; k->width = width; k->color = clr; return BCE_OK; }
int cCrvGetAttr(int lCh, int id, int *style, int *width, int *clr) { CRV(lCh, id); *style = k->style; *width = k->width; *clr = k->color; return BCE_OK; }
int cCrvSetMarker(int lCh, int id, int m, int size, int clr) { CRV(lCh, id); k->marker = m; k->msize = size; k->mcolor = clr; return BCE_OK; }
int cCrvGetMarker(int lCh, int id, int *m, int *size, int *clr) { CRV(lCh, id); *m = k->marker; *size = k->msize; *clr = k->mcolor; return BCE_OK; }
int cCrvGetNoPts(int lCh, int id) { CRV(lCh, id); return crv_n(c, k); }
int cCrvGetXY(int lCh, int id, int i, double *x, double *y) { CRV(lCh, id); if (i < 0 || i >= crv_n(c, k)) return -46; crv_pt(c, k, i, x, y); return BCE_OK; }

/* For the control's own drawing: 1 when the curve is shown, 3 when it is also listed in the legend; its name goes to buf. */
int cCrvGetShown(int lCh, int id, char *buf, int max)
{
	CRV(lCh, id);
	if (buf && max > 0) snprintf(buf, max, "%s", k->name);
	return k->show ? 1 | k->legend << 1 : 0;
}

/* The curve ids in creation order, for the control's own drawing: the id after `after` (0 for the first), 0 at the end. */
int cCrvGetNext(int lCh, int after)
{
	int i;
	CH(lCh);
	for (i = 0; i < c->ncrv; i++) if (c->crv[i].id > after) return c->crv[i].id;
	return 0;
}

int cCrvDelete(int lCh, int id)
{
	int i;
	CRV(lCh, id);
	free(k->x); free(k->y); free(k->mtext); free(k->mprms);
	i = (int)(k - c->crv);
	memmove(k, k + 1, sizeof(curve_t) * (c->ncrv - i - 1));
	c->ncrv--;
	for (i = 0; i < c->ncrv; i++) if (c->crv[i].usex == id) c->crv[i].usex = 0;
	return BCE_OK;
}

int cCrvDeleteAll(int lCh)
{
	CH(lCh);
	while (c->ncrv) cCrvDelete(lCh, c->crv[0].id);
	return BCE_OK;
}

/* Nearest point of a shown, enabled curve within HIT pixels, else the nearest line within HIT pixels. */
int cPt2Crv(int lCh, int px, int py, int *ptinx)
{
	int i, j, best = 0, n;
	double bd = HIT + 0.5, x, y, ax, ay, bx, by;
	CH(lCh);
	*ptinx = 0;
	for (i = 0; i < c->ncrv; i++) {
		curve_t *k = &c->crv[i];
		if (!k->show || !k->enable) continue;
		n = crv_n(c, k);
		for (j = 0; j < n; j++) {
			crv_pt(c, k, j, &x, &y);
			up2dp(c->w, c->h, &c->ax[k->xax], &c->ax[k->yax], x, y, &bx, &by);
			if (hypot(bx - px, by - py) < bd) { bd = hypot(bx - px, by - py); best = k->id; *ptinx = j; }
		}
	}
	if (best) return best;
	for (i = 0; i < c->ncrv; i++) {
		curve_t *k = &c->crv[i];
		if (!k->show || !k->enable || k->style == 5) continue;
		n = crv_n(c, k);
		for (j = 1; j < n; j++) {
			double dx, dy, len, u, d;
			crv_pt(c, k, j - 1, &x, &y);
			up2dp(c->w, c->h, &c->ax[k->xax], &c->ax[k->yax], x, y, &ax, &ay);
			crv_pt(c, k, j, &x, &y);
			up2dp(c->w, c->h, &c->ax[k->xax], &c->ax[k->yax], x, y, &bx, &by);
			dx = bx - ax; dy = by - ay; len = dx * dx + dy * dy;
			u = len > 0 ? ((px - ax) * dx + (py - ay) * dy) / len : 0;
			if (u < 0 || u > 1) continue;
			d = fabs((px - ax) * dy - (py - ay) * dx) / sqrt(len);
			if (d < bd) { bd = d; best = k->id; *ptinx = u < 0.5 ? j - 1 : j; }
		}
	}
	return best;
}

/* ---- point items (IbcPointItem interface pointers; vtable: IUnknown, IDispatch, IsVisible, x, y, ...) ---- */
#define PT_ADDREF(p) ((unsigned (*)(unk_t *))(p)->vt[1])(p)
#define PT_RELEASE(p) ((unsigned (*)(unk_t *))(p)->vt[2])(p)
#define PT_GETX 8
#define PT_GETY 10
#define PT_GETYAXIS 28

int cPointAdd(int lCh, unk_t *p)
{
	unk_t **g;
	CH(lCh);
	if (!p) return BCE_PRM2;
	if (!(g = realloc(c->pt, sizeof(unk_t *) * (c->npt + 1)))) return -30;
	c->pt = g;
	PT_ADDREF(p);
	c->pt[c->npt++] = p;
	return BCE_OK;
}

int cPointRemove(int lCh, unk_t *p)
{
	int i;
	CH(lCh);
	for (i = 0; i < c->npt; i++)
		if (c->pt[i] == p) {
			PT_RELEASE(p);
			memmove(&c->pt[i], &c->pt[i + 1], sizeof(unk_t *) * (c->npt - i - 1));
			c->npt--;
			return BCE_OK;
		}
	return -60;
}

int cPointRemoveAll(int lCh)
{
	CH(lCh);
	while (c->npt) { unk_t *p = c->pt[--c->npt]; PT_RELEASE(p); }
	return BCE_OK;
}

/* The i-th point item (0 first), for the control's drawing; -60 past the last. */
int cPointGet(int lCh, int i, unk_t **out)
{
	CH(lCh);
	*out = NULL;
	if (i < 0 || i >= c->npt) return -60;
	PT_ADDREF(c->pt[i]);
	*out = c->pt[i];
	return BCE_OK;
}

/* cChartDraw's point items: a small square each, inside the plot. */
static void draw_points(chart_t *c, void *g, void *pen, int l, int t, int w, int h)
{
	int (*frame)(void *, void *, int, int, int, int) = gp("GdipDrawRectangleI");
	int i, yax;
	for (i = 0; i < c->npt; i++) {
		unk_t *p = c->pt[i];
		float x = 0, y = 0;
		double fx, fy;
		yax = 2;
		((int (*)(unk_t *, float *))p->vt[PT_GETX])(p, &x);
		((int (*)(unk_t *, float *))p->vt[PT_GETY])(p, &y);
		((int (*)(unk_t *, int *))p->vt[PT_GETYAXIS])(p, &yax);
		if (!axid(c, yax)) yax = c->acty;
		fx = frac(&c->ax[c->actx], x); fy = frac(&c->ax[yax], y);
		if (fx >= 0 && fx <= 1 && fy >= 0 && fy <= 1) frame(g, pen, l + (int)lround(fx * w) - 2, t + h - (int)lround(fy * h) - 2, 4, 4);
	}
}

int cPt2Point(int lCh, int px, int py, unk_t **out)
{
	int i;
	CH(lCh);
	*out = NULL;
	for (i = c->npt - 1; i >= 0; i--) {
		unk_t *p = c->pt[i];
		float x = 0, y = 0;
		int yax = 2;
		double bx, by;
		((int (*)(unk_t *, float *))p->vt[PT_GETX])(p, &x);
		((int (*)(unk_t *, float *))p->vt[PT_GETY])(p, &y);
		((int (*)(unk_t *, int *))p->vt[PT_GETYAXIS])(p, &yax);
		if (!axid(c, yax)) yax = c->acty;
		up2dp(c->w, c->h, &c->ax[c->actx], &c->ax[yax], x, y, &bx, &by);
		if (fabs(bx - px) <= HIT && fabs(by - py) <= HIT) {
			PT_ADDREF(p);
			*out = p;
			return BCO_PI_MARKER;
		}
	}
	return 0;
}

/* ---- axes and zoom stack ---- */
static int set_scale(chart_t *c, int a, double min, double max, double minor, double major, int lg, int method)
{
	if (!axid(c, a)) return BCE_AXISID;
	if (!(min < max)) return BCE_MINGTMAX;
	if (lg && min <= 0) return BCE_NEGLOG;
	c->ax[a].min = min; c->ax[a].max = max; c->ax[a].log = lg != 0; c->ax[a].method = method;
	c->ax[a].minor = minor > 0 ? minor : (max - min) / 50;
	c->ax[a].major = major > 0 ? major : (max - min) / 10;
	return BCE_OK;
}

int cAxisSetScale(int lCh, int a, double min, double max, double minor, double major, int lg)
{ CH(lCh); return set_scale(c, a, min, max, minor, major, lg, axid(c, a) ? c->ax[a].method : 0); }
int cAxisSetScaleEx(int lCh, int a, double min, double max, double minor, double major, int lg, int method)
{ CH(lCh); return set_scale(c, a, min, max, minor, major, lg, method); }

int cAxisGetScaleEx(int lCh, int a, double *min, double *max, double *minor, double *major, int *lg, int *method)
{
	CH(lCh);
	if (!axid(c, a)) return BCE_AXISID;
	*min = c->ax[a].min; *max = c->ax[a].max; *minor = c->ax[a].minor; *major = c->ax[a].major;
	*lg = c->ax[a].log; *method = c->ax[a].method;
	return BCE_OK;
}

int cAxisGetScale(int lCh, int a, double *min, double *max, double *minor, double *major, int *lg)
{ int m; return cAxisGetScaleEx(lCh, a, min, max, minor, major, lg, &m); }

/* Fits the axis to the shown curves mapped to it (x axes: 0, 1; y axes: the others), with 5% margins for BCAAS_MARG. */
int cAxisAdjustScale(int lCh, int a, int flags)
{
	int i, j, n, any = 0, isx = a == 0 || a == 1;
	double lo = 0, hi = 0, x, y, v, m;
	CH(lCh);
	if (!axid(c, a)) return BCE_AXISID;
	for (i = 0; i < c->ncrv; i++) {
		curve_t *k = &c->crv[i];
		if (!k->show || (isx ? k->xax : k->yax) != a) continue;
		n = crv_n(c, k);
		for (j = 0; j < n; j++) {
			crv_pt(c, k, j, &x, &y);
			v = isx ? x : y;
			if (!isfinite(v) || (c->ax[a].log && v <= 0)) continue;
			if (!any || v < lo) lo = v;
			if (!any || v > hi) hi = v;
			any = 1;
		}
	}
	for (i = 0; i < c->npt; i++) { /* point items: x on the active x axis, y on their own y axis */
		unk_t *p = c->pt[i];
		float px = 0, py = 0;
		int yax = 2;
		((int (*)(unk_t *, float *))p->vt[PT_GETX])(p, &px);
		((int (*)(unk_t *, float *))p->vt[PT_GETY])(p, &py);
		((int (*)(unk_t *, int *))p->vt[PT_GETYAXIS])(p, &yax);
		if (!axid(c, yax)) yax = c->acty;
		if (a != (isx ? c->actx : yax)) continue;
		v = isx ? px : py;
		if (!isfinite(v) || (c->ax[a].log && v <= 0)) continue;
		if (!any || v < lo) lo = v;
		if (!any || v > hi) hi = v;
		any = 1;
	}
	if (!any) return BCE_OK;
	if (hi <= lo) { m = lo ? fabs(lo) / 10 : 1; lo -= m; hi += m; }
	if (flags & BCAAS_MARG) {
		if (c->ax[a].log) { lo /= 1.1; hi *= 1.1; }
		else { m = (hi - lo) / 20; lo -= m; hi += m; }
	}
	return set_scale(c, a, lo, hi, 0, 0, c->ax[a].log, c->ax[a].method);
}

int cAxisCreateVirtual(int lCh)
{
	CH(lCh);
	if (c->nax == NAX) return BCE_AXISID;
	return c->nax++;
}

int cAxisSetActive(int lCh, int xax, int yax) { CH(lCh); if (!axid(c, xax) || !axid(c, yax)) return BCE_AXISID; c->actx = xax; c->acty = yax; return BCE_OK; }
int cTickSetLabelFormat(int lCh, int a, int fmt) { CH(lCh); if (!axid(c, a)) return BCE_AXISID; c->ax[a].fmt = fmt; return BCE_OK; }

int cZoomPushScale(int lCh)
{
	axis_t (*g)[NAX];
	CH(lCh);
	if (!(g = realloc(c->zoom, sizeof *g * (c->nzoom + 1)))) return -30;
	c->zoom = g;
	memcpy(c->zoom[c->nzoom++], c->ax, sizeof c->ax);
	return BCE_OK;
}

int cZoomPopScale(int lCh)
{
	CH(lCh);
	if (!c->nzoom) return BCE_EMPTY;
	memcpy(c->ax, c->zoom[--c->nzoom], sizeof c->ax);
	return BCE_OK;
}

int cZoomGetStackSize(int lCh) { CH(lCh); return c->nzoom; }
int cZoomDeleteStack(int lCh) { CH(lCh); c->nzoom = 0; return BCE_OK; }

/* ---- cursors ---- */
static cursor_t *find_cur(chart_t *c, int id)
{
	int i;
	for (i = 0; i < c->ncur; i++) if (c->cur[i].id == id) return &c->cur[i];
	return NULL;
}

int cCursorCreate(int lCh, int type, int clr)
{
	cursor_t *g;
	CH(lCh);
	if (!(g = realloc(c->cur, sizeof(cursor_t) * (c->ncur + 1)))) return -30;
	c->cur = g;
	memset(&c->cur[c->ncur], 0, sizeof(cursor_t));
	c->cur[c->ncur].id = ++c->nextcur; c->cur[c->ncur].type = type; c->cur[c->ncur].color = clr; c->cur[c->ncur].show = 1;
	return c->cur[c->ncur++].id;
}

#define CUR(lCh, id) cursor_t *u; CH(lCh); if (!(u = find_cur(c, id))) return BCE_CURSORID

/* A cursor that moves along a curve takes the curve's y at x (linear between its points). */
int cCursorMove(int lCh, int id, double x, double y)
{
	curve_t *k;
	CUR(lCh, id);
	u->x = x; u->y = y;
	if (u->autocrv && (k = find_crv(c, u->autocrv))) {
		int j, n = crv_n(c, k);
		double x0, y0, x1, y1;
		for (j = 1; j < n; j++) {
			crv_pt(c, k, j - 1, &x0, &y0);
			crv_pt(c, k, j, &x1, &y1);
			if ((x0 <= x && x <= x1) || (x1 <= x && x <= x0)) { u->y = x1 != x0 ? y0 + (y1 - y0) * (x - x0) / (x1 - x0) : y0; break; }
		}
	}
	return BCE_OK;
}

int cCursorAutoMove(int lCh, int id, int on, int crv) { CUR(lCh, id); if (on && !find_crv(c, crv)) return BCE_CRVNOTFOUND; u->autocrv = on ? crv : 0; return BCE_OK; }
int cCursorShow(int lCh, int id, int show) { CUR(lCh, id); u->show = show != 0; return BCE_OK; }
int cCursorGetPos(int lCh, int id, double *x, double *y) { CUR(lCh, id); *x = u->x; *y = u->y; return BCE_OK; }
int cCursorGetAttr(int lCh, int id, int *type, int *clr) { CUR(lCh, id); *type = u->type; *clr = u->color; return BCE_OK; }

int cCursorDelete(int lCh, int id)
{
	int i;
	CUR(lCh, id);
	i = (int)(u - c->cur);
	memmove(u, u + 1, sizeof(cursor_t) * (c->ncur - i - 1));
	c->ncur--;
	return BCE_OK;
}

/* The shown cursors in creation order, for the control's drawing and dragging: the id after `after` (0 for the first), 0 at the end. */
int cCursorGetNext(int lCh, int after)
{
	int i;
	CH(lCh);
	for (i = 0; i < c->ncur; i++) if (c->cur[i].id > after && c->cur[i].show) return c->cur[i].id;
	return 0;
}

int cCursorDeleteAll(int lCh) { CH(lCh); c->ncur = 0; return BCE_OK; }

/* Vertical cursors are hit along their x, horizontal ones along their y, others at their point. */
int cPt2Cursor(int lCh, int px, int py)
{
	int i;
	CH(lCh);
	for (i = c->ncur - 1; i >= 0; i--) {
		cursor_t *u = &c->cur[i];
		double bx, by;
		if (!u->show) continue;
		up2dp(c->w, c->h, &c->ax[c->actx], &c->ax[c->acty], u->x, u->y, &bx, &by);
		if (u->type & BCCT_VERT ? fabs(bx - px) <= HIT : u->type & BCCT_HORZ ? fabs(by - py) <= HIT : fabs(bx - px) <= HIT && fabs(by - py) <= HIT)
			return u->id;
	}
	return 0;
}

/* ---- area selections (kept in user coordinates) ---- */
static sel_t *find_sel(chart_t *c, int id)
{
	int i;
	for (i = 0; i < c->nsel; i++) if (c->sel[i].id == id) return &c->sel[i];
	return NULL;
}
#define SEL(lCh, id) sel_t *s; CH(lCh); if (!(s = find_sel(c, id))) return BCE_SELID

static void to_user(chart_t *c, double px, double py, double *x, double *y)
{
	dp2up(c->w, c->h, &c->ax[c->actx], &c->ax[c->acty], px, py, x, y);
}

int cSelACreate(int lCh, double l, double t, double r, double b, int user, int mark, int handle, int area)
{
	sel_t *g, *s;
	CH(lCh);
	if (!(g = realloc(c->sel, sizeof(sel_t) * (c->nsel + 1)))) return -30;
	c->sel = g;
	s = &c->sel[c->nsel++];
	memset(s, 0, sizeof *s);
	s->id = ++c->nextsel; s->show = 1; s->mark = mark; s->handle = handle; s->area = area;
	if (user) { s->l = l; s->t = t; s->r = r; s->b = b; }
	else { to_user(c, l, t, &s->l, &s->t); to_user(c, r, b, &s->r, &s->b); }
	return s->id;
}

int cSelAGetArea(int lCh, int id, double *l, double *t, double *r, double *b)
{
	SEL(lCh, id);
	*l = s->l; *t = s->t; *r = s->r; *b = s->b;
	return BCE_OK;
}

/* uiHandle: BCHP_ code; its high digit picks the moving x edges (1 left, 4 right), its low digit the y edges (1 top, 4 bottom); BCHP_MOVE moves the whole area. */
int cSelAStartTrack(int lCh, int id, int px, int py, int handle)
{
	SEL(lCh, id);
	s->hp = handle; s->ax = px; s->ay = py;
	s->ol = s->l; s->ot = s->t; s->or_ = s->r; s->ob = s->b;
	return BCE_OK;
}

int cSelATrack(int lCh, int id, int px, int py)
{
	double x, y, x0, y0;
	SEL(lCh, id);
	to_user(c, px, py, &x, &y);
	to_user(c, s->ax, s->ay, &x0, &y0);
	if (s->hp == BCHP_MOVE) {
		s->l = s->ol + x - x0; s->r = s->or_ + x - x0; s->t = s->ot + y - y0; s->b = s->ob + y - y0;
		return BCE_OK;
	}
	if (s->hp >> 4 & 1) s->l = x;
	if (s->hp >> 4 & 4) s->r = x;
	if (s->hp & 1) s->t = y;
	if (s->hp & 4) s->b = y;
	return BCE_OK;
}

/* Returns the selection id, or 0 when the area ends smaller than the given pixel sizes. */
int cSelAEndTrack(int lCh, int id, int px, int py, int minh, int minw)
{
	double bl, bt, br, bb, v;
	int rc = cSelATrack(lCh, id, px, py);
	sel_t *s;
	chart_t *c = chart(lCh);
	if (rc) return rc;
	s = find_sel(c, id);
	if (s->l > s->r) { v = s->l; s->l = s->r; s->r = v; }
	if (s->b > s->t) { v = s->t; s->t = s->b; s->b = v; }
	up2dp(c->w, c->h, &c->ax[c->actx], &c->ax[c->acty], s->l, s->t, &bl, &bt);
	up2dp(c->w, c->h, &c->ax[c->actx], &c->ax[c->acty], s->r, s->b, &br, &bb);
	if ((s->area != BCSA_Y_AREA && br - bl < minw) || (s->area != BCSA_X_AREA && bb - bt < minh)) return 0;
	return id;
}

int cSelShow(int lCh, int id, int show) { SEL(lCh, id); s->show = show != 0; return BCE_OK; }

int cSelDelete(int lCh, int id)
{
	int i;
	SEL(lCh, id);
	i = (int)(s - c->sel);
	memmove(s, s + 1, sizeof(sel_t) * (c->nsel - i - 1));
	c->nsel--;
	return BCE_OK;
}

int cSelDeleteAll(int lCh) { CH(lCh); c->nsel = 0; return BCE_OK; }

/* The shown selection under the point; *ht gets the BCHP_ handle there (edges within HIT pixels, else BCHP_MOVE). X areas span the plot's height, Y areas its width. */
int cPt2Sel(int lCh, int px, int py, int *ht)
{
	int i, l, t, r, b;
	CH(lCh);
	*ht = 0;
	plot_rect(c->w, c->h, &l, &t, &r, &b);
	for (i = c->nsel - 1; i >= 0; i--) {
		sel_t *s = &c->sel[i];
		double bl, bt, br, bb;
		int hx = 2, hy = 2;
		if (!s->show) continue;
		up2dp(c->w, c->h, &c->ax[c->actx], &c->ax[c->acty], s->l, s->t, &bl, &bt);
		up2dp(c->w, c->h, &c->ax[c->actx], &c->ax[c->acty], s->r, s->b, &br, &bb);
		if (s->area == BCSA_X_AREA) { bt = t; bb = b; }
		if (s->area == BCSA_Y_AREA) { bl = l; br = r; }
		if (px < bl - HIT || px > br + HIT || py < bt - HIT || py > bb + HIT) continue;
		if (fabs(px - bl) <= HIT) hx = 1; else if (fabs(px - br) <= HIT) hx = 4;
		if (s->area != BCSA_X_AREA) { if (fabs(py - bt) <= HIT) hy = 1; else if (fabs(py - bb) <= HIT) hy = 4; }
		*ht = hx == 2 && hy == 2 ? BCHP_MOVE : hx << 4 | hy;
		return s->id;
	}
	return 0;
}

/* ---- coordinate contexts: the chart's mapping at the time of cCCCreate ---- */
int cCCCreate(int lCh)
{
	int i;
	CH(lCh);
	for (i = 1; i < 64 && ccs[i].used; i++) ;
	if (i == 64) return -30;
	ccs[i].used = 1;
	plot_rect(c->w, c->h, &ccs[i].l, &ccs[i].t, &ccs[i].r, &ccs[i].b);
	ccs[i].r += 20; ccs[i].b += 40; /* back to the control's size */
	ccs[i].x = c->ax[c->actx]; ccs[i].y = c->ax[c->acty];
	return i;
}

static cc_t *cc(int h) { return h > 0 && h < 64 && ccs[h].used ? &ccs[h] : NULL; }
int cCCDelete(int h) { cc_t *x = cc(h); if (!x) return BCE_PRM2 + 1; x->used = 0; return BCE_OK; }
int cCCDPtoUP(int h, int px, int py, double *x, double *y) { cc_t *k = cc(h); if (!k) return BCE_PRM2 + 1; dp2up(k->r, k->b, &k->x, &k->y, px, py, x, y); return BCE_OK; }

int cCCUPtoDP(int h, double x, double y, int *px, int *py)
{
	double bx, by;
	cc_t *k = cc(h);
	if (!k) return BCE_PRM2 + 1;
	up2dp(k->r, k->b, &k->x, &k->y, x, y, &bx, &by);
	*px = (int)lround(bx); *py = (int)lround(by);
	return BCE_OK;
}

/* ---- groups, attribute stream, saving ---- */
int cGrpAssign(int lCh, int type, int id, int grp, int obj)
{
	curve_t *k;
	CH(lCh);
	if (type == 1) { if (!(k = find_crv(c, id))) return BCE_CRVNOTFOUND; k->grp = grp; return BCE_OK; }
	if (type == 2) return find_cur(c, id) ? BCE_OK : BCE_CURSORID;
	return BCE_PRM2;
}

/* The stream holds each axis's scale and label format, one axis a line. */
int cAttrStreamGet(int lCh, int flags, char *buf, int max)
{
	char line[256];
	int a, len = 0;
	CH(lCh);
	free(c->attr);
	c->attr = calloc(1, NAX * sizeof line);
	if (!c->attr) return -30;
	for (a = 0; a < c->nax; a++) {
		axis_t *x = &c->ax[a];
		len += snprintf(c->attr + len, sizeof line, "%d %.17g %.17g %.17g %.17g %d %d %d\n", a, x->min, x->max, x->minor, x->major, x->log, x->method, x->fmt);
	}
	if (max <= 0) return len;
	if (max < len) return BCE_BUFSIZE;
	memcpy(buf, c->attr, len);
	return len;
}

int cAttrStreamSet(int lCh, int flags, const char *s)
{
	axis_t x;
	int a, n;
	CH(lCh);
	while (s && sscanf(s, "%d %lg %lg %lg %lg %d %d %d%n", &a, &x.min, &x.max, &x.minor, &x.major, &x.log, &x.method, &x.fmt, &n) == 8) {
		if (a >= 0 && a < NAX) { c->ax[a] = x; if (a >= c->nax) c->nax = a + 1; }
		s += n;
	}
	return BCE_OK;
}

/* Writes every curve as a text block: its name, then one "x<TAB>y" line a point. */
int cChartSaveCrvs(int lCh, const char *file)
{
	FILE *f;
	int i, j, n;
	double x, y;
	CH(lCh);
	if (!file || !(f = fopen(file, "w"))) return BCE_CREATEFILE;
	for (i = 0; i < c->ncrv; i++) {
		curve_t *k = &c->crv[i];
		if (!k->export_) continue;
		fprintf(f, "%s\n", k->name);
		n = crv_n(c, k);
		for (j = 0; j < n; j++) { crv_pt(c, k, j, &x, &y); fprintf(f, "%.10g\t%.10g\n", x, y); }
		fprintf(f, "\n");
	}
	fclose(f);
	return BCE_OK;
}

/* An empty picture of the chart's size for printing: a metafile made by the libgdiplus that Mono's System.Drawing uses,
   copied below 2 GB so that its address fits the Integer handle the callers pass to New Metafile(New IntPtr(h), True). */
int cChartCreateMemEMF(int lCh, int hRefDC, int w, int h)
{
	unsigned char emf[128] = { 0 };
	unsigned int *u = (unsigned int *)emf;
	char path[] = "/tmp/bchart5-XXXXXX";
	unsigned short wpath[32];
	void *lib, *mf = NULL, *low;
	int (*create)(const unsigned short *, void **);
	int fd, i;
	CH(lCh);
	if (w <= 0) w = c->w;
	if (h <= 0) h = c->h;
	u[0] = 1; u[1] = 108; u[4] = w - 1; u[5] = h - 1; u[8] = w * 26; u[9] = h * 26; /* header, bounds, frame (0.01 mm) */
	u[10] = 0x464D4520; u[11] = 0x10000; u[12] = 128; u[13] = 2; u[14] = 1; /* " EMF", version, bytes, records, handles */
	u[18] = 1024; u[19] = 768; u[20] = 270; u[21] = 203; u[25] = 270000; u[26] = 203000;
	u[27] = 14; u[28] = 20; u[30] = 16; u[31] = 20; /* EMR_EOF */
	if (!(lib = dlopen("libgdiplus.so.0", RTLD_NOW)) && !(lib = dlopen("libgdiplus.so", RTLD_NOW))) return -20;
	if (!(create = (int (*)(const unsigned short *, void **))dlsym(lib, "GdipCreateMetafileFromFile"))) return -20;
	if ((fd = mkstemp(path)) < 0) return BCE_CREATEFILE;
	i = write(fd, emf, sizeof emf) == sizeof emf;
	close(fd);
	for (fd = 0; path[fd]; fd++) wpath[fd] = (unsigned char)path[fd];
	wpath[fd] = 0;
	if (i) create(wpath, &mf);
	unlink(path);
	if (!mf) return -20;
	low = mmap(NULL, 4096, PROT_READ | PROT_WRITE, MAP_PRIVATE | MAP_ANONYMOUS | MAP_32BIT, -1, 0);
	if (low == MAP_FAILED) return -30;
	memcpy(low, mf, malloc_usable_size(mf) < 4096 ? malloc_usable_size(mf) : 4096); /* the metafile object (the original stays alive for the data it points to) */
	return (int)(intptr_t)low;
}
