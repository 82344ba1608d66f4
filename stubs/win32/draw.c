/* draw.c - part of libwin32.so, the stand-in for gdi32 (and user32's FillRect):
 * drawing on a DC (lines, polygons, Béziers, rectangles, ellipses, arcs, paths,
 * region fills, text) handed to libgdiplus on the pixels of the DC's bitmap,
 * with the DC's pen, brush, font, colours, modes, mapping and world transform. */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <math.h>
#include <iconv.h>
#include "win32.h"
#include "shared.h"
#include "gdip.h"
#include "meta.h"
#include "util.h"
#include "gdi_int.h"

static uint32_t argb(COLORREF c) { return 0xff000000u | ((c & 255) << 16) | (c & 0xff00) | ((c >> 16) & 255); }

/* ---------------- canvas ---------------- */
typedef struct { void *g; W32Bitmap *bm; W32Bitmap *shadow; void *tmpbmp; double m[6]; double scale; } Canvas;

static void set_matrix(void *g, const double m[6])
{
    void *mx = NULL;
    p_GdipCreateMatrix2((float)m[0], (float)m[1], (float)m[2], (float)m[3], (float)m[4], (float)m[5], &mx);
    if (mx) { p_GdipSetWorldTransform(g, mx); p_GdipDeleteMatrix(mx); }
}

static void set_clip(void *g, const W32Region *r)
{
    void *rg = NULL;
    p_GdipCreateRegion(&rg);
    if (!rg) return;
    p_GdipSetEmpty(rg);
    int n = r->bottom - r->top;
    for (int i = 0; i < n;) {   /* bands of equal rows */
        int j = i + 1;
        while (j < n && r->rows[j].n == r->rows[i].n &&
               !memcmp(r->rows[j].x, r->rows[i].x, sizeof(int32_t) * 2 * (size_t)r->rows[i].n)) j++;
        for (int k = 0; k < r->rows[i].n; k++) {
            GpRectF rc = { (float)r->rows[i].x[2 * k], (float)(r->top + i),
                           (float)(r->rows[i].x[2 * k + 1] - r->rows[i].x[2 * k]), (float)(j - i) };
            p_GdipCombineRegionRect(rg, &rc, 2 /* union */);
        }
        i = j;
    }
    p_GdipSetClipRegion(g, rg, 0 /* replace */);
    p_GdipDeleteRegion(rg);
}

static int cv_begin(W32DC *dc, Canvas *c)
{
    memset(c, 0, sizeof *c);
    if (!gdip_load()) return 0;
    W32Bitmap *b = dc_bitmap(dc);
    if (!b || b->stock) return 0;
    c->bm = b;
    if (b->bpp == 32) {
        if (!bitmap_gp(b)) return 0;
        if (!b->gp_g) p_GdipGetImageGraphicsContext(b->gp_bmp, &b->gp_g);
        c->g = b->gp_g;
    } else {
        c->shadow = w32_new_bitmap(b->width, b->height, 32, 0);
        if (!c->shadow) return 0;
        for (int y = 0; y < b->height; y++)
            for (int x = 0; x < b->width; x++) bm_set(c->shadow, x, y, bm_get(b, x, y));
        p_GdipCreateBitmapFromScan0(b->width, b->height, c->shadow->stride, 0x22009, c->shadow->bits, &c->tmpbmp);
        if (c->tmpbmp) p_GdipGetImageGraphicsContext(c->tmpbmp, &c->g);
    }
    if (!c->g) return 0;
    p_GdipResetWorldTransform(c->g);
    if (dc->s.clip) set_clip(c->g, dc->s.clip); else p_GdipResetClip(c->g);
    p_GdipSetSmoothingMode(c->g, 3);          /* none: GDI draws aliased */
    p_GdipSetTextRenderingHint(c->g, 4);      /* antialiased text */
    dc_matrix(dc, c->m);
    c->m[4] += 0.5; c->m[5] += 0.5;           /* GDI pixel (x,y) is centred on x+0.5 */
    c->scale = sqrt(fabs(c->m[0] * c->m[3] - c->m[1] * c->m[2]));
    if (c->scale <= 0) c->scale = 1;
    set_matrix(c->g, c->m);
    return 1;
}

static void cv_end(Canvas *c)
{
    if (c->shadow) {
        if (c->g) p_GdipDeleteGraphics(c->g);
        if (c->tmpbmp) p_GdipDisposeImage(c->tmpbmp);
        for (int y = 0; y < c->bm->height; y++)
            for (int x = 0; x < c->bm->width; x++) bm_set(c->bm, x, y, bm_get(c->shadow, x, y));
        w32_delete_bitmap(c->shadow);
    }
}

/* ---------------- pens and brushes ---------------- */
static void *make_pen(W32DC *dc, Canvas *c)
{
    W32Pen *p = w32_get(dc->s.pen, W32_PEN);
    if (!p) return NULL;
    int style = p->style & 15;
    if (style == 5) return NULL;                          /* PS_NULL */
    int geometric = (p->style & 0x10000) || (w32_type(dc->s.pen) == W32_PEN && p->width > 1);
    float width = geometric ? (float)p->width : (float)(1.0 / c->scale);
    if (width <= 0) width = (float)(1.0 / c->scale);
    void *pen = NULL;
    p_GdipCreatePen1(argb(p->color), width, 0 /* world */, &pen);
    if (!pen) return NULL;
    int cap = (p->style >> 8) & 15, join = (p->style >> 12) & 15;
    if (geometric) {
        int gcap = cap == 1 ? 1 : cap == 2 ? 0 : 2;       /* SQUARE, FLAT, ROUND */
        p_GdipSetPenLineCap197819(pen, gcap, gcap, gcap == 2 ? 2 : 0);
        p_GdipSetPenLineJoin(pen, join == 1 ? 1 : join == 2 ? 0 : 2);
    }
    if (style >= 1 && style <= 4) {
        static const float dash[4][6] = { { 18, 6 }, { 3, 3 }, { 9, 6, 3, 6 }, { 9, 3, 3, 3, 3, 3 } };
        static const int nd[4] = { 2, 2, 4, 6 };
        if (geometric) p_GdipSetPenDashStyle(pen, style);
        else p_GdipSetPenDashArray(pen, dash[style - 1], nd[style - 1]);
    } else if (style == 7 && p->nstyle > 0) {
        float d[16];
        for (int i = 0; i < p->nstyle; i++) d[i] = (float)(p->user_style[i] ? p->user_style[i] : 1) / (geometric && p->width ? p->width : 1);
        p_GdipSetPenDashArray(pen, d, p->nstyle);
    } else if (style == 8) {
        static const float alt[2] = { 1, 1 };
        p_GdipSetPenDashArray(pen, alt, 2);
    }
    return pen;
}

static void *make_brush(W32DC *dc, int hbr)
{
    W32Brush *b = w32_get(hbr, W32_BRUSH);
    if (!b) return NULL;
    void *br = NULL;
    switch (b->style) {
    case 1: return NULL;
    case 2: {
        static const int hs[6] = { 0, 1, 2, 3, 4, 5 };
        uint32_t back = dc->s.bk_mode == 2 ? argb(dc->s.bk_color) : 0;
        p_GdipCreateHatchBrush(hs[b->hatch >= 0 && b->hatch < 6 ? b->hatch : 0], argb(b->color), back, &br);
        return br; }
    case 3: {
        W32Bitmap *pb = w32_get(b->pattern_bitmap, W32_BITMAP);
        void *img = pb ? bitmap_gp(pb) : NULL;
        if (img) { p_GdipCreateTexture(img, 0, &br); if (br) return br; }
        break; }
    }
    p_GdipCreateSolidFill(argb(b->color), &br);
    return br;
}

/* ---------------- paths (recorded in logical coordinates) ---------------- */
void path_add(W32DC *dc, int x, int y, int type)
{
    W32Path *p = &dc->path;
    if (p->n == p->cap) {
        p->cap = p->cap ? p->cap * 2 : 64;
        p->pt = realloc(p->pt, sizeof(W32POINT) * (size_t)p->cap);
        p->type = realloc(p->type, (size_t)p->cap);
    }
    p->pt[p->n].x = x; p->pt[p->n].y = y; p->type[p->n] = (uint8_t)type; p->n++;
}

static void path_add_poly(W32DC *dc, const W32POINT *pts, int n, int close)
{
    if (n <= 0) return;
    path_add(dc, pts[0].x, pts[0].y, 6);
    for (int i = 1; i < n; i++) path_add(dc, pts[i].x, pts[i].y, 2);
    if (close) dc->path.type[dc->path.n - 1] |= 1;
    dc->s.cur = pts[n - 1];
}

/* a GpPath from points: type 6 moveto, 2 lineto, 4 bezierto, |1 close */
static void *gp_path_from(const W32POINT *pt, const uint8_t *ty, int n, int fillmode)
{
    void *path = NULL;
    p_GdipCreatePath(fillmode == 2 ? 1 : 0, &path);
    if (!path) return NULL;
    GpPointF *buf = malloc(sizeof(GpPointF) * (size_t)(n + 1));
    int i = 0;
    double lastx = 0, lasty = 0;
    while (i < n) {
        int t = ty[i] & ~1;
        if (t == 6) {
            p_GdipStartPathFigure(path);
            lastx = pt[i].x; lasty = pt[i].y;
            if (ty[i] & 1) p_GdipClosePathFigure(path);
            i++;
            continue;
        }
        int k = 0, close = 0;
        buf[k].X = (float)lastx; buf[k].Y = (float)lasty; k++;
        int bez = (t == 4);
        while (i < n && (ty[i] & ~1) == t) {
            buf[k].X = (float)pt[i].x; buf[k].Y = (float)pt[i].y; k++;
            lastx = pt[i].x; lasty = pt[i].y;
            if (ty[i] & 1) { close = 1; i++; break; }
            i++;
        }
        if (bez) { int m = ((k - 1) / 3) * 3 + 1; if (m >= 4) p_GdipAddPathBeziers(path, buf, m); }
        else p_GdipAddPathLine2(path, buf, k);
        if (close) p_GdipClosePathFigure(path);
    }
    free(buf);
    return path;
}

static void draw_path(W32DC *dc, void *path, int fill, int stroke)
{
    Canvas c;
    if (!path || !cv_begin(dc, &c)) return;
    if (fill) { void *br = make_brush(dc, dc->s.brush); if (br) { p_GdipFillPath(c.g, br, path); p_GdipDeleteBrush(br); } }
    if (stroke) { void *pen = make_pen(dc, &c); if (pen) { p_GdipDrawPath(c.g, pen, path); p_GdipDeletePen(pen); } }
    cv_end(&c);
}

static void *gp_poly(const W32POINT *pts, int n, int close, int fillmode)
{
    void *path = NULL;
    p_GdipCreatePath(fillmode == 2 ? 1 : 0, &path);
    if (!path || n <= 0) return path;
    GpPointF *buf = malloc(sizeof(GpPointF) * (size_t)n);
    for (int i = 0; i < n; i++) { buf[i].X = (float)pts[i].x; buf[i].Y = (float)pts[i].y; }
    p_GdipAddPathLine2(path, buf, n);
    if (close) p_GdipClosePathFigure(path);
    free(buf);
    return path;
}

static int shape(W32DC *dc, void *path, int fill)
{
    if (!path) return 0;
    draw_path(dc, path, fill, 1);
    p_GdipDeletePath(path);
    return 1;
}

#define DCGET W32DC *dc = w32_dc(hdc); if (!dc) return 0; if (!gdip_load()) return 0;

W32_EXPORT int LineTo(int hdc, int x, int y)
{
    DCGET
    if (dc->meta) return meta_LineTo(dc, x, y);
    if (dc->path.active) { path_add(dc, x, y, 2); dc->s.cur.x = x; dc->s.cur.y = y; return 1; }
    W32POINT p[2] = { dc->s.cur, { x, y } };
    dc->s.cur = p[1];
    return shape(dc, gp_poly(p, 2, 0, 1), 0);
}

W32_EXPORT int Polyline(int hdc, const W32POINT *pts, int n)
{
    DCGET
    if (!pts) return 0;
    if (dc->meta) return meta_Polyline(dc, pts, n);
    if (dc->path.active) { path_add_poly(dc, pts, n, 0); return 1; }
    return shape(dc, gp_poly(pts, n, 0, 1), 0);
}

W32_EXPORT int PolylineTo(int hdc, const W32POINT *pts, int n)
{
    DCGET
    if (!pts || n < 1) return 0;
    if (dc->meta) return meta_PolylineTo(dc, pts, n);
    if (dc->path.active) {
        for (int i = 0; i < n; i++) path_add(dc, pts[i].x, pts[i].y, 2);
        dc->s.cur = pts[n - 1];
        return 1;
    }
    W32POINT *p = malloc(sizeof *p * (size_t)(n + 1));
    if (!p) return 0;
    p[0] = dc->s.cur;
    memcpy(p + 1, pts, sizeof *p * (size_t)n);
    dc->s.cur = pts[n - 1];
    int ok = shape(dc, gp_poly(p, n + 1, 0, 1), 0);
    free(p);
    return ok;
}

W32_EXPORT int Polygon(int hdc, const W32POINT *pts, int n)
{
    DCGET
    if (!pts) return 0;
    if (dc->meta) return meta_Polygon(dc, pts, n);
    if (dc->path.active) { path_add_poly(dc, pts, n, 1); return 1; }
    return shape(dc, gp_poly(pts, n, 1, dc->s.poly_fill_mode), 1);
}

static int polypoly(W32DC *dc, const W32POINT *pts, const int32_t *counts, int np, int close)
{
    if (dc->path.active) {
        int base = 0;
        for (int i = 0; i < np; i++) { path_add_poly(dc, pts + base, counts[i], close); base += counts[i]; }
        return 1;
    }
    void *path = NULL;
    p_GdipCreatePath(dc->s.poly_fill_mode == 2 ? 1 : 0, &path);
    if (!path) return 0;
    int base = 0;
    for (int i = 0; i < np; i++) {
        int n = counts[i];
        if (n <= 0) continue;
        GpPointF *buf = malloc(sizeof(GpPointF) * (size_t)n);
        for (int k = 0; k < n; k++) { buf[k].X = (float)pts[base + k].x; buf[k].Y = (float)pts[base + k].y; }
        p_GdipStartPathFigure(path);
        p_GdipAddPathLine2(path, buf, n);
        if (close) p_GdipClosePathFigure(path);
        free(buf);
        base += n;
    }
    return shape(dc, path, close);
}

W32_EXPORT int PolyPolygon(int hdc, const W32POINT *pts, const int32_t *counts, int np)
{
    DCGET
    if (!pts || !counts) return 0;
    if (dc->meta) return meta_PolyPolygon(dc, pts, counts, np);
    return polypoly(dc, pts, counts, np, 1);
}

W32_EXPORT int PolyPolyline(int hdc, const W32POINT *pts, const int32_t *counts, int np)
{
    DCGET
    if (!pts || !counts) return 0;
    if (dc->meta) return meta_PolyPolyline(dc, pts, counts, np);
    return polypoly(dc, pts, counts, np, 0);
}

static int bezier(W32DC *dc, const W32POINT *pts, int n, int from_cur)
{
    if (dc->path.active) {
        int i = 0;
        if (!from_cur) { path_add(dc, pts[0].x, pts[0].y, 6); i = 1; }
        for (; i < n; i++) path_add(dc, pts[i].x, pts[i].y, 4);
        if (n) dc->s.cur = pts[n - 1];
        return 1;
    }
    int m = n + (from_cur ? 1 : 0);
    GpPointF *buf = malloc(sizeof(GpPointF) * (size_t)m);
    int k = 0;
    if (from_cur) { buf[k].X = (float)dc->s.cur.x; buf[k].Y = (float)dc->s.cur.y; k++; }
    for (int i = 0; i < n; i++, k++) { buf[k].X = (float)pts[i].x; buf[k].Y = (float)pts[i].y; }
    if (n) dc->s.cur = pts[n - 1];
    void *path = NULL;
    p_GdipCreatePath(0, &path);
    int cnt = ((m - 1) / 3) * 3 + 1;
    if (path && cnt >= 4) p_GdipAddPathBeziers(path, buf, cnt);
    free(buf);
    return shape(dc, path, 0);
}

W32_EXPORT int PolyBezier(int hdc, const W32POINT *pts, int n)
{
    DCGET
    if (!pts) return 0;
    if (dc->meta) return meta_PolyBezier(dc, pts, n);
    return bezier(dc, pts, n, 0);
}

W32_EXPORT int PolyBezierTo(int hdc, const W32POINT *pts, int n)
{
    DCGET
    if (!pts) return 0;
    if (dc->meta) return meta_PolyBezierTo(dc, pts, n);
    return bezier(dc, pts, n, 1);
}

static void norm(int *l, int *t, int *r, int *b)
{
    if (*l > *r) { int k = *l; *l = *r; *r = k; }
    if (*t > *b) { int k = *t; *t = *b; *b = k; }
}

W32_EXPORT int Rectangle(int hdc, int l, int t, int r, int b)
{
    DCGET
    if (dc->meta) return meta_Rectangle(dc, l, t, r, b);
    norm(&l, &t, &r, &b);
    W32POINT p[4] = { { l, t }, { r - 1, t }, { r - 1, b - 1 }, { l, b - 1 } };
    if (dc->path.active) { path_add_poly(dc, p, 4, 1); return 1; }
    return shape(dc, gp_poly(p, 4, 1, 1), 1);
}

static void *ellipse_path(double l, double t, double r, double b)
{
    void *path = NULL;
    p_GdipCreatePath(0, &path);
    if (path) { p_GdipAddPathArc(path, (float)l, (float)t, (float)(r - l), (float)(b - t), 0, 360); p_GdipClosePathFigure(path); }
    return path;
}

W32_EXPORT int Ellipse(int hdc, int l, int t, int r, int b)
{
    DCGET
    if (dc->meta) return meta_Ellipse(dc, l, t, r, b);
    norm(&l, &t, &r, &b);
    if (dc->path.active) {   /* four Béziers */
        double cx = (l + r - 1) / 2.0, cy = (t + b - 1) / 2.0, rx = (r - 1 - l) / 2.0, ry = (b - 1 - t) / 2.0, k = 0.5523;
        W32POINT q[13];
        double px[13] = { cx + rx, cx + rx, cx + k * rx, cx, cx - k * rx, cx - rx, cx - rx, cx - rx, cx - k * rx, cx, cx + k * rx, cx + rx, cx + rx };
        double py[13] = { cy, cy + k * ry, cy + ry, cy + ry, cy + ry, cy + k * ry, cy, cy - k * ry, cy - ry, cy - ry, cy - ry, cy - k * ry, cy };
        for (int i = 0; i < 13; i++) { q[i].x = (int)lround(px[i]); q[i].y = (int)lround(py[i]); }
        path_add(dc, q[0].x, q[0].y, 6);
        for (int i = 1; i < 13; i++) path_add(dc, q[i].x, q[i].y, 4);
        dc->path.type[dc->path.n - 1] |= 1;
        return 1;
    }
    return shape(dc, ellipse_path(l, t, r - 1, b - 1), 1);
}

W32_EXPORT int RoundRect(int hdc, int l, int t, int r, int b, int w, int h)
{
    DCGET
    if (dc->meta) return meta_RoundRect(dc, l, t, r, b, w, h);
    norm(&l, &t, &r, &b);
    double R = r - 1, B = b - 1;
    if (w > R - l) w = (int)(R - l);
    if (h > B - t) h = (int)(B - t);
    if (w <= 0 || h <= 0) return Rectangle(hdc, l, t, r, b);
    void *path = NULL;
    p_GdipCreatePath(0, &path);
    if (!path) return 0;
    p_GdipAddPathArc(path, (float)l, (float)t, (float)w, (float)h, 180, 90);
    p_GdipAddPathArc(path, (float)(R - w), (float)t, (float)w, (float)h, 270, 90);
    p_GdipAddPathArc(path, (float)(R - w), (float)(B - h), (float)w, (float)h, 0, 90);
    p_GdipAddPathArc(path, (float)l, (float)(B - h), (float)w, (float)h, 90, 90);
    p_GdipClosePathFigure(path);
    return shape(dc, path, 1);
}

/* kind 0 arc, 1 pie, 2 chord; GDI goes counter-clockwise from start to end */
static int arcs(W32DC *dc, int l, int t, int r, int b, int xs, int ys, int xe, int ye, int kind)
{
    norm(&l, &t, &r, &b);
    double cx = (l + r - 1) / 2.0, cy = (t + b - 1) / 2.0;
    double a0 = atan2(ys - cy, xs - cx) * 180 / M_PI, a1 = atan2(ye - cy, xe - cx) * 180 / M_PI;
    double sweep = a1 - a0;
    while (sweep >= 0) sweep -= 360;
    while (sweep < -360) sweep += 360;
    if (xs == xe && ys == ye) sweep = -360;
    void *path = NULL;
    p_GdipCreatePath(0, &path);
    if (!path) return 0;
    if (kind == 1) { GpPointF c0 = { (float)cx, (float)cy }; GpPointF two[2] = { c0, c0 }; p_GdipAddPathLine2(path, two, 1); }
    p_GdipAddPathArc(path, (float)l, (float)t, (float)(r - 1 - l), (float)(b - 1 - t), (float)a0, (float)sweep);
    if (kind) p_GdipClosePathFigure(path);
    return shape(dc, path, kind != 0);
}

W32_EXPORT int Arc(int hdc, int l, int t, int r, int b, int xs, int ys, int xe, int ye)
{ DCGET if (dc->meta) return meta_Arc(dc, l, t, r, b, xs, ys, xe, ye); return arcs(dc, l, t, r, b, xs, ys, xe, ye, 0); }
W32_EXPORT int Pie(int hdc, int l, int t, int r, int b, int xs, int ys, int xe, int ye)
{ DCGET if (dc->meta) return meta_Pie(dc, l, t, r, b, xs, ys, xe, ye); return arcs(dc, l, t, r, b, xs, ys, xe, ye, 1); }
W32_EXPORT int Chord(int hdc, int l, int t, int r, int b, int xs, int ys, int xe, int ye)
{ DCGET if (dc->meta) return meta_Chord(dc, l, t, r, b, xs, ys, xe, ye); return arcs(dc, l, t, r, b, xs, ys, xe, ye, 2); }

/* ---- path entry points ---- */
W32_EXPORT int BeginPath(int hdc)
{
    W32DC *dc = w32_dc(hdc); if (!dc) return 0;
    if (dc->meta) meta_BeginPath(dc);
    dc->path.n = 0; dc->path.active = 1; dc->path.closed = 0;
    return 1;
}
W32_EXPORT int EndPath(int hdc)
{
    W32DC *dc = w32_dc(hdc); if (!dc) return 0;
    if (dc->meta) meta_EndPath(dc);
    if (!dc->path.active) return 0;
    dc->path.active = 0; dc->path.closed = 1;
    return 1;
}
W32_EXPORT int AbortPath(int hdc)
{
    W32DC *dc = w32_dc(hdc); if (!dc) return 0;
    dc->path.n = 0; dc->path.active = 0; dc->path.closed = 0;
    return 1;
}
W32_EXPORT int CloseFigure(int hdc)
{
    W32DC *dc = w32_dc(hdc); if (!dc) return 0;
    if (dc->meta) meta_CloseFigure(dc);
    if (!dc->path.active || !dc->path.n) return 0;
    dc->path.type[dc->path.n - 1] |= 1;
    return 1;
}
static int use_path(W32DC *dc, int fill, int stroke)
{
    if (!dc->path.closed) return 0;
    void *path = gp_path_from(dc->path.pt, dc->path.type, dc->path.n, dc->s.poly_fill_mode);
    if (fill) {   /* filling closes every figure */
        p_GdipDeletePath(path);
        uint8_t *ty = malloc((size_t)dc->path.n + 1);
        for (int i = 0; i < dc->path.n; i++) {
            ty[i] = dc->path.type[i];
            if (i + 1 == dc->path.n || (dc->path.type[i + 1] & ~1) == 6) ty[i] |= 1;
        }
        path = gp_path_from(dc->path.pt, ty, dc->path.n, dc->s.poly_fill_mode);
        free(ty);
    }
    draw_path(dc, path, fill, stroke);
    if (path) p_GdipDeletePath(path);
    dc->path.n = 0; dc->path.closed = 0;
    return 1;
}
W32_EXPORT int StrokePath(int hdc) { DCGET if (dc->meta) return meta_StrokePath(dc); return use_path(dc, 0, 1); }
W32_EXPORT int FillPath(int hdc) { DCGET if (dc->meta) return meta_FillPath(dc); return use_path(dc, 1, 0); }
W32_EXPORT int StrokeAndFillPath(int hdc) { DCGET if (dc->meta) return meta_StrokeAndFillPath(dc); return use_path(dc, 1, 1); }

static void bez_flat(W32Path *out, double x0, double y0, double x1, double y1, double x2, double y2, double x3, double y3)
{
    const int N = 16;
    for (int i = 1; i <= N; i++) {
        double t = (double)i / N, u = 1 - t;
        double x = u * u * u * x0 + 3 * u * u * t * x1 + 3 * u * t * t * x2 + t * t * t * x3;
        double y = u * u * u * y0 + 3 * u * u * t * y1 + 3 * u * t * t * y2 + t * t * t * y3;
        if (out->n == out->cap) {
            out->cap = out->cap ? out->cap * 2 : 64;
            out->pt = realloc(out->pt, sizeof(W32POINT) * (size_t)out->cap);
            out->type = realloc(out->type, (size_t)out->cap);
        }
        out->pt[out->n].x = (int)lround(x); out->pt[out->n].y = (int)lround(y); out->type[out->n] = 2; out->n++;
    }
}

static void flatten(W32DC *dc)
{
    W32Path *p = &dc->path, o;
    memset(&o, 0, sizeof o);
    for (int i = 0; i < p->n; i++) {
        if ((p->type[i] & ~1) == 4 && i + 2 < p->n && i > 0) {
            bez_flat(&o, p->pt[i - 1].x, p->pt[i - 1].y, p->pt[i].x, p->pt[i].y, p->pt[i + 1].x, p->pt[i + 1].y, p->pt[i + 2].x, p->pt[i + 2].y);
            if (p->type[i + 2] & 1) o.type[o.n - 1] |= 1;
            i += 2;
            continue;
        }
        if (o.n == o.cap) {
            o.cap = o.cap ? o.cap * 2 : 64;
            o.pt = realloc(o.pt, sizeof(W32POINT) * (size_t)o.cap);
            o.type = realloc(o.type, (size_t)o.cap);
        }
        o.pt[o.n] = p->pt[i]; o.type[o.n] = p->type[i]; o.n++;
    }
    free(p->pt); free(p->type);
    p->pt = o.pt; p->type = o.type; p->n = o.n; p->cap = o.cap;
}

W32_EXPORT int FlattenPath(int hdc)
{
    W32DC *dc = w32_dc(hdc); if (!dc || !dc->path.closed) return 0;
    flatten(dc);
    return 1;
}

W32_EXPORT int GetPath(int hdc, W32POINT *pts, uint8_t *types, int n)
{
    W32DC *dc = w32_dc(hdc); if (!dc || !dc->path.closed) return -1;
    if (n == 0 || !pts) return dc->path.n;
    if (n < dc->path.n) return -1;
    memcpy(pts, dc->path.pt, sizeof(W32POINT) * (size_t)dc->path.n);
    if (types) memcpy(types, dc->path.type, (size_t)dc->path.n);
    return dc->path.n;
}

W32_EXPORT int PathToRegion(int hdc)
{
    W32DC *dc = w32_dc(hdc); if (!dc || !dc->path.closed) return 0;
    flatten(dc);
    W32Path *p = &dc->path;
    W32POINT *dp = malloc(sizeof(W32POINT) * (size_t)(p->n + 1));
    int *counts = calloc((size_t)p->n + 1, sizeof(int)), nf = 0;
    double m[6]; dc_matrix(dc, m);
    for (int i = 0; i < p->n; i++) {
        if ((p->type[i] & ~1) == 6 || nf == 0) counts[nf++] = 0;
        dp[i].x = (int)lround(m[0] * p->pt[i].x + m[2] * p->pt[i].y + m[4]);
        dp[i].y = (int)lround(m[1] * p->pt[i].x + m[3] * p->pt[i].y + m[5]);
        counts[nf - 1]++;
    }
    W32Region *r = rgn_new_polygon(dp, counts, nf, dc->s.poly_fill_mode == 2);
    free(dp); free(counts);
    p->n = 0; p->closed = 0;
    return w32_alloc(W32_REGION, r);
}

/* ---------------- fills ---------------- */
W32_EXPORT int FillRect(int hdc, const W32RECT *rc, int hbr)
{
    DCGET
    if (!rc) return 0;
    if (dc->meta) return meta_FillRect(dc, rc, hbr);
    int tmpbr = 0;
    if (hbr > 0 && hbr <= 31) {   /* COLOR_xxx + 1 */
        extern int GetSysColor(int);
        extern int CreateSolidBrush(COLORREF);
        hbr = tmpbr = CreateSolidBrush((COLORREF)GetSysColor(hbr - 1));
    }
    Canvas c;
    if (!cv_begin(dc, &c)) return 0;
    void *br = make_brush(dc, hbr);
    if (br) {
        c.m[4] -= 0.5; c.m[5] -= 0.5; set_matrix(c.g, c.m);   /* fills cover whole pixels */
        p_GdipFillRectangle(c.g, br, (float)rc->left, (float)rc->top, (float)(rc->right - rc->left), (float)(rc->bottom - rc->top));
        p_GdipDeleteBrush(br);
    }
    cv_end(&c);
    if (tmpbr) { extern int DeleteObject(int); DeleteObject(tmpbr); }
    return 1;
}

static int fill_region(W32DC *dc, W32Region *r, int hbr)
{
    Canvas c;
    if (!r || !cv_begin(dc, &c)) return 0;
    void *br = make_brush(dc, hbr);
    if (br) {
        double id[6] = { 1, 0, 0, 1, 0, 0 };
        set_matrix(c.g, id);    /* regions are in device coordinates */
        for (int i = 0; i < r->bottom - r->top; i++)
            for (int k = 0; k < r->rows[i].n; k++)
                p_GdipFillRectangle(c.g, br, (float)r->rows[i].x[2 * k], (float)(r->top + i),
                                    (float)(r->rows[i].x[2 * k + 1] - r->rows[i].x[2 * k]), 1.0f);
        p_GdipDeleteBrush(br);
    }
    cv_end(&c);
    return 1;
}

W32_EXPORT int FillRgn(int hdc, int hrgn, int hbr)
{
    DCGET
    if (dc->meta) return meta_FillRgn(dc, hrgn, hbr);
    return fill_region(dc, w32_get(hrgn, W32_REGION), hbr);
}

W32_EXPORT int PaintRgn(int hdc, int hrgn)
{
    DCGET
    if (dc->meta) return meta_FillRgn(dc, hrgn, dc->s.brush);
    return fill_region(dc, w32_get(hrgn, W32_REGION), dc->s.brush);
}

/* ---------------- fonts and text ---------------- */
static void *measure_g;
static void *typo_fmt;

static void text_init(void)
{
    if (!measure_g) {
        void *bmp = NULL;
        p_GdipCreateBitmapFromScan0(4, 4, 0, 0x26200a, NULL, &bmp);
        if (bmp) p_GdipGetImageGraphicsContext(bmp, &measure_g);
    }
    if (!typo_fmt) {
        void *f = NULL;
        p_GdipStringFormatGetGenericTypographic(&f);
        if (f) p_GdipCloneStringFormat(f, &typo_fmt);
        if (typo_fmt) p_GdipSetStringFormatFlags(typo_fmt, 0x1000 | 0x0800 | 0x4000);
    }
}

/* bytes to UTF-16: UTF-8 if valid (Mono marshals strings so), else CP932 */
static int to_utf16(const char *s, int n, uint16_t *out, int cap)
{
    int k = 0, i = 0, ok = 1;
    while (i < n && k < cap) {
        unsigned char c = (unsigned char)s[i];
        uint32_t cp; int len;
        if (c < 0x80) { cp = c; len = 1; }
        else if ((c & 0xe0) == 0xc0) { cp = c & 0x1f; len = 2; }
        else if ((c & 0xf0) == 0xe0) { cp = c & 0x0f; len = 3; }
        else if ((c & 0xf8) == 0xf0) { cp = c & 0x07; len = 4; }
        else { ok = 0; break; }
        if (i + len > n) { ok = 0; break; }
        for (int j = 1; j < len; j++) {
            unsigned char d = (unsigned char)s[i + j];
            if ((d & 0xc0) != 0x80) { ok = 0; break; }
            cp = (cp << 6) | (d & 0x3f);
        }
        if (!ok) break;
        if (cp >= 0x10000) { if (k + 1 >= cap) break; cp -= 0x10000; out[k++] = (uint16_t)(0xd800 + (cp >> 10)); out[k++] = (uint16_t)(0xdc00 + (cp & 0x3ff)); }
        else out[k++] = (uint16_t)cp;
        i += len;
    }
    if (ok) return k;
    iconv_t cd = iconv_open("UTF-16LE", "CP932");
    if (cd != (iconv_t)-1) {
        char *in = (char *)s, *o = (char *)out;
        size_t il = (size_t)n, ol = (size_t)cap * 2;
        iconv(cd, &in, &il, &o, &ol);
        iconv_close(cd);
        return (int)(((uint16_t *)o) - out);
    }
    for (k = 0; k < n && k < cap; k++) out[k] = (unsigned char)s[k];
    return k;
}

typedef struct { void *font; float ascent, descent, em, linesp; } FontInfo;

static void *family_for(const char *face)
{
    uint16_t name[64];
    void *fam = NULL;
    int n = to_utf16(face, (int)strlen(face), name, 63);
    name[n] = 0;
    if (n && p_GdipCreateFontFamilyFromName(name, NULL, &fam) == 0 && fam) return fam;
    static const char *fallbacks[] = { "DejaVu Sans", "Noto Sans CJK JP", "Droid Sans Fallback", NULL };
    for (int i = 0; fallbacks[i]; i++) {
        n = to_utf16(fallbacks[i], (int)strlen(fallbacks[i]), name, 63); name[n] = 0;
        if (p_GdipCreateFontFamilyFromName(name, NULL, &fam) == 0 && fam) return fam;
    }
    p_GdipGetGenericFontFamilySansSerif(&fam);
    return fam;
}

typedef struct { W32Font f; FontInfo fi; void *fam; } FontCache;

void font_release(W32Font *f)
{
    FontCache *fc = f->gpfont;
    if (!fc) return;
    if (fc->fi.font) p_GdipDeleteFont(fc->fi.font);
    free(fc);
    f->gpfont = NULL;
}

static int font_info(W32DC *dc, FontInfo *out)
{
    W32Font *f = w32_get(dc->s.font, W32_FONT);
    if (!f || !gdip_load()) return 0;
    text_init();
    if (f->gpfont) { *out = ((FontCache *)f->gpfont)->fi; return out->font != NULL; }
    FontCache *fc = calloc(1, sizeof *fc);
    void *fam = family_for(f->lf.lfFaceName);
    int style = (f->lf.lfWeight >= 600 ? 1 : 0) | (f->lf.lfItalic ? 2 : 0) | (f->lf.lfUnderline ? 4 : 0) | (f->lf.lfStrikeOut ? 8 : 0);
    uint16_t asc = 0, desc = 0, emh = 0, ls = 0;
    if (fam) {
        p_GdipGetCellAscent(fam, style & 3, &asc); p_GdipGetCellDescent(fam, style & 3, &desc);
        p_GdipGetEmHeight(fam, style & 3, &emh); p_GdipGetLineSpacing(fam, style & 3, &ls);
    }
    if (!emh) { emh = 2048; asc = 1900; desc = 500; ls = 2400; }
    double em;
    int h = f->lf.lfHeight;
    if (h < 0) em = -h;
    else if (h > 0) em = (double)h * emh / (asc + desc);
    else em = 16.0 * emh / (asc + desc);
    if (em < 1) em = 1;
    fc->fi.em = (float)em;
    fc->fi.ascent = (float)(em * asc / emh);
    fc->fi.descent = (float)(em * desc / emh);
    fc->fi.linesp = (float)(em * ls / emh);
    if (fam) p_GdipCreateFont(fam, (float)em, style, 2 /* pixel */, &fc->fi.font);
    fc->fam = fam;
    f->gpfont = fc;
    *out = fc->fi;
    return out->font != NULL;
}

static float measure(FontInfo *fi, const uint16_t *s, int n)
{
    if (n <= 0 || !measure_g) return 0;
    GpRectF lay = { 0, 0, 100000, 100000 }, box = { 0, 0, 0, 0 };
    int fit, lines;
    p_GdipMeasureString(measure_g, s, n, fi->font, &lay, typo_fmt, &box, &fit, &lines);
    return box.Width;
}

static int text_out(W32DC *dc, int x, int y, uint32_t opts, const W32RECT *rc, const uint16_t *s, int n, const int32_t *dx)
{
    FontInfo fi;
    if (!font_info(dc, &fi)) return 0;
    Canvas c;
    if (!cv_begin(dc, &c)) return 0;
    W32Font *f = w32_get(dc->s.font, W32_FONT);
    int ta = dc->s.text_align;
    if (ta & 1) { x = dc->s.cur.x; y = dc->s.cur.y; }
    float w = 0;
    if (dx) for (int i = 0; i < n; i++) w += (float)dx[i];
    else w = measure(&fi, s, n) + (float)dc->s.char_extra * n;
    float ox = 0, oy = 0;
    if ((ta & 6) == 6) ox = -w / 2; else if (ta & 2) ox = -w;
    if ((ta & 24) == 24) oy = -fi.ascent; else if (ta & 8) oy = -(fi.ascent + fi.descent);
    if (ta & 1) { dc->s.cur.x = x + (int)lround(w); }
    /* ETO_OPAQUE: fill the rectangle with the background colour */
    if (rc && (opts & 2)) {
        void *br = NULL; p_GdipCreateSolidFill(argb(dc->s.bk_color), &br);
        if (br) { p_GdipFillRectangle(c.g, br, (float)rc->left - 0.5f, (float)rc->top - 0.5f, (float)(rc->right - rc->left), (float)(rc->bottom - rc->top)); p_GdipDeleteBrush(br); }
    }
    /* local (string) space -> logical: rotate by the escapement around (x, y) */
    double a = (f ? f->lf.lfEscapement : 0) / 10.0 * M_PI / 180.0;
    double L[6] = { cos(a), -sin(a), sin(a), cos(a), x, y };
    double M[6];
    M[0] = L[0] * c.m[0] + L[1] * c.m[2]; M[1] = L[0] * c.m[1] + L[1] * c.m[3];
    M[2] = L[2] * c.m[0] + L[3] * c.m[2]; M[3] = L[2] * c.m[1] + L[3] * c.m[3];
    M[4] = L[4] * c.m[0] + L[5] * c.m[2] + c.m[4] - 0.5; M[5] = L[4] * c.m[1] + L[5] * c.m[3] + c.m[5] - 0.5;
    set_matrix(c.g, M);
    if (dc->s.bk_mode == 2) {
        void *br = NULL; p_GdipCreateSolidFill(argb(dc->s.bk_color), &br);
        if (br) { p_GdipFillRectangle(c.g, br, ox, oy, w, fi.ascent + fi.descent); p_GdipDeleteBrush(br); }
    }
    void *br = NULL;
    p_GdipCreateSolidFill(argb(dc->s.text_color), &br);
    if (br) {
        if (!dx && !dc->s.char_extra) {
            GpRectF r = { ox, oy, 0, 0 };
            p_GdipDrawString(c.g, s, n, fi.font, &r, typo_fmt, br);
        } else {
            float px = ox;
            for (int i = 0; i < n; i++) {
                GpRectF r = { px, oy, 0, 0 };
                p_GdipDrawString(c.g, s + i, 1, fi.font, &r, typo_fmt, br);
                px += dx ? (float)dx[i] : measure(&fi, s + i, 1) + dc->s.char_extra;
            }
        }
        p_GdipDeleteBrush(br);
    }
    cv_end(&c);
    return 1;
}

W32_EXPORT int TextOutW(int hdc, int x, int y, const uint16_t *s, int n)
{
    DCGET
    if (!s) return 0;
    if (dc->meta) return meta_TextOutW(dc, x, y, s, n);
    return text_out(dc, x, y, 0, NULL, s, n, NULL);
}

W32_EXPORT int TextOutA(int hdc, int x, int y, const char *s, int n)
{
    DCGET
    if (!s) return 0;
    if (dc->meta) return meta_TextOutA(dc, x, y, s, n);
    if (n <= 0) return 1;
    uint16_t *w = malloc(sizeof(uint16_t) * (size_t)(n + 1));
    int k = to_utf16(s, n, w, n);
    int r = text_out(dc, x, y, 0, NULL, w, k, NULL);
    free(w);
    return r;
}

W32_EXPORT int ExtTextOutW(int hdc, int x, int y, uint32_t opts, const W32RECT *rc, const uint16_t *s, int n, const int32_t *dx)
{
    DCGET
    if (dc->meta) return meta_ExtTextOutW(dc, x, y, opts, rc, s, n, dx);
    static const uint16_t empty[1] = { 0 };
    return text_out(dc, x, y, opts, rc, s ? s : empty, s ? n : 0, dx);
}

W32_EXPORT int ExtTextOutA(int hdc, int x, int y, uint32_t opts, const W32RECT *rc, const char *s, int n, const int32_t *dx)
{
    DCGET
    if (dc->meta) return meta_ExtTextOutA(dc, x, y, opts, rc, s, n, dx);
    if (!s || n <= 0) return text_out(dc, x, y, opts, rc, (const uint16_t *)"\0\0", 0, NULL);
    uint16_t *w = malloc(sizeof(uint16_t) * (size_t)(n + 1));
    int k = to_utf16(s, n, w, n);
    int r = text_out(dc, x, y, opts, rc, w, k, k == n ? dx : NULL);
    free(w);
    return r;
}

static int extent(W32DC *dc, const uint16_t *s, int n, W32SIZE *sz)
{
    FontInfo fi;
    if (!sz) return 0;
    if (!font_info(dc, &fi)) { sz->cx = 8 * n; sz->cy = 16; return 1; }
    sz->cx = (int)lround(measure(&fi, s, n) + (double)dc->s.char_extra * n);
    sz->cy = (int)lround(fi.ascent + fi.descent);
    return 1;
}

W32_EXPORT int GetTextExtentPoint32W(int hdc, const uint16_t *s, int n, W32SIZE *sz)
{
    W32DC *dc = w32_dc(hdc); if (!dc || !s) return 0;
    return extent(dc, s, n, sz);
}

W32_EXPORT int GetTextExtentPoint32A(int hdc, const char *s, int n, W32SIZE *sz)
{
    W32DC *dc = w32_dc(hdc); if (!dc || !s) return 0;
    if (n < 0) n = 0;
    uint16_t *w = malloc(sizeof(uint16_t) * (size_t)(n + 1));
    int k = to_utf16(s, n, w, n);
    int r = extent(dc, w, k, sz);
    free(w);
    return r;
}

W32_EXPORT int GetTextMetricsA(int hdc, unsigned char *tm)
{
    W32DC *dc = w32_dc(hdc); if (!dc || !tm) return 0;
    FontInfo fi;
    W32Font *f = w32_get(dc->s.font, W32_FONT);
    memset(tm, 0, 56);
    int32_t *t = (int32_t *)tm;
    if (!font_info(dc, &fi)) { fi.ascent = 13; fi.descent = 3; fi.em = 16; fi.linesp = 16; }
    int asc = (int)lround(fi.ascent), des = (int)lround(fi.descent);
    t[0] = asc + des; t[1] = asc; t[2] = des;
    t[3] = t[0] - (int)lround(fi.em); if (t[3] < 0) t[3] = 0;
    t[4] = (int)lround(fi.linesp) - t[0]; if (t[4] < 0) t[4] = 0;
    static const uint16_t abc[] = { 'a','b','c','d','e','f','g','h','i','j','k','l','m','n','o','p','q','r','s','t','u','v','w','x','y','z',
        'A','B','C','D','E','F','G','H','I','J','K','L','M','N','O','P','Q','R','S','T','U','V','W','X','Y','Z' };
    static const uint16_t W[] = { 'W' };
    t[5] = fi.font ? (int)lround(measure(&fi, abc, 52) / 52.0) : 8;
    t[6] = fi.font ? (int)lround(measure(&fi, W, 1)) : 16;
    if (t[6] < t[5]) t[6] = t[5];
    t[7] = f ? (f->lf.lfWeight ? f->lf.lfWeight : 400) : 400;
    t[8] = 0; t[9] = 96; t[10] = 96;
    tm[44] = 0x20; tm[45] = 0xff; tm[46] = 0x1f; tm[47] = 0x20;
    tm[48] = f ? f->lf.lfItalic : 0; tm[49] = f ? f->lf.lfUnderline : 0; tm[50] = f ? f->lf.lfStrikeOut : 0;
    tm[51] = f ? (f->lf.lfPitchAndFamily & 0xf0) | 0x06 : 0x26; tm[52] = f ? f->lf.lfCharSet : 0;
    return 1;
}
