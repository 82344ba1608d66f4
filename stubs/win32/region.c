/* region.c - part of libwin32.so, the stand-in for gdi32: region objects
 * (CreateRectRgn, CreatePolygonRgn, CombineRgn, PtInRegion ...) kept as one
 * sorted list of [x0,x1) spans per pixel row, so hit-testing is exact. */
#include <stdlib.h>
#include <string.h>
#include <math.h>
#include "win32.h"

static void span_add(W32Span *s, int x0, int x1)
{
    if (x1 <= x0) return;
    if (s->n > 0 && s->x[2 * s->n - 1] >= x0) {   /* touching/overlapping the last span */
        if (x1 > s->x[2 * s->n - 1]) s->x[2 * s->n - 1] = x1;
        return;
    }
    if (s->n == s->cap) {
        s->cap = s->cap ? s->cap * 2 : 2;
        s->x = realloc(s->x, sizeof(int32_t) * 2 * s->cap);
    }
    s->x[2 * s->n] = x0; s->x[2 * s->n + 1] = x1; s->n++;
}

W32Region *rgn_new_empty(void) { return calloc(1, sizeof(W32Region)); }

static void rgn_clear(W32Region *r)
{
    for (int i = 0; i < r->bottom - r->top; i++) free(r->rows[i].x);
    free(r->rows);
    r->rows = NULL; r->top = r->bottom = 0;
}

void rgn_free(W32Region *r) { if (r) { rgn_clear(r); free(r); } }

static void rgn_alloc_rows(W32Region *r, int top, int bottom)
{
    r->top = top; r->bottom = bottom > top ? bottom : top;
    r->rows = calloc((size_t)(r->bottom - r->top) + 1, sizeof(W32Span));
}

/* drop empty rows at both ends */
static void rgn_trim(W32Region *r)
{
    int a = 0, n = r->bottom - r->top, b = n;
    while (a < n && r->rows[a].n == 0) a++;
    while (b > a && r->rows[b - 1].n == 0) b--;
    if (a == n) { rgn_clear(r); return; }
    if (a == 0 && b == n) return;
    for (int i = 0; i < a; i++) free(r->rows[i].x);
    for (int i = b; i < n; i++) free(r->rows[i].x);
    memmove(r->rows, r->rows + a, sizeof(W32Span) * (size_t)(b - a));
    r->top += a; r->bottom = r->top + (b - a);
}

W32Region *rgn_new_rect(int l, int t, int r_, int b)
{
    W32Region *r = rgn_new_empty();
    if (l > r_) { int k = l; l = r_; r_ = k; }
    if (t > b) { int k = t; t = b; b = k; }
    if (l == r_ || t == b) return r;
    rgn_alloc_rows(r, t, b);
    for (int y = t; y < b; y++) span_add(&r->rows[y - t], l, r_);
    return r;
}

W32Region *rgn_copy(const W32Region *s)
{
    W32Region *r = rgn_new_empty();
    if (!s || s->bottom <= s->top) return r;
    rgn_alloc_rows(r, s->top, s->bottom);
    for (int i = 0; i < s->bottom - s->top; i++)
        for (int k = 0; k < s->rows[i].n; k++) span_add(&r->rows[i], s->rows[i].x[2 * k], s->rows[i].x[2 * k + 1]);
    return r;
}

typedef struct { double x; int dir; } Cross;
static int cross_cmp(const void *a, const void *b)
{
    double d = ((const Cross *)a)->x - ((const Cross *)b)->x;
    return d < 0 ? -1 : d > 0 ? 1 : 0;
}

/* polygons (counts[i] points each); winding: 1 = WINDING, 0 = ALTERNATE */
W32Region *rgn_new_polygon(const W32POINT *pts, const int *counts, int npolys, int winding)
{
    W32Region *r = rgn_new_empty();
    int total = 0, miny = 0x7fffffff, maxy = -0x7fffffff;
    for (int i = 0; i < npolys; i++) total += counts[i] > 0 ? counts[i] : 0;
    if (total < 3) return r;
    for (int i = 0; i < total; i++) { if (pts[i].y < miny) miny = pts[i].y; if (pts[i].y > maxy) maxy = pts[i].y; }
    if (maxy <= miny) return r;
    rgn_alloc_rows(r, miny, maxy);
    Cross *cr = malloc(sizeof(Cross) * (size_t)total);
    for (int y = miny; y < maxy; y++) {
        double yc = y + 0.5;
        int nc = 0, base = 0;
        for (int p = 0; p < npolys; p++) {
            int n = counts[p];
            for (int i = 0; i < n; i++) {
                const W32POINT *a = &pts[base + i], *b = &pts[base + (i + 1) % n];
                if (a->y == b->y) continue;
                double y0 = a->y, y1 = b->y;
                int dir = 1;
                if (y0 > y1) { double t = y0; y0 = y1; y1 = t; dir = -1; }
                if (yc < y0 || yc >= y1) continue;
                cr[nc].x = a->x + (yc - a->y) * (double)(b->x - a->x) / (double)(b->y - a->y);
                cr[nc].dir = dir; nc++;
            }
            base += n > 0 ? n : 0;
        }
        qsort(cr, (size_t)nc, sizeof(Cross), cross_cmp);
        int w = 0;
        for (int i = 0; i + 1 < nc + 1 && i < nc; i++) {
            int inside_before = winding ? (w != 0) : (w & 1);
            w += winding ? cr[i].dir : 1;
            int inside_after = winding ? (w != 0) : (w & 1);
            if (!inside_before && inside_after) {
                /* find where it ends */
                int j = i + 1, ww = w;
                for (; j < nc; j++) {
                    ww += winding ? cr[j].dir : 1;
                    if (!(winding ? (ww != 0) : (ww & 1))) break;
                }
                if (j >= nc) break;
                int x0 = (int)ceil(cr[i].x - 0.5), x1 = (int)ceil(cr[j].x - 0.5);
                span_add(&r->rows[y - miny], x0, x1);
                w = ww; i = j;
            }
        }
    }
    free(cr);
    rgn_trim(r);
    return r;
}

/* boolean op of two span lists into out */
static void span_op(W32Span *out, const W32Span *a, const W32Span *b, int mode)
{
    int ia = 0, ib = 0, na = a ? 2 * a->n : 0, nb = b ? 2 * b->n : 0;
    int ina = 0, inb = 0, inside = 0, start = 0;
    while (ia < na || ib < nb) {
        int x;
        if (ib >= nb || (ia < na && a->x[ia] <= b->x[ib])) x = a->x[ia];
        else x = b->x[ib];
        while (ia < na && a->x[ia] == x) { ina = !ina; ia++; }
        while (ib < nb && b->x[ib] == x) { inb = !inb; ib++; }
        int now;
        switch (mode) {
        case 1: now = ina && inb; break;       /* RGN_AND */
        case 3: now = ina != inb; break;       /* RGN_XOR */
        case 4: now = ina && !inb; break;      /* RGN_DIFF */
        case 5: now = ina; break;              /* RGN_COPY */
        default: now = ina || inb; break;      /* RGN_OR */
        }
        if (now && !inside) start = x;
        if (!now && inside) span_add(out, start, x);
        inside = now;
    }
}

static int rgn_kind(const W32Region *r)
{
    if (!r || r->bottom <= r->top) return 1;          /* NULLREGION */
    int n = r->bottom - r->top;
    for (int i = 0; i < n; i++) {
        if (r->rows[i].n != 1) return 3;              /* COMPLEXREGION */
        if (r->rows[i].x[0] != r->rows[0].x[0] || r->rows[i].x[1] != r->rows[0].x[1]) return 3;
    }
    return 2;                                         /* SIMPLEREGION */
}

int rgn_combine(W32Region *dst, const W32Region *a, const W32Region *b, int mode)
{
    if (mode < 1 || mode > 5 || !a) return 0;
    if (mode == 5) b = NULL;
    int top, bottom;
    int ea = a->bottom <= a->top, eb = !b || b->bottom <= b->top;
    if (ea && eb) { top = bottom = 0; }
    else if (ea) { top = b->top; bottom = b->bottom; }
    else if (eb) { top = a->top; bottom = a->bottom; }
    else { top = a->top < b->top ? a->top : b->top; bottom = a->bottom > b->bottom ? a->bottom : b->bottom; }
    W32Region tmp;
    memset(&tmp, 0, sizeof tmp);
    if (bottom > top) {
        rgn_alloc_rows(&tmp, top, bottom);
        for (int y = top; y < bottom; y++) {
            const W32Span *sa = (!ea && y >= a->top && y < a->bottom) ? &a->rows[y - a->top] : NULL;
            const W32Span *sb = (!eb && y >= b->top && y < b->bottom) ? &b->rows[y - b->top] : NULL;
            span_op(&tmp.rows[y - top], sa, sb, mode);
        }
        rgn_trim(&tmp);
    }
    rgn_clear(dst);
    *dst = tmp;
    return rgn_kind(dst);
}

int rgn_contains(const W32Region *r, int x, int y)
{
    if (!r || y < r->top || y >= r->bottom) return 0;
    const W32Span *s = &r->rows[y - r->top];
    for (int k = 0; k < s->n; k++) {
        if (x < s->x[2 * k]) return 0;
        if (x < s->x[2 * k + 1]) return 1;
    }
    return 0;
}

int rgn_box(const W32Region *r, W32RECT *box)
{
    int kind = rgn_kind(r);
    if (kind == 1) { if (box) memset(box, 0, sizeof *box); return 1; }
    int l = 0x7fffffff, rt = -0x7fffffff;
    for (int i = 0; i < r->bottom - r->top; i++) {
        const W32Span *s = &r->rows[i];
        if (!s->n) continue;
        if (s->x[0] < l) l = s->x[0];
        if (s->x[2 * s->n - 1] > rt) rt = s->x[2 * s->n - 1];
    }
    if (box) { box->left = l; box->right = rt; box->top = r->top; box->bottom = r->bottom; }
    return kind;
}

void rgn_offset(W32Region *r, int dx, int dy)
{
    if (!r || r->bottom <= r->top) return;
    r->top += dy; r->bottom += dy;
    for (int i = 0; i < r->bottom - r->top; i++)
        for (int k = 0; k < 2 * r->rows[i].n; k++) r->rows[i].x[k] += dx;
}

/* ellipse inside l,t,r,b; with rw/rh > 0 a rounded rectangle of corner w,h */
W32Region *rgn_new_roundrect(int l, int t, int r_, int b, int rw, int rh, int ellipse)
{
    W32Region *r = rgn_new_empty();
    if (l > r_) { int k = l; l = r_; r_ = k; }
    if (t > b) { int k = t; t = b; b = k; }
    if (l == r_ || t == b) return r;
    if (ellipse) { rw = r_ - l; rh = b - t; }
    if (rw > r_ - l) rw = r_ - l;
    if (rh > b - t) rh = b - t;
    double ax = rw / 2.0, ay = rh / 2.0;
    rgn_alloc_rows(r, t, b);
    for (int y = t; y < b; y++) {
        double yc = y + 0.5, inset = 0;
        double cy = yc < t + ay ? t + ay : (yc > b - ay ? b - ay : yc);
        double dy = yc - cy;
        if (ay > 0 && dy != 0) {
            double q = 1 - (dy / ay) * (dy / ay);
            inset = ax - (q > 0 ? ax * sqrt(q) : 0);
        }
        int x0 = (int)ceil(l + inset - 0.5), x1 = (int)ceil(r_ - inset - 0.5);
        span_add(&r->rows[y - t], x0, x1);
    }
    rgn_trim(r);
    return r;
}
