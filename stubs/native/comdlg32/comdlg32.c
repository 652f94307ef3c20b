/* Stand-in for comdlg32.dll GetFileTitleA: the file name part of a path. */
#include <string.h>

/* 0 when the title was copied, else the buffer size it needs (with the null); -1 for a name without a file part. */
short GetFileTitleA(const char *file, char *title, short size)
{
	const char *p, *name = file;
	size_t n;
	if (!file) return -1;
	for (p = file; *p; p++)
		if (*p == '\\' || *p == '/' || *p == ':') name = p + 1;
	n = strlen(name);
	if (!n) return -1;
	if (!title || size < 0 || (size_t)size < n + 1) return (short)(n + 1);
	memcpy(title, name, n + 1);
	return 0;
}
