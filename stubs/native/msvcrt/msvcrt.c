/* Stand-in for msvcrt.dll _controlfp: keeps and returns the floating-point control word without touching the FPU. */

static unsigned control = 0x9001F;   /* round to nearest, 53-bit precision, every exception masked */

unsigned _controlfp(unsigned value, unsigned mask)
{
	control = (control & ~mask) | (value & mask);
	return control;
}
