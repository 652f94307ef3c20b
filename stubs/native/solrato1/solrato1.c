/* Stand-in for SolraTo1.DLL cuCalcReportPt: response, slope and standard deviations of a report point window. */
#include "../kernel32/k32.h"
#include <math.h>

#define CUE_OK 0
#define CUE_PRM1 (-1)
#define CUE_PRM2 (-2)
#define CUE_LOCKFAIL (-11)

/* Over the points (x, y) of the GlobalAlloc handles hX, hY (doubles): the mean of y, the least-squares slope,
   the standard deviation of y about the mean and that of y about the regression line. */
int cuCalcReportPt(unsigned n, int hX, int hY, double *resp, double *slope, double *sd, double *lrsd)
{
	const double *x, *y;
	double mx = 0, my = 0, sxx = 0, sxy = 0, syy = 0, b, r, srr = 0;
	unsigned i;
	int rc = CUE_OK;
	if (n < 3) return CUE_PRM1;
	x = k32_GlobalLock(hX);
	y = k32_GlobalLock(hY);
	if (!x || !y) rc = CUE_LOCKFAIL;
	for (i = 0; !rc && i < n; i++) mx += x[i], my += y[i];
	mx /= n;
	my /= n;
	for (i = 0; !rc && i < n; i++) {
		sxx += (x[i] - mx) * (x[i] - mx);
		sxy += (x[i] - mx) * (y[i] - my);
		syy += (y[i] - my) * (y[i] - my);
	}
	if (!rc && sxx == 0) rc = CUE_PRM2;
	if (!rc) {
		b = sxy / sxx;
		for (i = 0; i < n; i++) {
			r = y[i] - my - b * (x[i] - mx);
			srr += r * r;
		}
		*resp = my;
		*slope = b;
		*sd = sqrt(syy / (n - 1));
		*lrsd = sqrt(srr / (n - 2));
	}
	if (x) k32_GlobalUnlock(hX);
	if (y) k32_GlobalUnlock(hY);
	return rc;
}
