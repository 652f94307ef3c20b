/* For the printer stand-ins (winspool, gdi32, Bvbutl): the printers that CUPS lists, numbered from 1. */
#include <dlfcn.h>
#include <string.h>
#include <strings.h>

typedef struct { char *name, *value; } cups_option_t;
typedef struct { char *name, *instance; int is_default; int num_options; cups_option_t *options; } cups_dest_t;

/* The libcups that Mono's System.Drawing lists the printers with (its own config maps libcups to libcups.so.2). */
static void *cups_lib(void)
{
	static void *lib;
	if (!lib) lib = dlopen("libcups.so.2", RTLD_NOW);
	return lib;
}

/* Number of the printer called name (or of printer number itself), 0 when CUPS lists no such printer.
   With option, copies that option of the printer (empty when it has none) into value. */
static int printer_find(const char *name, int number, const char *option, char *value, size_t max)
{
	void *lib = cups_lib();
	int (*get)(cups_dest_t **) = lib ? (int (*)(cups_dest_t **))dlsym(lib, "cupsGetDests") : NULL;
	void (*release)(int, cups_dest_t *) = lib ? (void (*)(int, cups_dest_t *))dlsym(lib, "cupsFreeDests") : NULL;
	cups_dest_t *dests = NULL;
	int n, i, j, found = 0;
	if (!get || !release || !(name || number > 0)) return 0;
	n = get(&dests);
	for (i = 0; i < n && !found; i++)
		if (name ? dests[i].name && !dests[i].instance && !strcasecmp(dests[i].name, name) : i + 1 == number) found = i + 1;
	if (found && option && value && max) {
		value[0] = 0;
		for (j = 0; j < dests[found - 1].num_options; j++)
			if (!strcmp(dests[found - 1].options[j].name, option)) {
				strncpy(value, dests[found - 1].options[j].value, max - 1);
				value[max - 1] = 0;
			}
	}
	release(n, dests);
	return found;
}
