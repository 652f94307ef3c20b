/* Stand-in for user32.dll MessageBeep/FlashWindow/MessageBoxA/DestroyIcon: no sound, no flashing, a message box only on stderr. */
#include <stdio.h>

int MessageBeep(int type)
{
	return 1;
}

/* 0: the window was not shown as active before the call. */
int FlashWindow(int hwnd, int invert)
{
	return 0;
}

/* There is no one to press a button, so the box is written to stderr and answers IDOK. */
int MessageBoxA(int hwnd, const char *text, const char *caption, int type)
{
	fprintf(stderr, "%s: %s\n", caption ? caption : "Error", text ? text : "");
	return 1;
}

/* Mono's GetHicon handle is no Windows icon and is not ours to free: nothing to destroy. */
int DestroyIcon(void *hicon)
{
	return 1;
}
