/* Stand-in for Windows' user32.dll, for the launcher popup under Mono. There is no taskbar here:
   no window is found, and the rectangle of no window is left as it was, as Windows does. */

void *FindWindow(const char *className, const char *windowName)
{
    return 0;
}

int GetWindowRect(void *hwnd, void *rect)
{
    return 0;
}
