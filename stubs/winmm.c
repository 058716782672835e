/* Stand-in for timeGetTime from Windows' winmm.dll, which Linux does not have. Built into
 * libwinmm.so beside part.exe, which Mono loads for "winmm.dll". Like the Windows function it
 * returns milliseconds from a monotonic clock as a 32-bit DWORD, which wraps as it does there. */
#include <time.h>

unsigned int timeGetTime(void)
{
    struct timespec now;
    clock_gettime(CLOCK_MONOTONIC, &now);
    return (unsigned int)((unsigned long long)now.tv_sec * 1000 + now.tv_nsec / 1000000);
}
