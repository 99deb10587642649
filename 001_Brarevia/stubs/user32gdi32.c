/*
 * Stand-in for the Windows user32.dll and gdi32.dll functions that PrintPreview declares
 * (PrintPreview.vb), for Mono on X11. App.dll.config maps both DLL names to this library.
 *
 * Window capture does the real work against the X server that shows the window (Mono's
 * Control.Handle is the X11 window id): device contexts are small records, a bitmap is a
 * libgdiplus bitmap (what Image.FromHbitmap takes under Mono), BitBlt copies the window's
 * pixels from the server into it.
 *
 * The rich edit messages belong to Windows' rich text renderer, which is not rebuilt here:
 * EM_FORMATRANGE answers with the end of the range it was given (the rest of the text fits the
 * page), EM_DISPLAYBAND draws nothing, and the call without a range frees nothing.
 */
#include <stdint.h>
#include <stdlib.h>
#include <X11/Xlib.h>
#include <X11/Xutil.h>

typedef struct { int32_t left, top, right, bottom; } RECT;
typedef struct { int32_t cpMin, cpMax; } CHARRANGE;
typedef struct { void *hdc, *hdcTarget; RECT rc, rcPage; CHARRANGE chrg; } FORMATRANGE;

/* libgdiplus, loaded by Mono for System.Drawing */
extern int GdipCreateBitmapFromScan0(int width, int height, int stride, int format, void *scan0, void **bitmap);
extern int GdipBitmapSetPixel(void *bitmap, int x, int y, uint32_t argb);
extern int GdipDisposeImage(void *image);
#define PIXEL_FORMAT_32BPP_ARGB 0x0026200A

enum { WINDOW_DC = 1, MEMORY_DC = 2 };
typedef struct { int kind; Window window; void *selected; } DC;

#define EM_DISPLAYBAND 1075
#define EM_FORMATRANGE 1081

static Display *display;

static int ignore_errors(Display *d, XErrorEvent *e) { (void)d; (void)e; return 0; }

static Display *open_display(void)
{
    if (!display) {
        display = XOpenDisplay(NULL);
        XSetErrorHandler(ignore_errors);
    }
    return display;
}

int SetForegroundWindow(intptr_t hwnd)
{
    Display *d = open_display();
    if (!d) return 0;
    XRaiseWindow(d, (Window)hwnd);
    XSync(d, False);
    return 1;
}

int GetWindowRect(intptr_t hwnd, RECT *rect)
{
    Display *d = open_display();
    XWindowAttributes attributes;
    Window child;
    int x, y;
    if (!d || !XGetWindowAttributes(d, (Window)hwnd, &attributes)) return 0;
    XTranslateCoordinates(d, (Window)hwnd, attributes.root, 0, 0, &x, &y, &child);
    rect->left = x;
    rect->top = y;
    rect->right = x + attributes.width;
    rect->bottom = y + attributes.height;
    return 1;
}

static DC *new_dc(int kind, Window window)
{
    DC *dc = calloc(1, sizeof(DC));
    dc->kind = kind;
    dc->window = window;
    return dc;
}

DC *GetWindowDC(intptr_t hwnd) { return open_display() ? new_dc(WINDOW_DC, (Window)hwnd) : NULL; }

int ReleaseDC(intptr_t hwnd, DC *dc) { (void)hwnd; free(dc); return 1; }

DC *CreateCompatibleDC(DC *dc) { (void)dc; return new_dc(MEMORY_DC, 0); }

int DeleteDC(DC *dc) { free(dc); return 1; }

void *CreateCompatibleBitmap(DC *dc, int width, int height)
{
    void *bitmap = NULL;
    (void)dc;
    if (width <= 0 || height <= 0) return NULL;
    GdipCreateBitmapFromScan0(width, height, 0, PIXEL_FORMAT_32BPP_ARGB, NULL, &bitmap);
    return bitmap;
}

void *SelectObject(DC *dc, void *object)
{
    void *previous = dc->selected;
    dc->selected = object;
    return previous;
}

int DeleteObject(void *object) { return GdipDisposeImage(object) == 0; }

int BitBlt(DC *dest, int x, int y, int width, int height, DC *src, int xsrc, int ysrc, int rop)
{
    XWindowAttributes attributes;
    XImage *image;
    int i, j;
    (void)rop;
    if (!dest || !dest->selected || !src || src->kind != WINDOW_DC) return 0;
    if (!XGetWindowAttributes(display, src->window, &attributes)) return 0;
    if (width > attributes.width - xsrc) width = attributes.width - xsrc;
    if (height > attributes.height - ysrc) height = attributes.height - ysrc;
    image = XGetImage(display, src->window, xsrc, ysrc, width, height, AllPlanes, ZPixmap);
    if (!image) return 0;
    for (j = 0; j < height; j++)
        for (i = 0; i < width; i++) {
            unsigned long pixel = XGetPixel(image, i, j);
            uint32_t r = (pixel & image->red_mask) >> __builtin_ctzl(image->red_mask);
            uint32_t g = (pixel & image->green_mask) >> __builtin_ctzl(image->green_mask);
            uint32_t b = (pixel & image->blue_mask) >> __builtin_ctzl(image->blue_mask);
            GdipBitmapSetPixel(dest->selected, x + i, y + j, 0xFF000000u | r << 16 | g << 8 | b);
        }
    XDestroyImage(image);
    return 1;
}

int SendMessage(intptr_t hwnd, int msg, intptr_t wparam, FORMATRANGE *lparam)
{
    (void)hwnd; (void)wparam;
    if (msg == EM_FORMATRANGE) return lparam ? lparam->chrg.cpMax : 0;
    if (msg == EM_DISPLAYBAND) return 1;
    return 0;
}
