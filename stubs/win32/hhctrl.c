/* Stand-in for Hhctrl.ocx's HtmlHelpA: reports success (a nonzero window handle) and opens nothing. */
int HtmlHelpA(int hwnd, const char *file, int command, int data)
{
    return 1;
}
