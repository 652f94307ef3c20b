/* Stand-in for Bvbutl.DLL uGetPrinterStatus/DriverName/PortName/Comment: answers from what CUPS lists for the printer. */
#include "../winspool/printers.h"
#include <stdlib.h>

#define PRINTER_STATUS_PAUSED 0x1
#define PRINTER_STATUS_PRINTING 0x400

/* 0 and the status bits (from the CUPS printer-state: 3 idle, 4 printing, 5 stopped); nonzero for no such printer. */
int uGetPrinterStatus(int printer, int *status)
{
	char state[16];
	if (!printer_find(NULL, printer, "printer-state", state, sizeof state)) return 1;
	*status = !strcmp(state, "4") ? PRINTER_STATUS_PRINTING : !strcmp(state, "5") ? PRINTER_STATUS_PAUSED : 0;
	return 0;
}

/* The string arrives as char ** (MarshalAs LPStr, ByRef) holding the caller's buffer; returns the length copied. */
static int copy_option(int printer, const char *option, char **text, int max)
{
	char value[1024];
	int n;
	if (!text || !*text || max <= 0 || !printer_find(NULL, printer, option, value, sizeof value)) return 0;
	n = (int)strlen(value);
	if (n > max - 1) n = max - 1;
	if (n > (int)strlen(*text)) n = (int)strlen(*text);
	memcpy(*text, value, n);
	(*text)[n] = 0;
	return n;
}

int uGetPrinterDriverName(int printer, char **name, int max)
{
	return copy_option(printer, "printer-make-and-model", name, max);
}

int uGetPrinterPortName(int printer, char **name, int max)
{
	return copy_option(printer, "device-uri", name, max);
}

int uGetPrinterComment(int printer, char **comment, int max)
{
	return copy_option(printer, "printer-info", comment, max);
}
