/* Stand-in for the gdi32.dll / user32.dll calls that PelmeLin's jobs reach, for Mono on Linux
 * (mapped by dllmaps in PelmeLin.exe.config):
 *  - BitBlt with SRCCOPY between two device contexts from Graphics.GetHdc (MainForm's panel
 *    capture, dlgFFT's SaveBMP). Under Mono, GetHdc hands out libgdiplus's own Graphics object,
 *    whose first pointer after the back-end tag is its cairo context; the copy is done with cairo
 *    from the source's target surface. Other raster operations are refused (FALSE).
 *  - PeekMessageA: Windows Forms on Mono keeps no Win32 message queue, so no message is ever
 *    waiting (0); the callers then skip their DoEvents.
 *  - CreateDCA: there are no GDI display devices here, so no DC is made (0) and the callers
 *    take their "cannot be created" branch. */
#include <stdint.h>
#include <string.h>

typedef struct _cairo cairo_t;
typedef struct _cairo_surface cairo_surface_t;
extern cairo_surface_t *cairo_get_target(cairo_t *cr);
extern void cairo_surface_flush(cairo_surface_t *s);
extern void cairo_save(cairo_t *cr);
extern void cairo_restore(cairo_t *cr);
extern void cairo_identity_matrix(cairo_t *cr);
extern void cairo_reset_clip(cairo_t *cr);
extern void cairo_set_source_surface(cairo_t *cr, cairo_surface_t *s, double x, double y);
extern void cairo_rectangle(cairo_t *cr, double x, double y, double w, double h);
extern void cairo_set_operator(cairo_t *cr, int op);
extern void cairo_fill(cairo_t *cr);
extern int cairo_status(cairo_t *cr);

#define SRCCOPY 0x00CC0020
#define CAIRO_OPERATOR_SOURCE 1

/* libgdiplus: struct _Graphics { GraphicsBackEnd backend; cairo_t *ct; ... } */
typedef struct { int backend; cairo_t *ct; } gdip_graphics_head;

int BitBlt(void *hdcDest, int x, int y, int width, int height, void *hdcSrc, int xSrc, int ySrc, int rop)
{
    cairo_t *dst, *src;
    cairo_surface_t *surface;
    if (!hdcDest || !hdcSrc || rop != SRCCOPY) return 0;
    dst = ((gdip_graphics_head *)hdcDest)->ct;
    src = ((gdip_graphics_head *)hdcSrc)->ct;
    if (!dst || !src || cairo_status(dst) != 0 || cairo_status(src) != 0) return 0;
    surface = cairo_get_target(src);
    cairo_surface_flush(surface);
    cairo_save(dst);
    cairo_identity_matrix(dst);
    cairo_reset_clip(dst);
    cairo_set_source_surface(dst, surface, x - xSrc, y - ySrc);
    cairo_set_operator(dst, CAIRO_OPERATOR_SOURCE);
    cairo_rectangle(dst, x, y, width, height);
    cairo_fill(dst);
    cairo_restore(dst);
    return 1;
}

/* No message is waiting, so the caller's MSG is left as it is. */
int PeekMessageA(void *msg, int hwnd, int filterMin, int filterMax, int remove)
{
    (void)hwnd; (void)filterMin; (void)filterMax; (void)remove;
    return 0;
}

int CreateDCA(const char *driver, const char *device, const char *output, const void *init)
{
    (void)driver; (void)device; (void)output; (void)init;
    return 0;
}
