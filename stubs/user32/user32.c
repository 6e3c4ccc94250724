/* Stand-in for Windows' user32.dll, which does not exist under Mono on Linux: the two calls that
 * frmMiniT declares. There is no window manager focus to query here, so GetForegroundWindow
 * returns the handle last given to SetForegroundWindow (0 at first). */
static long long foreground = 0;

long long GetForegroundWindow(void) { return foreground; }

long long SetForegroundWindow(long long hWnd)
{
    foreground = hWnd;
    return 1;
}
