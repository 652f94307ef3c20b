/* Stand-in for kernel32.dll CloseHandle: the handles the stand-ins give out (the advapi32 logon tokens) hold nothing to free. */
#include <stdint.h>

int CloseHandle(intptr_t handle)
{
	return handle != 0;
}
