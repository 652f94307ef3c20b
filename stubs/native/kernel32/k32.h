/* For the other native stand-ins: reaches the kernel32 stand-in's GlobalAlloc handles (include it before any other header). */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <stdint.h>
#include <string.h>

/* libkernel32.so is loaded from the folder of the library that includes this header. */
static void *k32_sym(const char *name)
{
	static void *lib;
	Dl_info info;
	char path[4096], *slash;
	if (!lib && dladdr((void *)k32_sym, &info) && info.dli_fname && strlen(info.dli_fname) < sizeof path - 16) {
		strcpy(path, info.dli_fname);
		slash = strrchr(path, '/');
		strcpy(slash ? slash + 1 : path, "libkernel32.so");
		lib = dlopen(path, RTLD_NOW);
	}
	return lib ? dlsym(lib, name) : NULL;
}

static inline int k32_GlobalAlloc(unsigned flags, unsigned bytes)
{
	int (*f)(unsigned, unsigned) = (int (*)(unsigned, unsigned))k32_sym("GlobalAlloc");
	return f ? f(flags, bytes) : 0;
}

static inline void *k32_GlobalLock(int h)
{
	void *(*f)(int) = (void *(*)(int))k32_sym("GlobalLock");
	return f ? f(h) : NULL;
}

static inline intptr_t k32_GlobalUnlock(int h)
{
	intptr_t (*f)(int) = (intptr_t (*)(int))k32_sym("GlobalUnlock");
	return f ? f(h) : 0;
}

static inline int k32_GlobalFree(int h)
{
	int (*f)(int) = (int (*)(int))k32_sym("GlobalFree");
	return f ? f(h) : h;
}
