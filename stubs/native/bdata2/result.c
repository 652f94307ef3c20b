/* BData2.DLL stand-in: result files (dRF*), read from the description text a .blr holds. */
#include "bdata2.h"
#include <ctype.h>
#include <strings.h>

typedef struct { char *key, *val; } kv;
typedef struct { double x, w; int base; char *id; } rpt;
typedef struct {
	char name[BD_NAMELEN], lbl[2][BD_LBLLEN];
	char unit[2][BD_UNITLEN];
	int type, cls, n, cap, hasq, hasattr, attr[6];
	double *x, *y;
	unsigned *q;
	kv *kw;
	int nkw, nrp;
	rpt *rp;
} rcrv;
typedef struct {
	int cycle, wnd, ncrv, *crv, hasax[4];
	char *title, *chart, axlbl[4][BD_LBLLEN];
	double ax[4][3];
} rrun;
typedef struct { int cycle, time, cls; char *prm; } revt;
typedef struct { int fc, spot, id; char *val; } rspot;

struct rfile {
	int version, ncycles, napp, haschip, nspot, ncrv, nrun, nev;
	char *desc[11], *notebook, *chip[12];
	kv *app;
	rspot *spot;
	rcrv *crv;
	rrun *run;
	revt *ev;
};

static const char *DESC[] = {"", "filetype", "app", "appver", "instrument", "instrumentid", "ifc", "timestamp",
	"filetags", "environment", "appexe", NULL};
static const char *CHIP[] = {"", "name", "displayname", "id", "lotno", "firstusedate", "ifc", "ifcdesc", "nofcs",
	"nospots", "lastmodtime", "lastusetime", NULL};
static const char *SPOT[] = {"", "ligand", "level", "immobdate", "comment", "immobfile", NULL};
static const char *AXIS[] = {"x", "x2", "y", "y2", NULL};

static int lookup(const char **names, const char *w)
{
	int i;
	for (i = 0; names[i]; i++)
		if (strcasecmp(names[i], w) == 0 && *w) return i;
	return -1;
}

/* One more zeroed element at the end of an array. */
static void *more(void *p, int n, size_t size)
{
	char *q = realloc(p, (n + 1) * size);
	if (q) memset(q + n * size, 0, size);
	return q;
}
#define PUSH(arr, n) (((arr) = more((arr), (n), sizeof *(arr))) ? &(arr)[(n)++] : NULL)

static void append(char **s, const char *line)
{
	size_t n = *s ? strlen(*s) + 1 : 0;
	char *d = realloc(*s, n + strlen(line) + 1);
	if (!d) return;
	if (n) d[n - 1] = '\n';
	strcpy(d + n, line);
	*s = d;
}

static char *word(char **p)
{
	char *w;
	while (isspace((unsigned char)**p)) (*p)++;
	w = *p;
	while (**p && !isspace((unsigned char)**p)) (*p)++;
	if (**p) *(*p)++ = 0;
	while (isspace((unsigned char)**p)) (*p)++;
	return w;
}

static int number(char **p, double *v)
{
	char *w = word(p), *end;
	*v = strtod(w, &end);
	return *w && !*end;
}

static char *trim(char *s)
{
	char *e = s + strlen(s);
	while (isspace((unsigned char)*s)) s++;
	while (e > s && isspace((unsigned char)e[-1])) *--e = 0;
	return s;
}

void rf_free(rfile *f)
{
	int i, k;
	if (!f) return;
	for (i = 0; i < 11; i++) free(f->desc[i]);
	for (i = 0; i < 12; i++) free(f->chip[i]);
	free(f->notebook);
	for (i = 0; i < f->napp; i++) { free(f->app[i].key); free(f->app[i].val); }
	for (i = 0; i < f->nspot; i++) free(f->spot[i].val);
	for (i = 0; i < f->ncrv; i++) {
		rcrv *c = &f->crv[i];
		for (k = 0; k < c->nkw; k++) { free(c->kw[k].key); free(c->kw[k].val); }
		for (k = 0; k < c->nrp; k++) free(c->rp[k].id);
		free(c->kw); free(c->rp); free(c->x); free(c->y); free(c->q);
	}
	for (i = 0; i < f->nrun; i++) { free(f->run[i].crv); free(f->run[i].title); free(f->run[i].chart); }
	for (i = 0; i < f->nev; i++) free(f->ev[i].prm);
	free(f->app); free(f->spot); free(f->crv); free(f->run); free(f->ev);
	free(f);
}

int rf_version(rfile *f) { return f->version; }

static int add_point(rcrv *c, double x, double y, unsigned q)
{
	if (c->n == c->cap) {
		int cap = c->cap ? c->cap * 2 : 256;
		double *nx = realloc(c->x, cap * sizeof(double)), *ny;
		unsigned *nq;
		if (nx) c->x = nx;
		ny = nx ? realloc(c->y, cap * sizeof(double)) : NULL;
		if (ny) c->y = ny;
		nq = ny ? realloc(c->q, cap * sizeof(unsigned)) : NULL;
		if (!nq) return 0;
		c->q = nq;
		c->cap = cap;
	}
	c->x[c->n] = x;
	c->y[c->n] = y;
	c->q[c->n++] = q;
	return 1;
}

/* Reads a description (see mkblr.c). On a fault returns NULL with the line and reason in errmsg. */
rfile *rf_parse(const char *text, char *errmsg, int errlen)
{
	rfile *f = calloc(1, sizeof *f);
	char *copy = xstrdup(text), *line = copy, *next, *p, *cmd, *w;
	const char *why = NULL;
	int lineno = 0, cycle = 1, run = -1, cur = -1, indata = 0, i;
	double a, b, c;
	if (!f || !copy) { free(copy); free(f); snprintf(errmsg, errlen, "out of memory"); return NULL; }
	f->version = 12;
	for (; line && !why; line = next) {
		rcrv *cv = cur >= 0 ? &f->crv[cur] : NULL;
		rrun *rn = run >= 0 ? &f->run[run] : NULL;
		lineno++;
		if ((next = strchr(line, '\n'))) *next++ = 0;
		p = trim(line);
		if (!*p || *p == '#') continue;
		if (indata) {
			if (strcasecmp(p, "end") == 0) { indata = 0; continue; }
			if (!number(&p, &a) || !number(&p, &b)) { why = "expected: time response [quality]"; break; }
			c = 0;
			if (*p && !number(&p, &c)) { why = "bad quality value"; break; }
			if (c) cv->hasq = 1;
			if (!add_point(cv, a, b, (unsigned)c)) why = "out of memory";
			continue;
		}
		cmd = word(&p);
		if (!strcasecmp(cmd, "version")) f->version = atoi(p);
		else if (!strcasecmp(cmd, "desc")) {
			if ((i = lookup(DESC, word(&p))) < 1) why = "unknown description (filetype app appver instrument instrumentid ifc timestamp filetags environment appexe)";
			else append(&f->desc[i], p);
		}
		else if (!strcasecmp(cmd, "env")) append(&f->desc[9], p);
		else if (!strcasecmp(cmd, "filetag")) append(&f->desc[8], p);
		else if (!strcasecmp(cmd, "notebook")) append(&f->notebook, p);
		else if (!strcasecmp(cmd, "appdata")) {
			w = word(&p);
			for (i = 0; i < f->napp && strcmp(f->app[i].key, w); i++) ;
			if (i == f->napp) { kv *e = PUSH(f->app, f->napp); if (e) e->key = xstrdup(w); }
			append(&f->app[i].val, p);
		}
		else if (!strcasecmp(cmd, "chip")) {
			if ((i = lookup(CHIP, word(&p))) < 1) why = "unknown chip item (name displayname id lotno firstusedate ifc ifcdesc nofcs nospots lastmodtime lastusetime)";
			else { free(f->chip[i]); f->chip[i] = xstrdup(p); f->haschip = 1; }
		}
		else if (!strcasecmp(cmd, "spot")) {
			rspot *s;
			if (!number(&p, &a) || !number(&p, &b) || (i = lookup(SPOT, word(&p))) < 1) why = "expected: spot <flow cell> <spot> ligand|level|immobdate|comment|immobfile <value>";
			else if ((s = PUSH(f->spot, f->nspot))) { s->fc = (int)a; s->spot = (int)b; s->id = i; s->val = xstrdup(p); }
		}
		else if (!strcasecmp(cmd, "cycle")) {
			if ((cycle = atoi(p)) < 1) why = "cycle numbers start at 1";
			run = cur = -1;
		}
		else if (!strcasecmp(cmd, "event")) {
			revt *e;
			if (!number(&p, &a) || !number(&p, &b)) why = "expected: event <time s> <event class> <parameters>";
			else if ((e = PUSH(f->ev, f->nev))) { e->cycle = cycle; e->time = (int)lround(a * 1000); e->cls = (int)b; e->prm = xstrdup(p); }
		}
		else if (!strcasecmp(cmd, "run")) {
			rrun *r;
			if (!number(&p, &a)) why = "expected: run <window> <title>";
			else if ((r = PUSH(f->run, f->nrun))) {
				r->cycle = cycle; r->wnd = (int)a; r->title = xstrdup(p); r->chart = xstrdup("");
				for (i = 0; i < 4; i++) r->ax[i][0] = r->ax[i][1] = r->ax[i][2] = -1;
				run = f->nrun - 1;
				cur = -1;
			}
		}
		else if (!rn) why = "chart, axis, curve and use need a run first";
		else if (!strcasecmp(cmd, "chart")) { free(rn->chart); rn->chart = xstrdup(p); }
		else if (!strcasecmp(cmd, "axis")) {
			if ((i = lookup(AXIS, word(&p))) < 0 || !number(&p, &a) || !number(&p, &b) || !number(&p, &c))
				why = "expected: axis x|x2|y|y2 <min> <max> <tick> <label> (-1: not set)";
			else { rn->hasax[i] = 1; rn->ax[i][0] = a; rn->ax[i][1] = b; rn->ax[i][2] = c; snprintf(rn->axlbl[i], BD_LBLLEN, "%s", p); }
		}
		else if (!strcasecmp(cmd, "curve") || !strcasecmp(cmd, "use")) {
			int *l = realloc(rn->crv, (rn->ncrv + 1) * sizeof(int));
			if (!l) { why = "out of memory"; break; }
			rn->crv = l;
			if (!strcasecmp(cmd, "use")) {
				for (i = 0; i < f->ncrv && strcmp(f->crv[i].name, p); i++) ;
				if (i == f->ncrv) { why = "use names a curve defined before"; break; }
				rn->crv[rn->ncrv++] = i;
				continue;
			}
			if (!(cv = PUSH(f->crv, f->ncrv))) { why = "out of memory"; break; }
			snprintf(cv->name, BD_NAMELEN, "%s", p);
			cv->type = 2;
			cv->cls = 1;
			cur = f->ncrv - 1;
			rn->crv[rn->ncrv++] = cur;
		}
		else if (!cv) why = "this line needs a curve first";
		else if (!strcasecmp(cmd, "label") || !strcasecmp(cmd, "unit")) {
			w = word(&p);
			i = !strcasecmp(w, "x") ? 0 : !strcasecmp(w, "y") ? 1 : -1;
			if (i < 0) why = "expected: label|unit x|y <text>";
			else if (*cmd == 'l' || *cmd == 'L') snprintf(cv->lbl[i], BD_LBLLEN, "%s", p);
			else snprintf(cv->unit[i], BD_UNITLEN, "%s", p);
		}
		else if (!strcasecmp(cmd, "class")) cv->cls = atoi(p);
		else if (!strcasecmp(cmd, "sampled")) cv->type = 1;
		else if (!strcasecmp(cmd, "keyword")) {
			kv *k;
			if (!(w = strchr(p, '='))) { why = "expected: keyword <key> = <value>"; break; }
			*w++ = 0;
			if ((k = PUSH(cv->kw, cv->nkw))) { k->key = xstrdup(trim(p)); k->val = xstrdup(trim(w)); }
		}
		else if (!strcasecmp(cmd, "rpoint")) {
			rpt *r;
			if (!number(&p, &a) || !number(&p, &b) || !number(&p, &c) || !*p) why = "expected: rpoint <time> <window> <baseline 0|1> <id>";
			else if ((r = PUSH(cv->rp, cv->nrp))) { r->x = a; r->w = b; r->base = c != 0; r->id = xstrdup(p); }
		}
		else if (!strcasecmp(cmd, "attr")) {
			for (i = 0; i < 6 && number(&p, &a); i++) cv->attr[i] = (int)a;
			if (i < 6) why = "expected: attr <color> <line style> <line size> <marker style> <marker size> <overlay>";
			cv->hasattr = 1;
		}
		else if (!strcasecmp(cmd, "data")) indata = 1;
		else why = "unknown line";
	}
	if (!why && indata) why = "data without end";
	free(copy);
	if (why) { snprintf(errmsg, errlen, "line %d: %s", lineno, why); rf_free(f); return NULL; }
	for (i = 0; i < f->nrun; i++) if (f->run[i].cycle > f->ncycles) f->ncycles = f->run[i].cycle;
	for (i = 0; i < f->nev; i++) if (f->ev[i].cycle > f->ncycles) f->ncycles = f->ev[i].cycle;
	return f;
}

/* ---------------------------------------------------------------- dRF functions */

/* A .blr is a storage file of class "Result File" whose stream "Result" holds the plain text
 * description (the format mkblr takes, see mkblr.c). */
static htab rfs;
static rfile *R(int h) { return h_get(&rfs, h); }

/* The result block handle comes back in phRBlk. -42 no such file, -46 no storage file,
 * -73 a storage file that is no result file. */
int dRFOpen(int *phRBlk, char **lpszFile, int uiFlags)
{
	char *path = in_path(lpszFile), *text, *tp, msg[128];
	stgroot *r;
	node *m;
	rfile *f;
	int e = 0, h;
	r = stg_load(path, &e);
	free(path);
	if (!r) return bd_err(e);
	if (!r->info.hascompat || strcasecmp(r->info.compat, "Result File")) { stg_free(r); return bd_err(BDE_FILETYPE); }
	if (!(m = node_find(r->top, "Result")) || m->stg || !(text = malloc(m->size + 1))) { stg_free(r); return bd_err(BDE_FCORRUPT); }
	memcpy(text, m->data, m->size);
	text[m->size] = 0;
	tp = text;
	f = rf_parse(tp, msg, sizeof msg);
	free(text);
	if (f) f->version = r->info.compver;
	stg_free(r);
	if (!f) return bd_err(BDE_FCORRUPT);
	if (!(h = h_new(&rfs, f))) { rf_free(f); return bd_err(BDE_OOM); }
	*phRBlk = h;
	return bd_err(BDE_OK);
}

int dRFClose(int hRBlk)
{
	rfile *f = R(hRBlk);
	if (!f) return bd_err(BDE_PRM1);
	rf_free(f);
	h_del(&rfs, hRBlk);
	return bd_err(BDE_OK);
}

int dRFFileGetCompability(int hRBlk, char **lpszType, int uiMaxLen, int *puiVer)
{
	rfile *f = R(hRBlk);
	if (!f) return bd_err(BDE_PRM1);
	if (puiVer) *puiVer = f->version;
	bd_err(BDE_OK);
	return out_str(lpszType, uiMaxLen, "Result File");
}

/* Writes a text that may be absent: BDE_NA when it is, else its length (uiMaxLen 0 only asks). */
static int out_opt(const char *s, char **buf, int maxlen)
{
	if (!s) return bd_err(BDE_NA);
	bd_err(BDE_OK);
	return maxlen > 0 ? out_str(buf, maxlen, s) : (int)strlen(s);
}

int dRFGetDesc(int hRBlk, int uiDescType, char **lpszDesc, int uiMaxLen)
{
	rfile *f = R(hRBlk);
	if (!f) return bd_err(BDE_PRM1);
	if (uiDescType < 1 || uiDescType > 10) return bd_err(BDE_PRM2);
	return out_opt(f->desc[uiDescType], lpszDesc, uiMaxLen);
}

int dRFGetInfo(int hRBlk, int uiInfoType, int *pdwInfo)
{
	rfile *f = R(hRBlk);
	int v;
	if (!f) return bd_err(BDE_PRM1);
	switch (uiInfoType) {
	case 1: v = f->ncrv; break;
	case 2: v = f->ncycles; break;
	case 5: v = f->notebook ? (int)strlen(f->notebook) : 0; break;
	case 7: v = f->nrun; break;
	case 9: v = f->napp; break;
	case 10: v = f->haschip; break;
	default: return bd_err(BDE_NA);
	}
	if (pdwInfo) *pdwInfo = v;
	return bd_err(BDE_OK);
}

int dRFGetRun(int hRBlk, int uiRunInx, int *puiCycle, int *puiWndId, char **lpszTitle, int uiMaxTitle, char **lpszChartTitle, int uiMaxChartTitle)
{
	rfile *f = R(hRBlk);
	rrun *r;
	if (!f) return bd_err(BDE_PRM1);
	if (uiRunInx < 0 || uiRunInx >= f->nrun) return bd_err(BDE_INX);
	r = &f->run[uiRunInx];
	if (puiCycle) *puiCycle = r->cycle;
	if (puiWndId) *puiWndId = r->wnd;
	out_str(lpszTitle, uiMaxTitle, r->title);
	out_str(lpszChartTitle, uiMaxChartTitle, r->chart);
	return bd_err(BDE_OK);
}

/* The file's index of the run's curve uiInx; BDE_EOF after the last. */
int dRFGetRunCrv(int hRBlk, int uiRunInx, int uiInx, int *puiCrvInx)
{
	rfile *f = R(hRBlk);
	if (!f) return bd_err(BDE_PRM1);
	if (uiRunInx < 0 || uiRunInx >= f->nrun) return bd_err(BDE_INX);
	if (uiInx < 0 || uiInx >= f->run[uiRunInx].ncrv) return bd_err(BDE_EOF);
	if (puiCrvInx) *puiCrvInx = f->run[uiRunInx].crv[uiInx];
	return bd_err(BDE_OK);
}

/* Axis 0 x, 1 top x, 2 y, 3 overlay y; BDE_NA when the run sets none. -1 marks an unset value. */
int dRFGetRunAxis(int hRBlk, int uiRunInx, int uiAxisId, char **lpszLbl, int uiMaxLbl, double *prMin, double *prMax, double *prTick)
{
	rfile *f = R(hRBlk);
	rrun *r;
	if (!f) return bd_err(BDE_PRM1);
	if (uiRunInx < 0 || uiRunInx >= f->nrun) return bd_err(BDE_INX);
	r = &f->run[uiRunInx];
	if (uiAxisId < 0 || uiAxisId > 3 || !r->hasax[uiAxisId]) return bd_err(BDE_NA);
	out_str(lpszLbl, uiMaxLbl, r->axlbl[uiAxisId]);
	if (prMin) *prMin = r->ax[uiAxisId][0];
	if (prMax) *prMax = r->ax[uiAxisId][1];
	if (prTick) *prTick = r->ax[uiAxisId][2];
	return bd_err(BDE_OK);
}

static rcrv *curve_at(int hRBlk, int uiCrvInx, int *err)
{
	rfile *f = R(hRBlk);
	*err = !f ? BDE_PRM1 : uiCrvInx < 0 || uiCrvInx >= f->ncrv ? BDE_INX : 0;
	return *err ? NULL : &f->crv[uiCrvInx];
}

/* Loads into the curve *phCrv when that is one, else into a new curve whose handle comes back there. */
int dRFLoadCrv(int hRBlk, int uiCrvInx, int *phCrv)
{
	int e, h;
	rcrv *c = curve_at(hRBlk, uiCrvInx, &e);
	if (!c) return bd_err(e);
	h = crv_make(c->type, c->cls, c->name, (const char (*)[BD_LBLLEN])c->lbl, (const char (*)[BD_UNITLEN])c->unit,
		c->n, c->x, c->y, c->hasq ? c->q : NULL, *phCrv);
	if (!h) return dGetLastErr();
	*phCrv = h;
	return bd_err(BDE_OK);
}

/* dwBackColor is passed by value (the Declare has it ByVal) and is not written. */
int dRFLoadAttr(int hRBlk, int uiCrvInx, int *pdwColor, int dwBackColor, int *pnLineStyle, int *pnLineSize, int *pnMarkerStyle, int *pnMarkerSize, int *pbOverlay)
{
	int e, *out[6] = {pdwColor, pnLineStyle, pnLineSize, pnMarkerStyle, pnMarkerSize, pbOverlay}, i;
	rcrv *c = curve_at(hRBlk, uiCrvInx, &e);
	if (!c) return bd_err(e);
	if (!c->hasattr) return bd_err(BDE_NA);
	for (i = 0; i < 6; i++) if (out[i]) *out[i] = c->attr[i];
	return bd_err(BDE_OK);
}

int dRFLoadKeyword(int hRBlk, int uiCrvInx, int uiInx, char **lpszKey, int uiMaxKey, char **lpszVal, int uiMaxVal)
{
	int e;
	rcrv *c = curve_at(hRBlk, uiCrvInx, &e);
	if (!c) return bd_err(e);
	if (uiInx < 0 || uiInx >= c->nkw) return bd_err(BDE_INX);
	out_str(lpszKey, uiMaxKey, c->kw[uiInx].key);
	out_str(lpszVal, uiMaxVal, c->kw[uiInx].val);
	return bd_err(BDE_OK);
}

/* Returns the length of the report point's id. */
int dRFLoadRPoint(int hRBlk, int uiCrvInx, int uiInx, double *prX, double *prWnd, int *pbBaseline, char **lpszId, int uiMaxLen)
{
	int e;
	rcrv *c = curve_at(hRBlk, uiCrvInx, &e);
	rpt *r;
	if (!c) return bd_err(e);
	if (uiInx < 0 || uiInx >= c->nrp) return bd_err(BDE_INX);
	r = &c->rp[uiInx];
	if (prX) *prX = r->x;
	if (prWnd) *prWnd = r->w;
	if (pbBaseline) *pbBaseline = r->base;
	bd_err(BDE_OK);
	return out_str(lpszId, uiMaxLen, r->id);
}

/* Event uiInx of a cycle: time in ms and class; returns the length of its parameters. */
int dRFLoadEvent(int hRBlk, int uiCycle, int uiInx, int *plTime, int *pnEvClass, char **lpszPrm, int uiMaxLen)
{
	rfile *f = R(hRBlk);
	int i, k = 0;
	if (!f) return bd_err(BDE_PRM1);
	for (i = 0; i < f->nev; i++) {
		if (f->ev[i].cycle != uiCycle) continue;
		if (k++ == uiInx) {
			if (plTime) *plTime = f->ev[i].time;
			if (pnEvClass) *pnEvClass = f->ev[i].cls;
			bd_err(BDE_OK);
			return out_str(lpszPrm, uiMaxLen, f->ev[i].prm);
		}
	}
	return bd_err(k ? BDE_EOF : BDE_MSNGREC);
}

/* uiMaxLen 0 asks for the buffer length needed (text and terminator). */
int dRFLoadNotebook(int hRBlk, char **lpszNotes, int uiMaxLen)
{
	rfile *f = R(hRBlk);
	if (!f) return bd_err(BDE_PRM1);
	if (!f->notebook) return bd_err(BDE_NEXIST);
	bd_err(BDE_OK);
	return uiMaxLen > 0 ? out_str(lpszNotes, uiMaxLen, f->notebook) : (int)strlen(f->notebook) + 1;
}

/* Returns the length of the data (dwMaxAppData 0 only asks for it). */
int dRFLoadAppData(int hRBlk, int uiInx, char **pszName, int uiMaxName, char **pszAppData, int dwMaxAppData)
{
	rfile *f = R(hRBlk);
	if (!f) return bd_err(BDE_PRM1);
	if (uiInx < 0 || uiInx >= f->napp) return bd_err(BDE_INX);
	out_str(pszName, uiMaxName, f->app[uiInx].key);
	return out_opt(f->app[uiInx].val ? f->app[uiInx].val : "", pszAppData, dwMaxAppData);
}

int dRFGetChipData(int hRBlk, int uiChipInx, int uiDataId, char **pszData, int uiMaxLen)
{
	rfile *f = R(hRBlk);
	if (!f) return bd_err(BDE_PRM1);
	if (!f->haschip || uiChipInx != 1) return bd_err(BDE_NA);
	if (uiDataId < 1 || uiDataId > 11) return bd_err(BDE_PRM3);
	return out_opt(f->chip[uiDataId] ? f->chip[uiDataId] : "", pszData, uiMaxLen);
}

int dRFGetChipSpotData(int hRBlk, int uiChipInx, int uiFc, int uiSpot, int uiDataId, char **pszData, int uiMaxLen)
{
	rfile *f = R(hRBlk);
	int i;
	if (!f) return bd_err(BDE_PRM1);
	for (i = 0; f->haschip && uiChipInx == 1 && i < f->nspot; i++)
		if (f->spot[i].fc == uiFc && f->spot[i].spot == uiSpot && f->spot[i].id == uiDataId)
			return out_opt(f->spot[i].val, pszData, uiMaxLen);
	return bd_err(BDE_NA);
}
