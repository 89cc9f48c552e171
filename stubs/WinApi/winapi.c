/* Stand-in for the Windows user32/gdi32 entry points Utils.GetDPICoefficient calls (GetDC,
   GetDeviceCaps, ReleaseDC): Pelbenor.exe.config's dllmap points them here. The "device
   context" is the X display, and LOGPIXELSX/LOGPIXELSY give its real DPI. */
#include <dlfcn.h>
#include <stddef.h>

typedef void *(*open_fn)(const char *);
typedef int (*int_fn)(void *, int);
typedef int (*close_fn)(void *);
static void *x11;

static void *sym(const char *name) {
    if (!x11) x11 = dlopen("libX11.so.6", RTLD_LAZY);
    return x11 ? dlsym(x11, name) : NULL;
}

void *GetDC(void *hwnd) {
    open_fn open = (open_fn)sym("XOpenDisplay");
    return open ? open(NULL) : NULL;
}

int GetDeviceCaps(void *hdc, int index) {
    int_fn pixels, mm;
    if (!hdc || (index != 88 && index != 90)) return 0;
    pixels = (int_fn)sym(index == 88 ? "XDisplayWidth" : "XDisplayHeight");
    mm = (int_fn)sym(index == 88 ? "XDisplayWidthMM" : "XDisplayHeightMM");
    if (!pixels || !mm || mm(hdc, 0) <= 0) return 96;
    return (int)(pixels(hdc, 0) * 25.4 / mm(hdc, 0) + 0.5);
}

int ReleaseDC(void *hwnd, void *hdc) {
    close_fn close = (close_fn)sym("XCloseDisplay");
    if (hdc && close) close(hdc);
    return 1;
}
