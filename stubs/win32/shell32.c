/* Stand-in for shell32.dll's ShellExecuteA: opens nothing and reports success (a value above 32); the call is appended to the file that STANDIN_LOG names, if set. */
#include <stdio.h>
#include <stdlib.h>

int ShellExecuteA(int hwnd, const char *operation, const char *file, const char *parameters, const char *directory, int show)
{
    const char *log = getenv("STANDIN_LOG");
    FILE *f = log ? fopen(log, "a") : NULL;
    if (f) {
        fprintf(f, "ShellExecuteA %s %s %s\n", operation, file, parameters);
        fclose(f);
    }
    return 42;
}
