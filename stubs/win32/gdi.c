/* gdi.c - part of libwin32.so, the stand-in for gdi32 (and msimg32): device
 * contexts, pens, brushes, fonts, bitmaps and DIB sections with real pixels,
 * regions, clipping, blits (BitBlt, StretchBlt - averaging in HALFTONE mode -,
 * PatBlt, AlphaBlend, TransparentBlt, GradientFill), GetDIBits/SetDIBits, and
 * the helpers behind the GDI+ redirect (gdip.c). Drawing itself is in draw.c. */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <math.h>
#include "win32.h"
#include "shared.h"
#include "gdip.h"
#include "meta.h"
#include "util.h"
#include "gdi_int.h"

/* ---------------- bitmaps ---------------- */
W32Bitmap *w32_new_bitmap(int w, int h, int bpp, int bottom_up)
{
    if (w <= 0 || h <= 0 || w > 32767 || h > 32767) return NULL;
    W32Bitmap *b = calloc(1, sizeof *b);
    b->width = w; b->height = h; b->bpp = bpp; b->bottom_up = bottom_up;
    b->stride = ((w * bpp + 31) / 32) * 4;
    b->size = (size_t)b->stride * (size_t)h;
    b->bits = w32_lowalloc(b->size);
    if (!b->bits) { free(b); return NULL; }
    if (bpp == 1) { b->palette[0] = 0; b->palette[1] = 0xffffff; b->ncolors = 2; }
    return b;
}

void w32_delete_bitmap(W32Bitmap *b)
{
    if (!b || b->stock) return;
    if (b->gp_g) p_GdipDeleteGraphics(b->gp_g);
    if (b->gp_bmp) p_GdipDisposeImage(b->gp_bmp);
    w32_lowfree(b->bits, b->size);
    free(b);
}

unsigned char *bm_row(W32Bitmap *b, int y)
{
    return b->bits + (size_t)(b->bottom_up ? b->height - 1 - y : y) * b->stride;
}

/* 0xAARRGGBB (alpha only meaningful for 32 bpp) */
uint32_t bm_get(W32Bitmap *b, int x, int y)
{
    unsigned char *r = bm_row(b, y);
    switch (b->bpp) {
    case 32: return ((uint32_t *)r)[x];
    case 24: return 0xff000000u | r[3 * x] | (r[3 * x + 1] << 8) | (r[3 * x + 2] << 16);
    case 16: { uint16_t v = ((uint16_t *)r)[x];
        uint32_t R = (v >> 10) & 31, G = (v >> 5) & 31, B = v & 31;
        return 0xff000000u | (((R << 3) | (R >> 2)) << 16) | (((G << 3) | (G >> 2)) << 8) | ((B << 3) | (B >> 2)); }
    case 8: return 0xff000000u | b->palette[r[x]];
    case 4: return 0xff000000u | b->palette[(r[x / 2] >> (x & 1 ? 0 : 4)) & 15];
    case 1: return 0xff000000u | b->palette[(r[x / 8] >> (7 - (x & 7))) & 1];
    }
    return 0;
}

static int nearest_index(W32Bitmap *b, uint32_t c)
{
    int best = 0; long bd = 1L << 30;
    int n = b->ncolors ? b->ncolors : (1 << b->bpp);
    for (int i = 0; i < n && i < 256; i++) {
        long dr = (long)((c >> 16) & 255) - ((b->palette[i] >> 16) & 255);
        long dg = (long)((c >> 8) & 255) - ((b->palette[i] >> 8) & 255);
        long db = (long)(c & 255) - (b->palette[i] & 255);
        long d = dr * dr + dg * dg + db * db;
        if (d < bd) { bd = d; best = i; }
    }
    return best;
}

void bm_set(W32Bitmap *b, int x, int y, uint32_t c)
{
    unsigned char *r = bm_row(b, y);
    switch (b->bpp) {
    case 32: ((uint32_t *)r)[x] = c; break;
    case 24: r[3 * x] = c & 255; r[3 * x + 1] = (c >> 8) & 255; r[3 * x + 2] = (c >> 16) & 255; break;
    case 16: ((uint16_t *)r)[x] = (uint16_t)((((c >> 19) & 31) << 10) | (((c >> 11) & 31) << 5) | ((c >> 3) & 31)); break;
    case 8: r[x] = (unsigned char)nearest_index(b, c); break;
    case 4: { int i = nearest_index(b, c); if (x & 1) r[x / 2] = (r[x / 2] & 0xf0) | i; else r[x / 2] = (r[x / 2] & 0x0f) | (i << 4); } break;
    case 1: { int i = nearest_index(b, c); if (i) r[x / 8] |= 0x80 >> (x & 7); else r[x / 8] &= ~(0x80 >> (x & 7)); } break;
    }
}

/* ---------------- stock objects ---------------- */
static W32Bitmap *default_bitmap;
static int default_bitmap_h;

static int make_stock(int i)
{
    if (W32G->stock[i]) return W32G->stock[i];
    int h = 0;
    W32Brush *br; W32Pen *pn; W32Font *f;
    switch (i) {
    case 0: case 1: case 2: case 3: case 4: case 5: case 18: {
        static const COLORREF c[] = { 0xffffff, 0xc0c0c0, 0x808080, 0x404040, 0 };
        br = calloc(1, sizeof *br);
        if (i == 5) br->style = 1; else if (i == 18) br->color = 0xffffff; else br->color = c[i];
        h = w32_alloc(W32_BRUSH, br); break; }
    case 6: case 7: case 8: case 19:
        pn = calloc(1, sizeof *pn);
        pn->style = i == 8 ? 5 : 0; pn->color = i == 6 ? 0xffffff : 0;
        h = w32_alloc(W32_PEN, pn); break;
    case 10: case 11: case 12: case 13: case 14: case 16: case 17:
        f = calloc(1, sizeof *f);
        f->lf.lfHeight = (i == 17) ? -12 : 16; f->lf.lfWeight = (i == 13) ? 700 : 400;
        strcpy(f->lf.lfFaceName, (i == 10 || i == 11 || i == 16) ? "Courier New" : (i == 17 ? "MS UI Gothic" : "System"));
        h = w32_alloc(W32_FONT, f); break;
    case 15: { W32Palette *p = calloc(1, sizeof *p); p->n = 20; h = w32_alloc(W32_PAL, p); break; }
    default: return 0;
    }
    W32G->stock[i] = h;
    return h;
}

int is_stock(int h)
{
    for (int i = 0; i < 20; i++) if (W32G->stock[i] && W32G->stock[i] == h) return 1;
    return h == default_bitmap_h && h;
}

W32_EXPORT int GetStockObject(int i)
{
    if (i < 0 || i >= 20) return 0;
    pthread_mutex_lock(&W32G->lock);
    int h = make_stock(i);
    pthread_mutex_unlock(&W32G->lock);
    return h;
}

static int get_default_bitmap(void)
{
    if (!default_bitmap_h) {
        default_bitmap = w32_new_bitmap(1, 1, 32, 0);
        default_bitmap->stock = 1;
        default_bitmap_h = w32_alloc(W32_BITMAP, default_bitmap);
    }
    return default_bitmap_h;
}

/* ---------------- DCs ---------------- */
static void state_init(W32DCState *s)
{
    memset(s, 0, sizeof *s);
    s->bitmap = get_default_bitmap();
    s->pen = GetStockObject(7);
    s->brush = GetStockObject(0);
    s->font = GetStockObject(13);
    s->palette = GetStockObject(15);
    s->text_color = 0; s->bk_color = 0xffffff;
    s->bk_mode = 2; s->rop2 = 13; s->poly_fill_mode = 1; s->stretch_mode = 1;
    s->map_mode = 1; s->graphics_mode = 1;
    s->win_ext.x = s->win_ext.y = s->vp_ext.x = s->vp_ext.y = 1;
    s->world.eM11 = s->world.eM22 = 1;
}

W32DC *w32_new_dc(int kind)
{
    W32DC *dc = calloc(1, sizeof *dc);
    dc->kind = kind;
    state_init(&dc->s);
    dc->handle = w32_alloc(kind, dc);
    return dc;
}

W32_EXPORT int CreateCompatibleDC(int hdc)
{
    (void)hdc;
    return w32_new_dc(W32_MEMDC)->handle;
}

static void free_dc(W32DC *dc)
{
    rgn_free(dc->s.clip);
    for (int i = 0; i < dc->nsaved; i++) rgn_free(dc->saved[i].clip);
    free(dc->saved);
    free(dc->path.pt); free(dc->path.type);
    if (dc->own_bitmap) {
        W32Bitmap *b = w32_get(dc->own_bitmap, W32_BITMAP);
        w32_delete_bitmap(b);
        w32_free_handle(dc->own_bitmap);
    }
    w32_free_handle(dc->handle);
    free(dc);
}

W32_EXPORT int DeleteDC(int hdc)
{
    W32DC *dc = w32_dc(hdc);
    if (!dc) return 0;
    if (dc->gp_graphics) return 1;   /* owned by a Graphics: GdipReleaseDC frees it */
    if (dc->meta) meta_dc_deleted(dc);   /* recording DC dropped without Close* */
    free_dc(dc);
    return 1;
}

/* device units per logical unit, as a full matrix: device = M(logical) */
void dc_matrix(W32DC *dc, double m[6])
{
    W32DCState *s = &dc->s;
    double sx = 1, sy = 1;
    switch (s->map_mode) {
    case 2: sx = 96.0 / 254.0; sy = -sx; break;     /* MM_LOMETRIC */
    case 3: sx = 96.0 / 2540.0; sy = -sx; break;    /* MM_HIMETRIC */
    case 4: sx = 96.0 / 100.0; sy = -sx; break;     /* MM_LOENGLISH */
    case 5: sx = 96.0 / 1000.0; sy = -sx; break;    /* MM_HIENGLISH */
    case 6: sx = 96.0 / 1440.0; sy = -sx; break;    /* MM_TWIPS */
    case 7: case 8:
        sx = s->win_ext.x ? (double)s->vp_ext.x / s->win_ext.x : 1;
        sy = s->win_ext.y ? (double)s->vp_ext.y / s->win_ext.y : 1;
        if (s->map_mode == 7) {   /* isotropic: same magnitude, smaller one */
            double ax = fabs(sx), ay = fabs(sy), a = ax < ay ? ax : ay;
            sx = sx < 0 ? -a : a; sy = sy < 0 ? -a : a;
        }
        break;
    }
    const W32XFORM *w = &s->world;
    m[0] = w->eM11 * sx; m[1] = w->eM12 * sy;
    m[2] = w->eM21 * sx; m[3] = w->eM22 * sy;
    m[4] = (w->eDx - s->win_org.x) * sx + s->vp_org.x;
    m[5] = (w->eDy - s->win_org.y) * sy + s->vp_org.y;
}

void w32_lp_to_dp(W32DC *dc, double x, double y, double *ox, double *oy)
{
    double m[6];
    dc_matrix(dc, m);
    *ox = m[0] * x + m[2] * y + m[4];
    *oy = m[1] * x + m[3] * y + m[5];
}

W32Bitmap *dc_bitmap(W32DC *dc) { return w32_get(dc->s.bitmap, W32_BITMAP); }

W32_EXPORT int SelectObject(int hdc, int h)
{
    W32DC *dc = w32_dc(hdc);
    if (!dc) return 0;
    int t = w32_type(h), old = 0;
    switch (t) {
    case W32_PEN: case W32_EXTPEN: old = dc->s.pen; dc->s.pen = h; break;
    case W32_BRUSH: old = dc->s.brush; dc->s.brush = h; break;
    case W32_FONT: old = dc->s.font; dc->s.font = h; break;
    case W32_BITMAP:
        if (dc->meta) return 0;
        old = dc->s.bitmap; dc->s.bitmap = h; break;
    case W32_REGION: {   /* selecting a region = SelectClipRgn, returns region kind */
        W32Region *r = w32_get(h, W32_REGION);
        rgn_free(dc->s.clip);
        dc->s.clip = rgn_copy(r);
        old = rgn_box(dc->s.clip, NULL);
        break; }
    default: return 0;
    }
    if (dc->meta) meta_SelectObject(dc, h);
    return old;
}

/* GetCurrentObject: the object of kind OBJ_PEN 1, OBJ_BRUSH 2, OBJ_PAL 5, OBJ_FONT 6 or
   OBJ_BITMAP 7 selected into the DC. */
W32_EXPORT int GetCurrentObject(int hdc, int type)
{
    W32DC *dc = w32_dc(hdc);
    if (!dc) return 0;
    switch (type) {
    case 1: return dc->s.pen;
    case 2: return dc->s.brush;
    case 5: return dc->s.palette;
    case 6: return dc->s.font;
    case 7: return dc->s.bitmap;
    }
    return 0;
}

W32_EXPORT int GetObjectType(int h)
{
    int t = w32_type(h);
    if (!t) t = meta_alias_type(h);   /* a Metafile.GetHenhmetafile value (meta.c) */
    return t;
}

W32_EXPORT int SaveDC(int hdc)
{
    W32DC *dc = w32_dc(hdc);
    if (!dc) return 0;
    if (dc->nsaved == dc->capsaved) {
        dc->capsaved = dc->capsaved ? dc->capsaved * 2 : 8;
        dc->saved = realloc(dc->saved, sizeof(W32DCState) * (size_t)dc->capsaved);
    }
    dc->saved[dc->nsaved] = dc->s;
    dc->saved[dc->nsaved].clip = dc->s.clip ? rgn_copy(dc->s.clip) : NULL;
    dc->nsaved++;
    if (dc->meta) meta_SaveDC(dc);
    return dc->nsaved;
}

W32_EXPORT int RestoreDC(int hdc, int n)
{
    W32DC *dc = w32_dc(hdc);
    if (!dc) return 0;
    int idx = n < 0 ? dc->nsaved + n : n - 1;
    if (idx < 0 || idx >= dc->nsaved) return 0;
    rgn_free(dc->s.clip);
    dc->s = dc->saved[idx];
    for (int i = idx + 1; i < dc->nsaved; i++) rgn_free(dc->saved[i].clip);
    dc->nsaved = idx;
    if (dc->meta) meta_RestoreDC(dc, n);
    return 1;
}

/* ---- simple state ---- */
#define STATE_SET(Name, field, type, NOTE) \
W32_EXPORT int Name(int hdc, type v) { \
    W32DC *dc = w32_dc(hdc); if (!dc) return 0; \
    int old = (int)dc->s.field; dc->s.field = v; NOTE; return old; }
STATE_SET(SetTextColor, text_color, COLORREF, if (dc->meta) meta_SetTextColor(dc, v))
STATE_SET(SetBkColor, bk_color, COLORREF, if (dc->meta) meta_SetBkColor(dc, v))
STATE_SET(SetBkMode, bk_mode, int, if (dc->meta) meta_SetBkMode(dc, v))
STATE_SET(SetTextAlign, text_align, int, if (dc->meta) meta_SetTextAlign(dc, (uint32_t)v))
STATE_SET(SetPolyFillMode, poly_fill_mode, int, if (dc->meta) meta_SetPolyFillMode(dc, v))
STATE_SET(SetROP2, rop2, int, if (dc->meta) meta_SetROP2(dc, v))
STATE_SET(SetStretchBltMode, stretch_mode, int, if (dc->meta) meta_SetStretchBltMode(dc, v))
STATE_SET(SetTextCharacterExtra, char_extra, int, if (dc->meta) meta_SetTextCharacterExtra(dc, v))
STATE_SET(SetGraphicsMode, graphics_mode, int, if (dc->meta) meta_SetGraphicsMode(dc, v))

W32_EXPORT int SetMapMode(int hdc, int mode)
{
    W32DC *dc = w32_dc(hdc); if (!dc) return 0;
    int old = dc->s.map_mode; dc->s.map_mode = mode;
    if (mode == 1) { dc->s.win_ext.x = dc->s.win_ext.y = dc->s.vp_ext.x = dc->s.vp_ext.y = 1; }
    if (dc->meta) meta_SetMapMode(dc, mode);
    return old;
}

#define STATE_GET(Name, expr) W32_EXPORT int Name(int hdc) { W32DC *dc = w32_dc(hdc); return dc ? (int)(expr) : 0; }
STATE_GET(GetTextColor, dc->s.text_color)
STATE_GET(GetBkColor, dc->s.bk_color)
STATE_GET(GetBkMode, dc->s.bk_mode)
STATE_GET(GetStretchBltMode, dc->s.stretch_mode)
STATE_GET(GetTextCharacterExtra, dc->s.char_extra)
STATE_GET(GetTextAlign, dc->s.text_align)
STATE_GET(GetMapMode, dc->s.map_mode)

#define ORGEXT(Name, field, NOTE) \
W32_EXPORT int Name(int hdc, int x, int y, W32POINT *old) { \
    W32DC *dc = w32_dc(hdc); if (!dc) return 0; \
    if (old) *old = dc->s.field; \
    dc->s.field.x = x; dc->s.field.y = y; NOTE; return 1; }
ORGEXT(SetWindowOrgEx, win_org, if (dc->meta) meta_SetWindowOrgEx(dc, x, y))
ORGEXT(SetViewportOrgEx, vp_org, if (dc->meta) meta_SetViewportOrgEx(dc, x, y))

W32_EXPORT int SetWindowExtEx(int hdc, int x, int y, W32SIZE *old)
{
    W32DC *dc = w32_dc(hdc); if (!dc) return 0;
    if (old) { old->cx = dc->s.win_ext.x; old->cy = dc->s.win_ext.y; }
    if (dc->s.map_mode == 7 || dc->s.map_mode == 8) { if (x && y) { dc->s.win_ext.x = x; dc->s.win_ext.y = y; } }
    if (dc->meta) meta_SetWindowExtEx(dc, x, y);
    return 1;
}

W32_EXPORT int SetViewportExtEx(int hdc, int x, int y, W32SIZE *old)
{
    W32DC *dc = w32_dc(hdc); if (!dc) return 0;
    if (old) { old->cx = dc->s.vp_ext.x; old->cy = dc->s.vp_ext.y; }
    if (dc->s.map_mode == 7 || dc->s.map_mode == 8) { if (x && y) { dc->s.vp_ext.x = x; dc->s.vp_ext.y = y; } }
    if (dc->meta) meta_SetViewportExtEx(dc, x, y);
    return 1;
}

W32_EXPORT int SetWorldTransform(int hdc, const W32XFORM *xf)
{
    W32DC *dc = w32_dc(hdc); if (!dc || !xf) return 0;
    dc->s.world = *xf;
    if (dc->meta) meta_SetWorldTransform(dc, xf);
    return 1;
}

static void xform_mul(W32XFORM *r, const W32XFORM *a, const W32XFORM *b) /* r = a then b */
{
    W32XFORM t;
    t.eM11 = a->eM11 * b->eM11 + a->eM12 * b->eM21;
    t.eM12 = a->eM11 * b->eM12 + a->eM12 * b->eM22;
    t.eM21 = a->eM21 * b->eM11 + a->eM22 * b->eM21;
    t.eM22 = a->eM21 * b->eM12 + a->eM22 * b->eM22;
    t.eDx = a->eDx * b->eM11 + a->eDy * b->eM21 + b->eDx;
    t.eDy = a->eDx * b->eM12 + a->eDy * b->eM22 + b->eDy;
    *r = t;
}

W32_EXPORT int ModifyWorldTransform(int hdc, const W32XFORM *xf, int mode)
{
    W32DC *dc = w32_dc(hdc); if (!dc) return 0;
    static const W32XFORM id = { 1, 0, 0, 1, 0, 0 };
    if (mode == 1) dc->s.world = id;                                   /* MWT_IDENTITY */
    else if (!xf) return 0;
    else if (mode == 2) xform_mul(&dc->s.world, xf, &dc->s.world);     /* MWT_LEFTMULTIPLY */
    else if (mode == 3) xform_mul(&dc->s.world, &dc->s.world, xf);     /* MWT_RIGHTMULTIPLY */
    else if (mode == 4) dc->s.world = *xf;
    if (dc->meta) meta_ModifyWorldTransform(dc, xf, mode);
    return 1;
}

W32_EXPORT int CombineTransform(W32XFORM *out, const W32XFORM *a, const W32XFORM *b)
{
    if (!out || !a || !b) return 0;
    xform_mul(out, a, b);
    return 1;
}

W32_EXPORT int GetCurrentPositionEx(int hdc, W32POINT *pt)
{
    W32DC *dc = w32_dc(hdc); if (!dc) return 0;
    if (pt) *pt = dc->s.cur;
    return 1;
}

W32_EXPORT int MoveToEx(int hdc, int x, int y, uintptr_t oldp)
{
    W32DC *dc = w32_dc(hdc); if (!dc) return 0;
    W32POINT *old = P(oldp);
    if (old) *old = dc->s.cur;
    dc->s.cur.x = x; dc->s.cur.y = y;
    if (dc->path.active) path_add(dc, x, y, 6);
    if (dc->meta) meta_MoveToEx(dc, x, y);
    return 1;
}

W32_EXPORT int GetDeviceCaps(int hdc, int idx)
{
    W32DC *dc = w32_dc(hdc);
    if (dc && dc->prn_dpi) switch (idx) {   /* a printer: its page, no unprintable margin */
    case 2: return 2;                       /* TECHNOLOGY: DT_RASPRINTER */
    case 4: case 6: return (int)((idx == 4 ? dc->prn_w : dc->prn_h) * 25.4 / dc->prn_dpi + 0.5);
    case 8: case 110: return dc->prn_w;     /* HORZRES, PHYSICALWIDTH */
    case 10: case 111: return dc->prn_h;    /* VERTRES, PHYSICALHEIGHT */
    case 88: case 90: return dc->prn_dpi;   /* LOGPIXELSX/Y */
    case 112: case 113: return 0;           /* PHYSICALOFFSETX/Y */
    }
    switch (idx) {
    case 2: return 0x400;       /* DRIVERVERSION */
    case 4: return 508;         /* HORZSIZE mm */
    case 6: return 286;         /* VERTSIZE mm */
    case 8: return 1920;        /* HORZRES */
    case 10: return 1080;       /* VERTRES */
    case 12: return 32;         /* BITSPIXEL */
    case 14: return 1;          /* PLANES */
    case 24: return -1;         /* NUMCOLORS */
    case 88: return 96;         /* LOGPIXELSX */
    case 90: return 96;         /* LOGPIXELSY */
    case 104: return 0;         /* SIZEPALETTE */
    case 108: return 24;        /* COLORRES */
    case 110: return 1920;      /* PHYSICALWIDTH */
    case 111: return 1080;      /* PHYSICALHEIGHT */
    case 116: return 60;        /* VREFRESH */
    case 117: return 1920;      /* DESKTOPVERTRES-ish */
    case 118: return 1080;
    case 38: return 0x7e99;     /* RASTERCAPS */
    default: return 0;
    }
}

/* ---------------- pens, brushes, fonts ---------------- */
W32_EXPORT int CreatePen(int style, int width, COLORREF color)
{
    W32Pen *p = calloc(1, sizeof *p);
    p->style = style; p->width = width < 0 ? 0 : width; p->color = color & 0xffffff;
    return w32_alloc(W32_PEN, p);
}

/* ExtCreatePen(style, width, LOGBRUSH*, nstyle, DWORD *style) */
W32_EXPORT int ExtCreatePen(int style, int width, const int32_t *lb, int nstyle, uintptr_t lpstyle)
{
    W32Pen *p = calloc(1, sizeof *p);
    p->style = style; p->width = width < 0 ? 0 : width;
    if (lb) { p->brush_style = lb[0]; p->color = (COLORREF)lb[1] & 0xffffff; p->hatch = lb[2]; }
    const uint32_t *us = P(lpstyle);
    if ((style & 15) == 7 && us && nstyle > 0) {
        p->nstyle = nstyle > 16 ? 16 : nstyle;
        memcpy(p->user_style, us, sizeof(uint32_t) * (size_t)p->nstyle);
    }
    return w32_alloc(W32_EXTPEN, p);
}

W32_EXPORT int CreateSolidBrush(COLORREF c)
{
    W32Brush *b = calloc(1, sizeof *b);
    b->style = 0; b->color = c & 0xffffff;
    return w32_alloc(W32_BRUSH, b);
}

W32_EXPORT int CreateHatchBrush(int hatch, COLORREF c)
{
    W32Brush *b = calloc(1, sizeof *b);
    b->style = 2; b->hatch = hatch; b->color = c & 0xffffff;
    return w32_alloc(W32_BRUSH, b);
}

W32_EXPORT int CreateBrushIndirect(const int32_t *lb)
{
    if (!lb) return 0;
    W32Brush *b = calloc(1, sizeof *b);
    b->style = lb[0]; b->color = (COLORREF)lb[1] & 0xffffff; b->hatch = lb[2];
    if (b->style == 3) { b->pattern_bitmap = lb[2]; }
    return w32_alloc(W32_BRUSH, b);
}

W32_EXPORT int CreatePatternBrush(int hbm)
{
    W32Bitmap *src = w32_get(hbm, W32_BITMAP);
    if (!src) return 0;
    W32Brush *b = calloc(1, sizeof *b);
    b->style = 3;
    W32Bitmap *copy = w32_new_bitmap(src->width, src->height, 32, 0);
    if (copy) {
        for (int y = 0; y < src->height; y++)
            for (int x = 0; x < src->width; x++) bm_set(copy, x, y, bm_get(src, x, y));
        b->pattern_bitmap = w32_alloc(W32_BITMAP, copy);
    }
    return w32_alloc(W32_BRUSH, b);
}

W32_EXPORT int CreateFontIndirectA(const W32LOGFONTA *lf)
{
    if (!lf) return 0;
    W32Font *f = calloc(1, sizeof *f);
    f->lf = *lf;
    f->lf.lfFaceName[31] = 0;
    return w32_alloc(W32_FONT, f);
}

W32_EXPORT int DeleteObject(int h)
{
    int t = w32_type(h);
    if (!t) return meta_delete_handle(h);   /* 0 unless a Metafile.GetHenhmetafile value */
    if (is_stock(h)) return 1;
    if (t == W32_ENHMETAFILE || t == W32_METAFILE) return meta_delete_handle(h);
    void *p = w32_get(h, t);
    switch (t) {
    case W32_BITMAP: w32_delete_bitmap(p); break;
    case W32_REGION: rgn_free(p); break;
    case W32_FONT: font_release(p); free(p); break;
    case W32_BRUSH: {
        W32Brush *b = p;
        if (b->style == 3 && b->pattern_bitmap && w32_type(b->pattern_bitmap) == W32_BITMAP) {
            /* the copy made by CreatePatternBrush belongs to the brush */
        }
        free(p); break; }
    case W32_PEN: case W32_EXTPEN: case W32_PAL: free(p); break;
    default: return 0;   /* DCs and metafiles are not objects here */
    }
    w32_free_handle(h);
    return 1;
}

static int put_bitmap_info(W32Bitmap *b, int size, unsigned char *out)
{
    /* BITMAP (24 bytes, 32-bit layout) then, for DIBSECTION, the header */
    unsigned char buf[84];
    memset(buf, 0, sizeof buf);
    int32_t *i = (int32_t *)buf;
    i[0] = 0; i[1] = b->width; i[2] = b->height; i[3] = b->stride;
    uint16_t *w = (uint16_t *)(buf + 16); w[0] = 1; w[1] = (uint16_t)b->bpp;
    i[5] = b->is_dib ? (int32_t)(uintptr_t)b->bits : 0;
    int n = 24;
    if (b->is_dib && size >= 84) {
        int32_t *h = (int32_t *)(buf + 24);
        h[0] = 40; h[1] = b->width; h[2] = b->bottom_up ? b->height : -b->height;
        uint16_t *hw = (uint16_t *)(buf + 36); hw[0] = 1; hw[1] = (uint16_t)b->bpp;
        h[4] = 0; h[5] = (int32_t)b->size;
        n = 84;
    }
    if (!out) return n;
    if (size < n) n = size < 24 ? size : (size < 84 ? 24 : 84);
    memcpy(out, buf, (size_t)n);
    return n;
}

int w32_gpfont_logfont(int h, int size, unsigned char *out);   /* gdip.c: Font.ToHfont values */

static int get_object(int h, int size, unsigned char *out)
{
    int t = w32_type(h);
    if (!t) return w32_gpfont_logfont(h, size, out);
    void *p = w32_get(h, t);
    if (!p) return 0;
    switch (t) {
    case W32_BITMAP: return put_bitmap_info(p, size, out);
    case W32_PEN: {
        W32Pen *pn = p; int32_t lp[4] = { pn->style, pn->width, 0, (int32_t)pn->color };
        if (!out) return 16;
        int n = size < 16 ? size : 16; memcpy(out, lp, (size_t)n); return n; }
    case W32_EXTPEN: {
        W32Pen *pn = p; int32_t ep[6] = { pn->style, pn->width, pn->brush_style, (int32_t)pn->color, pn->hatch, pn->nstyle };
        if (!out) return 24 + 4 * pn->nstyle;
        int n = size < 24 ? size : 24; memcpy(out, ep, (size_t)n); return n; }
    case W32_BRUSH: {
        W32Brush *b = p; int32_t lb[3] = { b->style, (int32_t)b->color, b->style == 3 ? b->pattern_bitmap : b->hatch };
        if (!out) return 12;
        int n = size < 12 ? size : 12; memcpy(out, lb, (size_t)n); return n; }
    case W32_FONT: {
        if (!out) return 60;
        int n = size < 60 ? size : 60; memcpy(out, &((W32Font *)p)->lf, (size_t)n); return n; }
    case W32_PAL: if (out && size >= 2) *(uint16_t *)out = (uint16_t)((W32Palette *)p)->n; return 2;
    }
    return 0;
}

W32_EXPORT int GetObjectA(int h, int size, uintptr_t out) { return get_object(h, size, P(out)); }
W32_EXPORT int GetObject(int h, int size, uintptr_t out) { return get_object(h, size, P(out)); }
W32_EXPORT int GetObjectW(intptr_t h, int size, uintptr_t out) { return get_object((int)h, size, P(out)); }

/* ---------------- bitmaps ---------------- */
W32_EXPORT int CreateCompatibleBitmap(int hdc, int w, int h)
{
    W32DC *dc = w32_dc(hdc);
    int bpp = 32;
    if (dc && dc->kind == W32_MEMDC) { W32Bitmap *cur = dc_bitmap(dc); if (cur && cur->bpp == 1 && !cur->stock) bpp = 1; }
    if (w <= 0 || h <= 0) { return get_default_bitmap(); }
    W32Bitmap *b = w32_new_bitmap(w, h, bpp, 0);
    return b ? w32_alloc(W32_BITMAP, b) : 0;
}

W32_EXPORT int CreateBitmap(int w, int h, int planes, int bpp, uintptr_t lpbits)
{
    (void)planes;
    if (bpp != 1 && bpp != 4 && bpp != 8 && bpp != 16 && bpp != 24 && bpp != 32) bpp = 32;
    W32Bitmap *b = w32_new_bitmap(w, h, bpp, 0);
    if (!b) return 0;
    const unsigned char *src = P(lpbits);
    if (src) {   /* CreateBitmap rows are WORD aligned */
        int sstride = ((w * bpp + 15) / 16) * 2;
        for (int y = 0; y < h; y++) memcpy(b->bits + (size_t)y * b->stride, src + (size_t)y * sstride, (size_t)sstride);
    }
    return w32_alloc(W32_BITMAP, b);
}

static W32Bitmap *bitmap_from_header(const int32_t *bih, int *out_bottom_up)
{
    int w = bih[1], h = bih[2];
    int bpp = ((const uint16_t *)bih)[7];
    int bu = h > 0;
    if (h < 0) h = -h;
    if (out_bottom_up) *out_bottom_up = bu;
    if (bpp == 0) bpp = 32;
    W32Bitmap *b = w32_new_bitmap(w, h, bpp, bu);
    if (b && bpp <= 8) {
        const uint32_t *pal = (const uint32_t *)((const unsigned char *)bih + bih[0]);
        int n = bih[9] ? bih[9] : (1 << bpp);
        if (n > 256) n = 256;
        for (int i = 0; i < n; i++) b->palette[i] = pal[i] & 0xffffff;
        b->ncolors = n;
    }
    return b;
}

W32_EXPORT int CreateDIBSection(int hdc, const int32_t *bmi, int usage, uintptr_t ppbits, int hsection, int offset)
{
    (void)hdc; (void)usage; (void)hsection; (void)offset;
    if (!bmi) return 0;
    W32Bitmap *b = bitmap_from_header(bmi, NULL);
    if (!b) return 0;
    b->is_dib = 1;
    int32_t *pb = P(ppbits);
    if (pb) *pb = (int32_t)(uintptr_t)b->bits;
    return w32_alloc(W32_BITMAP, b);
}

W32_EXPORT int w32_create_dib(int w, int h, int bpp, void **bits)
{
    W32Bitmap *b = w32_new_bitmap(w, h, bpp == 24 ? 24 : 32, 0);
    if (!b) return 0;
    b->is_dib = 1;
    if (bits) *bits = b->bits;
    return w32_alloc(W32_BITMAP, b);
}

W32_EXPORT int w32_bitmap_surface(int hbm, W32Surface *o)
{
    W32Bitmap *b = w32_get(hbm, W32_BITMAP);
    if (!b || !o) return 0;
    o->width = b->width; o->height = b->height; o->bpp = b->bpp; o->stride = b->stride;
    o->bottom_up = b->bottom_up; o->bits = b->bits; o->hbitmap = hbm;
    return 1;
}

W32_EXPORT int w32_dc_surface(int hdc, W32Surface *o)
{
    W32DC *dc = w32_dc(hdc);
    return dc ? w32_bitmap_surface(dc->s.bitmap, o) : 0;
}

W32_EXPORT void w32_flush(int hdc) { (void)hdc; /* drawing is synchronous */ }

/* copy scan lines between a bitmap and packed DIB bits described by a header;
 * the buffer holds `lines` scan lines from scan line `start` */
static int dib_transfer(W32Bitmap *b, int start, int lines, unsigned char *bits, int32_t *bih, int to_dib)
{
    int bpp = ((uint16_t *)bih)[7];
    int w = bih[1], h = bih[2];
    int bu = h > 0; if (h < 0) h = -h;
    if (bpp != 1 && bpp != 4 && bpp != 8 && bpp != 16 && bpp != 24 && bpp != 32) return 0;
    if (lines <= 0) return 0;
    W32Bitmap tmp;   /* a top-down view of the caller's memory */
    memset(&tmp, 0, sizeof tmp);
    tmp.width = w; tmp.height = lines; tmp.bpp = bpp; tmp.bottom_up = 0;
    tmp.stride = ((w * bpp + 31) / 32) * 4; tmp.bits = bits;
    uint32_t *pal = (uint32_t *)((unsigned char *)bih + bih[0]);
    if (bpp <= 8) {
        int n = 1 << bpp; tmp.ncolors = n;
        if (to_dib) {
            if (b->bpp <= 8) memcpy(tmp.palette, b->palette, sizeof(uint32_t) * n);
            else if (bpp == 1) { tmp.palette[0] = 0; tmp.palette[1] = 0xffffff; }
            else for (int i = 0; i < n; i++) { int v = i * 255 / (n - 1); tmp.palette[i] = v | v << 8 | v << 16; }
            for (int i = 0; i < n; i++) pal[i] = tmp.palette[i];
        } else for (int i = 0; i < n; i++) tmp.palette[i] = pal[i] & 0xffffff;
    }
    int done = 0;
    for (int k = 0; k < lines && start + k < h; k++) {
        int img = bu ? h - 1 - (start + k) : start + k;   /* image row from the top */
        if (img < 0 || img >= b->height) continue;
        for (int x = 0; x < w && x < b->width; x++) {
            if (to_dib) bm_set(&tmp, x, k, bm_get(b, x, img));
            else bm_set(b, x, img, 0xff000000u | bm_get(&tmp, x, k));
        }
        done++;
    }
    return done;
}

W32_EXPORT int GetDIBits(int hdc, int hbm, int start, int lines, uintptr_t lpbits, int32_t *bih, int usage)
{
    (void)hdc; (void)usage;
    W32Bitmap *b = w32_get(hbm, W32_BITMAP);
    if (!b || !bih) return 0;
    unsigned char *bits = P(lpbits);
    if (!bits) {   /* fill in the header */
        if (((uint16_t *)bih)[7] == 0) {
            bih[1] = b->width; bih[2] = b->height;
            ((uint16_t *)bih)[6] = 1; ((uint16_t *)bih)[7] = (uint16_t)b->bpp;
            bih[4] = 0;
        }
        int bpp = ((uint16_t *)bih)[7];
        int hh = bih[2] < 0 ? -bih[2] : bih[2];
        bih[5] = ((bih[1] * bpp + 31) / 32) * 4 * hh;
        return b->height;
    }
    return dib_transfer(b, start, lines, bits, bih, 1);
}

W32_EXPORT int SetDIBits(int hdc, int hbm, int start, int lines, uintptr_t lpbits, int32_t *bih, int usage)
{
    (void)hdc; (void)usage;
    W32Bitmap *b = w32_get(hbm, W32_BITMAP);
    unsigned char *bits = P(lpbits);
    if (!b || !bih || !bits) return 0;
    return dib_transfer(b, start, lines, bits, bih, 0);
}

W32_EXPORT int CreateDIBitmap(int hdc, int32_t *bih, int init, uintptr_t lpinit, int32_t *bmi, int usage)
{
    (void)hdc;
    if (!bih) return 0;
    int w = bih[1], h = bih[2] < 0 ? -bih[2] : bih[2];
    W32Bitmap *b = w32_new_bitmap(w, h, 32, 0);
    if (!b) return 0;
    int hb = w32_alloc(W32_BITMAP, b);
    if ((init & 4) && P(lpinit) && bmi) SetDIBits(0, hb, 0, h, lpinit, bmi, usage);
    return hb;
}

W32_EXPORT int GetPixel(int hdc, int x, int y)
{
    W32DC *dc = w32_dc(hdc); if (!dc) return -1;
    double dx, dy; w32_lp_to_dp(dc, x, y, &dx, &dy);
    int ix = (int)floor(dx), iy = (int)floor(dy);
    W32Bitmap *b = dc_bitmap(dc);
    if (!b || ix < 0 || iy < 0 || ix >= b->width || iy >= b->height) return -1;   /* CLR_INVALID */
    uint32_t c = bm_get(b, ix, iy);
    return (int)(((c >> 16) & 255) | (c & 0xff00) | ((c & 255) << 16));
}

W32_EXPORT int SetPixel(int hdc, int x, int y, COLORREF c)
{
    W32DC *dc = w32_dc(hdc); if (!dc) return -1;
    if (dc->meta) return (int)meta_SetPixel(dc, x, y, c);
    double dx, dy; w32_lp_to_dp(dc, x, y, &dx, &dy);
    int ix = (int)floor(dx), iy = (int)floor(dy);
    W32Bitmap *b = dc_bitmap(dc);
    if (!b || ix < 0 || iy < 0 || ix >= b->width || iy >= b->height) return -1;
    if (dc->s.clip && !rgn_contains(dc->s.clip, ix, iy)) return -1;
    bm_set(b, ix, iy, 0xff000000u | ((c & 255) << 16) | (c & 0xff00) | ((c >> 16) & 255));
    return (int)(c & 0xffffff);
}

W32_EXPORT int SetPixelV(int hdc, int x, int y, COLORREF c)
{
    W32DC *dc = w32_dc(hdc); if (!dc) return 0;
    if (dc->meta) return meta_SetPixelV(dc, x, y, c);
    return SetPixel(hdc, x, y, c) != -1;
}

/* ---------------- blits ---------------- */
static uint32_t rop3(uint32_t P_, uint32_t S, uint32_t D, int code)
{
    switch (code) {
    case 0xCC: return S;
    case 0x66: return S ^ D;
    case 0x88: return S & D;
    case 0xEE: return S | D;
    case 0xF0: return P_;
    case 0x00: return 0;
    case 0xFF: return 0xffffff;
    }
    uint32_t r = 0;
    for (int i = 0; i < 8; i++) {
        if (!((code >> i) & 1)) continue;
        uint32_t m = ((i & 4) ? P_ : ~P_) & ((i & 2) ? S : ~S) & ((i & 1) ? D : ~D);
        r |= m;
    }
    return r & 0xffffff;
}

static uint32_t cref_to_px(COLORREF c) { return ((c & 255) << 16) | (c & 0xff00) | ((c >> 16) & 255); }

static void dc_rect_to_device(W32DC *dc, int x, int y, int w, int h, int *ox, int *oy, int *ow, int *oh)
{
    double x0, y0, x1, y1;
    w32_lp_to_dp(dc, x, y, &x0, &y0);
    w32_lp_to_dp(dc, x + w, y + h, &x1, &y1);
    *ox = (int)lround(x0); *oy = (int)lround(y0);
    *ow = (int)lround(x1) - *ox; *oh = (int)lround(y1) - *oy;
}

static uint32_t brush_px(W32DC *dc)
{
    W32Brush *b = w32_get(dc->s.brush, W32_BRUSH);
    return b ? cref_to_px(b->color) : 0xffffff;
}

/* SetStretchBltMode HALFTONE (4) when shrinking: the mean of the source pixels that destination
   pixel i of n covers, along each axis */
static void span(int s0, int sw, int i, int n, int *lo, int *hi)
{
    int a = s0 + (int)((long)i * sw / n), b = s0 + (int)((long)(i + 1) * sw / n);
    *lo = a < b ? a : b; *hi = a < b ? b : a;
    if (*hi == *lo) { if (sw < 0) (*lo)--; else (*hi)++; }
}

static uint32_t box_mean(W32Bitmap *b, int sx, int sw, int i, int n, int sy, int sh, int j, int m)
{
    int x0, x1, y0, y1;
    uint32_t sum[4] = {0, 0, 0, 0}, cnt = 0, v = 0;
    span(sx, sw, i, n, &x0, &x1); span(sy, sh, j, m, &y0, &y1);
    for (int y = y0 < 0 ? 0 : y0; y < y1 && y < b->height; y++)
        for (int x = x0 < 0 ? 0 : x0; x < x1 && x < b->width; x++, cnt++)
            for (int k = 0; k < 4; k++) sum[k] += (bm_get(b, x, y) >> (8 * k)) & 255;
    for (int k = 0; k < 4 && cnt; k++) v |= (sum[k] / cnt) << (8 * k);
    return v;
}

/* general stretch with rop; src may be NULL (pattern-only rops) */
static int do_blt(W32DC *d, int x, int y, int w, int h, W32DC *s, int sx, int sy, int sw, int sh,
                  uint32_t rop, int mode, uint32_t param)
{
    W32Bitmap *db = dc_bitmap(d);
    if (!db) return 0;
    int dx0, dy0, dw, dh;
    dc_rect_to_device(d, x, y, w, h, &dx0, &dy0, &dw, &dh);
    int code = (rop >> 16) & 0xff;
    W32Bitmap *sb = s ? dc_bitmap(s) : NULL;
    int ssx = sx, ssy = sy, ssw = sw, ssh = sh;
    if (s) dc_rect_to_device(s, sx, sy, sw, sh, &ssx, &ssy, &ssw, &ssh);
    if (!dw || !dh) return 1;
    uint32_t pat = brush_px(d);
    /* a pattern brush tiles its bitmap from the brush origin, device (0,0) */
    W32Brush *br = w32_get(d->s.brush, W32_BRUSH);
    W32Bitmap *pb = br && br->style == 3 ? w32_get(br->pattern_bitmap, W32_BITMAP) : NULL;
    int mono_src = sb && sb->bpp == 1, mono_dst = db->bpp == 1;
    uint32_t fg = cref_to_px(d->s.text_color), bg = cref_to_px(d->s.bk_color);
    uint32_t sbk = s ? cref_to_px(s->s.bk_color) : 0;
    int adw = dw < 0 ? -dw : dw, adh = dh < 0 ? -dh : dh;
    for (int j = 0; j < adh; j++) {
        int ty = dh > 0 ? dy0 + j : dy0 - 1 - j;
        if (ty < 0 || ty >= db->height) continue;
        for (int i = 0; i < adw; i++) {
            int tx = dw > 0 ? dx0 + i : dx0 - 1 - i;
            if (tx < 0 || tx >= db->width) continue;
            if (d->s.clip && !rgn_contains(d->s.clip, tx, ty)) continue;
            uint32_t S = 0, Sa = 0xff;
            if (sb) {
                int px = ssx + (int)((long)i * ssw / adw), py = ssy + (int)((long)j * ssh / adh);
                if (ssw < 0) px = ssx + (int)((long)i * ssw / adw) - 1;
                if (ssh < 0) py = ssy + (int)((long)j * ssh / adh) - 1;
                if (px < 0 || py < 0 || px >= sb->width || py >= sb->height) continue;
                uint32_t v = d->s.stretch_mode == 4 && !mode && !mono_src && (abs(ssw) > adw || abs(ssh) > adh)
                    ? box_mean(sb, ssx, ssw, i, adw, ssy, ssh, j, adh) : bm_get(sb, px, py);
                Sa = v >> 24; S = v & 0xffffff;
                if (mono_src && !mono_dst) S = (S & 0xffffff) ? bg : fg;
                else if (!mono_src && mono_dst) S = (S == sbk) ? 0xffffff : 0;
            }
            uint32_t D = bm_get(db, tx, ty);
            uint32_t Dc = D & 0xffffff, out;
            if (mode == 1) {            /* TransparentBlt */
                if (S == cref_to_px(param)) continue;
                out = S;
            } else if (mode == 2) {     /* AlphaBlend */
                int sca = (param >> 16) & 0xff, perpix = (param >> 24) & 1;
                uint32_t r = 0;
                int a = perpix ? (int)(Sa * sca / 255) : sca;
                for (int k = 0; k < 24; k += 8) {
                    int sc = (S >> k) & 255, dc_ = (Dc >> k) & 255;
                    int v = perpix ? (sc * sca / 255 + dc_ * (255 - a) / 255) : (sc * a + dc_ * (255 - a)) / 255;
                    if (v > 255) v = 255;
                    r |= (uint32_t)v << k;
                }
                int da = (D >> 24) & 255;
                int na = a + da * (255 - a) / 255;
                bm_set(db, tx, ty, r | ((uint32_t)na << 24));
                continue;
            } else {
                out = rop3(pb ? bm_get(pb, tx % pb->width, ty % pb->height) & 0xffffff : pat, S, Dc, code);
            }
            bm_set(db, tx, ty, 0xff000000u | out);
        }
    }
    return 1;
}

W32_EXPORT int BitBlt(int hd, int x, int y, int w, int h, int hs, int sx, int sy, uint32_t rop)
{
    W32DC *d = w32_dc(hd); if (!d) return 0;
    if (d->meta) return meta_BitBlt(d, x, y, w, h, hs, sx, sy, rop);
    W32DC *s = w32_dc(hs);
    return do_blt(d, x, y, w, h, s, sx, sy, w, h, rop, 0, 0);
}
int w32_bitblt(int hd, int x, int y, int w, int h, int hs, int sx, int sy, uint32_t rop) __attribute__((alias("BitBlt")));

W32_EXPORT int StretchBlt(int hd, int x, int y, int w, int h, int hs, int sx, int sy, int sw, int sh, uint32_t rop)
{
    W32DC *d = w32_dc(hd); if (!d) return 0;
    if (d->meta) return meta_StretchBlt(d, x, y, w, h, hs, sx, sy, sw, sh, rop);
    W32DC *s = w32_dc(hs);
    return do_blt(d, x, y, w, h, s, sx, sy, sw, sh, rop, 0, 0);
}

W32_EXPORT int PatBlt(int hd, int x, int y, int w, int h, uint32_t rop)
{
    W32DC *d = w32_dc(hd); if (!d) return 0;
    if (d->meta) return meta_PatBlt(d, x, y, w, h, rop);
    return do_blt(d, x, y, w, h, NULL, 0, 0, 0, 0, rop, 0, 0);
}

W32_EXPORT int TransparentBlt(int hd, int x, int y, int w, int h, int hs, int sx, int sy, int sw, int sh, uint32_t cr)
{
    W32DC *d = w32_dc(hd); if (!d) return 0;
    if (d->meta) return meta_TransparentBlt(d, x, y, w, h, hs, sx, sy, sw, sh, cr);
    W32DC *s = w32_dc(hs); if (!s) return 0;
    return do_blt(d, x, y, w, h, s, sx, sy, sw, sh, 0xCC0020, 1, cr);
}

W32_EXPORT int AlphaBlend(int hd, int x, int y, int w, int h, int hs, int sx, int sy, int sw, int sh, uint32_t blend)
{
    W32DC *d = w32_dc(hd); if (!d) return 0;
    if (d->meta) return meta_AlphaBlend(d, x, y, w, h, hs, sx, sy, sw, sh, blend);
    W32DC *s = w32_dc(hs); if (!s) return 0;
    if (w < 0 || h < 0 || sw < 0 || sh < 0) return 0;
    return do_blt(d, x, y, w, h, s, sx, sy, sw, sh, 0xCC0020, 2, blend);
}

typedef struct { int32_t x, y; uint16_t r, g, b, a; } TriVertex;

static void grad_px(W32Bitmap *b, W32DC *dc, int x, int y, double r, double g, double bl)
{
    if (x < 0 || y < 0 || x >= b->width || y >= b->height) return;
    if (dc->s.clip && !rgn_contains(dc->s.clip, x, y)) return;
    uint32_t c = 0xff000000u | ((uint32_t)(r / 256) << 16) | ((uint32_t)(g / 256) << 8) | (uint32_t)(bl / 256);
    bm_set(b, x, y, c);
}

W32_EXPORT int GradientFill(int hdc, const TriVertex *v, uint32_t nv, const uint32_t *mesh, uint32_t nm, uint32_t mode)
{
    W32DC *dc = w32_dc(hdc); if (!dc || !v || !mesh) return 0;
    if (dc->meta) return meta_GradientFill(dc, v, nv, mesh, nm, mode);
    W32Bitmap *b = dc_bitmap(dc); if (!b) return 0;
    for (uint32_t m = 0; m < nm; m++) {
        if (mode <= 1) {
            uint32_t i0 = mesh[2 * m], i1 = mesh[2 * m + 1];
            if (i0 >= nv || i1 >= nv) continue;
            const TriVertex *a = &v[i0], *c = &v[i1];
            int x0, y0, w, h;
            dc_rect_to_device(dc, a->x, a->y, c->x - a->x, c->y - a->y, &x0, &y0, &w, &h);
            if (w < 0) { x0 += w; w = -w; }
            if (h < 0) { y0 += h; h = -h; }
            for (int y = 0; y < h; y++) for (int x = 0; x < w; x++) {
                double t = mode == 0 ? (w > 1 ? (double)x / (w - 1) : 0) : (h > 1 ? (double)y / (h - 1) : 0);
                grad_px(b, dc, x0 + x, y0 + y, a->r + (c->r - a->r) * t, a->g + (c->g - a->g) * t, a->b + (c->b - a->b) * t);
            }
        } else {
            uint32_t i0 = mesh[3 * m], i1 = mesh[3 * m + 1], i2 = mesh[3 * m + 2];
            if (i0 >= nv || i1 >= nv || i2 >= nv) continue;
            double px[3], py[3]; const TriVertex *t3[3] = { &v[i0], &v[i1], &v[i2] };
            for (int k = 0; k < 3; k++) w32_lp_to_dp(dc, t3[k]->x, t3[k]->y, &px[k], &py[k]);
            double det = (py[1] - py[2]) * (px[0] - px[2]) + (px[2] - px[1]) * (py[0] - py[2]);
            if (fabs(det) < 1e-9) continue;
            int minx = (int)floor(fmin(px[0], fmin(px[1], px[2]))), maxx = (int)ceil(fmax(px[0], fmax(px[1], px[2])));
            int miny = (int)floor(fmin(py[0], fmin(py[1], py[2]))), maxy = (int)ceil(fmax(py[0], fmax(py[1], py[2])));
            for (int y = miny; y <= maxy; y++) for (int x = minx; x <= maxx; x++) {
                double l0 = ((py[1] - py[2]) * (x - px[2]) + (px[2] - px[1]) * (y - py[2])) / det;
                double l1 = ((py[2] - py[0]) * (x - px[2]) + (px[0] - px[2]) * (y - py[2])) / det;
                double l2 = 1 - l0 - l1;
                if (l0 < -1e-9 || l1 < -1e-9 || l2 < -1e-9) continue;
                grad_px(b, dc, x, y, l0 * t3[0]->r + l1 * t3[1]->r + l2 * t3[2]->r,
                        l0 * t3[0]->g + l1 * t3[1]->g + l2 * t3[2]->g, l0 * t3[0]->b + l1 * t3[1]->b + l2 * t3[2]->b);
            }
        }
    }
    return 1;
}

/* ---------------- regions ---------------- */
W32_EXPORT int CreateRectRgn(int l, int t, int r, int b) { return w32_alloc(W32_REGION, rgn_new_rect(l, t, r, b)); }
W32_EXPORT int CreateRectRgnIndirect(const W32RECT *r) { return r ? CreateRectRgn(r->left, r->top, r->right, r->bottom) : 0; }
W32_EXPORT int CreateEllipticRgn(int l, int t, int r, int b) { return w32_alloc(W32_REGION, rgn_new_roundrect(l, t, r, b, 0, 0, 1)); }
W32_EXPORT int CreateRoundRectRgn(int l, int t, int r, int b, int w, int h) { return w32_alloc(W32_REGION, rgn_new_roundrect(l, t, r, b, w, h, 0)); }
W32_EXPORT int CreatePolygonRgn(const W32POINT *pts, int n, int mode)
{
    if (!pts || n < 0) return 0;
    return w32_alloc(W32_REGION, rgn_new_polygon(pts, &n, 1, mode == 2));
}
W32_EXPORT int CreatePolyPolygonRgn(const W32POINT *pts, const int32_t *counts, int np, int mode)
{
    if (!pts || !counts || np < 0) return 0;
    return w32_alloc(W32_REGION, rgn_new_polygon(pts, counts, np, mode == 2));
}
W32_EXPORT int SetRectRgn(int h, int l, int t, int r, int b)
{
    W32Region *rg = w32_get(h, W32_REGION); if (!rg) return 0;
    W32Region *n = rgn_new_rect(l, t, r, b);
    rgn_combine(rg, n, NULL, 5);
    rgn_free(n);
    return 1;
}
W32_EXPORT int CombineRgn(int hd, int h1, int h2, int mode)
{
    W32Region *d = w32_get(hd, W32_REGION), *a = w32_get(h1, W32_REGION), *b = w32_get(h2, W32_REGION);
    if (!d || !a || (mode != 5 && !b)) return 0;
    return rgn_combine(d, a, b, mode);
}
W32_EXPORT int PtInRegion(int h, int x, int y) { return rgn_contains(w32_get(h, W32_REGION), x, y); }
W32_EXPORT int GetRgnBox(int h, W32RECT *r)
{
    W32Region *rg = w32_get(h, W32_REGION); if (!rg) return 0;
    return rgn_box(rg, r);
}
W32_EXPORT int OffsetRgn(int h, int x, int y)
{
    W32Region *rg = w32_get(h, W32_REGION); if (!rg) return 0;
    rgn_offset(rg, x, y);
    return rgn_box(rg, NULL);
}
W32_EXPORT int EqualRgn(int h1, int h2)
{
    W32Region *a = w32_get(h1, W32_REGION), *b = w32_get(h2, W32_REGION);
    if (!a || !b) return -1;
    W32Region *x = rgn_new_empty();
    int k = rgn_combine(x, a, b, 3);
    rgn_free(x);
    return k == 1;
}

/* clipping (regions are device coordinates) */
W32_EXPORT int ExtSelectClipRgn(int hdc, int h, int mode)
{
    W32DC *dc = w32_dc(hdc); if (!dc) return 0;
    W32Region *r = w32_get(h, W32_REGION);
    if (!r) {
        if (mode != 5) return 0;   /* RGN_COPY with NULL: no clipping */
        rgn_free(dc->s.clip); dc->s.clip = NULL;
        if (dc->meta) meta_ExtSelectClipRgn(dc, h, mode);
        return 2;
    }
    if (mode == 5 || !dc->s.clip) {
        if (mode == 5 || mode == 2 || mode == 1) { rgn_free(dc->s.clip); dc->s.clip = rgn_copy(r); }
        else {   /* no clip yet: the whole surface */
            W32Bitmap *b = dc_bitmap(dc);
            W32Region *all = rgn_new_rect(0, 0, b ? b->width : 1, b ? b->height : 1);
            rgn_combine(all, all, r, mode);
            rgn_free(dc->s.clip); dc->s.clip = all;
        }
    } else rgn_combine(dc->s.clip, dc->s.clip, r, mode);
    if (dc->meta) meta_ExtSelectClipRgn(dc, h, mode);
    return rgn_box(dc->s.clip, NULL);
}

W32_EXPORT int SelectClipRgn(int hdc, int h)
{
    W32DC *dc = w32_dc(hdc); if (!dc) return 0;
    void *m = dc->meta; dc->meta = NULL;
    int r = ExtSelectClipRgn(hdc, h, 5);
    dc->meta = m;
    if (dc->meta) meta_SelectClipRgn(dc, h);
    return r;
}

W32_EXPORT int GetClipRgn(int hdc, int h)
{
    W32DC *dc = w32_dc(hdc); W32Region *r = w32_get(h, W32_REGION);
    if (!dc || !r) return -1;
    if (!dc->s.clip) return 0;
    rgn_combine(r, dc->s.clip, NULL, 5);
    return 1;
}

W32_EXPORT int IntersectClipRect(int hdc, int l, int t, int r, int b)
{
    W32DC *dc = w32_dc(hdc); if (!dc) return 0;
    double x0, y0, x1, y1;
    w32_lp_to_dp(dc, l, t, &x0, &y0); w32_lp_to_dp(dc, r, b, &x1, &y1);
    W32Region *rc = rgn_new_rect((int)lround(x0), (int)lround(y0), (int)lround(x1), (int)lround(y1));
    if (!dc->s.clip) dc->s.clip = rc;
    else { rgn_combine(dc->s.clip, dc->s.clip, rc, 1); rgn_free(rc); }
    if (dc->meta) meta_IntersectClipRect(dc, l, t, r, b);
    return rgn_box(dc->s.clip, NULL);
}

W32_EXPORT int OffsetClipRgn(int hdc, int x, int y)
{
    W32DC *dc = w32_dc(hdc); if (!dc) return 0;
    if (!dc->s.clip) return 1;
    rgn_offset(dc->s.clip, x, y);
    return rgn_box(dc->s.clip, NULL);
}

/* LineDDA: calls back for each point of the line (not including the end) */
typedef void (*LineDDAProc)(int x, int y, intptr_t data);
W32_EXPORT int LineDDA(int x1, int y1, int x2, int y2, LineDDAProc proc, intptr_t data)
{
    if (!proc) return 0;
    int dx = abs(x2 - x1), dy = abs(y2 - y1), sx = x1 < x2 ? 1 : -1, sy = y1 < y2 ? 1 : -1;
    int err = dx - dy, x = x1, y = y1;
    while (x != x2 || y != y2) {
        proc(x, y, data);
        int e2 = 2 * err;
        if (e2 > -dy) { err -= dy; x += sx; }
        if (e2 < dx) { err += dx; y += sy; }
    }
    return 1;
}

/* ---------------- GDI+ redirect helpers (gdip.c) ---------------- */
/* a GpBitmap sharing the bitmap's pixels (32 bpp only), kept with the bitmap */
void *bitmap_gp(W32Bitmap *b)
{
    if (!b || b->bpp != 32 || !gdip_load()) return NULL;
    if (!b->gp_bmp) {
        if (b->bottom_up)
            p_GdipCreateBitmapFromScan0(b->width, b->height, -b->stride, 0x22009,
                                        b->bits + (size_t)(b->height - 1) * b->stride, &b->gp_bmp);
        else
            p_GdipCreateBitmapFromScan0(b->width, b->height, b->stride, 0x22009, b->bits, &b->gp_bmp);
    }
    return b->gp_bmp;
}

int w32_dc_graphics_image(W32DC *dc, void **bmp)
{
    W32Bitmap *b = dc_bitmap(dc);
    if (b && b->bpp != 32) return 0;
    *bmp = bitmap_gp(b);
    return *bmp != NULL;
}

/* GetHdc: a memory DC whose bitmap is the graphics' own image when that is one
 * of ours; otherwise a 32 bpp bitmap of the image's size copied in and written
 * back when the DC is released. */
typedef struct GDC { void *g; int hdc; void *img; struct GDC *next; } GDC;
static GDC *gdcs;

int w32_printer_page(void *g, int *w, int *h, int *dpi);   /* gdip.c */
int w32_dc_from_graphics(void *g)
{
    W32DC *dc = w32_new_dc(W32_MEMDC);
    dc->gp_graphics = g;
    /* a fresh surface the size of the screen, or of the graphics where that is larger (of a
     * printer's page); drawing on it is copied back on release */
    int printer = w32_printer_page(g, &dc->prn_w, &dc->prn_h, &dc->prn_dpi);
    GpRect r = { 0, 0, 0, 0 };
    if (!printer && gdip_load()) p_GdipGetVisibleClipBoundsI(g, &r);
    int w = r.X + r.Width > 1920 ? r.X + r.Width : 1920, h = r.Y + r.Height > 1080 ? r.Y + r.Height : 1080;
    W32Bitmap *b = w32_new_bitmap(printer ? dc->prn_w : w, printer ? dc->prn_h : h, 32, 0);
    if (b) {
        dc->own_bitmap = w32_alloc(W32_BITMAP, b);
        dc->s.bitmap = dc->own_bitmap;
    }
    GDC *e = calloc(1, sizeof *e);
    e->g = g; e->hdc = dc->handle; e->next = gdcs; gdcs = e;
    return dc->handle;
}

void w32_release_graphics_dc(void *g, int hdc)
{
    GDC **pp = &gdcs;
    while (*pp) {
        GDC *e = *pp;
        if (e->g == g && (hdc == 0 || e->hdc == hdc)) {
            W32DC *dc = w32_dc(e->hdc);
            if (dc) {
                W32Bitmap *b = w32_get(dc->own_bitmap, W32_BITMAP);
                /* draw what was drawn (non-transparent: alpha set by drawing) back on the graphics */
                if (b && gdip_load()) {
                    int any = 0;
                    for (size_t k = 0; k < b->size / 4 && !any; k++) if (((uint32_t *)b->bits)[k]) any = 1;
                    if (any) {
                        void *tmp = NULL;
                        p_GdipCreateBitmapFromScan0(b->width, b->height, b->stride, 0x26200a /* 32bppARGB */, b->bits, &tmp);
                        if (tmp) {
                            void *m = NULL;
                            p_GdipCreateMatrix2(1, 0, 0, 1, 0, 0, &m);
                            if (m) p_GdipGetWorldTransform(g, m);
                            p_GdipResetWorldTransform(g);
                            /* a printer's page in its dpi, on the graphics' PostScript surface whose pixels are points */
                            int pw = dc->prn_dpi ? b->width * 72 / dc->prn_dpi : b->width, ph = dc->prn_dpi ? b->height * 72 / dc->prn_dpi : b->height;
                            p_GdipDrawImageRectRectI(g, tmp, 0, 0, pw, ph, 0, 0, b->width, b->height, 2, NULL, NULL, NULL);
                            if (m) { p_GdipSetWorldTransform(g, m); p_GdipDeleteMatrix(m); }
                            p_GdipDisposeImage(tmp);
                        }
                    }
                }
                dc->gp_graphics = NULL;
                free_dc(dc);
            }
            *pp = e->next; free(e);
            continue;
        }
        pp = &e->next;
    }
}

/* Image.FromHbitmap: copy of the pixels in a new 32bpp RGB GpBitmap */
void *w32_gpbitmap_copy(int hbm)
{
    W32Bitmap *b = w32_get(hbm, W32_BITMAP);
    if (!b) return NULL;
    void *bmp = NULL;
    if (p_GdipCreateBitmapFromScan0(b->width, b->height, 0, 0x22009, NULL, &bmp) != 0 || !bmp) return NULL;
    GpRect r = { 0, 0, b->width, b->height };
    GpBitmapData d;
    memset(&d, 0, sizeof d);
    if (p_GdipBitmapLockBits(bmp, &r, 2 /* write */, 0x22009, &d) != 0) { p_GdipDisposeImage(bmp); return NULL; }
    for (int y = 0; y < b->height; y++) {
        uint32_t *row = (uint32_t *)((unsigned char *)d.Scan0 + (size_t)y * d.Stride);
        if (b->bpp == 32) memcpy(row, bm_row(b, y), (size_t)b->width * 4);
        else for (int x = 0; x < b->width; x++) row[x] = bm_get(b, x, y);
        for (int x = 0; x < b->width; x++) row[x] |= 0xff000000u;
    }
    p_GdipBitmapUnlockBits(bmp, &d);
    return bmp;
}

/* Bitmap.GetHbitmap: new 32bpp top-down DIB holding the GpBitmap's pixels */
int w32_bitmap_from_gpbitmap(void *bmp)
{
    uint32_t w = 0, h = 0;
    p_GdipGetImageWidth(bmp, &w); p_GdipGetImageHeight(bmp, &h);
    W32Bitmap *b = w32_new_bitmap((int)w, (int)h, 32, 0);
    if (!b) return 0;
    b->is_dib = 1;
    GpRect r = { 0, 0, (int)w, (int)h };
    GpBitmapData d;
    memset(&d, 0, sizeof d);
    if (p_GdipBitmapLockBits(bmp, &r, 1 /* read */, 0x26200a, &d) == 0) {
        for (uint32_t y = 0; y < h; y++)
            memcpy(b->bits + (size_t)y * b->stride, (unsigned char *)d.Scan0 + (size_t)y * d.Stride, (size_t)w * 4);
        p_GdipBitmapUnlockBits(bmp, &d);
    }
    return w32_alloc(W32_BITMAP, b);
}
