/* Stand-in for shell32.dll's ShellExecuteA: reports success (a value above 32) and opens nothing. */
int ShellExecuteA(int hwnd, const char *operation, const char *file, const char *parameters, const char *directory, int show)
{
    return 42;
}
