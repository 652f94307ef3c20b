/* Stand-in for winspool.drv OpenPrinterA/ClosePrinter: opens the printers that CUPS lists; the handle is the printer's number. */
#include "printers.h"

int OpenPrinterA(const char *name, int *printer, int defaults)
{
	*printer = printer_find(name, 0, NULL, NULL, 0);
	return *printer != 0;
}

int ClosePrinter(int printer)
{
	return printer_find(NULL, printer, NULL, NULL, 0) != 0;
}
