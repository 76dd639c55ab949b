/* Stand-in for the user32 functions that the title-bar date forms of TrayFolder call,
   over X11 on the display the program runs on: a window handle is an X window id; the
   foreground window is the top-level window that holds the input focus; a window's text is its
   WM_NAME; the client rectangle is 0, 0, width, height; a window is iconic when WM_STATE says so. */
#include <string.h>
#include <X11/Xlib.h>
#include <X11/Xatom.h>
#include <X11/Xutil.h>

static Display *display;

static int IgnoreError(Display *d, XErrorEvent *e) { return 0; }

static Display *Open(void)
{
    if (display == NULL) {
        display = XOpenDisplay(NULL);
        XSetErrorHandler(IgnoreError);
    }
    return display;
}

static Window TopLevel(Display *d, Window w)
{
    Window root, parent, *children;
    unsigned int count;
    while (w != None && XQueryTree(d, w, &root, &parent, &children, &count)) {
        if (children) XFree(children);
        if (parent == root || parent == None) return w;
        w = parent;
    }
    return None;
}

int GetForegroundWindow(void)
{
    Display *d = Open();
    Window focus;
    int revert;
    if (d == NULL) return 0;
    XGetInputFocus(d, &focus, &revert);
    if (focus == None || focus == PointerRoot) return 0;
    return (int)TopLevel(d, focus);
}

int FindWindowExA(int parent, int after, const char *className, const char *windowName)
{
    Display *d = Open();
    Window root, back, *children;
    unsigned int count;
    int top = 0;
    if (d == NULL) return 0;
    if (XQueryTree(d, DefaultRootWindow(d), &root, &back, &children, &count) && children) {
        if (count > 0) top = (int)children[count - 1];
        XFree(children);
    }
    return top;
}

int GetWindowTextA(int hwnd, char *text, int size)
{
    Display *d = Open();
    char *name = NULL;
    int length = 0;
    if (d == NULL || text == NULL || size <= 0) return 0;
    if (XFetchName(d, (Window)hwnd, &name) && name) {
        length = (int)strlen(name);
        if (length > size - 1) length = size - 1;
        memcpy(text, name, length);
        XFree(name);
    }
    text[length] = '\0';
    return length;
}

int SetWindowTextA(int hwnd, const char *text)
{
    Display *d = Open();
    if (d == NULL) return 0;
    XStoreName(d, (Window)hwnd, text ? text : "");
    XChangeProperty(d, (Window)hwnd, XInternAtom(d, "_NET_WM_NAME", False),
                    XInternAtom(d, "UTF8_STRING", False), 8, PropModeReplace,
                    (const unsigned char *)(text ? text : ""), text ? (int)strlen(text) : 0);
    XFlush(d);
    return 1;
}

int IsIconic(int hwnd)
{
    Display *d = Open();
    Atom wmState, type;
    int format, iconic = 0;
    unsigned long items, after;
    unsigned char *data = NULL;
    if (d == NULL) return 0;
    wmState = XInternAtom(d, "WM_STATE", False);
    if (XGetWindowProperty(d, (Window)hwnd, wmState, 0, 2, False, wmState, &type, &format,
                           &items, &after, &data) == Success && data) {
        iconic = items > 0 && ((long *)data)[0] == IconicState;
        XFree(data);
    }
    return iconic;
}

typedef struct { int left, top, right, bottom; } RECT;

int GetClientRect(int hwnd, RECT *rect)
{
    Display *d = Open();
    XWindowAttributes attributes;
    if (d == NULL || !XGetWindowAttributes(d, (Window)hwnd, &attributes)) return 0;
    rect->left = 0;
    rect->top = 0;
    rect->right = attributes.width;
    rect->bottom = attributes.height;
    return 1;
}
