/* Stand-in for Windows' user32: the four calls that ScreenSaverFormBase declares, done on X11,
 * where Mono gives a Control.Handle as the X11 id of the control's window.
 * Build: gcc -shared -fPIC -o libuser32.so user32.c -lX11, beside the exe or on LD_LIBRARY_PATH. */
#include <X11/Xlib.h>
#include <stdint.h>

typedef struct { int32_t Left, Top, Right, Bottom; } RECT;

static Display *display(void)
{
    static Display *d;
    if (!d) d = XOpenDisplay(NULL);
    return d;
}

/* The window's rectangle in root coordinates. */
int32_t GetWindowRect(Window hwnd, RECT *rect)
{
    Display *d = display();
    XWindowAttributes a;
    Window child;
    int x, y;
    if (!d || !XGetWindowAttributes(d, hwnd, &a)) return 0;
    XTranslateCoordinates(d, hwnd, a.root, 0, 0, &x, &y, &child);
    rect->Left = x;
    rect->Top = y;
    rect->Right = x + a.width;
    rect->Bottom = y + a.height;
    return 1;
}

/* X11 has no window styles: each value is kept as it was given, per window and index. */
static struct { Window hwnd; int32_t index, value; } longs[64];
static int nlongs;

static int slot(Window hwnd, int32_t index)
{
    int i;
    for (i = 0; i < nlongs; i++)
        if (longs[i].hwnd == hwnd && longs[i].index == index) return i;
    return -1;
}

int32_t GetWindowLongA(Window hwnd, int32_t index)
{
    int i = slot(hwnd, index);
    return i < 0 ? 0 : longs[i].value;
}

int32_t SetWindowLongA(Window hwnd, int32_t index, int32_t value)
{
    int i = slot(hwnd, index);
    int32_t old = 0;
    if (i < 0) {
        if (nlongs == 64) return 0;
        i = nlongs++;
        longs[i].hwnd = hwnd;
        longs[i].index = index;
    } else {
        old = longs[i].value;
    }
    longs[i].value = value;
    return old;
}

/* Moves the child into the parent at (0, 0) and returns its old parent. Mono gives a form's
 * client window as its Handle, so the top-level window around it is the one that moves. */
int32_t SetParent(Window child, Window parent)
{
    Display *d = display();
    Window root, old, *children;
    unsigned int n;
    for (;;) {
        if (!d || !XQueryTree(d, child, &root, &old, &children, &n)) return 0;
        if (children) XFree(children);
        if (old == root) break;
        child = old;
    }
    XReparentWindow(d, child, parent, 0, 0);
    XSync(d, False);
    return (int32_t)old;
}
