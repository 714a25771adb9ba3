/* Stand-in for Windows' dwmapi.dll (the Desktop Window Manager), so that the launcher popup runs
   under Mono. Composition is reported off, and the glass calls do nothing. */

int DwmIsCompositionEnabled(int *enabled)
{
    *enabled = 0;
    return 0;
}

int DwmExtendFrameIntoClientArea(void *hwnd, const void *margins)
{
    return 0;
}

int DwmEnableBlurBehindWindow(void *hwnd, const void *blurBehind)
{
    return 0;
}
