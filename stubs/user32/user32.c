/* STAND-IN for the two user32 functions PrileRa.MessageBox_AutoClosing imports, on X11:
 * FindWindow(class, title) returns the X window whose title (WM_NAME) equals the caption, searched
 * from the root down (the class is not used); SendMessage(hWnd, WM_CLOSE, ...) sends that window a
 * WM_PROTOCOLS / WM_DELETE_WINDOW client message, which Mono's message box takes as a close.
 * Built as libuser32.so and mapped by a Mono dllmap (PrileRa.dll.config). */
#include <stdint.h>
#include <string.h>
#include <X11/Xlib.h>
#include <X11/Xutil.h>

#define WM_CLOSE 0x0010

static Window search(Display *d, Window w, const char *title) {
    char *name = NULL;
    if (XFetchName(d, w, &name) && name) {
        int same = strcmp(name, title) == 0;
        XFree(name);
        if (same) return w;
    }
    Window root, parent, *children = NULL;
    unsigned int n = 0;
    Window found = 0;
    if (XQueryTree(d, w, &root, &parent, &children, &n)) {
        for (unsigned int i = 0; i < n && !found; i++) found = search(d, children[i], title);
        if (children) XFree(children);
    }
    return found;
}

intptr_t FindWindow(const char *className, const char *windowName) {
    (void)className;
    if (!windowName) return 0;
    Display *d = XOpenDisplay(NULL);
    if (!d) return 0;
    Window w = search(d, DefaultRootWindow(d), windowName);
    XCloseDisplay(d);
    return (intptr_t)w;
}

intptr_t SendMessage(intptr_t hWnd, unsigned int msg, intptr_t wParam, intptr_t lParam) {
    (void)wParam; (void)lParam;
    if (msg != WM_CLOSE || !hWnd) return 0;
    Display *d = XOpenDisplay(NULL);
    if (!d) return 0;
    XEvent ev;
    memset(&ev, 0, sizeof ev);
    ev.xclient.type = ClientMessage;
    ev.xclient.window = (Window)hWnd;
    ev.xclient.message_type = XInternAtom(d, "WM_PROTOCOLS", False);
    ev.xclient.format = 32;
    ev.xclient.data.l[0] = (long)XInternAtom(d, "WM_DELETE_WINDOW", False);
    ev.xclient.data.l[1] = CurrentTime;
    XSendEvent(d, (Window)hWnd, False, NoEventMask, &ev);
    XFlush(d);
    XCloseDisplay(d);
    return 0;
}
