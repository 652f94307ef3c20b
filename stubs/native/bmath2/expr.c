/* Stand-in for Bmath2.DLL (math library): parser and evaluator of the model formula texts. */
#include "bm.h"
#include <ctype.h>
#include <math.h>
#include <stdio.h>
#include <string.h>
#include <strings.h>

enum { NUM, VAR, NEG, ADD, SUB, MUL, DIV, POW, LT, GT, LE, GE, NE, EQ, FN };

static const char *fnames[] = { "exp", "ln", "log", "log10", "sqrt", "sqr", "abs", "sin", "cos", "tan", "asin",
	"acos", "atan", "sinh", "cosh", "tanh", "int", "sgn", "sign", "min", "max", "pow", NULL };
#define FN_TWO_ARGS 19 /* min, max, pow take two arguments */

int is_name_start(int c) { return isalpha(c) || c == '_' || c == '$'; }
int is_name_char(int c) { return isalnum(c) || c == '_' || c == '$' || c == '#'; }

int sym_find(const symtab *st, const char *name, int len)
{
	int i;
	for (i = 0; i < st->n; i++)
		if ((int)strlen(st->names[i]) == len && !strncasecmp(st->names[i], name, len)) return i;
	return -1;
}

int sym_add(symtab *st, const char *name, int len)
{
	if (st->n == st->cap) {
		st->cap = st->cap ? st->cap * 2 : 16;
		st->names = realloc(st->names, st->cap * sizeof(char *));
	}
	st->names[st->n] = strndup(name, len);
	return st->n++;
}

void sym_free(symtab *st)
{
	int i;
	for (i = 0; i < st->n; i++) free(st->names[i]);
	free(st->names);
	memset(st, 0, sizeof *st);
}

typedef struct { const char *s; int p; const symtab *st; int err; char *msg; } parser;

static node *mk(int op, node *a, node *b)
{
	node *n = calloc(1, sizeof(node));
	n->op = op; n->a = a; n->b = b;
	return n;
}

void expr_free(node *n)
{
	if (!n) return;
	expr_free(n->a);
	expr_free(n->b);
	free(n);
}

static void ws(parser *ps) { while (isspace((unsigned char)ps->s[ps->p])) ps->p++; }

static node *fail(parser *ps, const char *text, node *a)
{
	if (!ps->err) {
		ps->err = 1;
		snprintf(ps->msg, 128, "%s at position %d.", text, ps->p + 1);
	}
	expr_free(a);
	return NULL;
}

static node *cmp(parser *ps);
static node *unary(parser *ps);

static node *primary(parser *ps)
{
	const char *s = ps->s;
	node *n;
	ws(ps);
	if (isdigit((unsigned char)s[ps->p]) || (s[ps->p] == '.' && isdigit((unsigned char)s[ps->p + 1]))) {
		char *end;
		n = mk(NUM, NULL, NULL);
		n->v = strtod(s + ps->p, &end);
		ps->p = end - s;
		return n;
	}
	if (is_name_start((unsigned char)s[ps->p])) {
		int start = ps->p, len, i, slot;
		while (is_name_char((unsigned char)s[ps->p])) ps->p++;
		len = ps->p - start;
		ws(ps);
		if (s[ps->p] == '(') {
			for (i = 0; fnames[i]; i++)
				if ((int)strlen(fnames[i]) == len && !strncasecmp(fnames[i], s + start, len)) break;
			if (!fnames[i]) { ps->p = start; return fail(ps, "Unknown function", NULL); }
			ps->p++;
			n = mk(FN, cmp(ps), NULL);
			n->slot = i;
			if (ps->err) return fail(ps, "", n);
			ws(ps);
			if (i >= FN_TWO_ARGS) {
				if (s[ps->p] != ',') return fail(ps, "',' expected", n);
				ps->p++;
				n->b = cmp(ps);
				if (ps->err) return fail(ps, "", n);
				ws(ps);
			}
			if (s[ps->p] != ')') return fail(ps, "')' expected", n);
			ps->p++;
			return n;
		}
		slot = sym_find(ps->st, s + start, len);
		if (slot < 0) {
			if (len == 2 && !strncasecmp(s + start, "pi", 2)) { n = mk(NUM, NULL, NULL); n->v = M_PI; return n; }
			ps->p = start;
			return fail(ps, "Unknown variable or parameter", NULL);
		}
		n = mk(VAR, NULL, NULL);
		n->slot = slot;
		return n;
	}
	if (s[ps->p] == '(') {
		ps->p++;
		n = cmp(ps);
		if (ps->err) return NULL;
		ws(ps);
		if (s[ps->p] != ')') return fail(ps, "')' expected", n);
		ps->p++;
		return n;
	}
	return fail(ps, s[ps->p] ? "Operand expected" : "Unexpected end of expression", NULL);
}

static node *power(parser *ps)
{
	node *a = primary(ps);
	if (ps->err) return NULL;
	ws(ps);
	if (ps->s[ps->p] == '^') {
		ps->p++;
		a = mk(POW, a, unary(ps));
		if (ps->err) return fail(ps, "", a);
	}
	return a;
}

static node *unary(parser *ps)
{
	ws(ps);
	if (ps->s[ps->p] == '-') { ps->p++; node *a = unary(ps); return ps->err ? NULL : mk(NEG, a, NULL); }
	if (ps->s[ps->p] == '+') { ps->p++; return unary(ps); }
	return power(ps);
}

static node *term(parser *ps)
{
	node *a = unary(ps);
	while (!ps->err) {
		ws(ps);
		char c = ps->s[ps->p];
		if (c != '*' && c != '/') break;
		ps->p++;
		a = mk(c == '*' ? MUL : DIV, a, unary(ps));
	}
	return ps->err ? fail(ps, "", a) : a;
}

static node *sum(parser *ps)
{
	node *a = term(ps);
	while (!ps->err) {
		ws(ps);
		char c = ps->s[ps->p];
		if (c != '+' && c != '-') break;
		ps->p++;
		a = mk(c == '+' ? ADD : SUB, a, term(ps));
	}
	return ps->err ? fail(ps, "", a) : a;
}

static node *cmp(parser *ps)
{
	node *a = sum(ps);
	const char *s;
	int op = -1;
	if (ps->err) return NULL;
	ws(ps);
	s = ps->s + ps->p;
	if (s[0] == '<' && s[1] == '=') op = LE;
	else if (s[0] == '>' && s[1] == '=') op = GE;
	else if (s[0] == '<' && s[1] == '>') op = NE;
	else if (s[0] == '=' && s[1] == '=') op = EQ;
	else if (s[0] == '<') op = LT;
	else if (s[0] == '>') op = GT;
	if (op < 0) return a;
	ps->p += (op == LT || op == GT) ? 1 : 2;
	a = mk(op, a, sum(ps));
	return ps->err ? fail(ps, "", a) : a;
}

node *expr_parse(const char *s, const symtab *st, int *errpos, char *msg)
{
	char dummy[128];
	parser ps = { s, 0, st, 0, msg ? msg : dummy };
	node *n = cmp(&ps);
	if (!ps.err) {
		ws(&ps);
		if (s[ps.p]) n = fail(&ps, "Operator expected", n);
	}
	if (errpos) *errpos = ps.err ? ps.p : (int)strlen(s);
	return ps.err ? NULL : n;
}

double expr_eval(const node *n, const double *v)
{
	double a, b;
	switch (n->op) {
	case NUM: return n->v;
	case VAR: return v[n->slot];
	case NEG: return -expr_eval(n->a, v);
	case ADD: return expr_eval(n->a, v) + expr_eval(n->b, v);
	case SUB: return expr_eval(n->a, v) - expr_eval(n->b, v);
	case MUL: return expr_eval(n->a, v) * expr_eval(n->b, v);
	case DIV: return expr_eval(n->a, v) / expr_eval(n->b, v);
	case POW: return pow(expr_eval(n->a, v), expr_eval(n->b, v));
	case LT: return expr_eval(n->a, v) < expr_eval(n->b, v);
	case GT: return expr_eval(n->a, v) > expr_eval(n->b, v);
	case LE: return expr_eval(n->a, v) <= expr_eval(n->b, v);
	case GE: return expr_eval(n->a, v) >= expr_eval(n->b, v);
	case NE: return expr_eval(n->a, v) != expr_eval(n->b, v);
	case EQ: return expr_eval(n->a, v) == expr_eval(n->b, v);
	}
	a = expr_eval(n->a, v);
	b = n->b ? expr_eval(n->b, v) : 0;
	switch (n->slot) {
	case 0: return exp(a);
	case 1: case 2: return log(a);
	case 3: return log10(a);
	case 4: case 5: return sqrt(a);
	case 6: return fabs(a);
	case 7: return sin(a);
	case 8: return cos(a);
	case 9: return tan(a);
	case 10: return asin(a);
	case 11: return acos(a);
	case 12: return atan(a);
	case 13: return sinh(a);
	case 14: return cosh(a);
	case 15: return tanh(a);
	case 16: return floor(a);
	case 17: case 18: return (a > 0) - (a < 0);
	case 19: return a < b ? a : b;
	case 20: return a > b ? a : b;
	default: return pow(a, b);
	}
}
