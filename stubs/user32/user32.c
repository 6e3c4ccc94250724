/* Stand-in for Windows' user32.dll, which does not exist under Mono on Linux: the two calls that
 * frmMiniT declares. There is no window manager focus to query here, so GetForegroundWindow
 * returns the handle last given to SetForegroundWindow (0 at first). Handles are pointer-sized,
 * and SetForegroundWindow returns a 32-bit BOOL, as in Windows. */
#include <stdint.h>

static intptr_t foreground = 0;

intptr_t GetForegroundWindow(void) { return foreground; }

int SetForegroundWindow(intptr_t hWnd)
{
    foreground = hWnd;
    return 1;
}
