/* Stand-in for the Windows DLL winmm (not on this machine): timeGetTime, milliseconds of a steady clock, which part
 * 004's Connection measures its serial timeouts with (declared there As Integer: the low 32 bits). Mapped by Mono's dllmap in
 * the calling assembly's .dll.config. */
#include <stdint.h>
#include <time.h>

int64_t timeGetTime(void)
{
	struct timespec ts;
	clock_gettime(CLOCK_MONOTONIC, &ts);
	return (int64_t)ts.tv_sec * 1000 + ts.tv_nsec / 1000000;
}
