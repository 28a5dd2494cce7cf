/* Stand-in for SetWindowPos of Windows' user32, the window manager's call: it moves nothing and
 * reports success. */
int SetWindowPos(int hwnd, int after, int x, int y, int cx, int cy, int flags)
{
    return 1;
}
