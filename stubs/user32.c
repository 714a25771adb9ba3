/* Stand-in for Windows' user32.dll, for the launcher under Mono. There is no taskbar here:
   no window is found, and the rectangle of no window is left as it was, as Windows does. An icon
   is a libgdiplus bitmap (see comctl32.c). */

extern int GdipDisposeImage(void *image);

void *FindWindow(const char *className, const char *windowName)
{
    return 0;
}

int GetWindowRect(void *hwnd, void *rect)
{
    return 0;
}

int DestroyIcon(void *icon)
{
    return GdipDisposeImage(icon) == 0;
}
