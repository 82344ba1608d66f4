/* gdip.c - part of libwin32.so (stand-in for gdi32): loads libgdiplus (Mono's
 * System.Drawing backend) to draw with, and exports the GDI+ flat API
 * functions that the MONO_CONFIG redirect (stubs/mono) sends here, so that
 * System.Drawing's Graphics.FromHdc / GetHdc / ReleaseHdc / Image.FromHbitmap /
 * Bitmap.GetHbitmap meet this library's DCs and bitmaps (and Graphics.Dispose
 * records what GDI+ drew on a metafile's recording DC); GdipCreateFont and
 * GdipDeleteFont note Mono's fonts so that GetObjectA knows Font.ToHfont's value. */
#include <dlfcn.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include "win32.h"
#include "gdip.h"
#include "shared.h"

#define GDIP_DEF(ret, name, args) name##_t p_##name;
GDIP_FUNCS(GDIP_DEF)

static int loaded = -1;

int gdip_load(void)
{
    if (loaded >= 0) return loaded;
    void *h = dlopen("libgdiplus.so.0", RTLD_LAZY);
    if (!h) h = dlopen("libgdiplus.so", RTLD_LAZY);
    if (!h) { fprintf(stderr, "libwin32: cannot load libgdiplus: %s\n", dlerror()); loaded = 0; return 0; }
#define GDIP_SYM(ret, name, args) p_##name = (name##_t)dlsym(h, #name);
    GDIP_FUNCS(GDIP_SYM)
    struct { uint32_t ver; void *cb; int32_t nothread, nocodecs; } in = { 1, NULL, 0, 0 };
    uintptr_t token = 0;
    int (*startup)(uintptr_t *, const void *, void *) = (int (*)(uintptr_t *, const void *, void *))dlsym(h, "GdiplusStartup");
    if (startup) startup(&token, &in, NULL);
    loaded = p_GdipCreateBitmapFromScan0 && p_GdipGetImageGraphicsContext ? 1 : 0;
    return loaded;
}

/* ---------- the redirected entry points ---------- */
int w32_dc_graphics_image(W32DC *dc, void **bmp);   /* gdi.c */
int w32_dc_from_graphics(void *g);                  /* gdi.c */
void w32_release_graphics_dc(void *g, int hdc);     /* gdi.c */
int w32_bitmap_from_gpbitmap(void *bmp);            /* gdi.c */
void *w32_gpbitmap_copy(int hbm);                   /* gdi.c */

/* A printer's page: libgdiplus's PostScript graphics (a cairo_t after its first field) leaves
 * the visible area 0 x 0; a printer's is its page in device pixels: the surface's extents in
 * points at the graphics' dpi. Noted for GetDeviceCaps on the graphics' DC. */
static struct { void *g; int w, h, dpi; } prn;
static void printer_page(void *g)
{
    void *(*target)(void *) = dlsym(RTLD_DEFAULT, "cairo_get_target");
    int (*type)(void *) = dlsym(RTLD_DEFAULT, "cairo_surface_get_type");
    void *(*create)(void *) = dlsym(RTLD_DEFAULT, "cairo_create");
    void (*extents)(void *, double *, double *, double *, double *) = dlsym(RTLD_DEFAULT, "cairo_clip_extents");
    void (*destroy)(void *) = dlsym(RTLD_DEFAULT, "cairo_destroy");
    float dpi = 0;
    void *ct = ((void **)g)[1];
    if (!target || !type || !create || !extents || !destroy || !p_GdipSetVisibleClip_linux || !ct || type(target(ct)) != 2 /* PS */) return;
    void *c = create(target(ct));
    double x0, y0, x1, y1;
    extents(c, &x0, &y0, &x1, &y1);
    destroy(c);
    p_GdipGetDpiX(g, &dpi);
    GpRect r = { 0, 0, (int)((x1 - x0) * dpi / 72 + 0.5), (int)((y1 - y0) * dpi / 72 + 0.5) };
    p_GdipSetVisibleClip_linux(g, &r);
    prn.g = g; prn.w = r.Width; prn.h = r.Height; prn.dpi = (int)(dpi + 0.5);
}

int w32_printer_page(void *g, int *w, int *h, int *dpi)
{
    if (!g || g != prn.g) return 0;
    *w = prn.w; *h = prn.h; *dpi = prn.dpi;
    return 1;
}

/* GDI+ on a recording DC: the graphics draws on a transparent 32 bpp surface as large as the
 * metafile reaches; its deletion (Graphics.Dispose) records the drawn part in the metafile as an
 * alpha-blended picture, in its place among the GDI records */
typedef struct GpMeta { void *g, *img; int hdc, hbm; struct GpMeta *next; } GpMeta;
static GpMeta *gpmetas;
void meta_extent(W32DC *dc, int *w, int *h);   /* meta.c */
int CreateCompatibleDC(int hdc), SelectObject(int hdc, int h), DeleteDC(int hdc), DeleteObject(int h);
int AlphaBlend(int hd, int x, int y, int w, int h, int hs, int sx, int sy, int sw, int sh, uint32_t blend);

static int meta_graphics(W32DC *dc, void **g)
{
    int w, h, hbm;
    void *bits = NULL, *img = NULL;
    meta_extent(dc, &w, &h);
    if (!(hbm = w32_create_dib(w, h, 32, &bits))) return 2;
    if (p_GdipCreateBitmapFromScan0(w, h, w * 4, 0xE200B /* 32bppPARGB */, bits, &img) || p_GdipGetImageGraphicsContext(img, g)) {
        if (img) p_GdipDisposeImage(img);
        DeleteObject(hbm);
        return 2;
    }
    GpMeta *e = calloc(1, sizeof *e);
    e->g = *g; e->img = img; e->hdc = dc->handle; e->hbm = hbm;
    pthread_mutex_lock(&W32G->lock);
    e->next = gpmetas; gpmetas = e;
    pthread_mutex_unlock(&W32G->lock);
    return 0;
}

W32_EXPORT int GdipDeleteGraphics(void *g)
{
    if (!gdip_load()) return 18;
    GpMeta **pp = &gpmetas, *e;
    pthread_mutex_lock(&W32G->lock);
    while ((e = *pp) && e->g != g) pp = &e->next;
    if (e) *pp = e->next;
    pthread_mutex_unlock(&W32G->lock);
    int st = p_GdipDeleteGraphics(g);
    if (!e) return st;
    p_GdipDisposeImage(e->img);
    W32Bitmap *b = w32_get(e->hbm, W32_BITMAP);
    W32DC *dc = w32_dc(e->hdc);
    int x0 = b->width, y0 = b->height, x1 = -1, y1 = -1;   /* the drawn part: its pixels have alpha */
    for (int y = 0; y < b->height; y++)
        for (int x = 0; x < b->width; x++)
            if (((uint32_t *)(b->bits + (size_t)y * b->stride))[x] >> 24) {
                if (x < x0) x0 = x;
                if (x > x1) x1 = x;
                if (y < y0) y0 = y;
                y1 = y;
            }
    if (dc && dc->meta && x1 >= 0) {
        int mdc = CreateCompatibleDC(0);
        SelectObject(mdc, e->hbm);
        AlphaBlend(e->hdc, x0, y0, x1 - x0 + 1, y1 - y0 + 1, mdc, x0, y0, x1 - x0 + 1, y1 - y0 + 1, 0x01FF0000 /* AC_SRC_ALPHA, 255 */);
        DeleteDC(mdc);
    }
    DeleteObject(e->hbm);
    free(e);
    return st;
}

/* Graphics.FromHdc: a libgdiplus Graphics drawing straight into the DC's pixels; a handle
 * that is not one of our DCs (Mono's printing passes libgdiplus's PostScript context) goes
 * to libgdiplus's own GdipCreateFromHDC, with the printer's page as its visible area */
W32_EXPORT int GdipCreateFromHDC(void *hdc, void **g)
{
    if (!g || !gdip_load()) return 2;
    W32DC *dc = (uintptr_t)hdc <= INT32_MAX ? w32_dc((int)(intptr_t)hdc) : NULL;
    if (!dc) {
        int st = p_GdipCreateFromHDC ? p_GdipCreateFromHDC(hdc, g) : 2;
        if (st == 0) printer_page(*g);
        return st;
    }
    if (dc->meta) return meta_graphics(dc, g);
    void *bmp = NULL;
    if (!w32_dc_graphics_image(dc, &bmp) || !bmp) return 2;
    int st = p_GdipGetImageGraphicsContext(bmp, g);
    /* the GpBitmap stays alive with the bitmap (see gdi.c) */
    return st;
}

/* Graphics.GetHdc: a DC of ours whose drawing lands on the graphics' image */
W32_EXPORT int GdipGetDC(void *g, void **hdc)
{
    if (!g || !hdc || !gdip_load()) return 2;
    int h = w32_dc_from_graphics(g);
    if (!h) return 2;
    *hdc = (void *)(intptr_t)h;
    return 0;
}

W32_EXPORT int GdipReleaseDC(void *g, void *hdc)
{
    if (!g) return 2;
    w32_release_graphics_dc(g, (int)(intptr_t)hdc);
    return 0;
}

/* Image.FromHbitmap: a new GpBitmap holding a copy of our bitmap's pixels */
W32_EXPORT int GdipCreateBitmapFromHBITMAP(void *hbm, void *hpal, void **bmp)
{
    (void)hpal;
    if (!bmp || !gdip_load()) return 2;
    void *b = w32_gpbitmap_copy((int)(intptr_t)hbm);
    if (!b) return 2;
    *bmp = b;
    return 0;
}

/* Bitmap.GetHbitmap: a 32 bpp DIB of ours from the GpBitmap (alpha over bk) */
W32_EXPORT int GdipCreateHBITMAPFromBitmap(void *bmp, void **hbm, uint32_t bk)
{
    (void)bk;
    if (!bmp || !hbm || !gdip_load()) return 2;
    int h = w32_bitmap_from_gpbitmap(bmp);
    if (!h) return 2;
    *hbm = (void *)(intptr_t)h;
    return 0;
}

/* Font.ToHfont under Mono gives the GpFont pointer, cut to 32 bits by the VB
   code's ToInt32: Mono's fonts are noted here (in the state both copies of the
   library share) and GetObjectA answers such a value with the font's LOGFONTA */
W32_EXPORT int GdipCreateFont(void *fam, float size, int style, int unit, void **font)
{
    if (!gdip_load()) return 18;
    int st = p_GdipCreateFont(fam, size, style, unit, font);
    if (st || !font) return st;
    W32Shared *g = W32G;
    pthread_mutex_lock(&g->lock);
    if (g->ngpfonts == g->capgpfonts) g->gpfonts = realloc(g->gpfonts, (g->capgpfonts = g->capgpfonts * 2 + 64) * sizeof(void *));
    g->gpfonts[g->ngpfonts++] = *font;
    pthread_mutex_unlock(&g->lock);
    return st;
}

W32_EXPORT int GdipDeleteFont(void *font)
{
    if (!gdip_load()) return 18;
    W32Shared *g = W32G;
    pthread_mutex_lock(&g->lock);
    for (int i = g->ngpfonts - 1; i >= 0; i--)
        if (g->gpfonts[i] == font) { g->gpfonts[i] = g->gpfonts[--g->ngpfonts]; break; }
    pthread_mutex_unlock(&g->lock);
    return p_GdipDeleteFont(font);
}

int w32_gpfont_logfont(int h, int size, unsigned char *out)
{
    static void *bmp, *gr;
    W32LOGFONTA lf;
    int n = 0;
    if (!gdip_load() || !p_GdipGetLogFontA) return 0;
    pthread_mutex_lock(&W32G->lock);
    if (!gr && p_GdipCreateBitmapFromScan0(1, 1, 0, 0x26200A, NULL, &bmp) == 0) p_GdipGetImageGraphicsContext(bmp, &gr);
    for (int i = W32G->ngpfonts - 1; i >= 0 && gr; i--) {
        if ((uint32_t)(uintptr_t)W32G->gpfonts[i] != (uint32_t)h) continue;
        if (p_GdipGetLogFontA(W32G->gpfonts[i], gr, &lf) == 0) n = sizeof lf;
        break;
    }
    pthread_mutex_unlock(&W32G->lock);
    if (!n || !out) return n;
    if (size < n) n = size;
    memcpy(out, &lf, (size_t)n);
    return n;
}
