/*
 * Stand-in for Windows' user32.dll, which cannot be had here: GetAsyncKeyState answers the
 * physical state of a key from the X server's keymap, high bit set while the key is down, for the
 * keys Twindemo asks for (Enter, Escape, Up, Down). No display answers 0.
 */
#include <X11/Xlib.h>
#include <X11/keysym.h>

short GetAsyncKeyState(int vk)
{
    static Display *dpy;
    static int opened;
    char keys[32];
    KeySym sym;
    switch (vk) {
    case 13: sym = XK_Return; break;
    case 27: sym = XK_Escape; break;
    case 38: sym = XK_Up; break;
    case 40: sym = XK_Down; break;
    default: return 0;
    }
    if (!opened) {
        opened = 1;
        dpy = XOpenDisplay(NULL);
    }
    if (!dpy)
        return 0;
    KeyCode kc = XKeysymToKeycode(dpy, sym);
    XQueryKeymap(dpy, keys);
    return (keys[kc / 8] >> (kc % 8)) & 1 ? (short)0x8000 : 0;
}
