/* Stand-in for the Windows kernel32.dll function the add-in (014) calls: Sleep (the real-time
 * session backup waits before it copies TPSession.xml; the ranking wizard pauses), for Mono on
 * Linux. Mapped by a <dllmap> in TurningPoint.dll.config. Sleep really suspends the calling thread
 * for the given milliseconds. */
#include <stdint.h>
#include <time.h>
#include <errno.h>

void Sleep(int32_t dwMilliseconds)
{
    struct timespec t;
    if (dwMilliseconds <= 0) return;
    t.tv_sec = dwMilliseconds / 1000;
    t.tv_nsec = (long)(dwMilliseconds % 1000) * 1000000L;
    while (nanosleep(&t, &t) == -1 && errno == EINTR) { }
}
