/* Stand-in for kernel32.dll GetPrivateProfileStringA/WritePrivateProfileStringA: reads and writes real INI files. */
#include <ctype.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>

typedef struct { char *s; size_t n; } line_t;      /* one line of the file, without its line end */
typedef struct { char *buf; line_t *ln; int count; const char *eol; } ini_t;

/* Windows paths from the callers ("dir\SYSTEM\Version.log") become Linux paths. */
static char *unix_path(const char *name)
{
	char *p = strdup(name), *c;
	for (c = p; *c; c++)
		if (*c == '\\') *c = '/';
	return p;
}

static void ini_load(ini_t *ini, const char *name)
{
	char *path = unix_path(name), *p, *e;
	FILE *f = fopen(path, "rb");
	long size = 0;
	memset(ini, 0, sizeof *ini);
	ini->eol = "\r\n";
	if (f) {
		fseek(f, 0, SEEK_END);
		size = ftell(f);
		fseek(f, 0, SEEK_SET);
	}
	ini->buf = calloc(1, size + 1);
	if (f) {
		size = (long)fread(ini->buf, 1, size, f);
		fclose(f);
	}
	ini->buf[size] = 0;
	if (strchr(ini->buf, '\n') && !strstr(ini->buf, "\r\n")) ini->eol = "\n";
	ini->ln = malloc(sizeof(line_t) * (size + 1));
	for (p = ini->buf; *p; p = e + (*e == '\n')) {
		e = strchr(p, '\n');
		if (!e) e = p + strlen(p);
		ini->ln[ini->count].s = p;
		ini->ln[ini->count].n = e - p - (e > p && e[-1] == '\r');
		ini->count++;
	}
	free(path);
}

static void ini_free(ini_t *ini)
{
	free(ini->buf);
	free(ini->ln);
}

/* Trims blanks from both ends of s[0..*n), returns the new start. */
static const char *trim(const char *s, size_t *n)
{
	while (*n && isspace((unsigned char)*s)) s++, (*n)--;
	while (*n && isspace((unsigned char)s[*n - 1])) (*n)--;
	return s;
}

/* Section name of a "[name]" line, or NULL for any other line. */
static const char *section_of(const line_t *l, size_t *n)
{
	size_t len = l->n;
	const char *s = trim(l->s, &len), *close;
	if (!len || *s != '[') return NULL;
	close = memchr(s, ']', len);
	*n = (close ? (size_t)(close - s) : len) - 1;
	return trim(s + 1, n);
}

/* Key of a "key=value" line (value and its length in *v, *vn), or NULL for blank and comment lines. */
static const char *key_of(const line_t *l, size_t *n, const char **v, size_t *vn)
{
	size_t len = l->n;
	const char *s = trim(l->s, &len), *eq;
	if (!len || *s == ';' || *s == '[') return NULL;
	eq = memchr(s, '=', len);
	*n = eq ? (size_t)(eq - s) : len;
	*vn = eq ? len - *n - 1 : 0;
	*v = eq ? trim(eq + 1, vn) : s + len;
	return trim(s, n);
}

static int same(const char *a, size_t n, const char *b)
{
	return strlen(b) == n && strncasecmp(a, b, n) == 0;
}

/* Index of the line holding [section], or -1. */
static int find_section(const ini_t *ini, const char *section)
{
	int i;
	size_t n;
	const char *s;
	for (i = 0; i < ini->count; i++)
		if ((s = section_of(&ini->ln[i], &n)) && same(s, n, section)) return i;
	return -1;
}

/* Index of the line holding key in the section starting at line sec, or -1. */
static int find_key(const ini_t *ini, int sec, const char *key, const char **v, size_t *vn)
{
	int i;
	size_t n;
	const char *k;
	for (i = sec + 1; i < ini->count; i++) {
		if (section_of(&ini->ln[i], &n)) break;
		if ((k = key_of(&ini->ln[i], &n, v, vn)) && same(k, n, key)) return i;
	}
	return -1;
}

/* Appends a name and its terminating null to a double-null-terminated list; 0 when the buffer is full. */
static int list_add(char *buf, unsigned size, unsigned *pos, const char *s, size_t n)
{
	if (*pos + n + 2 > size) {
		n = size - *pos - 2;
		memcpy(buf + *pos, s, n);
		*pos += n;
		buf[(*pos)++] = 0;
		return 0;
	}
	memcpy(buf + *pos, s, n);
	*pos += n;
	buf[(*pos)++] = 0;
	return 1;
}

/* Copies the value, returns the number of characters copied without the terminating null
   (Mono passes UTF-8, so a character may take several bytes). */
static unsigned copy_out(char *buf, unsigned size, const char *s, size_t n)
{
	unsigned chars = 0;
	size_t i;
	if (n > size - 1) n = size - 1;
	memcpy(buf, s, n);
	buf[n] = 0;
	for (i = 0; i < n; i++)
		chars += ((unsigned char)s[i] & 0xC0) != 0x80;
	return chars;
}

unsigned GetPrivateProfileStringA(const char *section, const char *key, const char *def, char *buf, unsigned size, const char *file)
{
	ini_t ini;
	int sec, i, full = 1;
	unsigned pos = 0;
	size_t n, vn;
	const char *s, *v;
	if (!buf || !size) return 0;
	if (size < 3 && (!section || !key)) { buf[0] = 0; if (size > 1) buf[1] = 0; return 0; }
	ini_load(&ini, file ? file : "win.ini");
	if (!section) {                          /* every section name */
		for (i = 0; i < ini.count && full; i++)
			if ((s = section_of(&ini.ln[i], &n))) full = list_add(buf, size, &pos, s, n);
	} else if (!key) {                       /* every key of the section */
		sec = find_section(&ini, section);
		for (i = sec + 1; sec >= 0 && i < ini.count && full && !section_of(&ini.ln[i], &n); i++)
			if ((s = key_of(&ini.ln[i], &n, &v, &vn))) full = list_add(buf, size, &pos, s, n);
	} else {
		sec = find_section(&ini, section);
		if (sec >= 0 && find_key(&ini, sec, key, &v, &vn) >= 0) {
			if (vn >= 2 && (v[0] == '"' || v[0] == '\'') && v[vn - 1] == v[0]) v++, vn -= 2;
			pos = copy_out(buf, size, v, vn);
		} else {
			n = def ? strlen(def) : 0;
			while (n && def[n - 1] == ' ') n--;
			pos = copy_out(buf, size, def ? def : "", n);
		}
		ini_free(&ini);
		return pos;
	}
	ini_free(&ini);
	buf[pos] = 0;                             /* the list ends with a second null */
	return full ? pos : size - 2;
}

int WritePrivateProfileStringA(const char *section, const char *key, const char *value, const char *file)
{
	ini_t ini;
	int sec, at, drop_from = -1, drop_to = -1, i;
	size_t n, vn;
	const char *v;
	char *path;
	FILE *f;
	if (!section || !file) return 0;
	ini_load(&ini, file);
	sec = find_section(&ini, section);
	at = sec < 0 ? -1 : (key ? find_key(&ini, sec, key, &v, &vn) : sec);
	if (!key || !value) {                    /* delete the section or the key */
		if (at < 0) { ini_free(&ini); return 1; }
		drop_from = at;
		drop_to = at + 1;
		if (!key)
			while (drop_to < ini.count && !section_of(&ini.ln[drop_to], &n)) drop_to++;
	} else if (at < 0 && sec >= 0) {         /* new key after the last line of the section */
		for (at = sec, i = sec + 1; i < ini.count && !section_of(&ini.ln[i], &n); i++) {
			vn = ini.ln[i].n;
			trim(ini.ln[i].s, &vn);
			if (vn) at = i;
		}
		at = -(at + 2);                      /* insert after line -at-2 */
	}
	path = unix_path(file);
	f = fopen(path, "wb");
	free(path);
	if (!f) { ini_free(&ini); return 0; }
	for (i = 0; i < ini.count; i++) {
		if (i >= drop_from && i < drop_to) continue;
		if (i == at && key && value) fprintf(f, "%s=%s%s", key, value, ini.eol);
		else fprintf(f, "%.*s%s", (int)ini.ln[i].n, ini.ln[i].s, ini.eol);
		if (at < -1 && i == -at - 2) fprintf(f, "%s=%s%s", key, value, ini.eol);
	}
	if (sec < 0 && key && value) fprintf(f, "[%s]%s%s=%s%s", section, ini.eol, key, value, ini.eol);
	i = ferror(f);                            /* a write or the final flush that failed (disk full) fails the call */
	if (fclose(f)) i = 1;
	ini_free(&ini);
	return !i;
}
