/* Stand-in for Windows' User32.dll under Mono (built to bin/libUser32.so by build.sh).
   The program calls ReleaseCapture and SendMessageA to drag its borderless form by the logo.
   X11 has no such calls here, so nothing moves a window: each reports "nothing done". */
#include <stdint.h>

/* BOOL ReleaseCapture(void): declared as a Sub; 0 = no mouse capture was released. */
int32_t ReleaseCapture(void) { return 0; }

/* LRESULT SendMessageA(HWND, UINT, WPARAM, LPARAM): 0 = message not processed. */
int32_t SendMessageA(int32_t hWnd, int32_t wMsg, int32_t wParam, int32_t lParam)
{
    (void)hWnd; (void)wMsg; (void)wParam; (void)lParam;
    return 0;
}
