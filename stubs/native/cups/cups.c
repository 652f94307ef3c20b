/* Stand-in for libcups (Mono's System.Drawing printing): one A4 printer "Print to File" whose jobs go to $SOLRATO_PRINT_DIR as .ps files. */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <unistd.h>

typedef struct { char *name, *value; } cups_option_t;
typedef struct { char *name, *instance; int is_default; int num_options; cups_option_t *options; } cups_dest_t;
typedef struct { int marked; char name[42]; float width, length, left, bottom, right, top; } ppd_size_t;
typedef struct { char marked; char choice[41]; char text[81]; char *code; void *option; } ppd_choice_t;
typedef struct { char conflicted; char keyword[41]; char defchoice[41]; char text[81]; int ui, section; float order;
	int num_choices; ppd_choice_t *choices; } ppd_option_t;
typedef struct { int language_level, color_device, variable_sizes, accurate_screens, contone_only, landscape,
	model_number, manual_copies, throughput, colorspace; char *patches; int num_emulations; void *emulations;
	char *jcl_begin, *jcl_ps, *jcl_end, *lang_encoding, *lang_version, *modelname, *ttrasterizer, *manufacturer,
	*product, *nickname, *shortnickname; int num_groups; void *groups; int num_sizes; ppd_size_t *sizes; } ppd_file_t;

static const char PRINTER[] = "Print to File";
static ppd_size_t a4 = { 1, "A4", 595.5f, 841.7f, 18, 18, 577.5f, 823.7f };
static ppd_choice_t a4_choice = { 1, "A4", "A4", NULL, NULL };
static ppd_option_t page_size = { 0, "PageSize", "A4", "Page Size", 1, 0, 10, 1, &a4_choice };
static ppd_file_t ppd = { 3, 0, 0, 0, 0, -90, 0, 0, 1, 0, NULL, 0, NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL,
	NULL, NULL, NULL, NULL, 0, NULL, 1, &a4 };
static int jobs;

const char *cupsGetDefault(void) { return PRINTER; }

static const char *folder(void);

/* The printer with the options a CUPS destination carries: idle state, info, make and model, device URI. */
int cupsGetDests(cups_dest_t **dests)
{
	static const char *names[] = { "printer-state", "printer-info", "printer-make-and-model", "device-uri" };
	char uri[4096];
	int i;
	snprintf(uri, sizeof uri, "file://%s", folder());
	const char *values[] = { "3", PRINTER, "Generic PostScript Printer", uri };
	*dests = calloc(1, sizeof(cups_dest_t));
	(*dests)->name = strdup(PRINTER);
	(*dests)->is_default = 1;
	(*dests)->num_options = 4;
	(*dests)->options = calloc(4, sizeof(cups_option_t));
	for (i = 0; i < 4; i++) {
		(*dests)->options[i].name = strdup(names[i]);
		(*dests)->options[i].value = strdup(values[i]);
	}
	return 1;
}

void cupsFreeDests(int num_dests, cups_dest_t *dests)
{
	int i, j;
	for (i = 0; i < num_dests; i++) {
		for (j = 0; j < dests[i].num_options; j++) {
			free(dests[i].options[j].name);
			free(dests[i].options[j].value);
		}
		free(dests[i].options);
		free(dests[i].name);
	}
	free(dests);
}

const char *cupsGetPPD(const char *printer) { return printer && !strcmp(printer, PRINTER) ? "Print to File.ppd" : NULL; }

ppd_file_t *ppdOpenFile(const char *filename) { return filename ? &ppd : NULL; }

ppd_option_t *ppdFindOption(ppd_file_t *file, const char *keyword) { return keyword && !strcmp(keyword, "PageSize") ? &page_size : NULL; }

void ppdClose(ppd_file_t *file) { }

int cupsParseOptions(const char *arg, int num_options, cups_option_t **options) { *options = NULL; return 0; }

void cupsFreeOptions(int num_options, cups_option_t *options) { }

static const char *folder(void)
{
	const char *dir = getenv("SOLRATO_PRINT_DIR");
	if (!dir || !*dir) dir = getenv("TMPDIR");
	return dir && *dir ? dir : "/tmp";
}

int cupsTempFd(char *filename, int len)
{
	snprintf(filename, len, "%s/cupsXXXXXX", folder());
	return mkstemp(filename);
}

/* Copies the spooled file to <folder>/<title>-<job>.ps and returns the job number (0 on failure); a number whose file
 * another program's job already holds is passed over. */
int cupsPrintFile(const char *printer, const char *filename, const char *title, int num_options, cups_option_t *options)
{
	char target[4096], buf[65536];
	size_t n;
	FILE *in, *out;
	if (!printer || strcmp(printer, PRINTER)) return 0;
	do snprintf(target, sizeof target, "%s/%s-%d.ps", folder(), title && *title ? title : "job", ++jobs);
	while (access(target, F_OK) == 0);
	if (!(in = fopen(filename, "rb"))) return 0;
	if (!(out = fopen(target, "wb"))) { fclose(in); return 0; }
	while ((n = fread(buf, 1, sizeof buf, in)) > 0) fwrite(buf, 1, n, out);
	fclose(in);
	fclose(out);
	return jobs;
}
