/* win32.h - internal header of libwin32.so, the stand-in for the Windows API
 * DLLs (gdi32, user32, kernel32, msimg32, shlwapi, shell32, ole32, olepro32,
 * oleaut32, psapi, hhctrl.ocx, winmm) under Mono on Linux.
 * Shared by win32 (gdi.c, user.c, kernel.c, ...) and meta (meta.c: EMF/WMF).
 *
 * Conventions
 * - Every GDI object is a small integer handle (w32_alloc / w32_get).
 * - Memory whose address VB holds in an Integer comes from w32_lowalloc()
 *   (below 2 GB on x86-64 and arm64).
 * - Pixels: a bitmap keeps its bits exactly as Windows would (DIB layout,
 *   BGR(A), rows padded to 4 bytes, bottom_up when biHeight > 0).
 *   Compatible bitmaps are 32 bpp top-down.
 * - Metafile DCs: a DC whose `meta` is non-NULL records instead of drawing.
 *   For DRAWING entry points (MoveToEx excluded) win32 does, first thing:
 *       if (dc->meta) return meta_<EntryPoint>(dc, <same args after hdc>);
 *   For STATE entry points (SelectObject, SetTextColor, SetBkColor, SetBkMode,
 *   SetTextAlign, SetPolyFillMode, SetROP2, SetMapMode, SetWindowOrgEx,
 *   SetWindowExtEx, SetViewportOrgEx, SetViewportExtEx, SetWorldTransform,
 *   ModifyWorldTransform, SaveDC, RestoreDC, MoveToEx, SetTextCharacterExtra,
 *   SetStretchBltMode, SelectClipRgn, IntersectClipRect, SetGraphicsMode)
 *   win32 first updates the DC state itself (so Get* and text extents keep
 *   working on a metafile DC), then calls  meta_<EntryPoint>(dc, args)  as a
 *   notification to record it; its return value is ignored.
 *   meta.h declares exactly the meta_* functions it implements; the names and
 *   argument lists are those of the entry point with `W32DC *dc` for hdc.
 */
#ifndef W32_WIN32_H
#define W32_WIN32_H

#include <stdint.h>
#include <stddef.h>

#define W32_EXPORT __attribute__((visibility("default")))

typedef int32_t BOOL32;
typedef uint32_t COLORREF;

typedef struct { int32_t left, top, right, bottom; } W32RECT;
typedef struct { int32_t x, y; } W32POINT;
typedef struct { int32_t cx, cy; } W32SIZE;
typedef struct { float eM11, eM12, eM21, eM22, eDx, eDy; } W32XFORM;

/* object types (values as GetObjectType returns them) */
enum {
    W32_PEN = 1, W32_BRUSH = 2, W32_DC = 3, W32_METADC = 4, W32_PAL = 5,
    W32_FONT = 6, W32_BITMAP = 7, W32_REGION = 8, W32_METAFILE = 9,
    W32_MEMDC = 10, W32_EXTPEN = 11, W32_ENHMETADC = 12, W32_ENHMETAFILE = 13
};

/* ---- objects ---- */
typedef struct W32Bitmap {
    int width, height, bpp, stride;   /* stride in bytes, >0 */
    int bottom_up;                    /* 1: row 0 of bits is the bottom row */
    unsigned char *bits;              /* low memory (w32_lowalloc) */
    size_t size;
    int is_dib;                       /* made by CreateDIBSection */
    uint32_t palette[256];            /* for bpp <= 8 (RGBQUAD as 0x00RRGGBB) */
    int ncolors;
    void *gp_bmp;                     /* libgdiplus GpBitmap over bits (32 bpp), cached */
    void *gp_g;                       /* its GpGraphics, cached */
    int stock;                        /* the DCs' default 1x1 bitmap: never freed */
} W32Bitmap;

typedef struct W32Pen {
    int style;          /* PS_* incl. PS_GEOMETRIC/endcap/join bits */
    int width;
    COLORREF color;
    int brush_style;    /* for ExtCreatePen: BS_* */
    int hatch;
    int nstyle; uint32_t user_style[16];
} W32Pen;

typedef struct W32Brush {
    int style;          /* BS_SOLID 0, BS_NULL 1, BS_HATCHED 2, BS_PATTERN 3 */
    COLORREF color;
    int hatch;          /* HS_* */
    int pattern_bitmap; /* handle for BS_PATTERN (copy owned by the brush) */
} W32Brush;

typedef struct W32LOGFONTA {      /* LOGFONTA layout, 60 bytes */
    int32_t lfHeight, lfWidth, lfEscapement, lfOrientation, lfWeight;
    uint8_t lfItalic, lfUnderline, lfStrikeOut, lfCharSet;
    uint8_t lfOutPrecision, lfClipPrecision, lfQuality, lfPitchAndFamily;
    char lfFaceName[32];
} W32LOGFONTA;

typedef struct W32Font {
    W32LOGFONTA lf;
    void *gpfont;       /* GpFont* (libgdiplus), made on demand, size in px */
} W32Font;

/* region: rows top..bottom-1, each row a sorted list of [x0,x1) spans */
typedef struct W32Span { int n; int cap; int32_t *x; /* 2n ints */ } W32Span;
typedef struct W32Region {
    int top, bottom;    /* empty when top >= bottom */
    W32Span *rows;      /* bottom-top entries */
} W32Region;

typedef struct W32Palette { int n; uint32_t entries[256]; } W32Palette;

/* path recorded in logical coordinates */
typedef struct W32Path {
    int n, cap;
    W32POINT *pt;
    uint8_t *type;      /* PT_MOVETO 6, PT_LINETO 2, PT_BEZIERTO 4, |PT_CLOSEFIGURE 1 */
    int active;         /* between BeginPath and EndPath */
    int closed;         /* EndPath done, path available */
} W32Path;

typedef struct W32DCState {
    int bitmap, pen, brush, font, palette;
    COLORREF text_color, bk_color;
    int bk_mode, rop2, poly_fill_mode, stretch_mode, text_align, map_mode,
        graphics_mode, char_extra;
    W32POINT cur;
    W32POINT win_org, win_ext, vp_org, vp_ext;
    W32XFORM world;
    W32Region *clip;    /* owned copy in device coordinates; NULL = none */
} W32DCState;

typedef struct W32DC {
    int handle;
    int kind;           /* W32_MEMDC, W32_DC (screen/window), W32_METADC, W32_ENHMETADC */
    W32DCState s;
    W32DCState *saved; int nsaved, capsaved;
    W32Path path;
    void *meta;         /* non-NULL: recording DC (owned by meta.c) */
    void *gp_graphics;  /* GpGraphics* this DC came from (GdipGetDC), or NULL */
    int own_bitmap;     /* bitmap made for this DC (GetDC screen / GdipGetDC) */
    int prn_w, prn_h, prn_dpi; /* a printer's page (GdipGetDC on its graphics): pixels, dpi; else 0 */
} W32DC;

typedef struct W32Obj { int type; void *p; } W32Obj;

/* ---- handle table (handle.c) ---- */
int   w32_alloc(int type, void *p);        /* returns new handle (>0) */
void *w32_get(int h, int type);            /* NULL if not that type (W32_DC matches any DC kind) */
int   w32_type(int h);                     /* 0 if no such handle */
void  w32_free_handle(int h);              /* drops the table entry only */
W32DC *w32_dc(int hdc);                    /* any DC kind, or NULL */

/* ---- low memory (kernel.c) ---- */
void *w32_lowalloc(size_t n);              /* zeroed, address < 2 GB */
void  w32_lowfree(void *p, size_t n);

/* ---- bitmaps / DC helpers (gdi.c) ---- */
W32Bitmap *w32_new_bitmap(int w, int h, int bpp, int bottom_up); /* bits zeroed */
void  w32_delete_bitmap(W32Bitmap *b);
W32DC *w32_new_dc(int kind);               /* stock objects selected, 1x1 bitmap */
void  w32_lp_to_dp(W32DC *dc, double x, double y, double *ox, double *oy);

/* regions (region.c) */
W32Region *rgn_new_empty(void);
W32Region *rgn_new_rect(int l, int t, int r, int b);
W32Region *rgn_new_polygon(const W32POINT *pts, const int *counts, int npolys, int winding);
W32Region *rgn_copy(const W32Region *r);
void rgn_free(W32Region *r);
int  rgn_combine(W32Region *dst, const W32Region *a, const W32Region *b, int mode); /* returns NULLREGION/SIMPLEREGION/COMPLEXREGION */
int  rgn_contains(const W32Region *r, int x, int y);
int  rgn_box(const W32Region *r, W32RECT *box);   /* returns region kind */
void rgn_offset(W32Region *r, int dx, int dy);
W32Region *rgn_new_roundrect(int l, int t, int r, int b, int rw, int rh, int ellipse);

/* ---- exported for the other stand-ins (libimgextn.so, libimgctl.so) ---- */
typedef struct W32Surface {
    int width, height, bpp, stride, bottom_up;
    unsigned char *bits;
    int hbitmap;
} W32Surface;
/* pixel surface of the bitmap selected into hdc; returns 1 on success */
W32_EXPORT int w32_dc_surface(int hdc, W32Surface *out);
/* pixel surface of a bitmap handle; returns 1 on success */
W32_EXPORT int w32_bitmap_surface(int hbm, W32Surface *out);
/* new top-down DIB (bpp 24 or 32), *bits gets its low-memory pixels; returns hbitmap */
W32_EXPORT int w32_create_dib(int w, int h, int bpp, void **bits);
/* flush pending libgdiplus drawing into the bitmap's bits (call before reading) */
W32_EXPORT void w32_flush(int hdc);
/* BitBlt by a name of this library's own: libgdiplus, loaded first and globally, exports a BitBlt too */
W32_EXPORT int w32_bitblt(int hd, int x, int y, int w, int h, int hs, int sx, int sy, uint32_t rop);

#endif
