/* meta.c - part of libwin32.so, the stand-in for the Windows API DLLs.
 * Stands for: gdi32's metafiles - recording DCs for enhanced (EMF) and classic
 * (WMF) metafiles, metafile handles (copy, bits, files, headers), playback and
 * record enumeration onto any DC, the EMF<->WMF conversions the program asks
 * for, and the libgdiplus entry points GdipCreateMetafileFromEmf/Wmf and
 * GdipGetHemfFromMetafile so that System.Drawing.Imaging.Metafile meets these
 * handles.  Record layouts follow the published EMF/WMF file format specs.
 * Written from the callers in src/ (MFDraw.vb, MfPicture.vb, StdPictureCreator.vb,
 * modEnumMf.vb, modScaleRec.vb, frmMain.PrintPages.vb and frmMain.PasteEmfAndConvertToBitmap.vb).
 */
#define _GNU_SOURCE   /* process_vm_readv */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <math.h>
#include <unistd.h>
#include <dlfcn.h>
#include <iconv.h>
#include <stdarg.h>
#include <sys/uio.h>
#include "gdip.h"
#include "meta.h"
#include "shared.h"
#include "util.h"

/* ------------------------------------------------------------------ */
/* entry points of libwin32 used here (weak: a missing one is skipped) */
#define WEAK __attribute__((weak))
extern int MoveToEx(int, int, int, W32POINT *) WEAK;
extern int LineTo(int, int, int) WEAK;
extern int Polyline(int, const W32POINT *, int) WEAK;
extern int PolylineTo(int, const W32POINT *, int) WEAK;
extern int Polygon(int, const W32POINT *, int) WEAK;
extern int PolyPolygon(int, const W32POINT *, const int32_t *, int) WEAK;
extern int PolyPolyline(int, const W32POINT *, const int32_t *, int) WEAK;
extern int PolyBezier(int, const W32POINT *, int) WEAK;
extern int PolyBezierTo(int, const W32POINT *, int) WEAK;
extern int Rectangle(int, int, int, int, int) WEAK;
extern int Ellipse(int, int, int, int, int) WEAK;
extern int RoundRect(int, int, int, int, int, int, int) WEAK;
extern int Arc(int, int, int, int, int, int, int, int, int) WEAK;
extern int Pie(int, int, int, int, int, int, int, int, int) WEAK;
extern int Chord(int, int, int, int, int, int, int, int, int) WEAK;
extern int BeginPath(int) WEAK;
extern int EndPath(int) WEAK;
extern int CloseFigure(int) WEAK;
extern int FillPath(int) WEAK;
extern int StrokePath(int) WEAK;
extern int StrokeAndFillPath(int) WEAK;
extern int ExtTextOutW(int, int, int, uint32_t, const W32RECT *, const uint16_t *, int, const int32_t *) WEAK;
extern int SetPixelV(int, int, int, COLORREF) WEAK;
extern int CreatePen(int, int, COLORREF) WEAK;
extern int ExtCreatePen(uint32_t, uint32_t, const void *, uint32_t, const uint32_t *) WEAK;
extern int CreateBrushIndirect(const void *) WEAK;
extern int CreateFontIndirectA(const W32LOGFONTA *) WEAK;
extern int GetStockObject(int) WEAK;
extern int SelectObject(int, int) WEAK;
extern int DeleteObject(int) WEAK;
extern int SetTextColor(int, COLORREF) WEAK;
extern int SetBkColor(int, COLORREF) WEAK;
extern int SetBkMode(int, int) WEAK;
extern int SetTextAlign(int, uint32_t) WEAK;
extern int SetPolyFillMode(int, int) WEAK;
extern int SetROP2(int, int) WEAK;
extern int SetStretchBltMode(int, int) WEAK;
extern int SaveDC(int) WEAK;
extern int RestoreDC(int, int) WEAK;
extern int SetGraphicsMode(int, int) WEAK;
extern int SetWorldTransform(int, const W32XFORM *) WEAK;
extern int IntersectClipRect(int, int, int, int, int) WEAK;
extern int SelectClipRgn(int, int) WEAK;
extern int CreateCompatibleDC(int) WEAK;
extern int DeleteDC(int) WEAK;
extern int StretchBlt(int, int, int, int, int, int, int, int, int, int, uint32_t) WEAK;
extern int AlphaBlend(int, int, int, int, int, int, int, int, int, int, uint32_t) WEAK;
extern int GetTextExtentPoint32A(int, const char *, int, W32SIZE *) WEAK;
extern int GetDeviceCaps(int, int) WEAK;
extern W32DC *w32_new_dc(int kind) WEAK;
extern void *w32_lowalloc(size_t n) WEAK;
extern void w32_lowfree(void *p, size_t n) WEAK;
extern int w32_dc_surface(int hdc, W32Surface *out) WEAK;
extern int w32_bitmap_surface(int hbm, W32Surface *out) WEAK;
extern int w32_create_dib(int w, int h, int bpp, void **bits) WEAK;
extern void w32_flush(int hdc) WEAK;

static void *lowalloc(size_t n) { return w32_lowalloc ? w32_lowalloc(n) : calloc(1, n); }
static void lowfree(void *p, size_t n) { if (!p) return; if (w32_lowfree) w32_lowfree(p, n); else free(p); }

/* ------------------------------------------------------------------ */
/* metafile objects (handles of type W32_ENHMETAFILE / W32_METAFILE)  */
typedef struct MetaFileObj { unsigned char *data; size_t len; } MetaFileObj;   /* data in low memory */

static int mf_new(int type, const void *data, size_t len)
{
    MetaFileObj *m = calloc(1, sizeof *m);
    m->data = lowalloc(len ? len : 4);
    if (data) memcpy(m->data, data, len);
    m->len = len;
    return w32_alloc(type, m);
}
static int gp_alias_real(int h, int drop);   /* below: Metafile.GetHenhmetafile values */
static void gp_note_hi(const void *p);
static int readable(const void *p, size_t n);
static MetaFileObj *mf_get(int h, int type)
{
    MetaFileObj *m = w32_get(h, type);
    if (!m && h && !w32_type(h)) { int r = gp_alias_real(h, 0); if (r) m = w32_get(r, type); }
    return m;
}
static void mf_free(int h, int type)
{
    if (h && !w32_type(h)) { int r = gp_alias_real(h, 1); if (r) h = r; }
    MetaFileObj *m = mf_get(h, type);
    if (!m) return;
    lowfree(m->data, m->len ? m->len : 4);
    free(m);
    w32_free_handle(h);
}
int meta_delete_handle(int h)
{
    int t = w32_type(h);
    if (!t && h) { int r = gp_alias_real(h, 1); if (r) { h = r; t = w32_type(h); } }
    if (t != W32_ENHMETAFILE && t != W32_METAFILE) return 0;
    mf_free(h, t);
    return 1;
}

/* ------------------------------------------------------------------ */
/* recording state                                                     */
typedef struct MObj { int type; int len; unsigned char key[96]; } MObj;
typedef struct Rec {
    int wmf;                      /* 0 EMF, 1 WMF */
    unsigned char *buf; size_t len, cap;
    uint32_t nrec, maxrec;        /* maxrec: WMF largest record, words */
    int has_bounds; W32RECT bounds;
    int has_frame; W32RECT frame; /* .01 mm */
    char *file;
    uint16_t desc[128]; int ndesc;
    MObj *obj; int nobj, capobj;
    int devw, devh, mmw, mmh;     /* reference device */
    int sel_pen, sel_brush, sel_font;   /* metafile indices selected (-1 none) */
} Rec;

static void put(Rec *r, const void *p, size_t n)
{
    if (r->len + n > r->cap) {
        r->cap = (r->len + n) * 2 + 1024;
        r->buf = realloc(r->buf, r->cap);
    }
    memcpy(r->buf + r->len, p, n);
    r->len += n;
}
static void put32(Rec *r, uint32_t v) { put(r, &v, 4); }
static void put16(Rec *r, uint16_t v) { put(r, &v, 2); }

/* EMF record: type, then body of n bytes (padded to 4) */
static size_t emr_begin(Rec *r, uint32_t type) { size_t at = r->len; put32(r, type); put32(r, 0); return at; }
static void emr_end(Rec *r, size_t at)
{
    while ((r->len - at) & 3) { unsigned char z = 0; put(r, &z, 1); }
    uint32_t sz = (uint32_t)(r->len - at);
    memcpy(r->buf + at + 4, &sz, 4);
    r->nrec++;
}
static void emr(Rec *r, uint32_t type, const void *body, size_t n)
{
    size_t at = emr_begin(r, type);
    if (n) put(r, body, n);
    emr_end(r, at);
}
/* WMF record: size (words, 32 bit), function, params (words) */
static size_t wmr_begin(Rec *r, uint16_t fn) { size_t at = r->len; put32(r, 0); put16(r, fn); return at; }
static void wmr_end(Rec *r, size_t at)
{
    if ((r->len - at) & 1) { unsigned char z = 0; put(r, &z, 1); }
    uint32_t words = (uint32_t)((r->len - at) / 2);
    memcpy(r->buf + at, &words, 4);
    if (words > r->maxrec) r->maxrec = words;
    r->nrec++;
}
static void wmr(Rec *r, uint16_t fn, int n, ...)
{
    /* n 16-bit params, given as ints in WMF order */
    size_t at = wmr_begin(r, fn);
    va_list ap;
    va_start(ap, n);
    for (int i = 0; i < n; i++) put16(r, (uint16_t)(int16_t)va_arg(ap, int));
    va_end(ap);
    wmr_end(r, at);
}

static Rec *REC(W32DC *dc) { return (Rec *)dc->meta; }

/* ---- coordinates ---- */
static int is_identity(const W32XFORM *x)
{
    return x->eM11 == 1 && x->eM12 == 0 && x->eM21 == 0 && x->eM22 == 1 && x->eDx == 0 && x->eDy == 0;
}
static void lp2dp(W32DC *dc, double x, double y, double *ox, double *oy)
{
    const W32XFORM *w = &dc->s.world;
    double X = x * w->eM11 + y * w->eM21 + w->eDx, Y = x * w->eM12 + y * w->eM22 + w->eDy;
    if (dc->s.map_mode != 1 && dc->s.win_ext.x && dc->s.win_ext.y) {
        X = (X - dc->s.win_org.x) * dc->s.vp_ext.x / dc->s.win_ext.x + dc->s.vp_org.x;
        Y = (Y - dc->s.win_org.y) * dc->s.vp_ext.y / dc->s.win_ext.y + dc->s.vp_org.y;
    } else {
        X = X - dc->s.win_org.x + dc->s.vp_org.x;
        Y = Y - dc->s.win_org.y + dc->s.vp_org.y;
    }
    *ox = X; *oy = Y;
}
static int pen_halfwidth(W32DC *dc)
{
    W32Pen *p = w32_get(dc->s.pen, W32_PEN);
    if (!p || (p->style & 15) == 5) return 0;
    return p->width / 2 + 1;
}
static void bound_pt(W32DC *dc, double x, double y, int grow)
{
    Rec *r = REC(dc);
    double X, Y;
    lp2dp(dc, x, y, &X, &Y);
    int l = (int)floor(X) - grow, t = (int)floor(Y) - grow, rr = (int)ceil(X) + grow, b = (int)ceil(Y) + grow;
    if (!r->has_bounds) { r->bounds.left = l; r->bounds.top = t; r->bounds.right = rr; r->bounds.bottom = b; r->has_bounds = 1; return; }
    if (l < r->bounds.left) r->bounds.left = l;
    if (t < r->bounds.top) r->bounds.top = t;
    if (rr > r->bounds.right) r->bounds.right = rr;
    if (b > r->bounds.bottom) r->bounds.bottom = b;
}
static void bound_pts(W32DC *dc, const W32POINT *p, int n)
{
    int g = pen_halfwidth(dc);
    for (int i = 0; i < n; i++) bound_pt(dc, p[i].x, p[i].y, g);
}
static void bound_box(W32DC *dc, int l, int t, int r, int b)
{
    int g = pen_halfwidth(dc);
    bound_pt(dc, l, t, g); bound_pt(dc, r, t, g); bound_pt(dc, l, b, g); bound_pt(dc, r, b, g);
}
/* bounds of points in logical coordinates (what the EMF poly records hold) */
static W32RECT lbox(const W32POINT *p, int n)
{
    W32RECT b = {0, 0, -1, -1};
    for (int i = 0; i < n; i++) {
        if (!i || p[i].x < b.left) b.left = p[i].x;
        if (!i || p[i].y < b.top) b.top = p[i].y;
        if (!i || p[i].x > b.right) b.right = p[i].x;
        if (!i || p[i].y > b.bottom) b.bottom = p[i].y;
    }
    return b;
}
/* WMF has no world transform: apply it to the points */
static int16_t c16(double v) { return v < -32768 ? -32768 : v > 32767 ? 32767 : (int16_t)lround(v); }
static void wpt(W32DC *dc, int x, int y, int16_t *ox, int16_t *oy)
{
    const W32XFORM *w = &dc->s.world;
    *ox = c16(x * w->eM11 + y * w->eM21 + w->eDx);
    *oy = c16(x * w->eM12 + y * w->eM22 + w->eDy);
}
static double wscale(W32DC *dc)
{
    const W32XFORM *w = &dc->s.world;
    double d = fabs(w->eM11 * w->eM22 - w->eM12 * w->eM21);
    return d > 0 ? sqrt(d) : 1;
}

/* ---- text conversion ---- */
static int utf8_to_16(const char *s, size_t nbytes, uint16_t *out, int max)
{
    const unsigned char *p = (const unsigned char *)s, *e = p + nbytes;
    int j = 0;
    while (p < e && *p && j < max) {
        uint32_t c = *p++;
        if (c >= 0xF0 && e - p >= 3) { c = ((c & 7) << 18) | ((p[0] & 63) << 12) | ((p[1] & 63) << 6) | (p[2] & 63); p += 3; }
        else if (c >= 0xE0 && e - p >= 2) { c = ((c & 15) << 12) | ((p[0] & 63) << 6) | (p[1] & 63); p += 2; }
        else if (c >= 0xC0 && e - p >= 1) { c = ((c & 31) << 6) | (p[0] & 63); p += 1; }
        if (c >= 0x10000 && j + 1 < max) { c -= 0x10000; out[j++] = 0xD800 | (c >> 10); out[j++] = 0xDC00 | (c & 0x3FF); }
        else out[j++] = (uint16_t)c;
    }
    return j;
}
static int utf16_to_8(const uint16_t *s, int n, char *out, int max)
{
    int j = 0;
    for (int i = 0; i < n; i++) {
        uint32_t c = s[i];
        if (c >= 0xD800 && c < 0xDC00 && i + 1 < n) { c = 0x10000 + ((c - 0xD800) << 10) + (s[i + 1] - 0xDC00); i++; }
        if (j + 4 >= max) break;
        if (c < 0x80) out[j++] = c;
        else if (c < 0x800) { out[j++] = 0xC0 | (c >> 6); out[j++] = 0x80 | (c & 63); }
        else if (c < 0x10000) { out[j++] = 0xE0 | (c >> 12); out[j++] = 0x80 | ((c >> 6) & 63); out[j++] = 0x80 | (c & 63); }
        else { out[j++] = 0xF0 | (c >> 18); out[j++] = 0x80 | ((c >> 12) & 63); out[j++] = 0x80 | ((c >> 6) & 63); out[j++] = 0x80 | (c & 63); }
    }
    out[j] = 0;
    return j;
}
/* UTF-16 -> the ANSI code page WMF text is in (CP932 for SHIFTJIS_CHARSET) */
static int to_ansi(const uint16_t *s, int n, int charset, char *out, int max)
{
    char u8[4096];
    int len = utf16_to_8(s, n, u8, sizeof u8);
    iconv_t cd = iconv_open(charset == 128 || charset == 1 ? "CP932" : "WINDOWS-1252", "UTF-8");
    if (cd == (iconv_t)-1) { int k = len < max ? len : max; memcpy(out, u8, k); return k; }
    char *in = u8, *o = out;
    size_t il = len, ol = max;
    while (il > 0) {
        if (iconv(cd, &in, &il, &o, &ol) == (size_t)-1) {
            if (ol == 0) break;
            *o++ = '?'; ol--;     /* unmappable: skip one UTF-8 sequence */
            do { in++; il--; } while (il > 0 && ((unsigned char)*in & 0xC0) == 0x80);
        }
    }
    iconv_close(cd);
    return (int)(o - out);
}
static int from_ansi(const char *s, int n, int charset, uint16_t *out, int max)
{
    char u8[4096];
    iconv_t cd = iconv_open("UTF-8", charset == 128 || charset == 1 ? "CP932" : "WINDOWS-1252");
    if (cd == (iconv_t)-1) return utf8_to_16(s, n, out, max);
    char *in = (char *)s, *o = u8;
    size_t il = n, ol = sizeof u8 - 1;
    while (il > 0) {
        if (iconv(cd, &in, &il, &o, &ol) == (size_t)-1) { if (ol == 0) break; *o++ = '?'; ol--; in++; il--; }
    }
    iconv_close(cd);
    return utf8_to_16(u8, o - u8, out, max);
}

/* ---- objects: a metafile object is found by its content ---- */
static int stock_index(int h)
{
    for (int i = 0; i < 20; i++) if (W32G->stock[i] && W32G->stock[i] == h) return i;
    return -1;
}
static int obj_find(Rec *r, int type, const void *key, int len)
{
    for (int i = 0; i < r->nobj; i++)
        if (r->obj[i].type == type && r->obj[i].len == len && !memcmp(r->obj[i].key, key, len)) return i;
    return -1;
}
static int obj_add(Rec *r, int type, const void *key, int len)
{
    if (r->nobj == r->capobj) { r->capobj = r->capobj ? r->capobj * 2 : 32; r->obj = realloc(r->obj, r->capobj * sizeof(MObj)); }
    MObj *o = &r->obj[r->nobj];
    o->type = type; o->len = len > 96 ? 96 : len;
    memcpy(o->key, key, o->len);
    return r->nobj++;   /* EMF index = this + 1, WMF index = this */
}

static void emf_select_index(Rec *r, uint32_t ih) { emr(r, 37, &ih, 4); }

static void record_pen(W32DC *dc, int h)
{
    Rec *r = REC(dc);
    W32Pen *p = w32_get(h, W32_PEN);
    if (!p) return;
    unsigned char key[96];
    memset(key, 0, sizeof key);
    int32_t k[6] = {p->style, p->width, (int32_t)p->color, p->brush_style, p->hatch, p->nstyle > 16 ? 16 : p->nstyle};
    memcpy(key, k, sizeof k);
    memcpy(key + 24, p->user_style, 4 * (k[5] > 16 ? 16 : k[5]));
    int klen = 24 + 4 * k[5];
    int i = obj_find(r, W32_PEN, key, klen);
    if (i < 0) {
        i = obj_add(r, W32_PEN, key, klen);
        if (!r->wmf) {
            if ((p->style & 0x10000) || p->nstyle > 0 || (p->style & 0xFF00)) {   /* geometric / ext pen */
                size_t at = emr_begin(r, 95);
                put32(r, i + 1); put32(r, 0); put32(r, 0); put32(r, 0); put32(r, 0);
                put32(r, p->style); put32(r, p->width); put32(r, p->brush_style); put32(r, p->color);
                put32(r, p->hatch); put32(r, k[5]);
                for (int j = 0; j < k[5]; j++) put32(r, p->user_style[j]);
                /* offBmi/offBits point past the record: none */
                emr_end(r, at);
            } else {
                int32_t b[5] = {i + 1, p->style, p->width, 0, (int32_t)p->color};
                emr(r, 38, b, sizeof b);
            }
        } else {
            int w = (int)lround(p->width * wscale(dc));
            size_t at = wmr_begin(r, 0x02FA);
            put16(r, (uint16_t)(p->style & 0xFFFF)); put16(r, (uint16_t)w); put16(r, 0); put32(r, p->color);
            wmr_end(r, at);
        }
    }
    if (!r->wmf) emf_select_index(r, i + 1); else wmr(r, 0x012D, 1, i);
    r->sel_pen = i;
}

static void put_dib_bits(Rec *r, const W32Surface *s, int xs, int ys, int ws, int hs, size_t *bmi_off, size_t *bits_off, int alpha);

static void record_brush(W32DC *dc, int h)
{
    Rec *r = REC(dc);
    W32Brush *b = w32_get(h, W32_BRUSH);
    if (!b) return;
    int i;
    if (b->style == 3 && b->pattern_bitmap && !r->wmf) {   /* pattern brush: always a new object */
        W32Surface s;
        i = obj_add(r, W32_BRUSH, &h, 0);
        if (w32_bitmap_surface && w32_bitmap_surface(b->pattern_bitmap, &s)) {
            size_t at = emr_begin(r, 94);
            put32(r, i + 1); put32(r, 0);
            size_t fld = r->len;
            put32(r, 0); put32(r, 0); put32(r, 0); put32(r, 0);
            size_t bo, so;
            put_dib_bits(r, &s, 0, 0, s.width, s.height, &bo, &so, 0);
            uint32_t v[4] = {(uint32_t)(bo - at), 40, (uint32_t)(so - at), (uint32_t)(r->len - so)};
            memcpy(r->buf + fld, v, 16);
            emr_end(r, at);
        } else {
            int32_t v[4] = {i + 1, 0, 0x808080, 0};
            emr(r, 39, v, sizeof v);
        }
    } else {
        int32_t key[3] = {b->style == 3 ? 0 : b->style, (int32_t)b->color, b->hatch};
        i = obj_find(r, W32_BRUSH, key, sizeof key);
        if (i < 0) {
            i = obj_add(r, W32_BRUSH, key, sizeof key);
            if (!r->wmf) { int32_t v[4] = {i + 1, key[0], key[1], key[2]}; emr(r, 39, v, sizeof v); }
            else {
                size_t at = wmr_begin(r, 0x02FC);
                put16(r, (uint16_t)key[0]); put32(r, (uint32_t)key[1]); put16(r, (uint16_t)key[2]);
                wmr_end(r, at);
            }
        }
    }
    if (!r->wmf) emf_select_index(r, i + 1); else wmr(r, 0x012D, 1, i);
    r->sel_brush = i;
}

static void record_font(W32DC *dc, int h)
{
    Rec *r = REC(dc);
    W32Font *f = w32_get(h, W32_FONT);
    if (!f) return;
    W32LOGFONTA lf = f->lf;
    int i = obj_find(r, W32_FONT, &lf, sizeof lf);
    if (i < 0) {
        i = obj_add(r, W32_FONT, &lf, sizeof lf);
        if (!r->wmf) {
            size_t at = emr_begin(r, 82);
            put32(r, i + 1);
            put(r, &lf, 28);     /* 5 LONGs + 8 BYTEs, same in LOGFONTW */
            uint16_t face[32];
            memset(face, 0, sizeof face);
            utf8_to_16(lf.lfFaceName, strnlen(lf.lfFaceName, 32), face, 31);
            put(r, face, 64);
            emr_end(r, at);
        } else {
            size_t at = wmr_begin(r, 0x02FB);
            double k = wscale(dc);
            put16(r, (uint16_t)c16(lf.lfHeight * k)); put16(r, (uint16_t)c16(lf.lfWidth * k));
            put16(r, (uint16_t)lf.lfEscapement); put16(r, (uint16_t)lf.lfOrientation); put16(r, (uint16_t)lf.lfWeight);
            put(r, &lf.lfItalic, 8);
            uint16_t face16[32]; char face[64];
            memset(face, 0, sizeof face);
            int n = utf8_to_16(lf.lfFaceName, strnlen(lf.lfFaceName, 32), face16, 31);
            to_ansi(face16, n, lf.lfCharSet, face, 31);
            put(r, face, 32);
            wmr_end(r, at);
        }
    }
    if (!r->wmf) emf_select_index(r, i + 1); else wmr(r, 0x012D, 1, i);
    r->sel_font = i;
}

/* ------------------------------------------------------------------ */
/* creating and closing recording DCs                                  */
static void ref_device(Rec *r, int hdcRef)
{
    r->devw = 1920; r->devh = 1080; r->mmw = 508; r->mmh = 286;   /* a 96-dpi screen */
    if (GetDeviceCaps) {
        int a = GetDeviceCaps(hdcRef, 8), b = GetDeviceCaps(hdcRef, 10), c = GetDeviceCaps(hdcRef, 4), d = GetDeviceCaps(hdcRef, 6);
        if (a > 0 && b > 0 && c > 0 && d > 0) { r->devw = a; r->devh = b; r->mmw = c; r->mmh = d; }
    }
}

static int new_meta_dc(int kind, Rec *r)
{
    if (!w32_new_dc) { free(r); return 0; }
    W32DC *dc = w32_new_dc(kind);
    if (!dc) { free(r); return 0; }
    dc->meta = r;
    r->sel_pen = r->sel_brush = r->sel_font = -1;
    return dc->handle;
}

W32_EXPORT int CreateEnhMetaFileA(int hdcRef, const char *file, const W32RECT *rc, const char *desc)
{
    Rec *r = calloc(1, sizeof *r);
    rc = P((uintptr_t)rc);
    file = P((uintptr_t)file);
    desc = P((uintptr_t)desc);
    ref_device(r, hdcRef);
    if (rc && (rc->right != rc->left || rc->bottom != rc->top)) { r->frame = *rc; r->has_frame = 1; }
    if (file && *file) r->file = strdup(file);
    if (desc && *desc) {
        /* "app\0title\0\0" in Windows; here a plain string */
        r->ndesc = utf8_to_16(desc, strlen(desc), r->desc, 120);
        r->desc[r->ndesc++] = 0; r->desc[r->ndesc++] = 0;
    }
    /* header placeholder, filled at close */
    unsigned char hdr[108];
    memset(hdr, 0, sizeof hdr);
    put(r, hdr, sizeof hdr);
    if (r->ndesc) put(r, r->desc, r->ndesc * 2);
    while (r->len & 3) { unsigned char z = 0; put(r, &z, 1); }
    r->nrec = 1;
    return new_meta_dc(W32_ENHMETADC, r);
}
W32_EXPORT int CreateEnhMetaFile(int hdcRef, const char *file, const W32RECT *rc, const char *desc)
{ return CreateEnhMetaFileA(hdcRef, file, rc, desc); }
W32_EXPORT int CreateEnhMetaFileW(int hdcRef, const uint16_t *file, const W32RECT *rc, const uint16_t *desc)
{
    char f[1024], d[512];
    int n = 0;
    file = P((uintptr_t)file); desc = P((uintptr_t)desc);
    if (file) { while (file[n]) n++; utf16_to_8(file, n, f, sizeof f); }
    n = 0;
    if (desc) { while (desc[n]) n++; utf16_to_8(desc, n, d, sizeof d); }
    return CreateEnhMetaFileA(hdcRef, file ? f : NULL, rc, desc ? d : NULL);
}

/* the device pixels that drawing on a recording DC reaches: the reference device's, or the
 * frame's (.01 mm) where that is larger (for GDI+ on a recording DC, gdip.c) */
void meta_extent(W32DC *dc, int *w, int *h)
{
    Rec *r = REC(dc);
    *w = r->devw; *h = r->devh;
    if (r->has_frame) {
        *w = (int)fmax(*w, ceil(r->frame.right * (double)r->devw / (r->mmw * 100.0)));
        *h = (int)fmax(*h, ceil(r->frame.bottom * (double)r->devh / (r->mmh * 100.0)));
    }
}

static void free_rec(Rec *r) { free(r->buf); free(r->obj); free(r->file); free(r); }

void meta_dc_deleted(W32DC *dc)
{
    if (dc && dc->meta) { free_rec(REC(dc)); dc->meta = NULL; }
}

static int write_file(const char *fn, const void *p, size_t n)
{
    FILE *f = fopen(fn, "wb");
    if (!f) return 0;
    int ok = fwrite(p, 1, n, f) == n;
    return fclose(f) == 0 && ok;
}

W32_EXPORT int CloseEnhMetaFile(int hdc)
{
    W32DC *dc = w32_dc(hdc);
    if (!dc || !dc->meta || dc->kind != W32_ENHMETADC) return 0;
    Rec *r = REC(dc);
    int32_t eof[3] = {0, 16, 20};
    emr(r, 14, eof, sizeof eof);
    /* header */
    W32RECT b = r->has_bounds ? r->bounds : (W32RECT){0, 0, -1, -1};
    W32RECT fr = r->frame;
    if (!r->has_frame) {
        if (r->has_bounds) {
            fr.left = (int)floor(b.left * 100.0 * r->mmw / r->devw);
            fr.top = (int)floor(b.top * 100.0 * r->mmh / r->devh);
            fr.right = (int)ceil(b.right * 100.0 * r->mmw / r->devw);
            fr.bottom = (int)ceil(b.bottom * 100.0 * r->mmh / r->devh);
        } else memset(&fr, 0, sizeof fr);
    }
    unsigned char *h = r->buf;
    uint32_t v;
#define H32(off, val) (v = (uint32_t)(val), memcpy(h + (off), &v, 4))
    H32(0, 1); H32(4, 108 + ((r->ndesc * 2 + 3) & ~3));
    memcpy(h + 8, &b, 16); memcpy(h + 24, &fr, 16);
    H32(40, 0x464D4520); H32(44, 0x10000); H32(48, r->len); H32(52, r->nrec);
    uint16_t nh = (uint16_t)(r->nobj + 1), z = 0;
    memcpy(h + 56, &nh, 2); memcpy(h + 58, &z, 2);
    H32(60, r->ndesc); H32(64, r->ndesc ? 108 : 0); H32(68, 0);
    H32(72, r->devw); H32(76, r->devh); H32(80, r->mmw); H32(84, r->mmh);
    H32(88, 0); H32(92, 0); H32(96, 0); H32(100, r->mmw * 1000); H32(104, r->mmh * 1000);
#undef H32
    if (r->file) write_file(r->file, r->buf, r->len);
    int hm = mf_new(W32_ENHMETAFILE, r->buf, r->len);
    free_rec(r);
    dc->meta = NULL;
    if (DeleteDC) DeleteDC(hdc);
    return hm;
}

W32_EXPORT int CreateMetaFileA(const char *file)
{
    Rec *r = calloc(1, sizeof *r);
    file = P((uintptr_t)file);
    r->wmf = 1;
    if (file && *file) r->file = strdup(file);
    unsigned char hdr[18];
    memset(hdr, 0, sizeof hdr);
    put(r, hdr, sizeof hdr);
    ref_device(r, 0);
    return new_meta_dc(W32_METADC, r);
}
W32_EXPORT int CreateMetaFile(const char *file) { return CreateMetaFileA(file); }

W32_EXPORT int CloseMetaFile(int hdc)
{
    W32DC *dc = w32_dc(hdc);
    if (!dc || !dc->meta || dc->kind != W32_METADC) return 0;
    Rec *r = REC(dc);
    wmr(r, 0, 0);   /* EOF */
    uint16_t h[9] = {1, 9, 0x0300, 0, 0, (uint16_t)r->nobj, 0, 0, 0};
    uint32_t words = (uint32_t)(r->len / 2);
    memcpy(h + 3, &words, 4);
    memcpy(h + 6, &r->maxrec, 4);
    memcpy(r->buf, h, 18);
    if (r->file) { h[0] = 2; memcpy(r->buf, h, 2); write_file(r->file, r->buf, r->len); }
    int hm = mf_new(W32_METAFILE, r->buf, r->len);
    free_rec(r);
    dc->meta = NULL;
    if (DeleteDC) DeleteDC(hdc);
    return hm;
}

/* ------------------------------------------------------------------ */
/* drawing hooks                                                       */
#define EMF (!r->wmf)

/* points that all fit 16 bits go into the ...16 record variant, as Windows does */
static int fits16(const W32POINT *p, int n)
{
    for (int i = 0; i < n; i++)
        if (p[i].x < -32768 || p[i].x > 32767 || p[i].y < -32768 || p[i].y > 32767) return 0;
    return 1;
}
static void put_pts(Rec *r, const W32POINT *p, int n, int short16)
{
    if (!short16) { put(r, p, 8 * (size_t)n); return; }
    for (int i = 0; i < n; i++) { put16(r, (uint16_t)p[i].x); put16(r, (uint16_t)p[i].y); }
}
static void emf_poly(Rec *r, uint32_t type, const W32POINT *p, int n)
{
    int s16 = fits16(p, n);   /* POLYBEZIER 2..POLYLINETO 6 -> POLYBEZIER16 85..POLYLINETO16 89 */
    size_t at = emr_begin(r, s16 ? type + 83 : type);
    W32RECT b = lbox(p, n);
    put(r, &b, 16); put32(r, n); put_pts(r, p, n, s16);
    emr_end(r, at);
}
static void wmf_poly(W32DC *dc, uint16_t fn, const W32POINT *p, int n)
{
    Rec *r = REC(dc);
    size_t at = wmr_begin(r, fn);
    put16(r, (uint16_t)n);
    for (int i = 0; i < n; i++) { int16_t x, y; wpt(dc, p[i].x, p[i].y, &x, &y); put16(r, x); put16(r, y); }
    wmr_end(r, at);
}
/* a cubic Bezier run flattened into points (for WMF) */
static int flatten(const W32POINT *start, const W32POINT *p, int n, W32POINT **out)
{
    int segs = n / 3, k = 16, m = 0;
    W32POINT *o = malloc(sizeof(W32POINT) * (1 + segs * k));
    W32POINT c0 = *start;
    o[m++] = c0;
    for (int s = 0; s < segs; s++) {
        W32POINT a = c0, b = p[3 * s], c = p[3 * s + 1], d = p[3 * s + 2];
        for (int i = 1; i <= k; i++) {
            double t = (double)i / k, u = 1 - t;
            o[m].x = (int)lround(u * u * u * a.x + 3 * u * u * t * b.x + 3 * u * t * t * c.x + t * t * t * d.x);
            o[m].y = (int)lround(u * u * u * a.y + 3 * u * u * t * b.y + 3 * u * t * t * c.y + t * t * t * d.y);
            m++;
        }
        c0 = d;
    }
    *out = o;
    return m;
}

int meta_MoveToEx(W32DC *dc, int x, int y)
{
    Rec *r = REC(dc);
    if (EMF) { int32_t v[2] = {x, y}; emr(r, 27, v, 8); }
    else { int16_t X, Y; wpt(dc, x, y, &X, &Y); wmr(r, 0x0214, 2, Y, X); }
    return 1;
}
int meta_LineTo(W32DC *dc, int x, int y)
{
    Rec *r = REC(dc);
    W32POINT pp[2] = {dc->s.cur, {x, y}};
    bound_pts(dc, pp, 2);
    if (EMF) { int32_t v[2] = {x, y}; emr(r, 54, v, 8); }
    else { int16_t X, Y; wpt(dc, x, y, &X, &Y); wmr(r, 0x0213, 2, Y, X); }
    dc->s.cur.x = x; dc->s.cur.y = y;
    return 1;
}
int meta_Polyline(W32DC *dc, const W32POINT *p, int n)
{
    Rec *r = REC(dc);
    p = P((uintptr_t)p);
    if (!p || n < 2) return 0;
    bound_pts(dc, p, n);
    if (EMF) emf_poly(r, 4, p, n); else wmf_poly(dc, 0x0325, p, n);
    return 1;
}
int meta_PolylineTo(W32DC *dc, const W32POINT *p, int n)
{
    Rec *r = REC(dc);
    p = P((uintptr_t)p);
    if (!p || n < 1) return 0;
    bound_pts(dc, p, n);
    bound_pts(dc, &dc->s.cur, 1);
    if (EMF) emf_poly(r, 6, p, n);
    else for (int i = 0; i < n; i++) { int16_t X, Y; wpt(dc, p[i].x, p[i].y, &X, &Y); wmr(r, 0x0213, 2, Y, X); }
    dc->s.cur = p[n - 1];
    return 1;
}
int meta_Polygon(W32DC *dc, const W32POINT *p, int n)
{
    Rec *r = REC(dc);
    p = P((uintptr_t)p);
    if (!p || n < 2) return 0;
    bound_pts(dc, p, n);
    if (EMF) emf_poly(r, 3, p, n); else wmf_poly(dc, 0x0324, p, n);
    return 1;
}
static int polypoly(W32DC *dc, uint32_t type, const W32POINT *p, const int32_t *cnt, int np)
{
    Rec *r = REC(dc);
    p = P((uintptr_t)p); cnt = P((uintptr_t)cnt);
    if (!p || !cnt || np < 1) return 0;
    int total = 0;
    for (int i = 0; i < np; i++) total += cnt[i];
    bound_pts(dc, p, total);
    if (EMF) {
        int s16 = fits16(p, total);   /* POLYPOLYLINE 7 / POLYPOLYGON 8 -> 90 / 91 */
        size_t at = emr_begin(r, s16 ? type + 83 : type);
        W32RECT b = lbox(p, total);
        put(r, &b, 16); put32(r, np); put32(r, total);
        put(r, cnt, 4 * (size_t)np); put_pts(r, p, total, s16);
        emr_end(r, at);
    } else if (type == 8) {
        size_t at = wmr_begin(r, 0x0538);
        put16(r, (uint16_t)np);
        for (int i = 0; i < np; i++) put16(r, (uint16_t)cnt[i]);
        for (int i = 0; i < total; i++) { int16_t x, y; wpt(dc, p[i].x, p[i].y, &x, &y); put16(r, x); put16(r, y); }
        wmr_end(r, at);
    } else {
        for (int i = 0, k = 0; i < np; k += cnt[i], i++) wmf_poly(dc, 0x0325, p + k, cnt[i]);
    }
    return 1;
}
int meta_PolyPolygon(W32DC *dc, const W32POINT *p, const int32_t *c, int np) { return polypoly(dc, 8, p, c, np); }
int meta_PolyPolyline(W32DC *dc, const W32POINT *p, const int32_t *c, int np) { return polypoly(dc, 7, p, c, np); }
int meta_PolyBezier(W32DC *dc, const W32POINT *p, int n)
{
    Rec *r = REC(dc);
    p = P((uintptr_t)p);
    if (!p || n < 4 || (n - 1) % 3) return 0;
    bound_pts(dc, p, n);
    if (EMF) emf_poly(r, 2, p, n);
    else { W32POINT *f; int m = flatten(p, p + 1, n - 1, &f); wmf_poly(dc, 0x0325, f, m); free(f); }
    return 1;
}
int meta_PolyBezierTo(W32DC *dc, const W32POINT *p, int n)
{
    Rec *r = REC(dc);
    p = P((uintptr_t)p);
    if (!p || n < 3 || n % 3) return 0;
    bound_pts(dc, p, n);
    if (EMF) emf_poly(r, 5, p, n);
    else {
        W32POINT *f; int m = flatten(&dc->s.cur, p, n, &f);
        for (int i = 1; i < m; i++) { int16_t X, Y; wpt(dc, f[i].x, f[i].y, &X, &Y); wmr(r, 0x0213, 2, Y, X); }
        free(f);
    }
    dc->s.cur = p[n - 1];
    return 1;
}
/* box shapes; WMF with a rotating world transform falls back to polygons */
static int wmf_rotated(W32DC *dc) { return dc->s.world.eM12 != 0 || dc->s.world.eM21 != 0; }
static int box4(W32DC *dc, uint32_t etype, uint16_t wfn, int l, int t, int rr, int b)
{
    Rec *r = REC(dc);
    bound_box(dc, l, t, rr, b);
    if (EMF) { int32_t v[4] = {l, t, rr, b}; emr(r, etype, v, 16); return 1; }
    if (wmf_rotated(dc)) {
        W32POINT q[64]; int n = 0;
        if (etype == 43) { q[0] = (W32POINT){l, t}; q[1] = (W32POINT){rr, t}; q[2] = (W32POINT){rr, b}; q[3] = (W32POINT){l, b}; n = 4; }
        else for (n = 0; n < 64; n++) {
            double a = 2 * M_PI * n / 64;
            q[n].x = (int)lround((l + rr) / 2.0 + (rr - l) / 2.0 * cos(a));
            q[n].y = (int)lround((t + b) / 2.0 + (b - t) / 2.0 * sin(a));
        }
        wmf_poly(dc, 0x0324, q, n);
        return 1;
    }
    int16_t x0, y0, x1, y1;
    wpt(dc, l, t, &x0, &y0); wpt(dc, rr, b, &x1, &y1);
    wmr(r, wfn, 4, y1, x1, y0, x0);
    return 1;
}
int meta_Rectangle(W32DC *dc, int l, int t, int r, int b) { return box4(dc, 43, 0x041B, l, t, r, b); }
int meta_Ellipse(W32DC *dc, int l, int t, int r, int b) { return box4(dc, 42, 0x0418, l, t, r, b); }
int meta_RoundRect(W32DC *dc, int l, int t, int rr, int b, int w, int h)
{
    Rec *r = REC(dc);
    bound_box(dc, l, t, rr, b);
    if (EMF) { int32_t v[6] = {l, t, rr, b, w, h}; emr(r, 44, v, 24); return 1; }
    int16_t x0, y0, x1, y1;
    wpt(dc, l, t, &x0, &y0); wpt(dc, rr, b, &x1, &y1);
    double k = wscale(dc);
    wmr(r, 0x061C, 6, c16(h * k), c16(w * k), y1, x1, y0, x0);
    return 1;
}
static int arc9(W32DC *dc, uint32_t et, uint16_t wfn, int l, int t, int rr, int b, int xs, int ys, int xe, int ye)
{
    Rec *r = REC(dc);
    bound_box(dc, l, t, rr, b);
    if (EMF) { int32_t v[8] = {l, t, rr, b, xs, ys, xe, ye}; emr(r, et, v, 32); return 1; }
    int16_t x0, y0, x1, y1, a, bb, c, d;
    wpt(dc, l, t, &x0, &y0); wpt(dc, rr, b, &x1, &y1); wpt(dc, xs, ys, &a, &bb); wpt(dc, xe, ye, &c, &d);
    wmr(r, wfn, 8, d, c, bb, a, y1, x1, y0, x0);
    return 1;
}
int meta_Arc(W32DC *dc, int l, int t, int r, int b, int xs, int ys, int xe, int ye) { return arc9(dc, 45, 0x0817, l, t, r, b, xs, ys, xe, ye); }
int meta_Chord(W32DC *dc, int l, int t, int r, int b, int xs, int ys, int xe, int ye) { return arc9(dc, 46, 0x0830, l, t, r, b, xs, ys, xe, ye); }
int meta_Pie(W32DC *dc, int l, int t, int r, int b, int xs, int ys, int xe, int ye) { return arc9(dc, 47, 0x081A, l, t, r, b, xs, ys, xe, ye); }

/* paths: EMF records the bracket; WMF has no paths, the figures inside stay plain */
static int simple(W32DC *dc, uint32_t type)
{
    Rec *r = REC(dc);
    if (EMF) emr(r, type, NULL, 0);
    return 1;
}
static int path_paint(W32DC *dc, uint32_t type)
{
    Rec *r = REC(dc);
    if (EMF) {
        W32RECT b = r->has_bounds ? r->bounds : (W32RECT){0, 0, -1, -1};
        emr(r, type, &b, 16);
    }
    return 1;
}
int meta_BeginPath(W32DC *dc) { return simple(dc, 59); }
int meta_EndPath(W32DC *dc) { return simple(dc, 60); }
int meta_CloseFigure(W32DC *dc) { return simple(dc, 61); }
int meta_FillPath(W32DC *dc) { return path_paint(dc, 62); }
int meta_StrokeAndFillPath(W32DC *dc) { return path_paint(dc, 63); }
int meta_StrokePath(W32DC *dc) { return path_paint(dc, 64); }

/* a filled rectangle in a given brush without outline (FillRect, PatBlt) */
static void fill_box(W32DC *dc, int l, int t, int rr, int b, int hbr)
{
    Rec *r = REC(dc);
    int oldpen = dc->s.pen, oldbr = dc->s.brush;
    int np = GetStockObject ? GetStockObject(8) : 0;
    if (np) meta_SelectObject(dc, np);
    if (hbr && hbr != oldbr) meta_SelectObject(dc, hbr);
    box4(dc, 43, 0x041B, l, t, rr + 1, b + 1);
    if (np) { int s = dc->s.pen; dc->s.pen = oldpen; meta_SelectObject(dc, oldpen); dc->s.pen = s; }
    if (hbr && hbr != oldbr) meta_SelectObject(dc, oldbr);
    (void)r;
}
int meta_FillRect(W32DC *dc, const W32RECT *rc, int hbr)
{
    rc = P((uintptr_t)rc);
    if (!rc) return 0;
    if (hbr > 0 && hbr <= 31) return 1;     /* system colour brush (COLOR_x + 1): skip */
    fill_box(dc, rc->left, rc->top, rc->right - 1, rc->bottom - 1, hbr);
    return 1;
}
int meta_FillRgn(W32DC *dc, int hrgn, int hbr)
{
    W32Region *g = w32_get(hrgn, W32_REGION);
    if (!g) return 0;
    for (int y = g->top; y < g->bottom; y++) {
        W32Span *s = &g->rows[y - g->top];
        for (int i = 0; i < s->n; i++) {
            /* merge identical spans of the rows below */
            int y2 = y + 1;
            fill_box(dc, s->x[2 * i], y, s->x[2 * i + 1] - 1, y2 - 1, hbr);
        }
    }
    return 1;
}
int meta_PatBlt(W32DC *dc, int x, int y, int w, int h, uint32_t rop)
{
    if (w < 0) { x += w; w = -w; }
    if (h < 0) { y += h; h = -h; }
    int br = rop == 0x42 ? (GetStockObject ? GetStockObject(4) : 0) : rop == 0xFF0062 ? (GetStockObject ? GetStockObject(0) : 0) : 0;
    fill_box(dc, x, y, x + w - 1, y + h - 1, br);
    return 1;
}

/* ---- text ---- */
static int char_dx(W32DC *dc, const uint16_t *s, int n, int32_t *dx)
{
    /* advance of each UTF-16 unit, from the DC's font */
    char u8[2048];
    int prev = 0;
    W32Font *f = w32_get(dc->s.font, W32_FONT);
    int h = f ? abs(f->lf.lfHeight) : 16;
    if (!h) h = 16;
    for (int i = 0; i < n; i++) {
        int w = -1;
        if (GetTextExtentPoint32A) {
            W32SIZE sz = {0, 0};
            int len = utf16_to_8(s, i + 1, u8, sizeof u8);
            if (GetTextExtentPoint32A(dc->handle, u8, len, &sz)) w = sz.cx;
        }
        if (w < 0) w = prev + (s[i] < 0x100 ? h / 2 : h);
        dx[i] = w - prev + dc->s.char_extra;
        prev = w;
    }
    return 1;
}
int meta_ExtTextOutW(W32DC *dc, int x, int y, uint32_t opts, const W32RECT *rc, const uint16_t *s, int n, const int32_t *dx)
{
    Rec *r = REC(dc);
    s = P((uintptr_t)s); rc = P((uintptr_t)rc); dx = P((uintptr_t)dx);
    if (!s || n < 0) return 0;
    int32_t *d = malloc(sizeof(int32_t) * (n + 1));
    if (dx) memcpy(d, dx, 4 * (size_t)n); else char_dx(dc, s, n, d);
    int wsum = 0;
    for (int i = 0; i < n; i++) wsum += d[i];
    W32Font *f = w32_get(dc->s.font, W32_FONT);
    int fh = f ? abs(f->lf.lfHeight) : 16;
    /* bounds from the alignment: TA_CENTER 6, TA_RIGHT 2, TA_BOTTOM 8, TA_BASELINE 24 */
    int x0 = x, y0 = y;
    uint32_t ta = dc->s.text_align;
    if ((ta & 6) == 6) x0 = x - wsum / 2; else if (ta & 2) x0 = x - wsum;
    if ((ta & 24) == 24) y0 = y - fh * 4 / 5; else if (ta & 8) y0 = y - fh;
    W32RECT tb = {x0, y0, x0 + wsum, y0 + fh};
    if (n) { bound_pt(dc, tb.left, tb.top, 0); bound_pt(dc, tb.right, tb.bottom, 0); bound_pt(dc, tb.left, tb.bottom, 0); bound_pt(dc, tb.right, tb.top, 0); }
    if (rc && (opts & 6)) { bound_pt(dc, rc->left, rc->top, 0); bound_pt(dc, rc->right, rc->bottom, 0); }
    if (EMF) {
        size_t at = emr_begin(r, 84);
        double X0, Y0, X1, Y1;
        lp2dp(dc, tb.left, tb.top, &X0, &Y0); lp2dp(dc, tb.right, tb.bottom, &X1, &Y1);
        W32RECT db = {(int)floor(fmin(X0, X1)), (int)floor(fmin(Y0, Y1)), (int)ceil(fmax(X0, X1)), (int)ceil(fmax(Y0, Y1))};
        put(r, &db, 16);
        put32(r, dc->s.graphics_mode == 2 ? 2 : 1);
        float sx = dc->s.graphics_mode == 2 ? 0.0f : (float)(100.0 * r->mmw / r->devw);
        float sy = dc->s.graphics_mode == 2 ? 0.0f : (float)(100.0 * r->mmh / r->devh);
        put(r, &sx, 4); put(r, &sy, 4);
        uint32_t offs = 76, offdx = 76 + ((2 * n + 3) & ~3);
        put32(r, x); put32(r, y); put32(r, n); put32(r, offs); put32(r, opts);
        W32RECT cr = rc ? *rc : (W32RECT){0, 0, -1, -1};
        put(r, &cr, 16);
        put32(r, offdx);
        put(r, s, 2 * (size_t)n);
        while ((r->len - at) & 3) put16(r, 0);
        put(r, d, 4 * (size_t)n);
        emr_end(r, at);
    } else {
        char a[4096];
        int cs = f ? f->lf.lfCharSet : 0;
        int na = to_ansi(s, n, cs, a, sizeof a);
        int16_t X, Y;
        wpt(dc, x, y, &X, &Y);
        size_t at = wmr_begin(r, 0x0A32);
        put16(r, Y); put16(r, X); put16(r, (uint16_t)na); put16(r, (uint16_t)(rc ? (opts & 6) : 0));
        if (rc && (opts & 6)) { int16_t a0, b0, a1, b1; wpt(dc, rc->left, rc->top, &a0, &b0); wpt(dc, rc->right, rc->bottom, &a1, &b1); put16(r, a0); put16(r, b0); put16(r, a1); put16(r, b1); }
        put(r, a, na);
        if (na & 1) { unsigned char z = 0; put(r, &z, 1); }
        /* dx per byte: spread each character's advance over its bytes */
        if (na == n) {
            double k = wscale(dc);
            for (int i = 0; i < n; i++) put16(r, (uint16_t)c16(d[i] * k));
        }
        wmr_end(r, at);
    }
    free(d);
    return 1;
}
int meta_ExtTextOutA(W32DC *dc, int x, int y, uint32_t opts, const W32RECT *rc, const char *s, int n, const int32_t *dx)
{
    s = P((uintptr_t)s);
    if (!s) return 0;
    size_t bl = strlen(s);
    if (n >= 0 && (size_t)n < bl) { /* n may count characters or bytes: keep the whole NUL-terminated string if n fits either */ }
    uint16_t *w = malloc(2 * (bl + 1));
    int m = utf8_to_16(s, bl, w, (int)bl + 1);
    if (n >= 0 && n < m) m = n;
    int ret = meta_ExtTextOutW(dc, x, y, opts, rc, w, m, (dx && m == n) ? dx : NULL);
    free(w);
    return ret;
}
int meta_TextOutA(W32DC *dc, int x, int y, const char *s, int n) { return meta_ExtTextOutA(dc, x, y, 0, NULL, s, n, NULL); }
int meta_TextOutW(W32DC *dc, int x, int y, const uint16_t *s, int n) { return meta_ExtTextOutW(dc, x, y, 0, NULL, s, n, NULL); }

COLORREF meta_SetPixel(W32DC *dc, int x, int y, COLORREF c) { meta_SetPixelV(dc, x, y, c); return c; }
int meta_SetPixelV(W32DC *dc, int x, int y, COLORREF c)
{
    Rec *r = REC(dc);
    bound_pt(dc, x, y, 0);
    if (EMF) { int32_t v[3] = {x, y, (int32_t)c}; emr(r, 15, v, 12); }
    else { int16_t X, Y; wpt(dc, x, y, &X, &Y); wmr(r, 0x041F, 4, (int)(c & 0xFFFF), (int)(c >> 16), Y, X); }
    return 1;
}

/* ---- bitmaps: EMR_STRETCHDIBITS / META_STRETCHDIB with 24-bit bottom-up bits; EMR_ALPHABLEND
 * with 32-bit bits and their alpha ---- */
static void get_px(const W32Surface *s, int x, int y, unsigned char *bgr)
{
    int row = s->bottom_up ? s->height - 1 - y : y;
    const unsigned char *p = s->bits + (size_t)row * s->stride;
    if (s->bpp == 32) { memcpy(bgr, p + 4 * x, 3); }
    else if (s->bpp == 24) { memcpy(bgr, p + 3 * x, 3); }
    else if (s->bpp == 1) { int v = (p[x / 8] >> (7 - (x & 7))) & 1; bgr[0] = bgr[1] = bgr[2] = v ? 255 : 0; }
    else { bgr[0] = bgr[1] = bgr[2] = p[x * s->bpp / 8]; }
}
static void put_dib_bits(Rec *r, const W32Surface *s, int xs, int ys, int ws, int hs, size_t *bmi_off, size_t *bits_off, int alpha)
{
    int px = alpha ? 4 : 3;
    int stride = (ws * px + 3) & ~3;
    *bmi_off = r->len;
    int32_t bih[10] = {40, ws, hs, px == 4 ? 0x00200001 : 0x00180001, 0, stride * hs, 3780, 3780, 0, 0};
    put(r, bih, 40);
    *bits_off = r->len;
    unsigned char *row = calloc(1, stride);
    for (int y = hs - 1; y >= 0; y--) {
        memset(row, px == 4 ? 0 : 255, stride);
        for (int x = 0; x < ws; x++) {
            int X = xs + x, Y = ys + y;
            if (X < 0 || Y < 0 || X >= s->width || Y >= s->height) continue;
            get_px(s, X, Y, row + px * x);
            if (px == 4) row[4 * x + 3] = s->bpp == 32 ? s->bits[(size_t)(s->bottom_up ? s->height - 1 - Y : Y) * s->stride + 4 * X + 3] : 255;
        }
        put(r, row, stride);
    }
    free(row);
}
static int record_blt(W32DC *dc, int x, int y, int w, int h, int src, int xs, int ys, int ws, int hs, uint32_t rop, const uint32_t *blend)
{
    Rec *r = REC(dc);
    W32Surface s;
    if (!src || !w32_dc_surface) return meta_PatBlt(dc, x, y, w, h, rop);
    if (w32_flush) w32_flush(src);
    if (!w32_dc_surface(src, &s)) return 0;
    if (ws <= 0 || hs <= 0 || ws > 16384 || hs > 16384) return 0;
    bound_box(dc, x, y, x + w, y + h);
    if (EMF) {
        size_t at = emr_begin(r, blend ? 114 : 81);
        double X0, Y0, X1, Y1;
        lp2dp(dc, x, y, &X0, &Y0); lp2dp(dc, x + w, y + h, &X1, &Y1);
        W32RECT db = {(int)floor(fmin(X0, X1)), (int)floor(fmin(Y0, Y1)), (int)ceil(fmax(X0, X1)), (int)ceil(fmax(Y0, Y1))};
        put(r, &db, 16);
        static const float id[6] = {1, 0, 0, 1, 0, 0};
        size_t fld;
        if (blend) {   /* EMR_ALPHABLEND: dest, BLENDFUNCTION, src origin, XformSrc, BkColorSrc, UsageSrc */
            put32(r, x); put32(r, y); put32(r, w); put32(r, h); put32(r, *blend); put32(r, 0); put32(r, 0);
            put(r, id, 24); put32(r, 0); put32(r, 0);
            fld = r->len;
            put32(r, 0); put32(r, 0); put32(r, 0); put32(r, 0); put32(r, ws); put32(r, hs);
        } else {
            put32(r, x); put32(r, y); put32(r, 0); put32(r, 0); put32(r, ws); put32(r, hs);
            fld = r->len;
            put32(r, 0); put32(r, 0); put32(r, 0); put32(r, 0);
            put32(r, 0); put32(r, rop); put32(r, w); put32(r, h);
        }
        size_t bo, so;
        put_dib_bits(r, &s, xs, ys, ws, hs, &bo, &so, blend != NULL);
        uint32_t v[4] = {(uint32_t)(bo - at), 40, (uint32_t)(so - at), (uint32_t)(r->len - so)};
        memcpy(r->buf + fld, v, 16);
        emr_end(r, at);
    } else {
        int16_t X0, Y0, X1, Y1;
        wpt(dc, x, y, &X0, &Y0); wpt(dc, x + w, y + h, &X1, &Y1);
        size_t at = wmr_begin(r, 0x0F43);
        put32(r, rop); put16(r, 0); put16(r, (uint16_t)hs); put16(r, (uint16_t)ws); put16(r, 0); put16(r, 0);
        put16(r, (uint16_t)(Y1 - Y0)); put16(r, (uint16_t)(X1 - X0)); put16(r, Y0); put16(r, X0);
        size_t bo, so;
        put_dib_bits(r, &s, xs, ys, ws, hs, &bo, &so, 0);
        wmr_end(r, at);
    }
    return 1;
}
int meta_BitBlt(W32DC *dc, int x, int y, int w, int h, int src, int xs, int ys, uint32_t rop)
{ return record_blt(dc, x, y, w, h, src, xs, ys, w, h, rop, NULL); }
int meta_StretchBlt(W32DC *dc, int x, int y, int w, int h, int src, int xs, int ys, int ws, int hs, uint32_t rop)
{ return record_blt(dc, x, y, w, h, src, xs, ys, ws, hs, rop, NULL); }
int meta_AlphaBlend(W32DC *dc, int x, int y, int w, int h, int src, int xs, int ys, int ws, int hs, uint32_t blend)
{ return record_blt(dc, x, y, w, h, src, xs, ys, ws, hs, 0xCC0020, &blend); }
int meta_TransparentBlt(W32DC *dc, int x, int y, int w, int h, int src, int xs, int ys, int ws, int hs, uint32_t cr)
{ (void)cr; return record_blt(dc, x, y, w, h, src, xs, ys, ws, hs, 0xCC0020, NULL); }
int meta_GradientFill(W32DC *dc, const void *vert, uint32_t nvert, const void *mesh, uint32_t nmesh, uint32_t mode)
{
    /* recorded as flat rectangles in the mean colour of each rectangle's vertices */
    const int32_t *v = P((uintptr_t)vert);        /* TRIVERTEX: x, y, R G B A (16 bit each) */
    const uint32_t *m = P((uintptr_t)mesh);
    if (!v || !m || mode > 1) return 1;
    for (uint32_t i = 0; i < nmesh; i++) {
        uint32_t a = m[2 * i], b = m[2 * i + 1];
        if (a >= nvert || b >= nvert) continue;
        const int32_t *va = v + 4 * a, *vb = v + 4 * b;
        const uint16_t *ca = (const uint16_t *)(va + 2), *cb = (const uint16_t *)(vb + 2);
        COLORREF c = ((ca[0] + cb[0]) / 512) | (((ca[1] + cb[1]) / 512) << 8) | (((ca[2] + cb[2]) / 512) << 16);
        struct { uint32_t style; COLORREF color; uint32_t hatch; } lb = {0, c, 0};
        int br = CreateBrushIndirect ? CreateBrushIndirect(&lb) : 0;
        if (br) { fill_box(dc, va[0], va[1], vb[0] - 1, vb[1] - 1, br); if (DeleteObject) DeleteObject(br); }
    }
    return 1;
}

/* ------------------------------------------------------------------ */
/* state hooks                                                         */
static int st1(W32DC *dc, uint32_t et, uint16_t wfn, uint32_t v)
{
    Rec *r = REC(dc);
    if (EMF) { if (et) emr(r, et, &v, 4); }
    else if (wfn) wmr(r, wfn, 1, (int)v);
    return 1;
}
static int stc(W32DC *dc, uint32_t et, uint16_t wfn, COLORREF c)
{
    Rec *r = REC(dc);
    if (EMF) emr(r, et, &c, 4); else wmr(r, wfn, 2, (int)(c & 0xFFFF), (int)(c >> 16));
    return 1;
}
static int st2(W32DC *dc, uint32_t et, uint16_t wfn, int x, int y)
{
    Rec *r = REC(dc);
    if (EMF) { int32_t v[2] = {x, y}; emr(r, et, v, 8); }
    else wmr(r, wfn, 2, y, x);
    return 1;
}
int meta_SetTextColor(W32DC *dc, COLORREF c) { return stc(dc, 24, 0x0209, c); }
int meta_SetBkColor(W32DC *dc, COLORREF c) { return stc(dc, 25, 0x0201, c); }
int meta_SetBkMode(W32DC *dc, int m) { return st1(dc, 18, 0x0102, m); }
int meta_SetTextAlign(W32DC *dc, uint32_t a) { return st1(dc, 22, 0x012E, a); }
int meta_SetPolyFillMode(W32DC *dc, int m) { return st1(dc, 19, 0x0106, m); }
int meta_SetROP2(W32DC *dc, int m) { return st1(dc, 20, 0x0104, m); }
int meta_SetMapMode(W32DC *dc, int m) { return st1(dc, 17, 0x0103, m); }
int meta_SetStretchBltMode(W32DC *dc, int m) { return st1(dc, 21, 0x0107, m); }
int meta_SetTextCharacterExtra(W32DC *dc, int e) { return st1(dc, 0, 0x0108, e); }  /* EMF: folded into dx */
int meta_SetGraphicsMode(W32DC *dc, int m) { (void)dc; (void)m; return 1; }
int meta_SetWindowOrgEx(W32DC *dc, int x, int y) { return st2(dc, 10, 0x020B, x, y); }
int meta_SetWindowExtEx(W32DC *dc, int x, int y) { return st2(dc, 9, 0x020C, x, y); }
int meta_SetViewportOrgEx(W32DC *dc, int x, int y) { return st2(dc, 12, 0x020D, x, y); }
int meta_SetViewportExtEx(W32DC *dc, int x, int y) { return st2(dc, 11, 0x020E, x, y); }
int meta_SetWorldTransform(W32DC *dc, const W32XFORM *xf)
{
    Rec *r = REC(dc);
    xf = P((uintptr_t)xf);
    if (EMF && xf) emr(r, 35, xf, 24);
    return 1;   /* WMF: applied to the points as they are recorded */
}
int meta_ModifyWorldTransform(W32DC *dc, const W32XFORM *xf, int mode)
{
    Rec *r = REC(dc);
    xf = P((uintptr_t)xf);
    if (EMF) {
        static const W32XFORM id = {1, 0, 0, 1, 0, 0};
        size_t at = emr_begin(r, 36);
        put(r, xf ? xf : &id, 24); put32(r, mode);
        emr_end(r, at);
    }
    return 1;
}
int meta_SaveDC(W32DC *dc)
{
    Rec *r = REC(dc);
    if (EMF) emr(r, 33, NULL, 0); else wmr(r, 0x001E, 0);
    return 1;
}
int meta_RestoreDC(W32DC *dc, int n)
{
    Rec *r = REC(dc);
    if (EMF) { int32_t v = n; emr(r, 34, &v, 4); } else wmr(r, 0x0127, 1, n);
    /* what is selected in the metafile is unknown now: select again on next use */
    r->sel_pen = r->sel_brush = r->sel_font = -1;
    return 1;
}
/* clipping: EMF records the DC's resulting clip region (device units) */
static void emf_clip(W32DC *dc)
{
    Rec *r = REC(dc);
    W32Region *g = dc->s.clip;
    size_t at = emr_begin(r, 75);
    if (!g || g->top >= g->bottom) { put32(r, 0); put32(r, 5); emr_end(r, at); return; }
    size_t fld = r->len;
    put32(r, 0); put32(r, 5);
    size_t hdr = r->len;
    int32_t rh[8] = {32, 1, 0, 0, 0, 0, 0, 0};
    put(r, rh, 32);
    int n = 0;
    W32RECT box = {0, 0, 0, 0};
    for (int y = g->top; y < g->bottom; ) {
        W32Span *s = &g->rows[y - g->top];
        int y2 = y + 1;
        while (y2 < g->bottom) {   /* merge rows with the same spans */
            W32Span *t = &g->rows[y2 - g->top];
            if (t->n != s->n || memcmp(t->x, s->x, 8 * (size_t)s->n)) break;
            y2++;
        }
        for (int i = 0; i < s->n; i++) {
            W32RECT q = {s->x[2 * i], y, s->x[2 * i + 1], y2};
            put(r, &q, 16);
            if (!n) box = q;
            else { if (q.left < box.left) box.left = q.left; if (q.right > box.right) box.right = q.right; if (q.bottom > box.bottom) box.bottom = q.bottom; }
            n++;
        }
        y = y2;
    }
    rh[2] = n; rh[3] = n * 16;
    memcpy(rh + 4, &box, 16);
    memcpy(r->buf + hdr, rh, 32);
    uint32_t cb = (uint32_t)(r->len - hdr);
    memcpy(r->buf + fld, &cb, 4);
    emr_end(r, at);
}
int meta_SelectClipRgn(W32DC *dc, int hrgn)
{
    Rec *r = REC(dc);
    if (EMF) emf_clip(dc);
    else if (!hrgn) wmr(r, 0x012C, 1, 0);
    else if (dc->s.clip) {
        W32RECT b;
        if (rgn_box(dc->s.clip, &b)) { meta_SaveDC(dc); wmr(r, 0x0416, 4, b.bottom, b.right, b.top, b.left); }
    }
    return 1;
}
int meta_ExtSelectClipRgn(W32DC *dc, int hrgn, int mode) { (void)mode; return meta_SelectClipRgn(dc, hrgn); }
int meta_IntersectClipRect(W32DC *dc, int l, int t, int rr, int b)
{
    Rec *r = REC(dc);
    if (EMF) { int32_t v[4] = {l, t, rr, b}; emr(r, 30, v, 16); }
    else { int16_t x0, y0, x1, y1; wpt(dc, l, t, &x0, &y0); wpt(dc, rr, b, &x1, &y1); wmr(r, 0x0416, 4, y1, x1, y0, x0); }
    return 1;
}
int meta_SelectObject(W32DC *dc, int h)
{
    Rec *r = REC(dc);
    int t = w32_type(h);
    int si = stock_index(h);
    if (EMF && si >= 0 && (t == W32_PEN || t == W32_BRUSH || t == W32_FONT)) {
        emf_select_index(r, 0x80000000u | (uint32_t)si);
        if (t == W32_PEN) r->sel_pen = -1; else if (t == W32_BRUSH) r->sel_brush = -1; else r->sel_font = -1;
        return 1;
    }
    if (t == W32_PEN || t == W32_EXTPEN) record_pen(dc, h);
    else if (t == W32_BRUSH) record_brush(dc, h);
    else if (t == W32_FONT) record_font(dc, h);
    else if (t == W32_REGION) meta_SelectClipRgn(dc, h);
    return 1;
}

/* ------------------------------------------------------------------ */
/* comments and escapes                                                */
W32_EXPORT int GdiComment(int hdc, uint32_t n, const void *data)
{
    W32DC *dc = w32_dc(hdc);
    data = P((uintptr_t)data);
    if (!dc || !dc->meta) return 0;
    Rec *r = REC(dc);
    if (EMF) { size_t at = emr_begin(r, 70); put32(r, n); if (n && data) put(r, data, n); emr_end(r, at); }
    else { size_t at = wmr_begin(r, 0x0626); put16(r, 15); put16(r, (uint16_t)n); if (n && data) put(r, data, n); wmr_end(r, at); }
    return 1;
}
W32_EXPORT int Escape(int hdc, int esc, int n, const void *in, void *out)
{
    W32DC *dc = w32_dc(hdc);
    in = P((uintptr_t)in);
    (void)out;
    if (!dc || !dc->meta) return 0;
    Rec *r = REC(dc);
    if (!r->wmf) return 0;
    size_t at = wmr_begin(r, 0x0626);
    put16(r, (uint16_t)esc); put16(r, (uint16_t)n);
    if (n > 0 && in) put(r, in, n);
    wmr_end(r, at);
    return 1;
}

/* ------------------------------------------------------------------ */
/* metafile handles                                                    */
static char *arg_u8(const char *s) { return P((uintptr_t)s); }
static int read_file(const char *fn, unsigned char **out, size_t *n)
{
    FILE *f = fopen(fn, "rb");
    if (!f) return 0;
    fseek(f, 0, SEEK_END);
    long len = ftell(f);
    fseek(f, 0, SEEK_SET);
    if (len <= 0) { fclose(f); return 0; }
    *out = malloc(len);
    *n = fread(*out, 1, len, f);
    fclose(f);
    return *n == (size_t)len;
}
W32_EXPORT int CopyEnhMetaFileA(int hemf, const char *file)
{
    MetaFileObj *m = mf_get(hemf, W32_ENHMETAFILE);
    file = arg_u8(file);
    if (!m) return 0;
    if (file && *file && !write_file(file, m->data, m->len)) return 0;
    return mf_new(W32_ENHMETAFILE, m->data, m->len);
}
W32_EXPORT int CopyEnhMetaFile(int hemf, const char *file) { return CopyEnhMetaFileA(hemf, file); }
W32_EXPORT int CopyEnhMetaFileW(int hemf, const uint16_t *file)
{
    char f[1024]; int n = 0;
    file = P((uintptr_t)file);
    if (file) { while (file[n]) n++; utf16_to_8(file, n, f, sizeof f); }
    return CopyEnhMetaFileA(hemf, file ? f : NULL);
}
W32_EXPORT int DeleteEnhMetaFile(int h) { if (!mf_get(h, W32_ENHMETAFILE)) return 0; mf_free(h, W32_ENHMETAFILE); return 1; }
W32_EXPORT int SetEnhMetaFileBits(uint32_t n, const unsigned char *p)
{
    p = P((uintptr_t)p);
    if (!p || n < 88 || *(const uint32_t *)p != 1 || *(const uint32_t *)(p + 40) != 0x464D4520) return 0;
    return mf_new(W32_ENHMETAFILE, p, n);
}
W32_EXPORT uint32_t GetEnhMetaFileBits(int h, uint32_t n, unsigned char *p)
{
    MetaFileObj *m = mf_get(h, W32_ENHMETAFILE);
    p = P((uintptr_t)p);
    if (!m) return 0;
    if (!p) return (uint32_t)m->len;
    if (n < m->len) return 0;
    memcpy(p, m->data, m->len);
    return (uint32_t)m->len;
}
W32_EXPORT uint32_t GetEnhMetaFileHeader(int h, uint32_t n, unsigned char *p)
{
    MetaFileObj *m = mf_get(h, W32_ENHMETAFILE);
    p = P((uintptr_t)p);
    if (!m) return 0;
    uint32_t hs = *(uint32_t *)(m->data + 4);
    if (hs > m->len) hs = (uint32_t)m->len;
    if (!p) return hs;
    if (n > hs) n = hs;
    memcpy(p, m->data, n);
    return n;
}
W32_EXPORT int GetEnhMetaFileA(const char *file)
{
    unsigned char *d; size_t n; int h = 0;
    file = arg_u8(file);
    if (!file || !read_file(file, &d, &n)) return 0;
    h = SetEnhMetaFileBits((uint32_t)n, d);
    free(d);
    return h;
}
W32_EXPORT int GetEnhMetaFile(const char *file) { return GetEnhMetaFileA(file); }

/* WMF: data without the placeable header */
static int wmf_from_bytes(const unsigned char *p, size_t n)
{
    if (n >= 22 && *(const uint32_t *)p == 0x9AC6CDD7) { p += 22; n -= 22; }
    if (n < 18 || (*(const uint16_t *)p != 1 && *(const uint16_t *)p != 2) || *(const uint16_t *)(p + 2) != 9) return 0;
    int h = mf_new(W32_METAFILE, p, n);
    MetaFileObj *m = mf_get(h, W32_METAFILE);
    m->data[0] = 1;   /* memory metafile */
    return h;
}
W32_EXPORT int SetMetaFileBitsEx(uint32_t n, const unsigned char *p) { p = P((uintptr_t)p); return p ? wmf_from_bytes(p, n) : 0; }
W32_EXPORT uint32_t GetMetaFileBitsEx(int h, uint32_t n, unsigned char *p)
{
    MetaFileObj *m = mf_get(h, W32_METAFILE);
    p = P((uintptr_t)p);
    if (!m) return 0;
    if (!p || !n) return (uint32_t)m->len;
    if (n < m->len) return 0;
    memcpy(p, m->data, m->len);
    return (uint32_t)m->len;
}
W32_EXPORT int CopyMetaFileA(int h, const char *file)
{
    MetaFileObj *m = mf_get(h, W32_METAFILE);
    file = arg_u8(file);
    if (!m) return 0;
    if (file && *file) {
        unsigned char *d = malloc(m->len);
        memcpy(d, m->data, m->len);
        d[0] = 2;
        int ok = write_file(file, d, m->len);
        free(d);
        if (!ok) return 0;
    }
    return mf_new(W32_METAFILE, m->data, m->len);
}
W32_EXPORT int CopyMetaFile(int h, const char *file) { return CopyMetaFileA(h, file); }
W32_EXPORT int CopyMetaFileW(int h, const uint16_t *file)
{
    char f[1024]; int n = 0;
    file = P((uintptr_t)file);
    if (file) { while (file[n]) n++; utf16_to_8(file, n, f, sizeof f); }
    return CopyMetaFileA(h, file ? f : NULL);
}
W32_EXPORT int DeleteMetaFile(int h) { if (!mf_get(h, W32_METAFILE)) return 0; mf_free(h, W32_METAFILE); return 1; }
W32_EXPORT int GetMetaFileA(const char *file)
{
    unsigned char *d; size_t n; int h;
    file = arg_u8(file);
    if (!file || !read_file(file, &d, &n)) return 0;
    h = wmf_from_bytes(d, n);
    free(d);
    return h;
}
W32_EXPORT int GetMetaFile(const char *file) { return GetMetaFileA(file); }

/* ------------------------------------------------------------------ */
/* libgdiplus Metafile objects <-> these handles                       */
static struct {
    int tried, ok;
    int (*FromFile)(const uint16_t *, void **);
    int (*Dispose)(void *);
    int (*GetHeader)(void *, void *);
} GM;
static int gm_load(void)
{
    if (GM.tried) return GM.ok;
    GM.tried = 1;
    void *h = dlopen("libgdiplus.so.0", RTLD_NOW | RTLD_GLOBAL);
    if (!h) h = dlopen("libgdiplus.so", RTLD_NOW | RTLD_GLOBAL);
    if (!h) return 0;
    *(void **)&GM.FromFile = dlsym(h, "GdipCreateMetafileFromFile");
    *(void **)&GM.Dispose = dlsym(h, "GdipDisposeImage");
    *(void **)&GM.GetHeader = dlsym(h, "GdipGetMetafileHeaderFromMetafile");
    GM.ok = GM.FromFile && GM.Dispose;
    return GM.ok;
}
static int gp_from_bytes(const void *a, size_t an, const void *b, size_t bn, void **out)
{
    char tmpl[] = "/tmp/w32mfXXXXXX";
    int fd = mkstemp(tmpl);
    if (fd < 0) return 2;
    int ok = (!an || write(fd, a, an) == (ssize_t)an) && write(fd, b, bn) == (ssize_t)bn;
    close(fd);
    int st = 2;
    if (ok) {
        uint16_t w[64]; int i;
        for (i = 0; tmpl[i]; i++) w[i] = (unsigned char)tmpl[i];
        w[i] = 0;
        st = GM.FromFile(w, out);
        if (st == 0) gp_note_hi(*out);
    }
    unlink(tmpl);
    return st;
}
W32_EXPORT int GdipCreateMetafileFromEmf(intptr_t hemf, int del, void **metafile)
{
    MetaFileObj *m = mf_get((int)hemf, W32_ENHMETAFILE);
    if (!metafile || !m) return 2;      /* InvalidParameter */
    if (!gm_load()) return 18;          /* GdiplusNotInitialized */
    int st = gp_from_bytes(NULL, 0, m->data, m->len, metafile);
    if (st == 0 && del) mf_free((int)hemf, W32_ENHMETAFILE);
    return st;
}
W32_EXPORT int GdipCreateMetafileFromWmf(intptr_t hwmf, int del, const void *placeable, void **metafile)
{
    MetaFileObj *m = mf_get((int)hwmf, W32_METAFILE);
    if (!metafile || !m) return 2;
    if (!gm_load()) return 18;
    unsigned char ph[22];
    if (placeable) memcpy(ph, placeable, 22);
    else {
        uint16_t v[11] = {0xCDD7, 0x9AC6, 0, 0, 0, 1000, 1000, 1440, 0, 0, 0};
        memcpy(ph, v, 22);
    }
    uint16_t *v = (uint16_t *)ph, sum = 0;
    for (int i = 0; i < 10; i++) sum ^= v[i];
    v[10] = sum;
    int st = gp_from_bytes(ph, 22, m->data, m->len, metafile);
    if (st == 0 && del) mf_free((int)hwmf, W32_METAFILE);
    return st;
}
/* the EMF bytes inside a libgdiplus GpMetafile: its header (public, 140 bytes) is
   copied into the object, followed by BOOL delete, BYTE *data, int length.  A WMF
   fills only 18 bytes of the header's 88-byte union and libgdiplus leaves the rest
   as the heap had it, so the fields are looked for after the header only. */
W32_EXPORT int GdipGetHemfFromMetafile(void *metafile, intptr_t *hemf)
{
    if (!metafile || !hemf) return 2;
    if (!gm_load() || !GM.GetHeader) return 18;
    unsigned char hdr[256];
    memset(hdr, 0, sizeof hdr);
    if (GM.GetHeader(metafile, hdr) != 0) return 2;
    int type = *(int *)hdr;       /* MetafileType: 3 Emf, 4 EmfPlusOnly, 5 EmfPlusDual; 1/2 Wmf */
    /* find the copy of the header in the object */
    const unsigned char *o = metafile;
    for (int off = 0; off < 2048; off += 4) {
        if (memcmp(o + off, hdr, 40)) continue;
        for (int k = (off + 140 + (int)sizeof(void *) - 1) & ~((int)sizeof(void *) - 1); k < off + 400; k += (int)sizeof(void *)) {
            const unsigned char *d = *(const unsigned char **)(o + k);
            int len = *(const int *)(o + k + sizeof(void *));
            if ((uintptr_t)d < 4096 || len <= 0 || len > (1 << 30) || !readable(d, len < 88 ? (size_t)len : 88)) continue;
            if (type >= 3 && *(const uint32_t *)d == 1 && *(const uint32_t *)(d + 40) == 0x464D4520) {
                uint32_t nb = *(const uint32_t *)(d + 48);
                *hemf = mf_new(W32_ENHMETAFILE, d, nb && nb <= (uint32_t)len ? nb : (uint32_t)len);
                return 0;
            }
            if ((type == 1 || type == 2) && len >= 18) {   /* a WMF: an HMETAFILE of ours */
                int hw = wmf_from_bytes(d, (size_t)len);
                if (hw) { *hemf = hw; return 0; }
            }
            /* libgdiplus keeps only the records after the file's header: rebuild it */
            if ((type == 1 || type == 2) && *(const uint16_t *)(d + 4) != 0 && readable(d, (size_t)len)) {
                const unsigned char *mh = hdr + 40;             /* METAHEADER copy */
                if (*(const uint16_t *)(mh + 2) != 9) continue;
                unsigned char *b = malloc(18 + (size_t)len);
                memcpy(b, mh, 18); memcpy(b + 18, d, (size_t)len);
                uint32_t words = (uint32_t)((18 + len) / 2);
                memcpy(b + 6, &words, 4);
                *(uint16_t *)b = 1;
                int hw = wmf_from_bytes(b, 18 + (size_t)len);
                free(b);
                if (hw) { *hemf = hw; return 0; }
            }
            if (type >= 3 && readable(d, (size_t)len)) {
                const unsigned char *eh = hdr + 40;             /* ENHMETAHEADER copy (88 bytes) */
                if (*(const uint32_t *)(eh + 40) != 0x464D4520) continue;
                for (int o = 0; o <= 32 && o < len; o += 4) {   /* where the records start */
                    size_t q = (size_t)o; int nrec = 0, eof = 0;
                    while (q + 8 <= (size_t)len) {
                        uint32_t t = *(const uint32_t *)(d + q), sz = *(const uint32_t *)(d + q + 4);
                        if (t < 2 || t > 122 || sz < 8 || (sz & 3) || q + sz > (size_t)len + 20) break;
                        nrec++; q += sz;
                        if (t == 14) { eof = 1; break; }
                    }
                    if (nrec < 1 || (!eof && q + 8 <= (size_t)len) || q > (size_t)len + 20) continue;
                    size_t body = q > (size_t)len ? (size_t)len : q;
                    while (body >= 8 && body > (size_t)o) {   /* drop a cut-off last record */
                        size_t r = (size_t)o; size_t last = r;
                        while (r < body) { last = r; r += *(const uint32_t *)(d + r + 4); }
                        if (r == body) break;
                        body = last;
                    }
                    size_t n = 88 + (body - (size_t)o) + (eof && q <= (size_t)len ? 0 : 20);
                    unsigned char *b = calloc(1, n);
                    memcpy(b, eh, 88);
                    memcpy(b + 88, d + o, body - (size_t)o);
                    if (!(eof && q <= (size_t)len)) { uint32_t e[5] = {14, 20, 0, 16, 20}; memcpy(b + n - 20, e, 20); }
                    uint32_t v88 = 88, vn = (uint32_t)n, z = 0;
                    memcpy(b + 4, &v88, 4); memcpy(b + 48, &vn, 4);
                    memcpy(b + 60, &z, 4); memcpy(b + 64, &z, 4); memcpy(b + 68, &z, 4);   /* no description, palette */
                    *hemf = mf_new(W32_ENHMETAFILE, b, n);
                    free(b);
                    return 0;
                }
            }
        }
        break;
    }
    return 6;   /* NotImplemented (e.g. a WMF inside) */
}
/* called below by this name: the exported one binds to libgdiplus's own once that is RTLD_GLOBAL */
static int own_GdipGetHemfFromMetafile(void *metafile, intptr_t *hemf) __attribute__((alias("GdipGetHemfFromMetafile")));

/* ------------------------------------------------------------------ */
/* EMF playback through this library's own drawing entry points        */
typedef struct Play {
    int hdc;
    W32XFORM base;          /* metafile device -> target logical, then the target's world */
    W32XFORM world;         /* metafile world transform */
    int map_mode; W32POINT wo, we, vo, ve;
    int pen, brush, font;   /* handles created here, selected now */
    int n; int32_t table[1];/* handle table (HANDLETABLE), grown with the struct */
} Play;

static W32XFORM xmul(const W32XFORM *a, const W32XFORM *b)
{
    W32XFORM r;
    r.eM11 = a->eM11 * b->eM11 + a->eM12 * b->eM21;
    r.eM12 = a->eM11 * b->eM12 + a->eM12 * b->eM22;
    r.eM21 = a->eM21 * b->eM11 + a->eM22 * b->eM21;
    r.eM22 = a->eM21 * b->eM12 + a->eM22 * b->eM22;
    r.eDx = a->eDx * b->eM11 + a->eDy * b->eM21 + b->eDx;
    r.eDy = a->eDx * b->eM12 + a->eDy * b->eM22 + b->eDy;
    return r;
}
static void play_apply(Play *p)
{
    if (!p->hdc || !SetWorldTransform) return;
    W32XFORM page = {1, 0, 0, 1, 0, 0};
    if (p->map_mode != 1 && p->we.x && p->we.y) {
        page.eM11 = (float)p->ve.x / p->we.x; page.eM22 = (float)p->ve.y / p->we.y;
    }
    page.eDx = p->vo.x - p->wo.x * page.eM11;
    page.eDy = p->vo.y - p->wo.y * page.eM22;
    W32XFORM a = xmul(&p->world, &page);
    W32XFORM t = xmul(&a, &p->base);
    if (SetGraphicsMode) SetGraphicsMode(p->hdc, 2);
    SetWorldTransform(p->hdc, &t);
}
static int stock(int i) { return GetStockObject ? GetStockObject(i) : 0; }
static void play_select(Play *p, uint32_t ih)
{
    int h = 0;
    if (ih & 0x80000000u) h = stock(ih & 0x7FFFFFFF);
    else if (ih < (uint32_t)p->n) h = p->table[ih];
    if (h && SelectObject) SelectObject(p->hdc, h);
}
static void play_delete(Play *p, uint32_t ih)
{
    if (ih >= (uint32_t)p->n || !p->table[ih]) return;
    int h = p->table[ih], t = w32_type(h);
    W32DC *dc = w32_dc(p->hdc);
    if (dc && SelectObject) {   /* never delete what is selected */
        if (dc->s.pen == h) SelectObject(p->hdc, stock(7));
        if (dc->s.brush == h) SelectObject(p->hdc, stock(0));
        if (dc->s.font == h) SelectObject(p->hdc, stock(13));
    }
    (void)t;
    if (DeleteObject) DeleteObject(h);
    p->table[ih] = 0;
}
static void play_set(Play *p, uint32_t ih, int h)
{
    if (ih >= (uint32_t)p->n) { if (h && DeleteObject) DeleteObject(h); return; }
    if (p->table[ih]) play_delete(p, ih);
    p->table[ih] = h;
}
static const W32POINT *pts16(const unsigned char *d, int n, W32POINT *buf)
{
    const int16_t *s = (const int16_t *)d;
    for (int i = 0; i < n; i++) { buf[i].x = s[2 * i]; buf[i].y = s[2 * i + 1]; }
    return buf;
}
static void play_dib(Play *p, int xd, int yd, int wd, int hd, int xs, int ys, int ws, int hs, const unsigned char *bmi, const unsigned char *bits, uint32_t rop, const uint32_t *blend)
{
    if (!w32_create_dib || !CreateCompatibleDC || !StretchBlt || !bmi || !bits) return;
    int32_t w = *(const int32_t *)(bmi + 4), h = *(const int32_t *)(bmi + 8);
    int bpp = *(const uint16_t *)(bmi + 14), hsz = *(const int32_t *)bmi, clr = *(const int32_t *)(bmi + 32);
    int comp = *(const int32_t *)(bmi + 16);
    if (w <= 0 || !h || (comp != 0 && comp != 3)) return;
    int top = h < 0; if (top) h = -h;
    const unsigned char *pal = bmi + hsz + (comp == 3 ? 12 : 0);
    if (bpp <= 8 && !clr) clr = 1 << bpp;
    void *out;
    int hbm = w32_create_dib(w, h, 32, &out);
    if (!hbm) return;
    size_t stride = (((size_t)w * bpp + 31) / 32) * 4;
    for (int y = 0; y < h; y++) {
        const unsigned char *row = bits + stride * (top ? y : h - 1 - y);
        unsigned char *o = (unsigned char *)out + (size_t)y * w * 4;
        for (int x = 0; x < w; x++, o += 4) {
            if (bpp == 32) { memcpy(o, row + 4 * x, 3); }
            else if (bpp == 24) { memcpy(o, row + 3 * x, 3); }
            else if (bpp == 16) { unsigned v = row[2 * x] | (row[2 * x + 1] << 8); o[2] = ((v >> 10) & 31) * 255 / 31; o[1] = ((v >> 5) & 31) * 255 / 31; o[0] = (v & 31) * 255 / 31; }
            else {
                int idx = bpp == 8 ? row[x] : bpp == 4 ? (row[x / 2] >> (x & 1 ? 0 : 4)) & 15 : (row[x / 8] >> (7 - (x & 7))) & 1;
                if (idx < clr) memcpy(o, pal + 4 * idx, 3);
            }
            o[3] = blend && bpp == 32 ? row[4 * x + 3] : 255;
        }
    }
    int mdc = CreateCompatibleDC(p->hdc);
    int old = SelectObject ? SelectObject(mdc, hbm) : 0;
    if (blend && AlphaBlend) AlphaBlend(p->hdc, xd, yd, wd, hd, mdc, xs, ys, ws, hs, *blend);
    else StretchBlt(p->hdc, xd, yd, wd, hd, mdc, xs, ys, ws, hs, rop ? rop : 0xCC0020);
    if (SelectObject && old) SelectObject(mdc, old);
    if (DeleteDC) DeleteDC(mdc);
    if (DeleteObject) DeleteObject(hbm);
}

static int play_record(Play *p, const unsigned char *rec)
{
    uint32_t type = *(const uint32_t *)rec, size = *(const uint32_t *)(rec + 4);
    const unsigned char *d = rec + 8;
    const int32_t *I = (const int32_t *)d;
    int hdc = p->hdc;
    W32POINT sbuf[1];
    (void)size; (void)sbuf;
    if (!hdc) return 1;
    switch (type) {
    case 2: if (PolyBezier) PolyBezier(hdc, (const W32POINT *)(I + 5), I[4]); break;
    case 3: if (Polygon) Polygon(hdc, (const W32POINT *)(I + 5), I[4]); break;
    case 4: if (Polyline) Polyline(hdc, (const W32POINT *)(I + 5), I[4]); break;
    case 5: if (PolyBezierTo) PolyBezierTo(hdc, (const W32POINT *)(I + 5), I[4]); break;
    case 6: if (PolylineTo) PolylineTo(hdc, (const W32POINT *)(I + 5), I[4]); break;
    case 7: case 8: {
        int np = I[4], tot = I[5];
        const int32_t *cnt = I + 6;
        const W32POINT *pt = (const W32POINT *)(I + 6 + np);
        (void)tot;
        if (type == 8 && PolyPolygon) PolyPolygon(hdc, pt, cnt, np);
        if (type == 7 && PolyPolyline) PolyPolyline(hdc, pt, cnt, np);
        break; }
    case 85: case 86: case 87: case 88: case 89: {   /* 16-bit point variants */
        int n = I[4];
        W32POINT *b = malloc(sizeof(W32POINT) * (n > 0 ? n : 1));
        pts16((const unsigned char *)(I + 5), n, b);
        if (type == 85 && PolyBezier) PolyBezier(hdc, b, n);
        if (type == 86 && Polygon) Polygon(hdc, b, n);
        if (type == 87 && Polyline) Polyline(hdc, b, n);
        if (type == 88 && PolyBezierTo) PolyBezierTo(hdc, b, n);
        if (type == 89 && PolylineTo) PolylineTo(hdc, b, n);
        free(b);
        break; }
    case 90: case 91: {
        int np = I[4], tot = I[5];
        W32POINT *b = malloc(sizeof(W32POINT) * (tot > 0 ? tot : 1));
        pts16((const unsigned char *)(I + 6 + np), tot, b);
        if (type == 91 && PolyPolygon) PolyPolygon(hdc, b, I + 6, np);
        if (type == 90 && PolyPolyline) PolyPolyline(hdc, b, I + 6, np);
        free(b);
        break; }
    case 9: p->we.x = I[0]; p->we.y = I[1]; play_apply(p); break;
    case 10: p->wo.x = I[0]; p->wo.y = I[1]; play_apply(p); break;
    case 11: p->ve.x = I[0]; p->ve.y = I[1]; play_apply(p); break;
    case 12: p->vo.x = I[0]; p->vo.y = I[1]; play_apply(p); break;
    case 15: if (SetPixelV) SetPixelV(hdc, I[0], I[1], (COLORREF)I[2]); break;
    case 17: p->map_mode = I[0]; play_apply(p); break;
    case 18: if (SetBkMode) SetBkMode(hdc, I[0]); break;
    case 19: if (SetPolyFillMode) SetPolyFillMode(hdc, I[0]); break;
    case 20: if (SetROP2) SetROP2(hdc, I[0]); break;
    case 21: if (SetStretchBltMode) SetStretchBltMode(hdc, I[0]); break;
    case 22: if (SetTextAlign) SetTextAlign(hdc, (uint32_t)I[0]); break;
    case 24: if (SetTextColor) SetTextColor(hdc, (COLORREF)I[0]); break;
    case 25: if (SetBkColor) SetBkColor(hdc, (COLORREF)I[0]); break;
    case 27: if (MoveToEx) MoveToEx(hdc, I[0], I[1], NULL); break;
    case 30: if (IntersectClipRect) IntersectClipRect(hdc, I[0], I[1], I[2], I[3]); break;
    case 33: if (SaveDC) SaveDC(hdc); break;
    case 34: if (RestoreDC) RestoreDC(hdc, I[0]); break;
    case 35: memcpy(&p->world, d, 24); play_apply(p); break;
    case 36: {
        W32XFORM x; memcpy(&x, d, 24);
        int mode = I[6];
        static const W32XFORM id = {1, 0, 0, 1, 0, 0};
        if (mode == 1) p->world = id;
        else if (mode == 2) p->world = xmul(&x, &p->world);
        else if (mode == 3) p->world = xmul(&p->world, &x);
        else if (mode == 4) p->world = x;
        play_apply(p);
        break; }
    case 37: play_select(p, (uint32_t)I[0]); break;
    case 38: if (CreatePen) play_set(p, I[0], CreatePen(I[1], I[2], (COLORREF)I[4])); break;
    case 39: if (CreateBrushIndirect) play_set(p, I[0], CreateBrushIndirect(I + 1)); break;
    case 40: play_delete(p, (uint32_t)I[0]); break;
    case 42: if (Ellipse) Ellipse(hdc, I[0], I[1], I[2], I[3]); break;
    case 43: if (Rectangle) Rectangle(hdc, I[0], I[1], I[2], I[3]); break;
    case 44: if (RoundRect) RoundRect(hdc, I[0], I[1], I[2], I[3], I[4], I[5]); break;
    case 45: if (Arc) Arc(hdc, I[0], I[1], I[2], I[3], I[4], I[5], I[6], I[7]); break;
    case 46: if (Chord) Chord(hdc, I[0], I[1], I[2], I[3], I[4], I[5], I[6], I[7]); break;
    case 47: if (Pie) Pie(hdc, I[0], I[1], I[2], I[3], I[4], I[5], I[6], I[7]); break;
    case 54: if (LineTo) LineTo(hdc, I[0], I[1]); break;
    case 59: if (BeginPath) BeginPath(hdc); break;
    case 60: if (EndPath) EndPath(hdc); break;
    case 61: if (CloseFigure) CloseFigure(hdc); break;
    case 62: if (FillPath) FillPath(hdc); break;
    case 63: if (StrokeAndFillPath) StrokeAndFillPath(hdc); break;
    case 64: if (StrokePath) StrokePath(hdc); break;
    case 75: if (I[0] == 0 && SelectClipRgn) SelectClipRgn(hdc, 0); break;   /* reset only */
    case 81:   /* STRETCHDIBITS */
        play_dib(p, I[4], I[5], I[17], I[18], I[6], I[7], I[8], I[9],
                 I[11] ? rec + I[10] : NULL, I[13] ? rec + I[12] : NULL, (uint32_t)I[15], NULL);
        break;
    case 114:  /* ALPHABLEND */
        play_dib(p, I[4], I[5], I[6], I[7], I[9], I[10], I[23], I[24],
                 I[20] ? rec + I[19] : NULL, I[22] ? rec + I[21] : NULL, 0, (const uint32_t *)&I[8]);
        break;
    case 82: {
        if (!CreateFontIndirectA) break;
        W32LOGFONTA lf;
        memset(&lf, 0, sizeof lf);
        memcpy(&lf, d + 4, 28);
        { const uint16_t *f = (const uint16_t *)(d + 32); int n = 0; while (n < 32 && f[n]) n++; utf16_to_8(f, n, lf.lfFaceName, 32); }
        play_set(p, I[0], CreateFontIndirectA(&lf));
        break; }
    case 84: {
        if (!ExtTextOutW) break;
        const int32_t *t = I + 7;   /* EMRTEXT */
        int n = t[2];
        const uint16_t *s = (const uint16_t *)(rec + t[3]);
        const int32_t *dx = t[9] ? (const int32_t *)(rec + t[9]) : NULL;
        W32RECT rc = {t[5], t[6], t[7], t[8]};
        ExtTextOutW(hdc, t[0], t[1], (uint32_t)t[4], (t[4] & 6) ? &rc : NULL, s, n, dx);
        break; }
    case 95: {   /* EXTCREATEPEN */
        if (ExtCreatePen) {
            struct { uint32_t style; COLORREF color; uint32_t hatch; } lb = {(uint32_t)I[7], (COLORREF)I[8], (uint32_t)I[9]};
            play_set(p, I[0], ExtCreatePen((uint32_t)I[5], (uint32_t)I[6], &lb, (uint32_t)I[10], I[10] ? (const uint32_t *)(I + 11) : NULL));
        } else if (CreatePen) play_set(p, I[0], CreatePen(I[5] & 0xF, I[6], (COLORREF)I[8]));
        break; }
    default: break;   /* header, EOF, comments and the rest: nothing to draw */
    }
    return 1;
}

static Play *play_begin(int hdc, const unsigned char *data, const W32RECT *rc)
{
    uint16_t nh = *(const uint16_t *)(data + 56);
    Play *p = lowalloc(sizeof(Play) + sizeof(int32_t) * (nh + 1));
    p->hdc = hdc;
    p->n = nh ? nh : 1;
    p->map_mode = 1;
    p->we.x = p->we.y = p->ve.x = p->ve.y = 1;
    static const W32XFORM id = {1, 0, 0, 1, 0, 0};
    p->world = id;
    p->base = id;
    W32DC *dc = w32_dc(hdc);
    if (dc && rc) {
        const int32_t *h = (const int32_t *)data;
        double devw = h[18], devh = h[19], mmw = h[20], mmh = h[21];
        double fl = h[6] * devw / (mmw * 100), ft = h[7] * devh / (mmh * 100);
        double fr = h[8] * devw / (mmw * 100), fb = h[9] * devh / (mmh * 100);
        if (fr - fl < 1 || fb - ft < 1) { fl = h[2]; ft = h[3]; fr = h[4]; fb = h[5]; }
        if (fr - fl < 1) fr = fl + 1;
        if (fb - ft < 1) fb = ft + 1;
        W32XFORM t;
        t.eM11 = (float)((rc->right - rc->left) / (fr - fl)); t.eM12 = 0; t.eM21 = 0;
        t.eM22 = (float)((rc->bottom - rc->top) / (fb - ft));
        t.eDx = (float)(rc->left - fl * t.eM11); t.eDy = (float)(rc->top - ft * t.eM22);
        p->base = xmul(&t, &dc->s.world);
    }
    if (dc) {
        if (SaveDC) SaveDC(hdc);
        play_apply(p);
    }
    return p;
}
static void play_end(Play *p)
{
    if (p->hdc && w32_dc(p->hdc) && RestoreDC) RestoreDC(p->hdc, -1);
    for (int i = 1; i < p->n; i++) if (p->table[i] && DeleteObject) DeleteObject(p->table[i]);
    lowfree(p, sizeof(Play) + sizeof(int32_t) * (p->n + 1));
}

W32_EXPORT int PlayEnhMetaFile(int hdc, int hemf, const W32RECT *rc)
{
    MetaFileObj *m = mf_get(hemf, W32_ENHMETAFILE);
    rc = P((uintptr_t)rc);
    if (!m || !w32_dc(hdc)) return 0;
    Play *p = play_begin(hdc, m->data, rc);
    for (size_t off = 0; off + 8 <= m->len; ) {
        uint32_t sz = *(const uint32_t *)(m->data + off + 4);
        if (sz < 8 || off + sz > m->len) break;
        play_record(p, m->data + off);
        if (*(const uint32_t *)(m->data + off) == 14) break;
        off += sz;
    }
    play_end(p);
    return 1;
}
typedef int (*EnhProc)(intptr_t hdc, intptr_t ht, intptr_t rec, int nobj, intptr_t data);
W32_EXPORT int EnumEnhMetaFile(int hdc, int hemf, EnhProc proc, intptr_t data, const W32RECT *rc)
{
    MetaFileObj *m = mf_get(hemf, W32_ENHMETAFILE);
    rc = P((uintptr_t)rc);
    if (!m || !proc) return 0;
    Play *p = play_begin(w32_dc(hdc) ? hdc : 0, m->data, rc);
    int ret = 1;
    for (size_t off = 0; off + 8 <= m->len; ) {
        uint32_t sz = *(const uint32_t *)(m->data + off + 4);
        if (sz < 8 || off + sz > m->len) break;
        /* record and table addresses fit a VB Integer: both are in low memory */
        if (!proc(hdc, (intptr_t)(uintptr_t)p->table, (intptr_t)(uintptr_t)(m->data + off), p->n, data)) { ret = 0; break; }
        if (*(const uint32_t *)(m->data + off) == 14) break;
        off += sz;
    }
    play_end(p);
    return ret;
}
W32_EXPORT int PlayEnhMetaFileRecord(int hdc, int32_t *ht, const unsigned char *rec, int n)
{
    ht = P((uintptr_t)ht); rec = P((uintptr_t)rec);
    (void)n;
    if (!ht || !rec) return 0;
    Play *p = (Play *)((char *)ht - offsetof(Play, table));
    int save = p->hdc;
    p->hdc = hdc;
    play_record(p, rec);
    p->hdc = save;
    return 1;
}

/* ------------------------------------------------------------------ */
/* WMF playback: EnumMetaFile / PlayMetaFileRecord, and the EMF<->WMF   */
/* conversions GetWinMetaFileBits / SetWinMetaFileBits.                 */
/* WMF records (MS-WMF): DWORD size in words, WORD function, then WORD  */
/* parameters, most of them stored last-argument-first.  Records are    */
/* applied to the DC directly (mapping records change its mapping).     */
extern int SetMapMode(int, int) WEAK;
extern int SetWindowOrgEx(int, int, int, W32POINT *) WEAK;
extern int SetWindowExtEx(int, int, int, W32SIZE *) WEAK;
extern int SetViewportOrgEx(int, int, int, W32POINT *) WEAK;
extern int SetViewportExtEx(int, int, int, W32SIZE *) WEAK;
extern int SetTextCharacterExtra(int, int) WEAK;
extern int PatBlt(int, int, int, int, int, uint32_t) WEAK;

#define WMF_TABLE_MAGIC 0x464D5750u   /* marks a Play made here, for PlayMetaFileRecord */

static int wmf_placeholder(void)   /* fills a table slot for an object we don't make (palette, region) */
{
    int32_t lb[3] = {1, 0, 0};     /* BS_NULL brush: harmless if selected */
    return CreateBrushIndirect ? CreateBrushIndirect(lb) : 0;
}
static int wmf_new_slot(Play *p, int h)   /* WMF objects take the lowest free slot */
{
    for (int i = 0; i < p->n; i++) if (!p->table[i]) { p->table[i] = h; return i; }
    if (h && DeleteObject) DeleteObject(h);
    return -1;
}
static void wmf_text(Play *p, int x, int y, uint32_t opts, const W32RECT *rc, const char *s, int n, const int16_t *dx16)
{
    if (!ExtTextOutW || n <= 0) return;
    W32DC *dc = w32_dc(p->hdc);
    W32Font *f = dc ? w32_get(dc->s.font, W32_FONT) : NULL;
    uint16_t *w = malloc(sizeof(uint16_t) * (size_t)(n + 1));
    int m = from_ansi(s, n, f ? f->lf.lfCharSet : 1, w, n);
    int32_t *dx = NULL;
    if (dx16 && m == n) {   /* one advance per byte = per character */
        dx = malloc(sizeof(int32_t) * (size_t)n);
        for (int i = 0; i < n; i++) dx[i] = dx16[i];
    }
    ExtTextOutW(p->hdc, x, y, opts, rc, w, m, dx);
    free(dx); free(w);
}
/* a DIB inside a WMF record: BITMAPINFO, then the bits */
static void wmf_dib(Play *p, int xd, int yd, int wd, int hd, int xs, int ys, int ws, int hs, const unsigned char *bmi, const unsigned char *end, uint32_t rop)
{
    if (end - bmi < 40) return;
    int hsz = *(const int32_t *)bmi, bpp = *(const uint16_t *)(bmi + 14), comp = *(const int32_t *)(bmi + 16);
    int clr = *(const int32_t *)(bmi + 32);
    if (bpp <= 8 && !clr) clr = 1 << bpp;
    if (bpp > 8) clr = 0;
    const unsigned char *bits = bmi + hsz + 4 * clr + (comp == 3 ? 12 : 0);
    if (bits >= end) return;
    play_dib(p, xd, yd, wd, hd, xs, ys, ws, hs, bmi, bits, rop, NULL);
}

static int wmf_play_record(Play *p, const unsigned char *rec)
{
    uint32_t size = *(const uint32_t *)rec;          /* words */
    uint16_t fn = *(const uint16_t *)(rec + 4);
    const int16_t *W = (const int16_t *)(rec + 6);    /* parameters */
    const unsigned char *end = rec + 2 * (size_t)size;
    int np = size >= 3 ? (int)size - 3 : 0;
    int hdc = p->hdc;
#define NEED(k) if (np < (k)) break
    int objrec = fn == 0x02FA || fn == 0x02FB || fn == 0x02FC || fn == 0x00F7 || fn == 0x01F9 ||
                 fn == 0x0142 || fn == 0x06FF || fn == 0x01F0;   /* object table records */
    if (!hdc && !objrec) return 1;
    switch (fn) {
    case 0x0000: break;                                                        /* EOF */
    case 0x001E: if (SaveDC) SaveDC(hdc); break;
    case 0x0127: NEED(1); if (RestoreDC) RestoreDC(hdc, W[0]); break;
    case 0x0102: NEED(1); if (SetBkMode) SetBkMode(hdc, W[0]); break;
    case 0x0103: NEED(1); if (SetMapMode) SetMapMode(hdc, W[0]); break;
    case 0x0104: NEED(1); if (SetROP2) SetROP2(hdc, W[0]); break;
    case 0x0106: NEED(1); if (SetPolyFillMode) SetPolyFillMode(hdc, W[0]); break;
    case 0x0107: NEED(1); if (SetStretchBltMode) SetStretchBltMode(hdc, W[0]); break;
    case 0x0108: NEED(1); if (SetTextCharacterExtra) SetTextCharacterExtra(hdc, W[0]); break;
    case 0x012E: NEED(1); if (SetTextAlign) SetTextAlign(hdc, (uint16_t)W[0]); break;
    case 0x0201: NEED(2); if (SetBkColor) SetBkColor(hdc, *(const uint32_t *)W); break;
    case 0x0209: NEED(2); if (SetTextColor) SetTextColor(hdc, *(const uint32_t *)W); break;
    case 0x020B: NEED(2); if (SetWindowOrgEx) SetWindowOrgEx(hdc, W[1], W[0], NULL); break;
    case 0x020C: NEED(2); if (SetWindowExtEx) SetWindowExtEx(hdc, W[1], W[0], NULL); break;
    case 0x020D: NEED(2); if (SetViewportOrgEx) SetViewportOrgEx(hdc, W[1], W[0], NULL); break;
    case 0x020E: NEED(2); if (SetViewportExtEx) SetViewportExtEx(hdc, W[1], W[0], NULL); break;
    case 0x020F: case 0x0211: {                                                /* OFFSETWINDOWORG / OFFSETVIEWPORTORG */
        NEED(2);
        W32DC *dc = w32_dc(hdc);
        if (!dc) break;
        if (fn == 0x020F && SetWindowOrgEx) SetWindowOrgEx(hdc, dc->s.win_org.x + W[1], dc->s.win_org.y + W[0], NULL);
        if (fn == 0x0211 && SetViewportOrgEx) SetViewportOrgEx(hdc, dc->s.vp_org.x + W[1], dc->s.vp_org.y + W[0], NULL);
        break; }
    case 0x0213: NEED(2); if (LineTo) LineTo(hdc, W[1], W[0]); break;
    case 0x0214: NEED(2); if (MoveToEx) MoveToEx(hdc, W[1], W[0], NULL); break;
    case 0x0416: NEED(4); if (IntersectClipRect) IntersectClipRect(hdc, W[3], W[2], W[1], W[0]); break;
    case 0x0418: NEED(4); if (Ellipse) Ellipse(hdc, W[3], W[2], W[1], W[0]); break;
    case 0x041B: NEED(4); if (Rectangle) Rectangle(hdc, W[3], W[2], W[1], W[0]); break;
    case 0x041F: NEED(4); if (SetPixelV) SetPixelV(hdc, W[3], W[2], *(const uint32_t *)W); break;
    case 0x061C: NEED(6); if (RoundRect) RoundRect(hdc, W[5], W[4], W[3], W[2], W[1], W[0]); break;
    case 0x061D: NEED(6); if (PatBlt) PatBlt(hdc, W[5], W[4], W[3], W[2], *(const uint32_t *)W); break;
    case 0x0817: case 0x081A: case 0x0830: {
        NEED(8);
        int (*f)(int, int, int, int, int, int, int, int, int) = fn == 0x0817 ? Arc : fn == 0x081A ? Pie : Chord;
        if (f) f(hdc, W[7], W[6], W[5], W[4], W[3], W[2], W[1], W[0]);
        break; }
    case 0x0324: case 0x0325: {                                                /* POLYGON / POLYLINE */
        NEED(1);
        int n = (uint16_t)W[0];
        if (np < 1 + 2 * n || n < 1) break;
        W32POINT *pt = malloc(sizeof(W32POINT) * (size_t)n);
        for (int i = 0; i < n; i++) { pt[i].x = W[1 + 2 * i]; pt[i].y = W[2 + 2 * i]; }
        if (fn == 0x0324 && Polygon) Polygon(hdc, pt, n);
        if (fn == 0x0325 && Polyline) Polyline(hdc, pt, n);
        free(pt);
        break; }
    case 0x0538: {                                                             /* POLYPOLYGON */
        NEED(1);
        int npoly = (uint16_t)W[0], total = 0;
        if (np < 1 + npoly) break;
        int32_t *cnt = malloc(sizeof(int32_t) * (size_t)(npoly + 1));
        for (int i = 0; i < npoly; i++) { cnt[i] = (uint16_t)W[1 + i]; total += cnt[i]; }
        if (np >= 1 + npoly + 2 * total && total > 0 && PolyPolygon) {
            W32POINT *pt = malloc(sizeof(W32POINT) * (size_t)total);
            const int16_t *q = W + 1 + npoly;
            for (int i = 0; i < total; i++) { pt[i].x = q[2 * i]; pt[i].y = q[2 * i + 1]; }
            PolyPolygon(hdc, pt, cnt, npoly);
            free(pt);
        }
        free(cnt);
        break; }
    case 0x0521: {                                                             /* TEXTOUT: count, string, y, x */
        NEED(1);
        int n = (uint16_t)W[0], sw = (n + 1) / 2;
        if (np < 1 + sw + 2) break;
        wmf_text(p, W[1 + sw + 1], W[1 + sw], 0, NULL, (const char *)(W + 1), n, NULL);
        break; }
    case 0x0A32: {                                                             /* EXTTEXTOUT: y, x, count, options, [rect], string, [dx] */
        NEED(4);
        int n = (uint16_t)W[2], opts = (uint16_t)W[3], k = 4;
        W32RECT rc, *prc = NULL;
        if (opts & 6) { NEED(8); rc.left = W[4]; rc.top = W[5]; rc.right = W[6]; rc.bottom = W[7]; prc = &rc; k = 8; }
        int sw = (n + 1) / 2;
        if (np < k + sw) break;
        const int16_t *dx = np >= k + sw + n ? W + k + sw : NULL;
        wmf_text(p, W[1], W[0], (uint32_t)opts, prc, (const char *)(W + k), n, dx);
        break; }
    case 0x0940: {                                                             /* DIBBITBLT */
        NEED(8);
        uint32_t rop = *(const uint32_t *)W;
        if (np == 9) { if (PatBlt) PatBlt(hdc, W[8], W[7], W[6], W[5], rop); break; }   /* no bitmap */
        wmf_dib(p, W[7], W[6], W[5], W[4], W[3], W[2], W[5], W[4], (const unsigned char *)(W + 8), end, rop);
        break; }
    case 0x0B41: {                                                             /* DIBSTRETCHBLT */
        NEED(10);
        uint32_t rop = *(const uint32_t *)W;
        if (np == 11) { if (PatBlt) PatBlt(hdc, W[10], W[9], W[8], W[7], rop); break; }
        wmf_dib(p, W[9], W[8], W[7], W[6], W[5], W[4], W[3], W[2], (const unsigned char *)(W + 10), end, rop);
        break; }
    case 0x0F43: {                                                             /* STRETCHDIB */
        NEED(11);
        uint32_t rop = *(const uint32_t *)W;
        wmf_dib(p, W[10], W[9], W[8], W[7], W[6], W[5], W[4], W[3], (const unsigned char *)(W + 11), end, rop);
        break; }
    case 0x012D: {                                                             /* SELECTOBJECT */
        NEED(1);
        int i = (uint16_t)W[0];
        if (i < p->n && p->table[i] && SelectObject) SelectObject(hdc, p->table[i]);
        break; }
    case 0x012C: {                                                             /* SELECTCLIPREGION */
        NEED(1);
        if (SelectClipRgn) SelectClipRgn(hdc, 0);   /* regions are not rebuilt: clipping is dropped */
        break; }
    case 0x01F0: NEED(1); play_delete(p, (uint16_t)W[0]); break;               /* DELETEOBJECT */
    case 0x02FA: {                                                             /* CREATEPENINDIRECT: style, width.x, width.y, color */
        NEED(5);
        wmf_new_slot(p, CreatePen ? CreatePen((uint16_t)W[0], W[1], *(const uint32_t *)(W + 3)) : 0);
        break; }
    case 0x02FC: {                                                             /* CREATEBRUSHINDIRECT: style, color, hatch */
        NEED(4);
        int32_t lb[3] = {(uint16_t)W[0], (int32_t)*(const uint32_t *)(W + 1), (uint16_t)W[3]};
        if (lb[0] == 3) lb[0] = 0;   /* a pattern without its bitmap: solid */
        wmf_new_slot(p, CreateBrushIndirect ? CreateBrushIndirect(lb) : 0);
        break; }
    case 0x02FB: {                                                             /* CREATEFONTINDIRECT (16-bit LOGFONT) */
        NEED(9);
        W32LOGFONTA lf;
        memset(&lf, 0, sizeof lf);
        lf.lfHeight = W[0]; lf.lfWidth = W[1]; lf.lfEscapement = W[2]; lf.lfOrientation = W[3]; lf.lfWeight = W[4];
        memcpy(&lf.lfItalic, W + 5, 8);
        int fb = 2 * (np - 9);
        char face[64];
        memset(face, 0, sizeof face);
        if (fb > 0) memcpy(face, W + 9, fb < 32 ? fb : 32);
        uint16_t wf[33];
        int m = from_ansi(face, (int)strnlen(face, 32), lf.lfCharSet, wf, 32);
        utf16_to_8(wf, m, lf.lfFaceName, 32);
        wmf_new_slot(p, CreateFontIndirectA ? CreateFontIndirectA(&lf) : 0);
        break; }
    case 0x00F7: case 0x01F9: case 0x0142: case 0x06FF:                         /* palette, pattern brushes, region */
        wmf_new_slot(p, wmf_placeholder());
        break;
    default: break;   /* palettes, escapes and the rest: nothing to draw */
    }
#undef NEED
    return 1;
}

static Play *wmf_play_begin(int hdc, const unsigned char *data)
{
    int nobj = *(const uint16_t *)(data + 10);
    Play *p = lowalloc(sizeof(Play) + sizeof(int32_t) * (size_t)(nobj + 1));
    p->hdc = hdc;
    p->n = nobj;
    p->pen = (int)WMF_TABLE_MAGIC;
    if (hdc && SaveDC) SaveDC(hdc);
    return p;
}
static void wmf_play_end(Play *p)
{
    if (p->hdc && w32_dc(p->hdc) && RestoreDC) RestoreDC(p->hdc, -1);
    for (int i = 0; i < p->n; i++) if (p->table[i] && DeleteObject) DeleteObject(p->table[i]);
    lowfree(p, sizeof(Play) + sizeof(int32_t) * (size_t)(p->n + 1));
}
typedef int (*WmfProc)(intptr_t hdc, intptr_t ht, intptr_t rec, int nobj, intptr_t data);
/* calls proc with each record (in the metafile's own memory, so a proc may
 * change it, as on Windows) until it returns 0 */
static int wmf_enum(int hdc, int hmf, WmfProc proc, intptr_t data)
{
    MetaFileObj *m = mf_get(hmf, W32_METAFILE);
    if (!m || m->len < 18) return 0;
    int ok = w32_dc(hdc) != NULL;
    Play *p = wmf_play_begin(ok ? hdc : 0, m->data);
    int ret = 1;
    size_t off = 2 * (size_t)*(const uint16_t *)(m->data + 2);   /* header size in words */
    while (off + 6 <= m->len) {
        uint32_t sz = *(const uint32_t *)(m->data + off);
        if (sz < 3 || off + 2 * (size_t)sz > m->len) break;
        const unsigned char *rec = m->data + off;
        uint16_t fn = *(const uint16_t *)(rec + 4);
        if (proc) {
            if (!proc(hdc, (intptr_t)(uintptr_t)p->table, (intptr_t)(uintptr_t)rec, p->n, data)) { ret = 0; break; }
        } else wmf_play_record(p, rec);
        if (fn == 0) break;
        off += 2 * (size_t)sz;
    }
    wmf_play_end(p);
    return ret;
}
W32_EXPORT int PlayMetaFile(int hdc, int hmf)
{
    return w32_dc(hdc) ? wmf_enum(hdc, hmf, NULL, 0) : 0;
}
W32_EXPORT int EnumMetaFile(int hdc, int hmf, WmfProc proc, intptr_t data)
{
    if (!proc) return 0;
    return wmf_enum(hdc, hmf, proc, data);
}
W32_EXPORT int PlayMetaFileRecord(int hdc, int32_t *ht, const unsigned char *rec, int n)
{
    ht = P((uintptr_t)ht); rec = P((uintptr_t)rec);
    (void)n;
    if (!ht || !rec) return 0;
    Play *p = (Play *)((char *)ht - offsetof(Play, table));
    if (p->pen != (int)WMF_TABLE_MAGIC) return 0;   /* only tables EnumMetaFile handed out */
    int save = p->hdc;
    p->hdc = w32_dc(hdc) ? hdc : 0;
    wmf_play_record(p, rec);
    p->hdc = save;
    return 1;
}

/* EMF -> WMF bytes: the EMF is played onto a WMF recording DC whose window is
 * the picture's frame in MM_ANISOTROPIC units of 0.01 mm (MM_HIMETRIC-like),
 * as Windows does for MM_ANISOTROPIC; other map modes get device pixels. */
W32_EXPORT uint32_t GetWinMetaFileBits(int hemf, uint32_t n, unsigned char *buf, int mapmode, int hdcRef)
{
    MetaFileObj *m = mf_get(hemf, W32_ENHMETAFILE);
    buf = P((uintptr_t)buf);
    (void)hdcRef;
    if (!m || m->len < 88) return 0;
    const int32_t *h = (const int32_t *)m->data;
    W32RECT b = {h[2], h[3], h[4], h[5]};           /* bounds, device pixels */
    if (b.right < b.left || b.bottom < b.top) { b.left = b.top = 0; b.right = b.bottom = 1; }
    int hdc = CreateMetaFileA(NULL);
    if (!hdc) return 0;
    if (mapmode == 8 || mapmode == 7) {
        double kx = h[20] * 100.0 / (h[18] ? h[18] : 1), ky = h[21] * 100.0 / (h[19] ? h[19] : 1);   /* .01 mm per pixel */
        if (SetMapMode) SetMapMode(hdc, mapmode);
        if (SetWindowOrgEx) SetWindowOrgEx(hdc, (int)lround(b.left * kx), (int)lround(b.top * ky), NULL);
        if (SetWindowExtEx) SetWindowExtEx(hdc, (int)lround((b.right - b.left + 1) * kx), (int)lround((b.bottom - b.top + 1) * ky), NULL);
        W32RECT rc = {(int)lround(b.left * kx), (int)lround(b.top * ky), (int)lround((b.right + 1) * kx), (int)lround((b.bottom + 1) * ky)};
        PlayEnhMetaFile(hdc, hemf, &rc);
    } else {
        if (SetWindowOrgEx) SetWindowOrgEx(hdc, b.left, b.top, NULL);
        if (SetWindowExtEx) SetWindowExtEx(hdc, b.right - b.left + 1, b.bottom - b.top + 1, NULL);
        W32RECT rc = {b.left, b.top, b.right + 1, b.bottom + 1};
        PlayEnhMetaFile(hdc, hemf, &rc);
    }
    int hw = CloseMetaFile(hdc);
    MetaFileObj *w = mf_get(hw, W32_METAFILE);
    uint32_t len = w ? (uint32_t)w->len : 0;
    if (w && buf && n) {
        if (n < len) len = 0; else memcpy(buf, w->data, len);
    }
    if (hw) mf_free(hw, W32_METAFILE);
    return len;
}

/* WMF bytes -> EMF handle: the WMF is played onto an EMF recording DC.  With
 * METAFILEPICT {mm, xExt, yExt, hMF} in MM_ANISOTROPIC/ISOTROPIC the picture
 * frame is xExt x yExt (0.01 mm) and the WMF's window maps onto it. */
W32_EXPORT int SetWinMetaFileBits(uint32_t n, const unsigned char *buf, int hdcRef, const int32_t *mfp)
{
    buf = P((uintptr_t)buf); mfp = P((uintptr_t)mfp);
    if (!buf) return 0;
    int hw = wmf_from_bytes(buf, n);
    if (!hw) return 0;
    MetaFileObj *w = mf_get(hw, W32_METAFILE);
    /* the WMF's own window, to size the frame when none is given */
    int wox = 0, woy = 0, wex = 0, wey = 0;
    for (size_t off = 18; off + 6 <= w->len; ) {
        uint32_t sz = *(const uint32_t *)(w->data + off);
        uint16_t fn = *(const uint16_t *)(w->data + off + 4);
        const int16_t *W = (const int16_t *)(w->data + off + 6);
        if (sz < 3 || off + 2 * (size_t)sz > w->len || fn == 0) break;
        if (fn == 0x020B && sz >= 5 && !wex) { woy = W[0]; wox = W[1]; }
        if (fn == 0x020C && sz >= 5 && !wex) { wey = W[0]; wex = W[1]; }
        off += 2 * (size_t)sz;
    }
    int mm = mfp ? mfp[0] : 8;
    double fx = 0, fy = 0;
    if (mfp && (mm == 7 || mm == 8) && mfp[1] > 0 && mfp[2] > 0) { fx = mfp[1]; fy = mfp[2]; }
    else if (wex && wey) { fx = fabs(wex) * 2540.0 / 96; fy = fabs(wey) * 2540.0 / 96; }   /* one unit a pixel */
    else { fx = 32000; fy = 32000; }
    W32RECT frame = {0, 0, (int)lround(fx), (int)lround(fy)};
    int hdc = CreateEnhMetaFileA(hdcRef, NULL, &frame, NULL);
    if (!hdc) { mf_free(hw, W32_METAFILE); return 0; }
    int pw = (int)lround(fx * 96 / 2540), ph = (int)lround(fy * 96 / 2540);
    if (SetMapMode) SetMapMode(hdc, 8);
    if (SetViewportOrgEx) SetViewportOrgEx(hdc, 0, 0, NULL);
    if (SetViewportExtEx) SetViewportExtEx(hdc, pw > 0 ? pw : 1, ph > 0 ? ph : 1, NULL);
    if (SetWindowOrgEx) SetWindowOrgEx(hdc, wox, woy, NULL);
    if (SetWindowExtEx) SetWindowExtEx(hdc, wex ? wex : (pw > 0 ? pw : 1), wey ? wey : (ph > 0 ? ph : 1), NULL);
    wmf_enum(hdc, hw, NULL, 0);
    mf_free(hw, W32_METAFILE);
    return CloseEnhMetaFile(hdc);
}

/* ------------------------------------------------------------------ */
/* Metafile.GetHenhmetafile under Mono gives the GpMetafile pointer of  */
/* libgdiplus itself, cut to 32 bits by the VB code's ToInt32.  Such a  */
/* value, when it is no handle of ours, is taken back to the object: the */
/* upper half is one of the heap's (noted from the objects made here or */
/* from a fresh allocation), the memory is checked readable without     */
/* touching it, libgdiplus must call it a metafile image, and its bytes */
/* become a metafile handle of ours that stands for that value.  A     */
/* freed object's address comes back for the next one, so a value seen */
/* before is looked at again: a metafile there with other bytes takes  */
/* the value over; none there keeps the handle the value stood for.    */
typedef struct { int key, real; } GpAlias;
static GpAlias gp_alias[256];
static int n_alias;
static uint32_t gp_hi[32];
static int n_hi;
static void gp_note_hi(const void *p)
{
    uint32_t hi = (uint32_t)((uint64_t)(uintptr_t)p >> 32);
    for (int i = 0; i < n_hi; i++) if (gp_hi[i] == hi) return;
    if (n_hi < 32) gp_hi[n_hi++] = hi;
}
static int readable(const void *p, size_t n)
{
    static char sink[4096];
    if (n > sizeof sink) n = sizeof sink;
    struct iovec l = {sink, n}, r = {(void *)p, n};
    return process_vm_readv(getpid(), &l, 1, &r, 1, 0) == (ssize_t)n;
}
static int gp_alias_real(int h, int drop)
{
    int hit = -1, cached = 0;
    for (int i = 0; i < n_alias; i++) {
        if (gp_alias[i].key != h) continue;
        int r = gp_alias[i].real;
        int t = w32_type(r);
        if (!drop) { hit = i; cached = t == W32_ENHMETAFILE || t == W32_METAFILE ? r : 0; break; }
        gp_alias[i] = gp_alias[--n_alias];
        return t == W32_ENHMETAFILE || t == W32_METAFILE ? r : 0;
    }
    if (drop || !gdip_load() || !p_GdipGetImageType || sizeof(void *) < 8) return cached;
    void *probe_small = malloc(64), *probe_big = malloc(1 << 20);
    gp_note_hi(probe_small); gp_note_hi(probe_big);
    free(probe_small); free(probe_big);
    gp_note_hi((void *)(uintptr_t)0);
    for (int i = 0; i < n_hi; i++) {
        void *obj = (void *)(uintptr_t)(((uint64_t)gp_hi[i] << 32) | (uint32_t)h);
        if ((uintptr_t)obj < 65536 || ((uintptr_t)obj & 7) || !readable(obj, 2448)) continue;
        int type = 0;
        if (p_GdipGetImageType(obj, &type) != 0 || type != 2) continue;   /* ImageTypeMetafile */
        intptr_t real = 0;
        if (own_GdipGetHemfFromMetafile(obj, &real) != 0 || !real) continue;
        if (w32_type((int)real) == W32_METAFILE) {   /* GDI+ gives an EMF for a WMF too, framed as the picture's size */
            MetaFileObj *w = w32_get((int)real, W32_METAFILE);
            unsigned char hdr[256] = {0};
            GM.GetHeader(obj, hdr);
            float *dpi = (float *)(hdr + 16); int32_t *wh = (int32_t *)(hdr + 32);
            int32_t mfp[4] = {8, dpi[0] > 0 ? (int32_t)lround(wh[0] * 2540.0 / dpi[0]) : 0, dpi[1] > 0 ? (int32_t)lround(wh[1] * 2540.0 / dpi[1]) : 0, 0};
            int e = SetWinMetaFileBits((uint32_t)w->len, w->data, 0, mfp);
            mf_free((int)real, W32_METAFILE);
            if (!(real = e)) continue;
        }
        if (hit >= 0) {
            MetaFileObj *a = w32_get(cached, w32_type(cached)), *b = w32_get((int)real, w32_type((int)real));
            if (a && b && a->len == b->len && !memcmp(a->data, b->data, a->len)) { mf_free((int)real, w32_type((int)real)); return cached; }
            if (cached) mf_free(cached, w32_type(cached));
            return gp_alias[hit].real = (int)real;
        }
        if (n_alias == 256) { mf_free(gp_alias[0].real, w32_type(gp_alias[0].real)); gp_alias[0] = gp_alias[--n_alias]; }
        gp_alias[n_alias].key = h; gp_alias[n_alias].real = (int)real; n_alias++;
        return (int)real;
    }
    return cached;
}
/* GetObjectType for such a value (0 when it is none) */
int meta_alias_type(int h)
{
    int r = h ? gp_alias_real(h, 0) : 0;
    return r ? w32_type(r) : 0;
}
