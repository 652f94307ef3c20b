/* Stand-in for gdi32.dll CreateDCA/DeleteDC/CopyEnhMetaFileA/DeleteEnhMetaFile: printer DCs are the printers' numbers, there are no GDI metafiles. */
#include "../winspool/printers.h"
#include <stdint.h>

/* A DC for a printer that CUPS lists (its number), else 0. */
int CreateDCA(const char *driver, const char *device, const char *output, int initData)
{
	return printer_find(device, 0, NULL, NULL, 0);
}

int DeleteDC(int hdc)
{
	return printer_find(NULL, hdc, NULL, NULL, 0) != 0;
}

/* No GDI metafile can be copied here. */
intptr_t CopyEnhMetaFileA(intptr_t hemf, const char *file)
{
	return 0;
}

/* Metafiles belong to whoever made them (System.Drawing, the chart stand-in); nothing to release here. */
intptr_t DeleteEnhMetaFile(intptr_t hemf)
{
	return 1;
}
