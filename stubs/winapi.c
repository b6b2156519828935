/* Stand-in for the Windows DLLs user32 and gdi32, which are not on this machine: only the calls
 * that src/ makes, done for real on the X display (Xlib) and in libgdiplus, which Mono's
 * System.Drawing uses. stubs/build.sh builds it and maps user32 and gdi32 to it for Mono.
 * A window handle is an X window id, as in Mono's X11 driver; a bitmap handle is a GpBitmap*
 * (Image.FromHbitmap copies it); a device context is a small struct of this file. */
#include <X11/Xlib.h>
#include <X11/Xutil.h>
#include <X11/keysym.h>
#include <pthread.h>
#include <poll.h>
#include <stdint.h>
#include <stdlib.h>

typedef struct { unsigned int Width, Height; int Stride, PixelFormat; void *Scan0; uintptr_t Reserved; } BitmapData;
int GdipCreateBitmapFromScan0(int width, int height, int stride, int format, void *scan0, void **bitmap);
int GdipBitmapLockBits(void *bitmap, const void *rect, unsigned int flags, int format, BitmapData *data);
int GdipBitmapUnlockBits(void *bitmap, BitmapData *data);
int GdipDisposeImage(void *image);
#define PixelFormat32bppRGB 0x22009
#define ImageLockModeWrite 2
#define WM_HOTKEY 0x312

/* A window DC names its window; a memory DC (win 0) holds the bitmap selected into it. */
typedef struct { Window win; void *bmp; } DC;
typedef struct HotKey { Window hwnd; int id, mods, vk; KeyCode code; unsigned int xmods; struct HotKey *next; } HotKey;

static pthread_mutex_t lock = PTHREAD_MUTEX_INITIALIZER;
static Display *dpy; /* a connection of our own: Mono's is never touched */
static HotKey *hotkeys;
static pthread_t pump_thread;
static const unsigned int lock_variants[] = { 0, LockMask, Mod2Mask, LockMask | Mod2Mask };

static Display *display(void) {
    if (!dpy) dpy = XOpenDisplay(NULL);
    return dpy;
}

static Window root(void) { return DefaultRootWindow(display()); }

Window GetDesktopWindow(void) {
    pthread_mutex_lock(&lock);
    Window w = root();
    pthread_mutex_unlock(&lock);
    return w;
}

/* The top-level window holding the input focus; with no window manager the focus follows the
 * pointer, so the top-level window under the pointer. */
Window GetForegroundWindow(void) {
    pthread_mutex_lock(&lock);
    Window w, r = root(), parent, *children;
    int revert, x, y, wx, wy;
    unsigned int n, mask;
    XGetInputFocus(dpy, &w, &revert);
    if (w == None || w == PointerRoot) {
        XQueryPointer(dpy, r, &r, &w, &x, &y, &wx, &wy, &mask);
    } else {
        while (w != r && XQueryTree(dpy, w, &r, &parent, &children, &n)) {
            if (children) XFree(children);
            if (parent == r) break;
            w = parent;
        }
    }
    pthread_mutex_unlock(&lock);
    return w;
}

int GetWindowRect(Window hwnd, int *rect) {
    pthread_mutex_lock(&lock);
    XWindowAttributes wa;
    Window child;
    int x = 0, y = 0, ok = XGetWindowAttributes(display(), hwnd, &wa);
    if (ok) {
        XTranslateCoordinates(dpy, hwnd, root(), 0, 0, &x, &y, &child);
        rect[0] = x; rect[1] = y; rect[2] = x + wa.width; rect[3] = y + wa.height;
    }
    pthread_mutex_unlock(&lock);
    return ok != 0;
}

DC *GetWindowDC(Window hwnd) {
    DC *dc = calloc(1, sizeof(DC));
    dc->win = hwnd ? hwnd : GetDesktopWindow();
    return dc;
}

int ReleaseDC(Window hwnd, DC *dc) { free(dc); return 1; }
DC *CreateCompatibleDC(DC *dc) { return calloc(1, sizeof(DC)); }
int DeleteDC(DC *dc) { free(dc); return 1; }

/* As on Windows, a zero width or height gives a 1x1 bitmap. */
void *CreateCompatibleBitmap(DC *dc, int width, int height) {
    void *bmp = NULL;
    if (width <= 0 || height <= 0) width = height = 1;
    GdipCreateBitmapFromScan0(width, height, 0, PixelFormat32bppRGB, NULL, &bmp);
    return bmp;
}

void *SelectObject(DC *dc, void *obj) {
    void *old = dc->bmp;
    dc->bmp = obj;
    return old;
}

int DeleteObject(void *obj) { return obj && GdipDisposeImage(obj) == 0; }

/* Copies from a window DC into the bitmap of a memory DC: the screen's pixels where the window
 * stands, read from the root window (an unmapped window has none), clipped to the screen. */
int BitBlt(DC *dst, int x, int y, int width, int height, DC *src, int sx, int sy, int rop) {
    BitmapData bd;
    if (!dst->bmp || !src->win || GdipBitmapLockBits(dst->bmp, NULL, ImageLockModeWrite, PixelFormat32bppRGB, &bd) != 0)
        return 0;
    pthread_mutex_lock(&lock);
    Window child, r = root();
    int rx, ry, x0, y0, x1, y1;
    XTranslateCoordinates(dpy, src->win, r, sx, sy, &rx, &ry, &child);
    x0 = rx < 0 ? 0 : rx;
    y0 = ry < 0 ? 0 : ry;
    x1 = rx + width < DisplayWidth(dpy, DefaultScreen(dpy)) ? rx + width : DisplayWidth(dpy, DefaultScreen(dpy));
    y1 = ry + height < DisplayHeight(dpy, DefaultScreen(dpy)) ? ry + height : DisplayHeight(dpy, DefaultScreen(dpy));
    XImage *img = x1 > x0 && y1 > y0 ? XGetImage(dpy, r, x0, y0, x1 - x0, y1 - y0, AllPlanes, ZPixmap) : NULL;
    pthread_mutex_unlock(&lock);
    for (int j = 0; img && j < y1 - y0; j++) {
        int by = y + y0 - ry + j;
        for (int i = 0; i < x1 - x0; i++) {
            int bx = x + x0 - rx + i;
            if (bx >= 0 && by >= 0 && bx < (int)bd.Width && by < (int)bd.Height)
                ((uint32_t *)((char *)bd.Scan0 + by * bd.Stride))[bx] = 0xFF000000u | (XGetPixel(img, i, j) & 0xFFFFFF);
        }
    }
    if (img) XDestroyImage(img);
    GdipBitmapUnlockBits(dst->bmp, &bd);
    return 1;
}

/* Delivers each grabbed key press to its window as a posted WM_HOTKEY, the way Mono's X11 driver
 * receives posted messages: a ClientMessage of type _SWF_PostMessageAtom. */
static void *pump(void *unused) {
    struct pollfd p = { ConnectionNumber(dpy), POLLIN, 0 };
    for (;;) {
        pthread_mutex_lock(&lock);
        while (XPending(dpy)) {
            XEvent ev;
            XNextEvent(dpy, &ev);
            for (HotKey *k = hotkeys; ev.type == KeyPress && k; k = k->next) {
                if (k->code != ev.xkey.keycode || k->xmods != (ev.xkey.state & (ShiftMask | ControlMask | Mod1Mask | Mod4Mask)))
                    continue;
                XEvent m = { 0 };
                m.xclient.type = ClientMessage;
                m.xclient.window = k->hwnd;
                m.xclient.message_type = XInternAtom(dpy, "_SWF_PostMessageAtom", False);
                m.xclient.format = 32;
                m.xclient.data.l[0] = k->hwnd;
                m.xclient.data.l[1] = WM_HOTKEY;
                m.xclient.data.l[2] = k->id;
                m.xclient.data.l[3] = (k->vk << 16) | k->mods;
                XSendEvent(dpy, k->hwnd, False, NoEventMask, &m);
            }
        }
        XFlush(dpy);
        pthread_mutex_unlock(&lock);
        poll(&p, 1, 100);
    }
    return NULL;
}

/* MOD_ALT, MOD_CONTROL, MOD_SHIFT and MOD_WIN; a letter's or digit's virtual-key code is its
 * character. The key is grabbed with CapsLock and NumLock too. */
int RegisterHotKey(Window hwnd, int id, int mods, int vk) {
    KeySym sym = vk >= 'A' && vk <= 'Z' ? XK_a + vk - 'A' : vk >= '0' && vk <= '9' ? (KeySym)vk : NoSymbol;
    unsigned int xmods = (mods & 1 ? Mod1Mask : 0) | (mods & 2 ? ControlMask : 0) | (mods & 4 ? ShiftMask : 0) | (mods & 8 ? Mod4Mask : 0);
    pthread_mutex_lock(&lock);
    KeyCode code = sym == NoSymbol || !display() ? 0 : XKeysymToKeycode(dpy, sym);
    for (HotKey *k = hotkeys; code && k; k = k->next)
        if (k->code == code && k->xmods == xmods) code = 0; /* already registered */
    if (code) {
        HotKey *k = calloc(1, sizeof(HotKey));
        *k = (HotKey){ hwnd, id, mods, vk, code, xmods, hotkeys };
        hotkeys = k;
        for (int v = 0; v < 4; v++)
            XGrabKey(dpy, code, xmods | lock_variants[v], root(), False, GrabModeAsync, GrabModeAsync);
        XSync(dpy, False);
        if (!pump_thread) pthread_create(&pump_thread, NULL, pump, NULL);
    }
    pthread_mutex_unlock(&lock);
    return code != 0;
}

int UnregisterHotKey(Window hwnd, int id) {
    int found = 0;
    pthread_mutex_lock(&lock);
    for (HotKey **p = &hotkeys; *p;) {
        HotKey *k = *p;
        if (k->hwnd != hwnd || k->id != id) { p = &k->next; continue; }
        for (int v = 0; v < 4; v++)
            XUngrabKey(dpy, k->code, k->xmods | lock_variants[v], root());
        *p = k->next;
        free(k);
        found = 1;
    }
    if (found) XSync(dpy, False);
    pthread_mutex_unlock(&lock);
    return found;
}
