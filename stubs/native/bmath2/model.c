/* Stand-in for Bmath2.DLL (math library): expression, ODE and RIODE models and their numerical integration. */
/* Expression: one formula of the variable and the parameters (+ - * / ^, < > <= >= <> ==, exp ln log log10 sqrt
   abs sin cos tan ... min max pow). ODE: "output;$1=helper;State=derivative|start value;..." over the variable t and
   the parameters. RIODE: "ODE text@t;model parameters@name=value;...@segment 1@segment 2...": the first segment sets
   the model parameters at the start, segment k from restart point k on ("@60.0;Conc=1E-08;" carries its own time). */
#include "bm.h"
#include <ctype.h>
#include <math.h>
#include <stdio.h>
#include <string.h>

/* Next ';'-separated entry of *p, trimmed, copied to a new string; NULL at the end. */
static char *next_entry(const char **p, char sep)
{
	const char *s = *p, *e;
	while (*s) {
		const char *end = strchr(s, sep);
		if (!end) end = s + strlen(s);
		*p = *end ? end + 1 : end;
		while (s < end && isspace((unsigned char)*s)) s++;
		for (e = end; e > s && isspace((unsigned char)e[-1]); e--) ;
		if (e > s) return strndup(s, e - s);
		s = *p;
	}
	*p = s;
	return NULL;
}

/* Length of the name at the start of s (0 if s does not start with one). */
static int name_len(const char *s)
{
	int n = 0;
	if (!is_name_start((unsigned char)s[0])) return 0;
	while (is_name_char((unsigned char)s[n])) n++;
	return n;
}

/* "name = rest": returns the name's length and sets *rest, else 0. */
static int assignment(const char *s, const char **rest)
{
	int n = name_len(s);
	const char *q = s + n;
	if (!n) return 0;
	while (isspace((unsigned char)*q)) q++;
	if (*q != '=' || q[1] == '=') return 0;
	*rest = q + 1;
	return n;
}

/* Adds the names of a description "a;b=1;c" to st; values go to *vals (grown as needed). */
static int add_desc(symtab *st, const char *desc, double **vals)
{
	const char *p = desc ? desc : "";
	char *e;
	while ((e = next_entry(&p, ';'))) {
		const char *rest = NULL;
		int n = assignment(e, &rest);
		if (!n) {
			n = name_len(e);
			if (!n || e[n]) { free(e); return BME_PRMDESCR; }
		}
		if (sym_find(st, e, n) >= 0) { free(e); return BME_PRMDESCR; }
		sym_add(st, e, n);
		if (vals) {
			*vals = realloc(*vals, st->n * sizeof(double));
			(*vals)[st->n - 1] = rest ? strtod(rest, NULL) : 0;
		}
		free(e);
	}
	return BME_OK;
}

static int compile(node **out, const char *s, const symtab *st, int offset, int *errpos, char *msg)
{
	int pos;
	*out = expr_parse(s, st, &pos, msg);
	if (!*out && errpos) *errpos = offset + pos;
	return *out ? BME_OK : BME_FUNCDESCR;
}

/* The statements of an ODE text: "output;$1=expr;State=derivative|start value;..." */
static int build_ode(model *m, const char *text, int *errpos, char *msg)
{
	const char *p, *rest;
	char *e;
	int pass, n, r, is, ia;
	for (pass = 0; pass < 3; pass++) {
		p = text;
		is = ia = 0;
		while ((e = next_entry(&p, ';'))) {
			int offset = (int)(p - text) - (int)strlen(e) - 1;
			if (offset < 0) offset = 0;
			n = assignment(e, &rest);
			r = BME_OK;
			if (!n) {
				if (pass == 2) {
					if (m->out) r = BME_FUNCDESCR;
					else r = compile(&m->out, e, &m->st, offset, errpos, msg);
				}
			} else if (e[0] == '$') {
				if (pass == 1) {
					if (sym_find(&m->st, e, n) >= 0) r = BME_PRMDESCR; else sym_add(&m->st, e, n), m->na++;
				} else if (pass == 2) r = compile(&m->aux[ia++], rest, &m->st, offset, errpos, msg);
			} else {
				char *bar = strchr(rest, '|');
				if (pass == 0) {
					if (sym_find(&m->st, e, n) >= 0) r = BME_PRMDESCR; else sym_add(&m->st, e, n), m->ns++;
				} else if (pass == 2) {
					if (bar) *bar = 0;
					r = compile(&m->deriv[is], rest, &m->st, offset, errpos, msg);
					if (!r) r = compile(&m->init[is], bar ? bar + 1 : "0", &m->st, offset, errpos, msg);
					is++;
				}
			}
			free(e);
			if (r) {
				if (msg && r == BME_PRMDESCR) snprintf(msg, 128, "Name defined twice.");
				return r;
			}
		}
		if (pass == 1) {
			m->deriv = calloc(m->ns + 1, sizeof(node *));
			m->init = calloc(m->ns + 1, sizeof(node *));
			m->aux = calloc(m->na + 1, sizeof(node *));
		}
	}
	if (!m->out) {
		if (!m->ns) return BME_FUNCDESCR;
		m->out = calloc(1, sizeof(node));
		m->out->op = 1; /* VAR: the first state */
		m->out->slot = 1 + m->np;
	}
	return BME_OK;
}

/* One RIODE segment: "[time;]name=expr;..." */
static int build_segment(model *m, segment *sg, const char *text, int k)
{
	const char *p = text, *rest;
	char *e, *end;
	int first = 1, n, slot;
	while ((e = next_entry(&p, ';'))) {
		n = assignment(e, &rest);
		if (!n) {
			sg->time = strtod(e, &end);
			if (!first || k == 0 || *end || end == e) { free(e); return BME_RESTARTDESC; }
			sg->timed = 1;
		} else {
			slot = sym_find(&m->st, e, n);
			if (slot < 1 || slot > m->np) { free(e); return BME_RESTARTDESC; }
			sg->slot = realloc(sg->slot, (sg->n + 1) * sizeof(int));
			sg->rhs = realloc(sg->rhs, (sg->n + 1) * sizeof(node *));
			sg->slot[sg->n] = slot;
			sg->rhs[sg->n] = expr_parse(rest, &m->fst, NULL, NULL);
			if (!sg->rhs[sg->n]) { free(e); return BME_FUNCDESCR; }
			sg->n++;
		}
		first = 0;
		free(e);
	}
	return BME_OK;
}

int model_build(model *m, int type, const char *text, const char *desc, const char *fdesc, int *errpos, char *msg)
{
	int r, k;
	char *copy = NULL, *at;
	memset(m, 0, sizeof *m);
	m->type = type;
	if (msg) msg[0] = 0;
	if (errpos) *errpos = 0;
	if (!text) return BME_FUNCDESCR;
	if (type == BM_RIODE) {
		/* base@t;names@start values@segment 1@segment 2... */
		char **part = NULL;
		int nparts = 0;
		copy = strdup(text);
		for (at = copy; at; ) {
			part = realloc(part, (nparts + 1) * sizeof(char *));
			part[nparts++] = at;
			at = strchr(at, '@');
			if (at) *at++ = 0;
		}
		r = nparts < 3 ? BME_RESTARTDESC : add_desc(&m->st, part[1], NULL);
		if (!r && m->st.n < 1) r = BME_PRMDESCR;
		if (!r) r = add_desc(&m->fst, fdesc, NULL);
		if (!r) {
			m->np = m->st.n - 1;
			r = build_ode(m, part[0], errpos, msg);
		}
		if (!r) {
			m->nseg = nparts - 2;
			m->seg = calloc(m->nseg, sizeof(segment));
			for (k = 0; k < m->nseg && !r; k++) r = build_segment(m, &m->seg[k], part[k + 2], k);
		}
		free(part);
	} else {
		r = add_desc(&m->st, desc, &m->defaults);
		if (!r && m->st.n < 1) r = BME_PRMDESCR;
		if (!r) {
			m->np = m->st.n - 1;
			r = type == BM_EXPR ? compile(&m->out, text, &m->st, 0, errpos, msg) : build_ode(m, text, errpos, msg);
			if (!r && errpos) *errpos = strlen(text);
		}
	}
	free(copy);
	if (!r) {
		m->v = calloc(m->st.n + 1, sizeof(double));
		if (!m->defaults) m->defaults = calloc(m->st.n + 1, sizeof(double));
	}
	if (r && msg && !msg[0])
		snprintf(msg, 128, r == BME_PRMDESCR ? "Error in parameter description." :
			r == BME_RESTARTDESC ? "Error in restart description." : "Error in expression.");
	return r;
}

void model_free(model *m)
{
	int i;
	expr_free(m->out);
	for (i = 0; m->deriv && i < m->ns; i++) expr_free(m->deriv[i]), expr_free(m->init[i]);
	for (i = 0; m->aux && i < m->na; i++) expr_free(m->aux[i]);
	for (i = 0; i < m->nseg; i++) {
		int j;
		for (j = 0; j < m->seg[i].n; j++) expr_free(m->seg[i].rhs[j]);
		free(m->seg[i].slot);
		free(m->seg[i].rhs);
	}
	free(m->seg); free(m->deriv); free(m->init); free(m->aux); free(m->v); free(m->defaults);
	sym_free(&m->st);
	sym_free(&m->fst);
	memset(m, 0, sizeof *m);
}

/* Sets time and states, then the auxiliaries in their order. */
static void set_state(model *m, double t, const double *y)
{
	int i;
	m->v[0] = t;
	for (i = 0; i < m->ns; i++) m->v[1 + m->np + i] = y[i];
	for (i = 0; i < m->na; i++) m->v[1 + m->np + m->ns + i] = expr_eval(m->aux[i], m->v);
}

static void derivs(model *m, double t, const double *y, double *dy)
{
	int i;
	set_state(m, t, y);
	for (i = 0; i < m->ns; i++) dy[i] = expr_eval(m->deriv[i], m->v);
}

/* out = inv v (+ add when given) */
static void mul(const double *inv, const double *v, const double *add, double *out, int n)
{
	int i, j;
	for (i = 0; i < n; i++) {
		double s = add ? add[i] : 0;
		for (j = 0; j < n; j++) s += inv[i * n + j] * v[j];
		out[i] = s;
	}
}

/* Stiff stretches (fast rate constants): the Rosenbrock 2(3) pair of Shampine and Reichelt with step size control
   (errors against the largest state: a fast state near zero needs no digits of its own), Jacobian and time
   derivative by forward differences, from t0 to t1; *h carries the step size. */
static int integrate_stiff(model *m, double *y, double t0, double t1, double *h, double *ymax, double *w)
{
	const double d = 1 / (2 + sqrt(2.0)), e32 = 6 + sqrt(2.0), rtol = 1e-9;
	int ns = m->ns, i, j, steps = 0;
	double t = t0, *f0 = w, *f1 = w + ns, *f2 = w + 2 * ns, *k1 = w + 3 * ns, *k2 = w + 4 * ns, *k3 = w + 5 * ns;
	double *ft = w + 6 * ns, *yt = w + 7 * ns, *v = w + 8 * ns, *jac = w + 9 * ns, *a = jac + ns * ns, *inv = a + ns * ns;
	if (*h <= 0 || *h > t1 - t0) *h = t1 - t0;
	while (t < t1) {
		double hh = *h, last = 0, tend, err = 0, fac, del, sc, big = 0;
		if (++steps > 1000000) return BME_TOLERANCE;
		for (i = 0; i < ns; i++) if (ymax[i] > big) big = ymax[i];
		if (t + 1.01 * hh >= t1) { hh = t1 - t; last = 1; }
		tend = last ? nextafter(t1, t0) : t + hh;
		derivs(m, t, y, f0);
		for (j = 0; j < ns; j++) {
			double yj = y[j];
			del = 1e-8 * (fabs(yj) > ymax[j] ? fabs(yj) : ymax[j]);
			if (del == 0) del = 1e-8;
			y[j] = yj + del;
			derivs(m, t, y, v);
			y[j] = yj;
			for (i = 0; i < ns; i++) jac[i * ns + j] = (v[i] - f0[i]) / del;
		}
		del = 1e-6 * hh;
		derivs(m, t + del, y, v);
		for (i = 0; i < ns; i++) ft[i] = (v[i] - f0[i]) / del;
		for (i = 0; i < ns * ns; i++) a[i] = (i % (ns + 1) == 0) - hh * d * jac[i];
		if (solve(a, NULL, ns, inv)) return BME_FPE;
		for (i = 0; i < ns; i++) v[i] = f0[i] + hh * d * ft[i];
		mul(inv, v, NULL, k1, ns);
		for (i = 0; i < ns; i++) yt[i] = y[i] + 0.5 * hh * k1[i];
		derivs(m, t + 0.5 * hh, yt, f1);
		for (i = 0; i < ns; i++) v[i] = f1[i] - k1[i];
		mul(inv, v, k1, k2, ns);
		for (i = 0; i < ns; i++) yt[i] = y[i] + hh * k2[i];
		derivs(m, tend, yt, f2);
		for (i = 0; i < ns; i++) v[i] = f2[i] - e32 * (k2[i] - f1[i]) - 2 * (k1[i] - f0[i]) + hh * d * ft[i];
		mul(inv, v, NULL, k3, ns);
		for (i = 0; i < ns; i++) {
			double ei = hh / 6 * (k1[i] - 2 * k2[i] + k3[i]);
			if (!isfinite(yt[i])) return BME_FPE;
			sc = fabs(y[i]);
			if (fabs(yt[i]) > sc) sc = fabs(yt[i]);
			if (big > sc) sc = big;
			sc = rtol * sc + 1e-300;
			if (fabs(ei) / sc > err) err = fabs(ei) / sc;
		}
		fac = err > 0 ? 0.9 * pow(err, -1.0 / 3) : 5;
		if (fac > 5) fac = 5;
		if (fac < 0.2) fac = 0.2;
		if (err <= 1) {
			t = last ? t1 : t + hh;
			for (i = 0; i < ns; i++) {
				y[i] = yt[i];
				if (fabs(y[i]) > ymax[i]) ymax[i] = fabs(y[i]);
			}
			if (!last || hh * fac < *h) *h = hh * fac;
		} else {
			*h = hh * fac;
			if (*h < 1e-13 * (fabs(t) + 1)) return BME_TOLERANCE;
		}
	}
	return BME_OK;
}

/* Dormand-Prince 5(4) with step size control, from t0 to t1; *h carries the step size. *stiff counts the steps in a
   row that stability rather than accuracy limits (Hairer's estimate of h |lambda| above 2.5, in error-scaled norms);
   from 15 on the stiff integrator goes on. */
static int integrate(model *m, double *y, double t0, double t1, double *h, double *ymax, double *w, int *stiff)
{
	static const double a[7][6] = {
		{ 0 }, { 1.0 / 5 }, { 3.0 / 40, 9.0 / 40 }, { 44.0 / 45, -56.0 / 15, 32.0 / 9 },
		{ 19372.0 / 6561, -25360.0 / 2187, 64448.0 / 6561, -212.0 / 729 },
		{ 9017.0 / 3168, -355.0 / 33, 46732.0 / 5247, 49.0 / 176, -5103.0 / 18656 },
		{ 35.0 / 384, 0, 500.0 / 1113, 125.0 / 192, -2187.0 / 6784, 11.0 / 84 } };
	static const double c[7] = { 0, 0.2, 0.3, 0.8, 8.0 / 9, 1, 1 };
	static const double e[7] = { 71.0 / 57600, 0, -71.0 / 16695, 71.0 / 1920, -17253.0 / 339200, 22.0 / 525, -1.0 / 40 };
	const double rtol = 1e-9;
	int ns = m->ns, i, j, s, steps = 0;
	double t = t0, *k[7], *yt = w + 7 * ns, *y6 = w + 8 * ns, err, sc, fac;
	for (s = 0; s < 7; s++) k[s] = w + s * ns;
	if (!ns || t1 <= t0) return BME_OK;
	if (*stiff >= 15) return integrate_stiff(m, y, t0, t1, h, ymax, w);
	if (*h <= 0 || *h > t1 - t0) *h = t1 - t0;
	derivs(m, t, y, k[0]);
	while (t < t1) {
		double hh = *h, last = 0, num = 0, den = 0;
		if (++steps > 1000000) return BME_TOLERANCE;
		if (t + hh >= t1 || t + 1.01 * hh >= t1) { hh = t1 - t; last = 1; }
		for (s = 1; s < 7; s++) {
			for (i = 0; i < ns; i++) {
				double sum = y[i];
				for (j = 0; j < s; j++) sum += hh * a[s][j] * k[j][i];
				yt[i] = sum;
			}
			if (s == 5) memcpy(y6, yt, ns * sizeof(double));
			/* The end of the interval counts from the left: a switch at t1 acts in the next interval. */
			derivs(m, last && c[s] == 1 ? nextafter(t1, t0) : t + c[s] * hh, yt, k[s]);
		}
		err = 0;
		for (i = 0; i < ns; i++) {
			double ei = 0;
			for (s = 0; s < 7; s++) ei += e[s] * k[s][i];
			ei *= hh;
			sc = fabs(y[i]);
			if (fabs(yt[i]) > sc) sc = fabs(yt[i]);
			if (ymax[i] > sc) sc = ymax[i];
			sc = rtol * sc + 1e-300;
			if (!isfinite(yt[i])) return BME_FPE;
			if (fabs(ei) / sc > err) err = fabs(ei) / sc;
			num += (k[6][i] - k[5][i]) * (k[6][i] - k[5][i]) / (sc * sc);
			den += (yt[i] - y6[i]) * (yt[i] - y6[i]) / (sc * sc);
		}
		fac = err > 0 ? 0.9 * pow(err, -0.2) : 5;
		if (fac > 5) fac = 5;
		if (fac < 0.2) fac = 0.2;
		if (err <= 1) {
			t = last ? t1 : t + hh;
			for (i = 0; i < ns; i++) {
				y[i] = yt[i];
				if (fabs(y[i]) > ymax[i]) ymax[i] = fabs(y[i]);
				k[0][i] = k[6][i];
			}
			if (!last || hh * fac < *h) *h = hh * fac;
			*stiff = den > 0 && hh * hh * num > 2.5 * 2.5 * den ? *stiff + 1 : 0;
			if (*stiff >= 15 && t < t1) return integrate_stiff(m, y, t, t1, h, ymax, w);
		} else {
			*h = hh * fac;
			if (*h < 1e-13 * (fabs(t) + 1)) return BME_TOLERANCE;
		}
	}
	return BME_OK;
}

/* Applies the assignments of a RIODE segment; fitted parameter values are prm. */
static void apply(model *m, const segment *sg, const double *prm)
{
	int j;
	for (j = 0; j < sg->n; j++) m->v[sg->slot[j]] = expr_eval(sg->rhs[j], prm);
}

int model_calc(model *m, const double *prm, int n, const double *x, int nrs, const double *rs, double *y, double **comp, int ncomp)
{
	int i, j, r = BME_OK, nev = 0, next = 0, ns = m->ns, stiff = 0;
	double t, h = 0, *st, *ymax, *w, *evt = NULL;
	int *evs = NULL;
	if (m->type == BM_EXPR) {
		for (j = 0; j < m->np; j++) m->v[1 + j] = prm[j];
		for (i = 0; i < n; i++) {
			m->v[0] = x[i];
			y[i] = expr_eval(m->out, m->v);
		}
		return BME_OK;
	}
	if (n <= 0) return BME_OK;
	/* Events: restart points, sorted by time; for RIODE each one applies its segment. */
	evt = malloc((nrs + m->nseg + 1) * sizeof(double));
	evs = malloc((nrs + m->nseg + 1) * sizeof(int));
	if (m->type == BM_RIODE) {
		for (j = 0; j < m->np; j++) m->v[1 + j] = 0;
		if (m->nseg) apply(m, &m->seg[0], prm);
		for (j = 1; j < m->nseg; j++) {
			if (!m->seg[j].timed && j - 1 >= nrs) continue;
			evt[nev] = m->seg[j].timed ? m->seg[j].time : rs[j - 1];
			evs[nev++] = j;
		}
	} else {
		for (j = 0; j < m->np; j++) m->v[1 + j] = prm[j];
		for (j = 0; j < nrs; j++) evt[nev] = rs[j], evs[nev++] = 0;
	}
	for (i = 1; i < nev; i++)
		for (j = i; j > 0 && evt[j] < evt[j - 1]; j--) {
			double tt = evt[j]; int ss = evs[j];
			evt[j] = evt[j - 1]; evs[j] = evs[j - 1]; evt[j - 1] = tt; evs[j - 1] = ss;
		}
	st = calloc(ns + 1, sizeof(double));
	ymax = calloc(ns + 1, sizeof(double));
	w = calloc(9 * ns + 3 * ns * ns + 1, sizeof(double));
	t = x[0];
	for (; next < nev && evt[next] <= t; next++) if (evs[next]) apply(m, &m->seg[evs[next]], prm);
	m->v[0] = t;
	for (j = 0; j < ns; j++) m->v[1 + m->np + j] = 0;
	for (j = 0; j < ns; j++) {
		st[j] = expr_eval(m->init[j], m->v);
		ymax[j] = fabs(st[j]);
		if (!isfinite(st[j])) r = BME_FPE;
	}
	for (i = 0; i < n && !r; i++) {
		while (t < x[i] && !r) {
			double t1 = next < nev && evt[next] < x[i] ? evt[next] : x[i];
			r = integrate(m, st, t, t1, &h, ymax, w, &stiff);
			t = t1;
			for (; next < nev && evt[next] <= t; next++) if (evs[next]) apply(m, &m->seg[evs[next]], prm);
		}
		set_state(m, t, st);
		y[i] = expr_eval(m->out, m->v);
		for (j = 0; j < ncomp && j < ns; j++) comp[j][i] = st[j];
	}
	free(st); free(ymax); free(w); free(evt); free(evs);
	return r;
}
