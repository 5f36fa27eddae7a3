/*
 * win32.c - a stand-in for the Windows user32, gdi32, kernel32, shell32 and uxtheme
 * functions this program calls, working on an X11 display. It is not Windows itself:
 * an HWND is an X window id, the "windows" are the top-level X windows on $DISPLAY,
 * an HBITMAP / HICON is a libgdiplus image, and an HDC is a small struct of ours.
 * Built as libuser32.so; the other library names are symlinks to it.
 */
#define _POSIX_C_SOURCE 200809L /* strdup */
#include <X11/Xlib.h>
#include <X11/Xatom.h>
#include <X11/Xutil.h>
#include <X11/extensions/XRes.h>
#include <dlfcn.h>
#include <pthread.h>
#include <stdint.h>
#include <stdlib.h>
#include <string.h>

typedef struct { int left, top, right, bottom; } RECT;
typedef struct { int x, y; } POINT;
typedef struct { int cx, cy; } SIZE;
typedef struct { int length, flags, showCmd; POINT ptMin, ptMax; RECT rcNormal; } WINDOWPLACEMENT;
typedef struct { void *hIcon; int iIcon, dwAttributes; char *szDisplayName, *szTypeName; } SHFILEINFO;
typedef struct { unsigned char op, flags, constAlpha, alphaFormat; } BLENDFUNCTION;

#define WIN(h) ((Window)(uint32_t)(h))
#define BG_COLOUR 0xC0C0C0u /* what per-pixel alpha blends over (no compositor here) */

/* ---- X11 connection, lock and error handler ---- */

static Display *dpy;
static Window root;
static Atom a_net_name, a_net_pid, a_opacity;
static pthread_mutex_t mu = PTHREAD_MUTEX_INITIALIZER;
static XErrorHandler prev_handler;

static int on_error(Display *d, XErrorEvent *e)
{
    if (d == dpy) return 0; /* errors on our display (e.g. a vanished window) are ignored */
    return prev_handler ? prev_handler(d, e) : 0;
}

static int lock(void)
{
    pthread_mutex_lock(&mu);
    if (!dpy) { pthread_mutex_unlock(&mu); return 0; }
    XErrorHandler cur = XSetErrorHandler(on_error); /* Mono may have installed its own since */
    if (cur != on_error) prev_handler = cur;
    return 1;
}

static void unlock(void)
{
    XSync(dpy, False);
    pthread_mutex_unlock(&mu);
}

__attribute__((constructor)) static void init(void)
{
    XInitThreads();
    dpy = XOpenDisplay(NULL);
    if (!dpy) return;
    root = DefaultRootWindow(dpy);
    a_net_name = XInternAtom(dpy, "_NET_WM_NAME", False);
    a_net_pid = XInternAtom(dpy, "_NET_WM_PID", False);
    a_opacity = XInternAtom(dpy, "_NET_WM_WINDOW_OPACITY", False);
    prev_handler = XSetErrorHandler(on_error);
}

/* The ancestor of w that is a child of the root (w itself for a top-level). */
static Window top_of(Window w)
{
    for (;;) {
        Window r, parent, *kids = NULL;
        unsigned int n;
        if (!XQueryTree(dpy, w, &r, &parent, &kids, &n)) return w;
        if (kids) XFree(kids);
        if (parent == root || parent == None) return w;
        w = parent;
    }
}

/* Per-window state kept by the stand-in. */
struct win { Window w; int minimized, exstyle; Window overlay; };
static struct win *wins;
static int nwins;

static struct win *entry(Window w)
{
    static struct win spare;
    for (int i = 0; i < nwins; i++)
        if (wins[i].w == w) return &wins[i];
    struct win *p = realloc(wins, (nwins + 1) * sizeof *p);
    if (!p) return memset(&spare, 0, sizeof spare);
    wins = p;
    memset(&wins[nwins], 0, sizeof *wins);
    wins[nwins].w = w;
    return &wins[nwins++];
}

/* Outer position and inner size, as xwininfo shows them. */
static int rect_of(Window w, RECT *r)
{
    XWindowAttributes a;
    Window child;
    int x, y;
    if (!XGetWindowAttributes(dpy, w, &a)) return 0;
    XTranslateCoordinates(dpy, w, root, -a.border_width, -a.border_width, &x, &y, &child);
    r->left = x; r->top = y; r->right = x + a.width; r->bottom = y + a.height;
    return 1;
}

static int viewable(Window w)
{
    XWindowAttributes a;
    return XGetWindowAttributes(dpy, w, &a) && a.map_state == IsViewable;
}

/* The title as a malloc'd UTF-8 string ("" when there is none). */
static char *title_of(Window w)
{
    Atom type;
    int fmt;
    unsigned long n, left;
    unsigned char *p = NULL;
    char *s = NULL;
    /* _NET_WM_NAME is UTF-8 whatever type it is set with (xdotool writes STRING) */
    if (XGetWindowProperty(dpy, w, a_net_name, 0, 65536, False, AnyPropertyType, &type, &fmt, &n, &left, &p) == Success
        && p && type != None && fmt == 8)
        s = strdup((char *)p);
    else {
        if (p) XFree(p);
        p = NULL;
        if (XGetWindowProperty(dpy, w, XA_WM_NAME, 0, 65536, False, AnyPropertyType, &type, &fmt, &n, &left, &p) == Success
            && p && type == XA_STRING && (s = malloc(2 * n + 1))) {
            char *o = s; /* Latin-1 to UTF-8 */
            for (unsigned long i = 0; i < n; i++) {
                if (p[i] < 0x80) *o++ = p[i];
                else { *o++ = 0xC0 | p[i] >> 6; *o++ = 0x80 | (p[i] & 0x3F); }
            }
            *o = 0;
        } else if (p)
            s = strdup((char *)p);
    }
    if (p) XFree(p);
    return s ? s : strdup("");
}

/* ---- libgdiplus, reached through dlopen ---- */

typedef struct { int x, y, w, h; } GpRect;
/* libgdiplus writes its own, longer BitmapData: keep plenty of room after our fields. */
typedef struct { unsigned int width, height; int stride, format; unsigned char *scan0; unsigned char rest[256]; } BitmapData;
#define ARGB32 0x26200A

static int (*gp_width)(void *, unsigned int *);
static int (*gp_height)(void *, unsigned int *);
static int (*gp_lock)(void *, GpRect *, int, int, BitmapData *);
static int (*gp_unlock)(void *, BitmapData *);
static int (*gp_dispose)(void *);
static int (*gp_create)(int, int, int, int, unsigned char *, void **);
static pthread_once_t gp_once = PTHREAD_ONCE_INIT;

static void gp_load(void)
{
    void *h = dlopen("libgdiplus.so.0", RTLD_NOW);
    if (!h) return;
    /* libgdiplus makes no bitmap before GdiplusStartup, which System.Drawing runs only on its
       first use; a second startup from System.Drawing is taken too. */
    struct { unsigned int version; void *debug; int no_thread, no_codecs; } in = { 1, NULL, 0, 0 };
    struct { void *hook, *unhook; } out;
    uintptr_t token;
    int (*startup)(uintptr_t *, void *, void *);
    *(void **)&startup = dlsym(h, "GdiplusStartup");
    if (startup) startup(&token, &in, &out);
    *(void **)&gp_width = dlsym(h, "GdipGetImageWidth");
    *(void **)&gp_height = dlsym(h, "GdipGetImageHeight");
    *(void **)&gp_lock = dlsym(h, "GdipBitmapLockBits");
    *(void **)&gp_unlock = dlsym(h, "GdipBitmapUnlockBits");
    *(void **)&gp_create = dlsym(h, "GdipCreateBitmapFromScan0");
    *(void **)&gp_dispose = dlsym(h, "GdipDisposeImage");
}

static int gdip(void)
{
    pthread_once(&gp_once, gp_load);
    return gp_width && gp_height && gp_lock && gp_unlock && gp_create && gp_dispose;
}

/* A plain placeholder application icon: framed white square with a blue title stripe. */
static void *make_icon(int n)
{
    void *bmp = NULL;
    BitmapData bd;
    GpRect r = { 0, 0, n, n };
    if (!gdip() || gp_create(n, n, n * 4, ARGB32, NULL, &bmp) != 0) return NULL;
    if (gp_lock(bmp, &r, 2 /* write */, ARGB32, &bd) == 0) {
        for (int y = 0; y < n; y++) {
            uint32_t *row = (uint32_t *)(bd.scan0 + y * bd.stride);
            for (int x = 0; x < n; x++)
                row[x] = (x == 0 || y == 0 || x == n - 1 || y == n - 1) ? 0xFF404040
                       : (y <= n / 4) ? 0xFF2050A0 : 0xFFFFFFFF;
        }
        gp_unlock(bmp, &bd);
    }
    return bmp;
}

/* ---- user32 ---- */

int EnumWindows(int (*cb)(int, int), int lParam)
{
    Window r, parent, *kids = NULL, *copy = NULL;
    unsigned int n = 0;
    if (!cb || !lock()) return 0;
    if (XQueryTree(dpy, root, &r, &parent, &kids, &n) && n && (copy = malloc(n * sizeof *copy)))
        memcpy(copy, kids, n * sizeof *copy);
    if (kids) XFree(kids);
    unlock();
    /* The callback may call back into us, so the lock is not held here. */
    for (unsigned int i = 0; copy && i < n; i++)
        if (!cb((int)copy[i], lParam)) break;
    free(copy);
    return 1;
}

int IsWindowVisible(int hwnd)
{
    if (!lock()) return 0;
    int v = viewable(WIN(hwnd));
    unlock();
    return v;
}

int IsWindow(int hwnd)
{
    XWindowAttributes a;
    if (!lock()) return 0;
    int ok = XGetWindowAttributes(dpy, WIN(hwnd), &a) != 0;
    unlock();
    return ok;
}

int GetWindowRect(int hwnd, RECT *r)
{
    RECT t;
    if (!r || !lock()) return 0;
    int ok = rect_of(WIN(hwnd), &t);
    unlock();
    if (ok) *r = t;
    return ok;
}

int GetWindowTextLengthA(int hwnd)
{
    if (!lock()) return 0;
    char *s = title_of(WIN(hwnd));
    unlock();
    int n = s ? (int)strlen(s) : 0;
    free(s);
    return n;
}

int GetWindowText(int hwnd, char *buf, int cch)
{
    if (!buf || cch <= 0 || !lock()) return 0;
    char *s = title_of(WIN(hwnd));
    unlock();
    int n = s ? (int)strlen(s) : 0;
    if (n > cch - 1) {
        n = cch - 1;
        while (n > 0 && ((unsigned char)s[n] & 0xC0) == 0x80) n--; /* no half characters */
    }
    if (n) memcpy(buf, s, n);
    buf[n] = 0;
    free(s);
    return n;
}

int GetWindowThreadProcessId(int hwnd, int *pid)
{
    Window w = WIN(hwnd);
    XWindowAttributes a;
    int p = 0;
    if (pid) *pid = 0;
    if (!lock()) return 0;
    if (!XGetWindowAttributes(dpy, w, &a)) { unlock(); return 0; }
    XResClientIdSpec spec = { w, XRES_CLIENT_ID_PID_MASK };
    XResClientIdValue *ids = NULL;
    long n = 0;
    if (XResQueryClientIds(dpy, 1, &spec, &n, &ids) == Success) {
        for (long i = 0; i < n && p <= 0; i++)
            p = XResGetClientPid(&ids[i]);
        XResClientIdsDestroy(n, ids);
    }
    if (p <= 0) { /* fall back to _NET_WM_PID */
        Atom type;
        int fmt;
        unsigned long cnt, left;
        unsigned char *d = NULL;
        if (XGetWindowProperty(dpy, w, a_net_pid, 0, 1, False, XA_CARDINAL, &type, &fmt, &cnt, &left, &d) == Success
            && d && cnt == 1)
            p = (int)*(long *)d;
        if (d) XFree(d);
    }
    unlock();
    if (pid) *pid = p > 0 ? p : 0;
    return p > 0 ? p : 1;
}

int ShowWindow(int hwnd, int cmd)
{
    if (!lock()) return 0;
    Window t = top_of(WIN(hwnd));
    struct win *e = entry(WIN(hwnd));
    int was = viewable(t);
    switch (cmd) {
    case 0: /* SW_HIDE */
        XUnmapWindow(dpy, t);
        break;
    case 2: case 6: case 7: /* SW_SHOWMINIMIZED, SW_MINIMIZE, SW_SHOWMINNOACTIVE */
        XUnmapWindow(dpy, t);
        e->minimized = 1;
        break;
    case 5: /* SW_SHOW: a minimized window stays minimized (unmapped) */
        if (!e->minimized) XMapRaised(dpy, t);
        break;
    case 1: case 3: case 9: /* SW_SHOWNORMAL, SW_MAXIMIZE, SW_RESTORE */
        e->minimized = 0;
        XMapRaised(dpy, t);
        break;
    }
    unlock();
    return was;
}

int SetWindowPos(int hwnd, int after, int x, int y, int cx, int cy, int flags)
{
    if (!lock()) return 0;
    Window t = top_of(WIN(hwnd));
    if (!(flags & 2)) XMoveWindow(dpy, t, x, y);                                    /* SWP_NOMOVE */
    if (!(flags & 1)) XResizeWindow(dpy, t, cx > 0 ? cx : 1, cy > 0 ? cy : 1);     /* SWP_NOSIZE */
    if (!(flags & 4) && (after == -1 || after == 0)) XRaiseWindow(dpy, t);         /* SWP_NOZORDER */
    unlock();
    return 1;
}

static void activate(int hwnd)
{
    if (!lock()) return;
    Window t = top_of(WIN(hwnd));
    if (viewable(t)) {
        XRaiseWindow(dpy, t);
        XSetInputFocus(dpy, t, RevertToParent, CurrentTime);
    }
    unlock();
}

int SetForegroundWindow(int hwnd) { activate(hwnd); return 1; }
int SetActiveWindow(int hwnd) { activate(hwnd); return 0; }

int GetWindowLongA(int hwnd, int index)
{
    if (index != -20 || !lock()) return 0; /* only GWL_EXSTYLE is kept */
    int v = entry(WIN(hwnd))->exstyle;
    unlock();
    return v;
}

int SetWindowLongA(int hwnd, int index, int value)
{
    if (index != -20 || !lock()) return 0;
    struct win *e = entry(WIN(hwnd));
    int old = e->exstyle;
    e->exstyle = value;
    unlock();
    return old;
}

int SetLayeredWindowAttributes(int hwnd, int crKey, unsigned char alpha, int flags)
{
    if (!(flags & 2) || !lock()) return 1; /* LWA_ALPHA */
    unsigned long v = alpha * 0xFFFFFFFFul / 255;
    XChangeProperty(dpy, top_of(WIN(hwnd)), a_opacity, XA_CARDINAL, 32, PropModeReplace, (unsigned char *)&v, 1);
    unlock();
    return 1;
}

int GetWindowPlacement(int hwnd, WINDOWPLACEMENT *p)
{
    if (!p) return 0;
    memset(p, 0, sizeof *p);
    p->length = sizeof *p;
    p->showCmd = 1;
    if (!lock()) return 1;
    if (entry(WIN(hwnd))->minimized) p->showCmd = 2;
    rect_of(WIN(hwnd), &p->rcNormal);
    unlock();
    return 1;
}

int RedrawWindow(int hwnd, RECT *update, int hrgn, int flags)
{
    if (!lock()) return 0;
    XClearArea(dpy, WIN(hwnd), 0, 0, 0, 0, True);
    unlock();
    return 1;
}

/* Blend the bitmap over BG_COLOUR and show it as the background of our own child window
   covering w: the server repaints it itself, and it selects no input, so clicks reach w. */
static int paint(Window w, BitmapData *bd, int sx, int sy, int cx, int cy)
{
    XWindowAttributes a;
    if (!XGetWindowAttributes(dpy, w, &a)) return 0;
    char *data = malloc((size_t)cx * cy * 4);
    XImage *img = data ? XCreateImage(dpy, a.visual, a.depth, ZPixmap, 0, data, cx, cy, 32, 0) : NULL;
    if (!img) { free(data); return 0; }
    unsigned long mask[3] = { a.visual->red_mask, a.visual->green_mask, a.visual->blue_mask };
    int shift[3];
    for (int c = 0; c < 3; c++)
        for (shift[c] = 0; mask[c] && !(mask[c] >> shift[c] & 1); shift[c]++) {}
    for (int y = 0; y < cy; y++)
        for (int x = 0; x < cx; x++) {
            uint32_t p = 0;
            if (sx + x >= 0 && sy + y >= 0 && sx + x < (int)bd->width && sy + y < (int)bd->height)
                p = ((uint32_t *)(bd->scan0 + (sy + y) * bd->stride))[sx + x];
            unsigned int al = p >> 24;
            unsigned long pixel = 0;
            for (int c = 0; c < 3; c++) {
                unsigned int v = p >> (16 - 8 * c) & 255, bg = BG_COLOUR >> (16 - 8 * c) & 255;
                v = (v * al + bg * (255 - al)) / 255;
                pixel |= (v * (mask[c] >> shift[c]) / 255) << shift[c];
            }
            XPutPixel(img, x, y, pixel);
        }
    Pixmap pm = XCreatePixmap(dpy, w, cx, cy, a.depth);
    GC gc = XCreateGC(dpy, pm, 0, NULL);
    XPutImage(dpy, pm, gc, img, 0, 0, 0, 0, cx, cy);
    XFreeGC(dpy, gc);
    XDestroyImage(img);

    struct win *e = entry(w);
    XWindowAttributes oa;
    if (!e->overlay || !XGetWindowAttributes(dpy, e->overlay, &oa))
        e->overlay = XCreateWindow(dpy, w, 0, 0, cx, cy, 0, CopyFromParent, InputOutput, CopyFromParent, 0, NULL);
    XSetWindowBackgroundPixmap(dpy, e->overlay, pm);
    XFreePixmap(dpy, pm);
    XMoveResizeWindow(dpy, e->overlay, 0, 0, cx, cy);
    XMapRaised(dpy, e->overlay);
    XClearWindow(dpy, e->overlay);
    return 1;
}

struct dc { void *obj; };

void *UpdateLayeredWindow(void *hwnd, void *hdcDst, POINT *dst, SIZE *size, void *hdcSrc,
                          POINT *src, void *crKey, BLENDFUNCTION *blend, int flags)
{
    Window w = (Window)(uintptr_t)hwnd;
    void *bmp = hdcSrc ? ((struct dc *)hdcSrc)->obj : NULL;
    BitmapData bd;
    int locked = 0, ok = 1;
    if (bmp && gdip()) {
        unsigned int bw = 0, bh = 0;
        gp_width(bmp, &bw);
        gp_height(bmp, &bh);
        GpRect r = { 0, 0, (int)bw, (int)bh };
        locked = bw && bh && gp_lock(bmp, &r, 1 /* read */, ARGB32, &bd) == 0;
    }
    int cx = size ? size->cx : locked ? (int)bd.width : 0;
    int cy = size ? size->cy : locked ? (int)bd.height : 0;
    if (!lock()) ok = 0;
    else {
        Window t = top_of(w);
        if (dst && cx > 0 && cy > 0) XMoveResizeWindow(dpy, t, dst->x, dst->y, cx, cy);
        else if (dst) XMoveWindow(dpy, t, dst->x, dst->y);
        if (locked && cx > 0 && cy > 0)
            ok = paint(w, &bd, src ? src->x : 0, src ? src->y : 0, cx, cy);
        unlock();
    }
    if (locked) gp_unlock(bmp, &bd);
    return (void *)(intptr_t)ok;
}

int ReleaseCapture(void) { return 1; }

/* WM_NCLBUTTONDOWN/HTCAPTION would start Windows' own move loop, which is not rebuilt here. */
int SendMessageA(void *hwnd, int msg, int wParam, int lParam) { return 0; }

int ReleaseDC(void *hwnd, void *hdc) { return 0; }

int DestroyIcon(void *hicon)
{
    if (hicon && gdip()) gp_dispose(hicon);
    return 1;
}

/* ---- gdi32 ---- */

void *CreateCompatibleDC(void *hdc) { return calloc(1, sizeof(struct dc)); }

void *SelectObject(void *hdc, void *obj)
{
    if (!hdc) return NULL;
    void *old = ((struct dc *)hdc)->obj;
    ((struct dc *)hdc)->obj = obj;
    return old;
}

void *DeleteObject(void *obj)
{
    if (!obj) return NULL;
    if (gdip()) gp_dispose(obj);
    return (void *)1;
}

void *DeleteDC(void *hdc)
{
    free(hdc);
    return (void *)1;
}

/* ---- kernel32 ---- */

int SetProcessWorkingSetSize(int hProcess, int min, int max) { return 1; }

/* ---- shell32 ---- */

int SHGetFileInfo(const char *path, int attrs, SHFILEINFO *psfi, int cb, int flags)
{
    if (psfi && (flags & 0x100)) /* SHGFI_ICON; SHGFI_SMALLICON asks 16x16 */
        psfi->hIcon = make_icon((flags & 1) ? 16 : 32);
    return 1;
}

int ExtractIconExA(const char *file, int index, int *large, void **small, int n)
{
    if (small && n > 0) *small = make_icon(16);
    return 1;
}

/* ---- uxtheme ---- */

void *OpenThemeData(void *hwnd, const unsigned short *classList) { return NULL; }
