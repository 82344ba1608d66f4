/*
 * imgextn.c - stand-in for imgextn.dll, the program maker's own image helper
 * DLL for Windows (not available).  Only the entry points that src/ calls:
 *   AlphaBlendFill     (modImgExtn.vb:25, called by ImgEx_AlphaBlendFill)
 *   StretchBltEx       (modImgExtn.vb:26, called by MfPicture.PictureRender)
 *   TransparentAlphaEx (MfPicture.vb:88,  called by MfPicture.PictureRender)
 *   RectTransform2     (frmMain.BitmapImageCut.vb:16, called by EndXTransformBmp)
 * Written from those callers (and the VB fallback ImgEx_AlphaBlendFill, whose
 * fill shapes AlphaBlendFill draws the same way).
 *
 * It works on the pixels of libwin32.so (stubs/win32, the gdi32 stand-in):
 * source pixels are copied with BitBlt (w32_bitblt) into a 32-bit top-down DIB made by
 * w32_create_dib and read there; results are built in such a DIB and put on
 * the destination DC with libwin32's BitBlt / AlphaBlend, so the DC's mapping,
 * clip region and metafile recording apply as for any other blit.
 * Pixels in those DIBs are 32-bit BGRA words (0xAARRGGBB).
 */
#include <stdint.h>
#include <stdlib.h>
#include <string.h>
#include <math.h>
#include "../win32/win32.h"

#define EXPORT __attribute__((visibility("default")))

/* entry points of libwin32.so (Windows argument lists, handles as int) */
extern int CreateCompatibleDC(int hdc);
extern int DeleteDC(int hdc);
extern int SelectObject(int hdc, int h);
extern int DeleteObject(int h);
extern int AlphaBlend(int hd, int x, int y, int w, int h, int hs, int sx, int sy, int sw, int sh, uint32_t blend);

#define SRCCOPY 0x00CC0020u
#define BLEND_PERPIXEL 0x01FF0000u          /* AC_SRC_OVER, constant 255, AC_SRC_ALPHA */
#define TILE 512                            /* fills are made tile by tile */

/* a 32-bit top-down DIB selected into its own memory DC */
typedef struct { int dc, bmp, old, w, h; uint32_t *px; } Buf;

static int buf_new(Buf *b, int hdcRef, int w, int h)
{
    void *bits = NULL;
    memset(b, 0, sizeof *b);
    if (w <= 0 || h <= 0) return 0;
    b->bmp = w32_create_dib(w, h, 32, &bits);
    if (!b->bmp) return 0;
    b->dc = CreateCompatibleDC(hdcRef);
    if (!b->dc) { DeleteObject(b->bmp); b->bmp = 0; return 0; }
    b->old = SelectObject(b->dc, b->bmp);
    b->w = w; b->h = h; b->px = bits;
    return 1;
}

static void buf_free(Buf *b)
{
    if (b->dc) { SelectObject(b->dc, b->old); DeleteDC(b->dc); }
    if (b->bmp) DeleteObject(b->bmp);
    memset(b, 0, sizeof *b);
}

/* copy w x h pixels at (x, y) of hdc into a new 32-bit buffer */
static int buf_from_dc(Buf *b, int hdc, int x, int y, int w, int h)
{
    if (!buf_new(b, hdc, w, h)) return 0;
    w32_flush(hdc);
    for (int i = 0; i < w * h; i++) b->px[i] = 0xffffffffu;
    w32_bitblt(b->dc, 0, 0, w, h, hdc, x, y, SRCCOPY);
    return 1;
}

static uint32_t cref_to_px(int32_t c)   /* COLORREF 0x00BBGGRR -> 0x00RRGGBB */
{
    return ((uint32_t)(c & 255) << 16) | ((uint32_t)c & 0xff00u) | (((uint32_t)c >> 16) & 255);
}

/* VB's CInt: round half to even (the default rounding mode) */
static int cint(double v) { return (int)nearbyint(v); }

/* alpha between a1 (at i0) and a2 (at i1), eased by the gradation mode:
 * 0 linear, 1 cosine ease-in/out, 2 arctangent curve; clamped to 0..255 */
static int alpha_interp(int a1, int a2, int i0, int i1, int i, int mode)
{
    double t = i1 != i0 ? (double)(i - i0) / (i1 - i0) : 0;
    if (mode == 1 && t > 0 && t < 1) t = 0.5 * (1 - cos(t * M_PI));
    else if (mode == 2 && t > 0 && t < 1) { double u = 1 - 2 * t; t = 0.5 - atan(u / (1 - u * u)) / M_PI; }
    int p = cint((1 - t) * a1 + t * a2);
    return p < 0 ? 0 : p > 255 ? 255 : p;
}

/* Alpha word as the program packs it (frmAlphaFill's FillAlpha): start alpha in
 * the low byte, end alpha in the second, fill shape in the third.  Shapes:
 *  0 uniform (start alpha)        1/2 left->right        3/4 top->bottom
 *  5/8 top-left->bottom-right     6/7 bottom-left->top-right
 *  9/10 centre column->sides      11/12 centre row->top and bottom
 *  13/14 centre->rectangular bands 15/16 centre->round bands
 * (the second of each pair swaps start and end).  Returns the alpha of the
 * pixel (x, y) of a w x h area, (0, 0) its top-left; -1 for unknown shapes. */
static int shape_alpha(uint32_t packed, int mode, int w, int h, int x, int y)
{
    int a1 = packed & 255, a2 = (packed >> 8) & 255, shape = (packed >> 16) & 255;
    double Wf = w - 1, Hf = h - 1, Wf2 = Wf / 2, Hf2 = Hf / 2;
    if (shape > 16) return -1;
    if (shape == 2 || shape == 4 || shape == 8 || shape == 7 || shape == 10 ||
        shape == 12 || shape == 14 || shape == 16) { int k = a1; a1 = a2; a2 = k; }
    switch (shape) {
    case 0: return a1;
    case 1: case 2: return alpha_interp(a1, a2, 0, cint(Wf), x, mode);
    case 3: case 4: return alpha_interp(a1, a2, 0, cint(Hf), y, mode);
    case 5: case 8: {
        double fx = Wf ? x / Wf : 0, fy = Hf ? y / Hf : 0;
        return alpha_interp(a1, a2, 0, 2000, cint(1000 * (fx + fy)), mode); }
    case 6: case 7: {
        double fx = Wf ? x / Wf : 0, fy = Hf ? cint(Hf - y) / Hf : 0;
        return alpha_interp(a1, a2, 0, 2000, cint(1000 * (fx + fy)), mode); }
    case 9: case 10:
        return alpha_interp(a1, a2, 0, cint(Wf2), cint(x > Wf2 ? x - Wf2 : Wf2 - x), mode);
    case 11: case 12:
        return alpha_interp(a1, a2, 0, cint(Hf2), cint(y > Hf2 ? y - Hf2 : Hf2 - y), mode);
    case 13: case 14: {
        double fx = Wf2 ? fabs(x - Wf2) / Wf2 : 0, fy = Hf2 ? fabs(y - Hf2) / Hf2 : 0;
        return alpha_interp(a1, a2, 0, 1000, cint(1000 * (fx < fy ? fy : fx)), mode); }
    default: {   /* 15, 16 */
        double fx = Wf2 ? (x - Wf2) / Wf2 : 0, fy = Hf2 ? (y - Hf2) / Hf2 : 0;
        return alpha_interp(a1, a2, 0, 2000, cint(1000 * sqrt(fx * fx + fy * fy)), mode); }
    }
}

static uint32_t premul(uint32_t rgb, int a)
{
    uint32_t r = ((rgb >> 16) & 255) * (uint32_t)a / 255, g = ((rgb >> 8) & 255) * (uint32_t)a / 255,
             b = (rgb & 255) * (uint32_t)a / 255;
    return ((uint32_t)a << 24) | (r << 16) | (g << 8) | b;
}

/* Fills (x, y, w, h) of phdc with FillColor, blended with the alpha pattern
 * given by Alpha (see shape_alpha) and eased by nGradationMode.  Nonzero when
 * drawn; 0 lets the VB caller draw the fill itself. */
EXPORT int32_t AlphaBlendFill(int32_t phdc, int32_t x, int32_t y, int32_t w, int32_t h,
                              int32_t Alpha, int32_t FillColor, int32_t nGradationMode)
{
    if (w <= 0 || h <= 0) return 1;
    uint32_t packed = (uint32_t)Alpha, rgb = cref_to_px(FillColor);
    int shape = (packed >> 16) & 255;
    if (shape > 16) return 1;            /* unknown shape: nothing to draw */
    int tw = w < TILE ? w : TILE, th = h < TILE ? h : TILE;
    Buf b;
    if (!buf_new(&b, phdc, tw, th)) return 0;
    int ok = 1;
    for (int ty = 0; ty < h && ok; ty += TILE) {
        int bh = h - ty < TILE ? h - ty : TILE;
        for (int tx = 0; tx < w && ok; tx += TILE) {
            int bw = w - tx < TILE ? w - tx : TILE;
            for (int j = 0; j < bh; j++) {
                uint32_t *row = b.px + (size_t)j * b.w;
                for (int i = 0; i < bw; i++) {
                    int a = shape_alpha(packed, nGradationMode, w, h, tx + i, ty + j);
                    row[i] = premul(rgb, a < 0 ? 0 : a);
                }
            }
            ok = AlphaBlend(phdc, x + tx, y + ty, bw, bh, b.dc, 0, 0, bw, bh, BLEND_PERPIXEL) != 0;
        }
    }
    buf_free(&b);
    return ok;
}

/* StretchBlt of (X2, Y2, W2, H2) of hdc2 onto (X1, Y1, W1, H1) of hdc1 that
 * smooths the picture (area average over the source pixels each target pixel
 * covers, or bilinear when enlarging) but keeps TransparentColor exact: a
 * target pixel whose nearest source pixel has that colour gets it unchanged,
 * and transparent pixels never mix into their neighbours; so a following
 * TransparentBlt drops exactly the transparent parts.  -1: no such colour. */
EXPORT int32_t StretchBltEx(int32_t hdc1, int32_t X1, int32_t Y1, int32_t W1, int32_t H1,
                            int32_t hdc2, int32_t X2, int32_t Y2, int32_t W2, int32_t H2,
                            int32_t TransparentColor)
{
    if (W1 == 0 || H1 == 0 || W2 == 0 || H2 == 0) return 1;
    int flipx = (W1 < 0) != (W2 < 0), flipy = (H1 < 0) != (H2 < 0);
    if (W1 < 0) { X1 += W1; W1 = -W1; }
    if (H1 < 0) { Y1 += H1; H1 = -H1; }
    if (W2 < 0) { X2 += W2; W2 = -W2; }
    if (H2 < 0) { Y2 += H2; H2 = -H2; }
    Buf s, d;
    if (!buf_from_dc(&s, hdc2, X2, Y2, W2, H2)) return 0;
    if (!buf_new(&d, hdc1, W1, H1)) { buf_free(&s); return 0; }
    int keyed = TransparentColor != -1;
    uint32_t key = cref_to_px(TransparentColor);
    double kx = (double)W2 / W1, ky = (double)H2 / H1;
    for (int j = 0; j < H1; j++) {
        int jj = flipy ? H1 - 1 - j : j;
        for (int i = 0; i < W1; i++) {
            int ii = flipx ? W1 - 1 - i : i;
            double cx = (ii + 0.5) * kx, cy = (jj + 0.5) * ky;   /* centre in source */
            int nx = (int)cx, ny = (int)cy;
            if (nx >= W2) nx = W2 - 1;
            if (ny >= H2) ny = H2 - 1;
            uint32_t near = s.px[(size_t)ny * W2 + nx] & 0xffffffu;
            if (keyed && near == key) { d.px[(size_t)j * W1 + i] = 0xff000000u | key; continue; }
            /* footprint: the covered source area, at least one pixel wide */
            double x0 = ii * kx, x1 = (ii + 1) * kx, y0 = jj * ky, y1 = (jj + 1) * ky;
            if (kx < 1) { x0 = cx - 0.5; x1 = cx + 0.5; }
            if (ky < 1) { y0 = cy - 0.5; y1 = cy + 0.5; }
            double sr = 0, sg = 0, sb = 0, sw = 0;
            for (int py = (int)floor(y0); py < (int)ceil(y1); py++) {
                double wy = fmin(y1, py + 1) - fmax(y0, py);
                int qy = py < 0 ? 0 : py >= H2 ? H2 - 1 : py;
                if (wy <= 0) continue;
                for (int px = (int)floor(x0); px < (int)ceil(x1); px++) {
                    double wx = fmin(x1, px + 1) - fmax(x0, px);
                    int qx = px < 0 ? 0 : px >= W2 ? W2 - 1 : px;
                    if (wx <= 0) continue;
                    uint32_t v = s.px[(size_t)qy * W2 + qx] & 0xffffffu;
                    if (keyed && v == key) continue;
                    double wt = wx * wy;
                    sr += wt * ((v >> 16) & 255); sg += wt * ((v >> 8) & 255); sb += wt * (v & 255);
                    sw += wt;
                }
            }
            uint32_t out = near;
            if (sw > 0) {
                out = ((uint32_t)lround(sr / sw) << 16) | ((uint32_t)lround(sg / sw) << 8) | (uint32_t)lround(sb / sw);
                if (keyed && out == key) out ^= 1;   /* a mix must not become the key */
            }
            d.px[(size_t)j * W1 + i] = 0xff000000u | out;
        }
    }
    int ok = w32_bitblt(hdc1, X1, Y1, W1, H1, d.dc, 0, 0, SRCCOPY) != 0;
    buf_free(&d); buf_free(&s);
    return ok;
}

/* Draws nWidth x nHeight of SrcDC at (SrcX, SrcY) onto DstDC at (DstX, DstY),
 * each pixel blended with the alpha that the packed Alpha word (shape and
 * start/end alphas, see shape_alpha; linear) gives it, and pixels of
 * TransparentColor left out (-1: none).  Returns nonzero when drawn. */
EXPORT int64_t TransparentAlphaEx(int32_t DstDC, int32_t DstX, int32_t DstY, int32_t nWidth, int32_t nHeight,
                                  int32_t SrcDC, int32_t SrcX, int32_t SrcY, int32_t TransparentColor, int32_t Alpha)
{
    if (nWidth <= 0 || nHeight <= 0) return 1;
    uint32_t packed = (uint32_t)Alpha;
    if (((packed >> 16) & 255) > 16) return 1;
    Buf s;
    if (!buf_from_dc(&s, SrcDC, SrcX, SrcY, nWidth, nHeight)) return 0;
    int keyed = TransparentColor != -1;
    uint32_t key = cref_to_px(TransparentColor);
    for (int j = 0; j < nHeight; j++)
        for (int i = 0; i < nWidth; i++) {
            uint32_t *p = s.px + (size_t)j * nWidth + i, v = *p & 0xffffffu;
            int a = keyed && v == key ? 0 : shape_alpha(packed, 0, nWidth, nHeight, i, j);
            *p = premul(v, a);
        }
    int ok = AlphaBlend(DstDC, DstX, DstY, nWidth, nHeight, s.dc, 0, 0, nWidth, nHeight, BLEND_PERPIXEL) != 0;
    buf_free(&s);
    return ok;
}

/* Perspective correction: fills (x1, y1, w1, h1) of hDC1 with the
 * quadrilateral of hDC2 whose corners are (u1,v1) (u2,v2) (u3,v3) (u4,v4),
 * mapped projectively onto the rectangle's top-left, bottom-left,
 * bottom-right and top-right corners (the order in which the crop frame of
 * frmMain.mmCreateRange lists them: (minx,miny) (minx,maxy) (maxx,maxy) (maxx,miny)).
 * sm = 0 samples bilinearly, other values take the nearest pixel.  Points
 * outside the source come out white.  Nonzero on success, 0 when out of
 * memory. */
EXPORT int32_t RectTransform2(int32_t hDC1, int32_t x1, int32_t y1, int32_t w1, int32_t h1,
                              int32_t hDC2, int32_t u1, int32_t v1, int32_t u2, int32_t v2,
                              int32_t u3, int32_t v3, int32_t u4, int32_t v4, int32_t sm)
{
    if (w1 <= 0 || h1 <= 0) return 0;
    /* the source bitmap: the quad's bounding box is enough */
    int minx = u1, maxx = u1, miny = v1, maxy = v1;
    int qu[4] = { u1, u4, u3, u2 }, qv[4] = { v1, v4, v3, v2 };   /* unit square (0,0) (1,0) (1,1) (0,1) */
    for (int k = 1; k < 4; k++) {
        if (qu[k] < minx) minx = qu[k];
        if (qu[k] > maxx) maxx = qu[k];
        if (qv[k] < miny) miny = qv[k];
        if (qv[k] > maxy) maxy = qv[k];
    }
    W32Surface sf;
    if (w32_dc_surface(hDC2, &sf)) {   /* never read past the source bitmap */
        if (minx < 0) minx = 0;
        if (miny < 0) miny = 0;
        if (maxx > sf.width - 1) maxx = sf.width - 1;
        if (maxy > sf.height - 1) maxy = sf.height - 1;
    }
    int sw = maxx - minx + 1, sh = maxy - miny + 1;
    Buf s = { 0 }, d;
    int have_src = sw > 0 && sh > 0 && buf_from_dc(&s, hDC2, minx, miny, sw, sh);
    if (!buf_new(&d, hDC1, w1, h1)) { buf_free(&s); return 0; }
    /* square -> quad projective map (x = (a u + b v + c) / (g u + h v + 1), ...) */
    double X[4], Y[4];
    for (int k = 0; k < 4; k++) { X[k] = qu[k]; Y[k] = qv[k]; }
    double sx = X[0] - X[1] + X[2] - X[3], sy = Y[0] - Y[1] + Y[2] - Y[3];
    double a, b, c, dd, e, f, g = 0, hh = 0;
    double dx1 = X[1] - X[2], dx2 = X[3] - X[2], dy1 = Y[1] - Y[2], dy2 = Y[3] - Y[2];
    double det = dx1 * dy2 - dx2 * dy1;
    if ((sx == 0 && sy == 0) || fabs(det) < 1e-12) {   /* parallelogram: affine */
        a = X[1] - X[0]; b = X[3] - X[0]; c = X[0];
        dd = Y[1] - Y[0]; e = Y[3] - Y[0]; f = Y[0];
    } else {
        g = (sx * dy2 - dx2 * sy) / det;
        hh = (dx1 * sy - sx * dy1) / det;
        a = X[1] - X[0] + g * X[1]; b = X[3] - X[0] + hh * X[3]; c = X[0];
        dd = Y[1] - Y[0] + g * Y[1]; e = Y[3] - Y[0] + hh * Y[3]; f = Y[0];
    }
    for (int j = 0; j < h1; j++) {
        double v = (j + 0.5) / h1;
        for (int i = 0; i < w1; i++) {
            double u = (i + 0.5) / w1, q = g * u + hh * v + 1;
            uint32_t out = 0xffffffu;
            if (have_src && fabs(q) > 1e-12) {
                double px = (a * u + b * v + c) / q - minx, py = (dd * u + e * v + f) / q - miny;
                if (sm) {
                    int ix = (int)floor(px), iy = (int)floor(py);
                    if (ix >= 0 && iy >= 0 && ix < sw && iy < sh) out = s.px[(size_t)iy * sw + ix] & 0xffffffu;
                } else {
                    px -= 0.5; py -= 0.5;
                    if (px > -1 && py > -1 && px < sw && py < sh) {
                        int ix = (int)floor(px), iy = (int)floor(py);
                        double fx = px - ix, fy = py - iy, acc[3] = { 0, 0, 0 };
                        for (int k = 0; k < 4; k++) {
                            int qx = ix + (k & 1), qy = iy + (k >> 1);
                            if (qx < 0) qx = 0;
                            if (qy < 0) qy = 0;
                            if (qx >= sw) qx = sw - 1;
                            if (qy >= sh) qy = sh - 1;
                            double wt = ((k & 1) ? fx : 1 - fx) * ((k >> 1) ? fy : 1 - fy);
                            uint32_t pv = s.px[(size_t)qy * sw + qx];
                            acc[0] += wt * ((pv >> 16) & 255); acc[1] += wt * ((pv >> 8) & 255); acc[2] += wt * (pv & 255);
                        }
                        out = ((uint32_t)lround(acc[0]) << 16) | ((uint32_t)lround(acc[1]) << 8) | (uint32_t)lround(acc[2]);
                    }
                }
            }
            d.px[(size_t)j * w1 + i] = 0xff000000u | out;
        }
    }
    int ok = w32_bitblt(hDC1, x1, y1, w1, h1, d.dc, 0, 0, SRCCOPY) != 0;
    buf_free(&d); buf_free(&s);
    return ok;
}
