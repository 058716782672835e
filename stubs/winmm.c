/* Stand-in for timeGetTime from Windows' winmm.dll, which Linux does not have. Built into
 * libwinmm.so beside part.exe, which Mono loads for "winmm.dll". Like the Windows function it
 * returns milliseconds from a monotonic clock; 64 bits wide, as Form94 declares it Long. */
#include <time.h>

long long timeGetTime(void)
{
    struct timespec now;
    clock_gettime(CLOCK_MONOTONIC, &now);
    return (long long)now.tv_sec * 1000 + now.tv_nsec / 1000000;
}
