/* Stand-in for user32.dll: GetSystemMetrics, the one user32 call that GaldeMex makes. */

/* Classic Windows sizes: SM_CYMENU (15) 19 pixels, SM_CYSIZE (31) 18 pixels; other indexes 0, as Windows does for unknown ones. */
int GetSystemMetrics(int index)
{
    switch (index) {
    case 15:
        return 19;
    case 31:
        return 18;
    }
    return 0;
}
