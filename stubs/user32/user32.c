/* Stand-in for the Windows user32.dll functions the add-in (014) calls while it builds slides
 * (ControlModule ShowScreenUpdating / ShowSlideShowScreenUpdating), for Mono on Linux. Mapped by a
 * <dllmap> in TurningPoint.dll.config. There are no Windows top-level windows here: FindWindowA finds
 * none (0); LockWindowUpdate and UpdateWindow have no drawing to hold back or force and succeed. */
#include <stdint.h>

intptr_t FindWindowA(const char *lpClassName, intptr_t lpWindowName) { (void)lpClassName; (void)lpWindowName; return 0; }
int64_t LockWindowUpdate(int64_t hWndLock) { (void)hWndLock; return 1; }
int64_t UpdateWindow(int64_t hWnd) { (void)hWnd; return 1; }
