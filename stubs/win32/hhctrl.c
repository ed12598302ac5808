/* Stand-in for Hhctrl.ocx's HtmlHelpA: opens nothing and reports success (a nonzero window handle); the call is appended to the file that STANDIN_LOG names, if set. */
#include <stdio.h>
#include <stdlib.h>

int HtmlHelpA(int hwnd, const char *file, int command, int data)
{
    const char *log = getenv("STANDIN_LOG");
    FILE *f = log ? fopen(log, "a") : NULL;
    if (f) {
        fprintf(f, "HtmlHelpA %s %d %d\n", file, command, data);
        fclose(f);
    }
    return 1;
}
