/*
 * Stand-in for the Windows user32.dll, for running iconChanger under Mono on Linux.
 * Only the three functions that Form1 declares are here:
 *   GetSystemMetrics(0/1) gives the X display's width/height (0 for any other index),
 *   FindWindow finds no "Progman" shell window (returns 0), SendMessage returns 0.
 * Built as libuser32.so; Mono finds it for "user32.dll" through LD_LIBRARY_PATH.
 */
#include <X11/Xlib.h>
#include <stddef.h>

int GetSystemMetrics(int nIndex)
{
    Display *display = XOpenDisplay(NULL);
    int value = 0;
    if (display == NULL)
        return 0;
    if (nIndex == 0)
        value = DisplayWidth(display, DefaultScreen(display));
    else if (nIndex == 1)
        value = DisplayHeight(display, DefaultScreen(display));
    XCloseDisplay(display);
    return value;
}

void *FindWindow(const char *lpClassName, const char *lpWindowName)
{
    (void)lpClassName;
    (void)lpWindowName;
    return NULL;
}

void *SendMessage(void *hWnd, int Msg, int wParam, int lParam)
{
    (void)hWnd;
    (void)Msg;
    (void)wParam;
    (void)lParam;
    return NULL;
}
