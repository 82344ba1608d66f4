/*
 * Stand-in for imgctl.dll, a third-party Windows image library (file/memory
 * image -> DIB handle, DIB edits, DIB -> BMP/PNG/JPEG/GIF files) that is not
 * available on Linux.  Only the entry points that src/ calls are here
 * (see src/imgctl.vb and its callers in MfPicture.vb, StdPictureCreator.vb,
 * My/MyApplication.vb).  Decoding and encoding are handed on to libgdiplus
 * (loaded with dlopen at run time); the pixel edits are done here.
 *
 * A DIB handle is a small positive integer naming a 32-bit top-down BGRA
 * pixel buffer held by this library.  Coordinates given to PixelDIB/CutDIB are
 * top-down (row 0 is the top row); -1 in PixelDIB means the last column/row.
 */
#include <stdint.h>
#include <stddef.h>
#include <stdlib.h>
#include <string.h>
#include <stdio.h>
#include <math.h>
#include <dlfcn.h>
#include <unistd.h>

#define EXPORT __attribute__((visibility("default")))

/* error codes as the VB module names them */
#define ICERR_NONE        0
#define ICERR_FILE_OPEN   65537
#define ICERR_FILE_WRITE  65539
#define ICERR_FILE_TYPE   65540
#define ICERR_PARAM_NULL  131073
#define ICERR_PARAM_RANGE 131076
#define ICERR_MEM_ALLOC   196609
#define ICERR_IMG_BITCOUNT 262147
#define ICERR_DIB_NULL    327684
#define ICERR_DIB_AREAOUT 327686

typedef struct {
    int32_t biSize, biWidth, biHeight;
    int16_t biPlanes, biBitCount;
    int32_t biCompression, biSizeImage, biXPelsPerMeter, biYPelsPerMeter, biClrUsed, biClrImportant;
} BIH;

typedef struct { int w, h; uint32_t *px; } Dib;   /* px: w*h, top-down, 0xAARRGGBB */

#define MAXDIB 4096
static Dib *dibs[MAXDIB];
static int lasterr;

static int dib_new(int w, int h)
{
    int i;
    if (w <= 0 || h <= 0) { lasterr = ICERR_PARAM_RANGE; return 0; }
    for (i = 1; i < MAXDIB; i++) if (!dibs[i]) break;
    if (i >= MAXDIB) { lasterr = ICERR_MEM_ALLOC; return 0; }
    Dib *d = calloc(1, sizeof *d);
    if (!d) { lasterr = ICERR_MEM_ALLOC; return 0; }
    d->px = calloc((size_t)w * h, 4);
    if (!d->px) { free(d); lasterr = ICERR_MEM_ALLOC; return 0; }
    d->w = w; d->h = h;
    dibs[i] = d;
    return i;
}
static Dib *dib_get(int h)
{
    if (h <= 0 || h >= MAXDIB || !dibs[h]) { lasterr = ICERR_DIB_NULL; return NULL; }
    return dibs[h];
}
/* replace the pixels of d by (w,h,px) */
static void dib_set(Dib *d, int w, int h, uint32_t *px) { free(d->px); d->w = w; d->h = h; d->px = px; }

/* ---- libgdiplus, loaded at run time ---------------------------------- */
typedef struct { uint32_t d1; uint16_t d2, d3; uint8_t d4[8]; } GUID_;
typedef struct { uint32_t Width, Height; int32_t Stride; int32_t PixelFormat; void *Scan0; uintptr_t Reserved; } BitmapData_;
typedef struct { GUID_ Guid; uint32_t NumberOfValues; uint32_t Type; void *Value; } EncParam_;
typedef struct { uint32_t Count; EncParam_ Parameter[1]; } EncParams_;
typedef struct { uint32_t GdiplusVersion; void *DebugEventCallback; int SuppressBackgroundThread; int SuppressExternalCodecs; } StartupIn_;
typedef struct { int X, Y, Width, Height; } RectI_;
#define PixelFormat32bppARGB 0x26200A

static struct {
    int ok;
    int (*Startup)(uintptr_t *, const StartupIn_ *, void *);
    int (*LoadImageFromFile)(const uint16_t *, void **);
    int (*GetImageType)(void *, int *);
    int (*GetImageWidth)(void *, uint32_t *);
    int (*GetImageHeight)(void *, uint32_t *);
    int (*BitmapLockBits)(void *, const RectI_ *, unsigned, int, BitmapData_ *);
    int (*BitmapUnlockBits)(void *, BitmapData_ *);
    int (*DisposeImage)(void *);
    int (*CreateBitmapFromScan0)(int, int, int, int, void *, void **);
    int (*SaveImageToFile)(void *, const uint16_t *, const GUID_ *, const EncParams_ *);
} G;

static int gdip(void)
{
    static int tried;
    if (tried) return G.ok;
    tried = 1;
    void *h = dlopen("libgdiplus.so.0", RTLD_NOW | RTLD_GLOBAL);
    if (!h) h = dlopen("libgdiplus.so", RTLD_NOW | RTLD_GLOBAL);
    if (!h) return 0;
#define L(f) if (!(*(void **)&G.f = dlsym(h, "Gdip" #f))) return 0;
    L(LoadImageFromFile) L(GetImageType) L(GetImageWidth) L(GetImageHeight) L(BitmapLockBits)
    L(BitmapUnlockBits) L(DisposeImage) L(CreateBitmapFromScan0) L(SaveImageToFile)
#undef L
    *(void **)&G.Startup = dlsym(h, "GdiplusStartup");
    if (G.Startup) {   /* harmless when Mono's System.Drawing already started it */
        uintptr_t tok; StartupIn_ in = {1, NULL, 0, 0};
        G.Startup(&tok, &in, NULL);
    }
    G.ok = 1;
    return 1;
}

/* UTF-8 (how Mono hands a Declare'd String) -> NUL-terminated UTF-16 */
static uint16_t *wide(const char *s)
{
    size_t n = strlen(s), j = 0;
    uint16_t *w = malloc((n + 1) * 2 * sizeof *w);
    const unsigned char *p = (const unsigned char *)s;
    while (*p) {
        uint32_t c = *p++;
        if (c >= 0xF0 && p[0] && p[1] && p[2]) { c = ((c & 7) << 18) | ((p[0] & 63) << 12) | ((p[1] & 63) << 6) | (p[2] & 63); p += 3; }
        else if (c >= 0xE0 && p[0] && p[1]) { c = ((c & 15) << 12) | ((p[0] & 63) << 6) | (p[1] & 63); p += 2; }
        else if (c >= 0xC0 && p[0]) { c = ((c & 31) << 6) | (p[0] & 63); p += 1; }
        if (c >= 0x10000) { c -= 0x10000; w[j++] = 0xD800 | (c >> 10); w[j++] = 0xDC00 | (c & 0x3FF); }
        else w[j++] = (uint16_t)c;
    }
    w[j] = 0;
    return w;
}

static int load_file(const char *fn)
{
    void *img = NULL;
    int type = 0, hd = 0;
    uint32_t w = 0, h = 0;
    if (!fn || !*fn) { lasterr = ICERR_PARAM_NULL; return 0; }
    if (access(fn, R_OK) != 0) { lasterr = ICERR_FILE_OPEN; return 0; }
    if (!gdip()) { lasterr = ICERR_FILE_TYPE; return 0; }
    uint16_t *wf = wide(fn);
    int st = G.LoadImageFromFile(wf, &img);
    free(wf);
    if (st != 0 || !img) { lasterr = ICERR_FILE_TYPE; return 0; }
    G.GetImageType(img, &type);
    G.GetImageWidth(img, &w);
    G.GetImageHeight(img, &h);
    if (type != 1 /* ImageTypeBitmap */ || !w || !h) { G.DisposeImage(img); lasterr = ICERR_FILE_TYPE; return 0; }
    RectI_ r = {0, 0, (int)w, (int)h};
    /* libgdiplus's BitmapData carries private fields after the public ones */
    union { BitmapData_ bd; char room[512]; } u;
    memset(&u, 0, sizeof u);
    BitmapData_ *bdp = &u.bd;
#define bd (*bdp)
    if (G.BitmapLockBits(img, &r, 1 /* read */, PixelFormat32bppARGB, &bd) == 0) {
        hd = dib_new(w, h);
        if (hd) {
            Dib *d = dibs[hd];
            for (uint32_t y = 0; y < h; y++)
                memcpy(d->px + (size_t)y * w, (char *)bd.Scan0 + (ptrdiff_t)y * bd.Stride, (size_t)w * 4);
        }
        G.BitmapUnlockBits(img, &bd);
    } else lasterr = ICERR_FILE_TYPE;
#undef bd
    G.DisposeImage(img);
    return hd;
}

static const GUID_ CLSID_BMP = {0x557cf400, 0x1a04, 0x11d3, {0x9a, 0x73, 0x00, 0x00, 0xf8, 0x1e, 0xf3, 0x2e}};
static const GUID_ CLSID_JPG = {0x557cf401, 0x1a04, 0x11d3, {0x9a, 0x73, 0x00, 0x00, 0xf8, 0x1e, 0xf3, 0x2e}};
static const GUID_ CLSID_GIF = {0x557cf402, 0x1a04, 0x11d3, {0x9a, 0x73, 0x00, 0x00, 0xf8, 0x1e, 0xf3, 0x2e}};
static const GUID_ CLSID_PNG = {0x557cf406, 0x1a04, 0x11d3, {0x9a, 0x73, 0x00, 0x00, 0xf8, 0x1e, 0xf3, 0x2e}};
static const GUID_ EncoderQuality = {0x1d5be4b5, 0xfa4a, 0x452d, {0x9c, 0xdd, 0x5d, 0xb3, 0x51, 0x05, 0xe7, 0xeb}};

static int save_file(const char *fn, int hdib, const GUID_ *clsid, int quality, int opaque)
{
    Dib *d = dib_get(hdib);
    void *bmp = NULL;
    if (!d) return 0;
    if (!fn || !*fn) { lasterr = ICERR_PARAM_NULL; return 0; }
    if (!gdip()) { lasterr = ICERR_FILE_WRITE; return 0; }
    uint32_t *px = d->px, *tmp = NULL;
    if (opaque) {     /* BMP/JPEG/GIF hold no alpha: flatten onto white */
        tmp = malloc((size_t)d->w * d->h * 4);
        if (!tmp) { lasterr = ICERR_MEM_ALLOC; return 0; }
        for (size_t i = 0; i < (size_t)d->w * d->h; i++) {
            uint32_t c = px[i], a = c >> 24, out = 0xFF000000u;
            for (int s = 0; s < 24; s += 8) {
                uint32_t v = (c >> s) & 255;
                out |= ((v * a + 255 * (255 - a) + 127) / 255) << s;
            }
            tmp[i] = out;
        }
        px = tmp;
    }
    int ok = 0;
    if (G.CreateBitmapFromScan0(d->w, d->h, d->w * 4, PixelFormat32bppARGB, px, &bmp) == 0 && bmp) {
        uint16_t *wf = wide(fn);
        EncParams_ ep;
        uint32_t q = (uint32_t)(quality < 1 ? 1 : quality > 100 ? 100 : quality);
        ep.Count = 1;
        ep.Parameter[0].Guid = EncoderQuality;
        ep.Parameter[0].NumberOfValues = 1;
        ep.Parameter[0].Type = 4;  /* EncoderParameterValueTypeLong */
        ep.Parameter[0].Value = &q;
        unlink(fn);
        ok = G.SaveImageToFile(bmp, wf, clsid, quality > 0 ? &ep : NULL) == 0;
        free(wf);
        G.DisposeImage(bmp);
    }
    free(tmp);
    if (!ok) lasterr = ICERR_FILE_WRITE;
    return ok;
}

/* ---- version / errors ------------------------------------------------ */
EXPORT int16_t ImgctlVersion(void) { return 124; }
EXPORT int16_t ImgctlBeta(void) { return 0; }
EXPORT int32_t ImgctlError(void) { return lasterr; }
EXPORT void ImgctlErrorClear(void) { lasterr = ICERR_NONE; }

/* ---- type sniffing --------------------------------------------------- */
static int sniff(const unsigned char *b, int32_t n)
{
    /* n < 0 (BUFSIZE_ENOUGH) means the buffer holds the whole file */
    if (n >= 0 && n < 4) return 0;
    if (b[0] == 'B' && b[1] == 'M') return 1;
    if (b[0] == 0xFF && b[1] == 0xD8) return 2;
    if (b[0] == 0x89 && b[1] == 'P' && b[2] == 'N' && b[3] == 'G') return 3;
    if (b[0] == 'G' && b[1] == 'I' && b[2] == 'F') return 4;
    if ((b[0] == 'I' && b[1] == 'I' && b[2] == 42) || (b[0] == 'M' && b[1] == 'M' && b[3] == 42)) return 5;
    if (b[0] == 10 && b[2] == 1) return 8;   /* PCX */
    return 0;
}

EXPORT int32_t GetImageMType(const unsigned char *pBuffer, int32_t dwBufSize, int32_t *pdwFlag)
{
    if (!pBuffer) { lasterr = ICERR_PARAM_NULL; return 0xFFFFFF; }
    if (pdwFlag) *pdwFlag = 0;
    return sniff(pBuffer, dwBufSize);
}

/* ---- image -> DIB ---------------------------------------------------- */
EXPORT int32_t ToDIB(const char *lpImageFile) { return load_file(lpImageFile); }

EXPORT int32_t MtoDIB(const unsigned char *pBuffer, int32_t dwBufSize)
{
    char tmpl[] = "/tmp/imgctlXXXXXX";
    if (!pBuffer || dwBufSize <= 0) { lasterr = ICERR_PARAM_NULL; return 0; }
    if (!sniff(pBuffer, dwBufSize)) { lasterr = ICERR_FILE_TYPE; return 0; }
    int fd = mkstemp(tmpl);
    if (fd < 0) { lasterr = ICERR_FILE_OPEN; return 0; }
    ssize_t done = 0;
    while (done < dwBufSize) {
        ssize_t k = write(fd, pBuffer + done, dwBufSize - done);
        if (k <= 0) break;
        done += k;
    }
    close(fd);
    int h = done == dwBufSize ? load_file(tmpl) : 0;
    unlink(tmpl);
    return h;
}

/* pbmi: BITMAPINFOHEADER followed by the colour table; pvData: the bits */
EXPORT int32_t CreateDIB(const BIH *pbmi, const unsigned char *pvData)
{
    if (!pbmi || !pvData) { lasterr = ICERR_PARAM_NULL; return 0; }
    int w = pbmi->biWidth, h = pbmi->biHeight, bpp = pbmi->biBitCount, topdown = h < 0;
    if (topdown) h = -h;
    if (pbmi->biCompression != 0 && !(pbmi->biCompression == 3 && (bpp == 32 || bpp == 16))) { lasterr = ICERR_IMG_BITCOUNT; return 0; }
    if (bpp != 1 && bpp != 4 && bpp != 8 && bpp != 16 && bpp != 24 && bpp != 32) { lasterr = ICERR_IMG_BITCOUNT; return 0; }
    int hd = dib_new(w, h);
    if (!hd) return 0;
    Dib *d = dibs[hd];
    const unsigned char *pal = (const unsigned char *)pbmi + (pbmi->biSize ? pbmi->biSize : 40);
    size_t stride = (((size_t)w * bpp + 31) / 32) * 4;
    for (int y = 0; y < h; y++) {
        const unsigned char *row = pvData + stride * (topdown ? y : h - 1 - y);
        uint32_t *out = d->px + (size_t)y * w;
        for (int x = 0; x < w; x++) {
            uint32_t c;
            if (bpp == 32) c = 0xFF000000u | (row[x * 4 + 2] << 16) | (row[x * 4 + 1] << 8) | row[x * 4];
            else if (bpp == 24) c = 0xFF000000u | (row[x * 3 + 2] << 16) | (row[x * 3 + 1] << 8) | row[x * 3];
            else if (bpp == 16) {
                unsigned v = row[x * 2] | (row[x * 2 + 1] << 8);
                unsigned r = (v >> 10) & 31, g = (v >> 5) & 31, b = v & 31;
                c = 0xFF000000u | ((r * 255 / 31) << 16) | ((g * 255 / 31) << 8) | (b * 255 / 31);
            } else {
                int idx;
                if (bpp == 8) idx = row[x];
                else if (bpp == 4) idx = (row[x / 2] >> (x & 1 ? 0 : 4)) & 15;
                else idx = (row[x / 8] >> (7 - (x & 7))) & 1;
                const unsigned char *q = pal + idx * 4;
                c = 0xFF000000u | (q[2] << 16) | (q[1] << 8) | q[0];
            }
            out[x] = c;
        }
    }
    return hd;
}

EXPORT int32_t DeleteDIB(int32_t hDIB)
{
    Dib *d = dib_get(hDIB);
    if (!d) return 0;
    free(d->px); free(d);
    dibs[hDIB] = NULL;
    return 1;
}

EXPORT int32_t HeadDIB(int32_t hDIB, BIH *p)
{
    Dib *d = dib_get(hDIB);
    if (!d || !p) return 0;
    memset(p, 0, sizeof *p);
    p->biSize = 40; p->biWidth = d->w; p->biHeight = d->h;
    p->biPlanes = 1; p->biBitCount = 32; p->biCompression = 0;
    p->biSizeImage = d->w * d->h * 4;
    p->biXPelsPerMeter = p->biYPelsPerMeter = 3780;   /* 96 dpi */
    return 1;
}

static uint32_t to_colorref(uint32_t c) { return ((c & 0xFF) << 16) | (c & 0xFF00) | ((c >> 16) & 0xFF); }
static uint32_t from_colorref(uint32_t c) { return 0xFF000000u | ((c & 0xFF) << 16) | (c & 0xFF00) | ((c >> 16) & 0xFF); }

EXPORT int32_t PixelDIB(int32_t hDIB, int32_t x, int32_t y)
{
    Dib *d = dib_get(hDIB);
    if (!d) return -1;
    if (x < 0) x = d->w + x;   /* -1 = last column */
    if (y < 0) y = d->h + y;
    if (x < 0 || y < 0 || x >= d->w || y >= d->h) { lasterr = ICERR_DIB_AREAOUT; return -1; }
    return (int32_t)to_colorref(d->px[(size_t)y * d->w + x]);
}

/* new DIB from the area (x,y,|w|,|h|); negative width/height mirror it */
EXPORT int32_t CutDIB(int32_t hDIB, int32_t lX, int32_t lY, int32_t lWidth, int32_t lHeight)
{
    Dib *s = dib_get(hDIB);
    if (!s) return 0;
    int fx = lWidth < 0, fy = lHeight < 0;
    int w = abs(lWidth), h = abs(lHeight);
    if (w == 0) w = s->w - lX;
    if (h == 0) h = s->h - lY;
    if (lX < 0) { w += lX; lX = 0; }
    if (lY < 0) { h += lY; lY = 0; }
    if (lX + w > s->w) w = s->w - lX;
    if (lY + h > s->h) h = s->h - lY;
    if (w <= 0 || h <= 0) { lasterr = ICERR_DIB_AREAOUT; return 0; }
    int hd = dib_new(w, h);
    if (!hd) return 0;
    Dib *d = dibs[hd];
    for (int y = 0; y < h; y++)
        for (int x = 0; x < w; x++)
            d->px[(size_t)(fy ? h - 1 - y : y) * w + (fx ? w - 1 - x : x)] = s->px[(size_t)(lY + y) * s->w + lX + x];
    return hd;
}

/* turn by 90, 180 or 270 degrees clockwise, in place */
EXPORT int32_t TurnDIB(int32_t hDIB, int32_t iTurnType)
{
    Dib *d = dib_get(hDIB);
    if (!d) return 0;
    int t = ((iTurnType % 360) + 360) % 360;
    if (t == 0) return 1;
    if (t != 90 && t != 180 && t != 270) { lasterr = ICERR_PARAM_RANGE; return 0; }
    int w = d->w, h = d->h, nw = t == 180 ? w : h, nh = t == 180 ? h : w;
    uint32_t *n = malloc((size_t)w * h * 4);
    if (!n) { lasterr = ICERR_MEM_ALLOC; return 0; }
    for (int y = 0; y < h; y++)
        for (int x = 0; x < w; x++) {
            int X, Y;
            if (t == 90) { X = h - 1 - y; Y = x; }
            else if (t == 180) { X = w - 1 - x; Y = h - 1 - y; }
            else { X = y; Y = w - 1 - x; }
            n[(size_t)Y * nw + X] = d->px[(size_t)y * w + x];
        }
    dib_set(d, nw, nh, n);
    return 1;
}

static uint32_t sample(const Dib *d, double fx, double fy, uint32_t back, int *inside)
{
    /* bilinear sample at pixel-centre coordinates; outside -> back */
    fx -= 0.5; fy -= 0.5;
    int x0 = (int)floor(fx), y0 = (int)floor(fy);
    double ax = fx - x0, ay = fy - y0;
    double acc[4] = {0, 0, 0, 0}, wsum = 0;
    *inside = 0;
    for (int j = 0; j < 2; j++)
        for (int i = 0; i < 2; i++) {
            double wt = (i ? ax : 1 - ax) * (j ? ay : 1 - ay);
            if (wt <= 0) continue;
            int X = x0 + i, Y = y0 + j;
            uint32_t c;
            if (X < 0 || Y < 0 || X >= d->w || Y >= d->h) c = back;
            else { c = d->px[(size_t)Y * d->w + X]; (*inside)++; }
            for (int k = 0; k < 4; k++) acc[k] += wt * ((c >> (8 * k)) & 255);
            wsum += wt;
        }
    if (wsum <= 0) return back;
    uint32_t out = 0;
    for (int k = 0; k < 4; k++) {
        int v = (int)(acc[k] / wsum + 0.5);
        out |= (uint32_t)(v < 0 ? 0 : v > 255 ? 255 : v) << (8 * k);
    }
    return out;
}

/* turn by lAngle/1000 degrees clockwise; the result is the bounding box,
   filled with clrBack (COLORREF) where no source pixel falls */
EXPORT int32_t TurnDIBex(int32_t hDIB, int32_t lAngle, int32_t clrBack)
{
    Dib *d = dib_get(hDIB);
    if (!d) return 0;
    double a = lAngle / 1000.0 * M_PI / 180.0, c = cos(a), s = sin(a);
    int w = d->w, h = d->h;
    int nw = (int)ceil(fabs(w * c) + fabs(h * s) - 1e-6), nh = (int)ceil(fabs(w * s) + fabs(h * c) - 1e-6);
    if (nw < 1) nw = 1;
    if (nh < 1) nh = 1;
    uint32_t *n = malloc((size_t)nw * nh * 4), back = from_colorref((uint32_t)clrBack);
    if (!n) { lasterr = ICERR_MEM_ALLOC; return 0; }
    for (int y = 0; y < nh; y++)
        for (int x = 0; x < nw; x++) {
            /* y axis points down, so a clockwise turn on screen is the usual
               mathematical rotation; invert it to find the source point */
            double dx = x + 0.5 - nw / 2.0, dy = y + 0.5 - nh / 2.0;
            double sx = c * dx + s * dy + w / 2.0, sy = -s * dx + c * dy + h / 2.0;
            int in;
            n[(size_t)y * nw + x] = sample(d, sx, sy, back, &in);
        }
    dib_set(d, nw, nh, n);
    return 1;
}

/* resize in place; 0 keeps that side, -1 keeps the aspect ratio */
EXPORT int32_t ResizeDIB(int32_t hDIB, int32_t lWidth, int32_t lHeight)
{
    Dib *d = dib_get(hDIB);
    if (!d) return 0;
    int w = lWidth, h = lHeight;
    if (w < 0 && h < 0) return 1;
    if (w == 0) w = d->w;
    if (h == 0) h = d->h;
    if (w < 0) w = (int)((double)d->w * h / d->h + 0.5);
    if (h < 0) h = (int)((double)d->h * w / d->w + 0.5);
    if (w < 1) w = 1;
    if (h < 1) h = 1;
    uint32_t *n = malloc((size_t)w * h * 4);
    if (!n) { lasterr = ICERR_MEM_ALLOC; return 0; }
    double kx = (double)d->w / w, ky = (double)d->h / h;
    for (int y = 0; y < h; y++)
        for (int x = 0; x < w; x++) {
            if (kx > 1 || ky > 1) {   /* shrinking: average the covered block */
                int x0 = (int)(x * kx), x1 = (int)((x + 1) * kx), y0 = (int)(y * ky), y1 = (int)((y + 1) * ky);
                if (x1 <= x0) x1 = x0 + 1;
                if (y1 <= y0) y1 = y0 + 1;
                if (x1 > d->w) x1 = d->w;
                if (y1 > d->h) y1 = d->h;
                unsigned long acc[4] = {0, 0, 0, 0}, cnt = 0;
                for (int Y = y0; Y < y1; Y++)
                    for (int X = x0; X < x1; X++, cnt++)
                        for (int k = 0; k < 4; k++) acc[k] += (d->px[(size_t)Y * d->w + X] >> (8 * k)) & 255;
                uint32_t o = 0;
                for (int k = 0; k < 4; k++) o |= (uint32_t)((acc[k] + cnt / 2) / (cnt ? cnt : 1)) << (8 * k);
                n[(size_t)y * w + x] = o;
            } else {
                double sx = (x + 0.5) * kx, sy = (y + 0.5) * ky;
                if (sx < 0.5) sx = 0.5;
                if (sy < 0.5) sy = 0.5;
                if (sx > d->w - 0.5) sx = d->w - 0.5;
                if (sy > d->h - 0.5) sy = d->h - 0.5;
                int in;
                n[(size_t)y * w + x] = sample(d, sx, sy, 0, &in);
            }
        }
    dib_set(d, w, h, n);
    return 1;
}

/* towards grey; wStrength 0 (none) .. 255 (fully grey) */
EXPORT int32_t GrayDIB(int32_t hDIB, int16_t wStrength)
{
    Dib *d = dib_get(hDIB);
    if (!d) return 0;
    int k = wStrength < 0 ? 0 : wStrength > 255 ? 255 : wStrength;
    for (size_t i = 0; i < (size_t)d->w * d->h; i++) {
        uint32_t c = d->px[i];
        int r = (c >> 16) & 255, g = (c >> 8) & 255, b = c & 255;
        int y = (299 * r + 587 * g + 114 * b + 500) / 1000;
        r += (y - r) * k / 255; g += (y - g) * k / 255; b += (y - b) * k / 255;
        d->px[i] = (c & 0xFF000000u) | (r << 16) | (g << 8) | b;
    }
    return 1;
}

/* contrast per channel: 1..255 raises, -1..-255 lowers */
static int contrast(int v, int k)
{
    double f;
    if (k >= 0) f = k >= 255 ? 255.0 : 255.0 / (255 - k);
    else f = (255.0 + k) / 255.0;
    double r = (v - 127.5) * f + 127.5;
    return r < 0 ? 0 : r > 255 ? 255 : (int)(r + 0.5);
}
EXPORT int32_t ContrastDIB(int32_t hDIB, int16_t rStr, int16_t gStr, int16_t bStr)
{
    Dib *d = dib_get(hDIB);
    if (!d) return 0;
    if (rStr < -255 || rStr > 255 || gStr < -255 || gStr > 255 || bStr < -255 || bStr > 255) { lasterr = ICERR_PARAM_RANGE; return 0; }
    unsigned char tr[256], tg[256], tb[256];
    for (int v = 0; v < 256; v++) { tr[v] = contrast(v, rStr); tg[v] = contrast(v, gStr); tb[v] = contrast(v, bStr); }
    for (size_t i = 0; i < (size_t)d->w * d->h; i++) {
        uint32_t c = d->px[i];
        d->px[i] = (c & 0xFF000000u) | (tr[(c >> 16) & 255] << 16) | (tg[(c >> 8) & 255] << 8) | tb[c & 255];
    }
    return 1;
}

typedef struct { int32_t colBefore, colAfter; } REPAINTINFO;
EXPORT int32_t RepaintDIB(int32_t hDIB, const REPAINTINFO *repis, int32_t n)
{
    Dib *d = dib_get(hDIB);
    if (!d) return 0;
    if (!repis || n <= 0) { lasterr = ICERR_PARAM_NULL; return 0; }
    for (size_t i = 0; i < (size_t)d->w * d->h; i++) {
        uint32_t c = to_colorref(d->px[i]);
        for (int k = 0; k < n; k++)
            if (c == ((uint32_t)repis[k].colBefore & 0xFFFFFF)) {
                d->px[i] = (d->px[i] & 0xFF000000u) | (from_colorref((uint32_t)repis[k].colAfter) & 0xFFFFFF);
                break;
            }
    }
    return 1;
}

/* ---- DIB -> file ----------------------------------------------------- */
EXPORT int32_t DIBtoBMP(const char *f, int32_t hDIB) { return save_file(f, hDIB, &CLSID_BMP, 0, 1); }
EXPORT int32_t DIBtoPNG(const char *f, int32_t hDIB, int32_t bInterlacing) { (void)bInterlacing; return save_file(f, hDIB, &CLSID_PNG, 0, 0); }
EXPORT int32_t DIBtoGIF(const char *f, int32_t hDIB, int32_t bInterlacing) { (void)bInterlacing; return save_file(f, hDIB, &CLSID_GIF, 0, 1); }
EXPORT int32_t DIBtoJPG(const char *f, int32_t hDIB, int32_t iQuality, int32_t bProgression)
{
    (void)bProgression;
    return save_file(f, hDIB, &CLSID_JPG, iQuality <= 0 ? 75 : iQuality, 1);
}
