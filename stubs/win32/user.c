/* user.c - part of libwin32.so: stands for user32 - rectangle helpers, system
 * metrics and colours of a plain 96-dpi 1920x1080 screen, scroll bar info kept
 * per window and bar (and shown as Mono's scroll bars through window.c), the
 * clipboard kept in the process, window properties,
 * screen DCs (GetDC/ReleaseDC), DrawEdge/ScrollDC on DC pixels; DDE (no server is
 * there), menus, carets, cursors and the window calls that window.c does not serve
 * answer as a machine without them. */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include "win32.h"
#include "shared.h"
#include "util.h"
#include "gdi_int.h"

/* ---------- rectangles ---------- */
W32_EXPORT void SetRect(W32RECT *r, int l, int t, int rt, int b) { if (r) { r->left = l; r->top = t; r->right = rt; r->bottom = b; } }
W32_EXPORT int SetRectEmpty(W32RECT *r) { if (!r) return 0; memset(r, 0, sizeof *r); return 1; }
W32_EXPORT int IsRectEmpty(const W32RECT *r) { return !r || r->right <= r->left || r->bottom <= r->top; }
W32_EXPORT int PtInRect(const W32RECT *r, int x, int y) { return r && x >= r->left && x < r->right && y >= r->top && y < r->bottom; }
W32_EXPORT int EqualRect(const W32RECT *a, const W32RECT *b) { return a && b && !memcmp(a, b, sizeof *a); }
W32_EXPORT int OffsetRect(W32RECT *r, int dx, int dy) { if (!r) return 0; r->left += dx; r->right += dx; r->top += dy; r->bottom += dy; return 1; }
W32_EXPORT int InflateRect(W32RECT *r, int dx, int dy) { if (!r) return 0; r->left -= dx; r->right += dx; r->top -= dy; r->bottom += dy; return 1; }
W32_EXPORT int IntersectRect(W32RECT *d, const W32RECT *a, const W32RECT *b)
{
    if (!d || !a || !b) return 0;
    W32RECT r = { a->left > b->left ? a->left : b->left, a->top > b->top ? a->top : b->top,
                  a->right < b->right ? a->right : b->right, a->bottom < b->bottom ? a->bottom : b->bottom };
    if (r.right <= r.left || r.bottom <= r.top) { memset(d, 0, sizeof *d); return 0; }
    *d = r; return 1;
}
W32_EXPORT int UnionRect(W32RECT *d, const W32RECT *a, const W32RECT *b)
{
    if (!d || !a || !b) return 0;
    int ea = IsRectEmpty(a), eb = IsRectEmpty(b);
    if (ea && eb) { memset(d, 0, sizeof *d); return 0; }
    if (ea) { *d = *b; return 1; }
    if (eb) { *d = *a; return 1; }
    W32RECT r = { a->left < b->left ? a->left : b->left, a->top < b->top ? a->top : b->top,
                  a->right > b->right ? a->right : b->right, a->bottom > b->bottom ? a->bottom : b->bottom };
    *d = r; return 1;
}

/* ---------- screen ---------- */
W32_EXPORT int GetSystemMetrics(int i)
{
    switch (i) {
    case 0: case 16: case 78: return 1920;
    case 1: case 79: return 1080;
    case 17: return 1017;
    case 2: case 3: case 9: case 10: case 20: case 21: return 17;
    case 4: return 23;
    case 5: case 6: return 1;
    case 7: case 8: return 3;
    case 11: case 12: case 13: case 14: return 32;
    case 15: return 20;
    case 19: return 1;
    case 28: return 136;
    case 29: return 39;
    case 30: return 36;
    case 31: return 22;
    case 32: case 33: return 4;
    case 36: case 37: case 68: case 69: return 4;
    case 43: return 5;        /* SM_CMOUSEBUTTONS */
    case 45: case 46: return 2;
    case 49: case 50: return 16;
    case 61: return 1936;
    case 62: return 1056;
    case 80: return 1;
    case 92: return 4;
    default: return 0;
    }
}

W32_EXPORT int GetSysColor(int i)
{
    static const uint32_t c[31] = { 0xC8C8C8, 0x000000, 0xD1B499, 0xDBCDBF, 0xF0F0F0, 0xFFFFFF, 0x646464, 0, 0, 0,
        0xB4B4B4, 0xFCF7F4, 0xABABAB, 0xD77800, 0xFFFFFF, 0xF0F0F0, 0xA0A0A0, 0x6D6D6D, 0, 0,
        0xFFFFFF, 0x696969, 0xE3E3E3, 0, 0xE1FFFF, 0xB5B5B5, 0xCC6600, 0xEAD1B9, 0xF2E4D7, 0xFF9933, 0xF0F0F0 };
    return (i >= 0 && i < 31) ? (int)c[i] : 0;
}

W32_EXPORT int GetSysColorBrush(int i)
{
    extern int CreateSolidBrush(COLORREF);
    return CreateSolidBrush((COLORREF)GetSysColor(i));
}

W32_EXPORT int GetDesktopWindow(void) { return 0x10010; }

W32_EXPORT int GetDC(int hwnd)
{
    (void)hwnd;
    W32DC *dc = w32_new_dc(W32_DC);
    W32Bitmap *b = w32_new_bitmap(1, 1, 32, 0);
    if (b) { dc->own_bitmap = w32_alloc(W32_BITMAP, b); dc->s.bitmap = dc->own_bitmap; }
    return dc->handle;
}

W32_EXPORT int ReleaseDC(int hwnd, int hdc)
{
    (void)hwnd;
    W32DC *dc = w32_dc(hdc);
    if (!dc || dc->kind != W32_DC) return 0;
    extern int DeleteDC(int);
    return DeleteDC(hdc);
}

W32_EXPORT int MonitorFromWindow(int hwnd, int flags) { (void)hwnd; (void)flags; return 0x10001; }
W32_EXPORT int GetMonitorInfoA(int hmon, unsigned char *mi)
{
    (void)hmon;
    if (!mi) return 0;
    int32_t *p = (int32_t *)mi;
    int size = p[0];
    p[1] = 0; p[2] = 0; p[3] = 1920; p[4] = 1080;
    p[5] = 0; p[6] = 0; p[7] = 1920; p[8] = 1040;
    p[9] = 1;
    if (size >= 72) strcpy((char *)mi + 40, "\\\\.\\DISPLAY1");
    return 1;
}
W32_EXPORT int EnumDisplaySettingsA(const char *dev, int mode, unsigned char *dm) { (void)dev; (void)mode; (void)dm; return 0; }

/* ---------- scroll bars ---------- */
static W32Scroll *scroll_get(int hwnd, int bar, int create)
{
    for (W32Scroll *s = W32G->scroll; s; s = s->next) if (s->hwnd == hwnd && s->bar == bar) return s;
    if (!create) return NULL;
    W32Scroll *s = calloc(1, sizeof *s);
    s->hwnd = hwnd; s->bar = bar; s->max = 100;
    s->next = W32G->scroll; W32G->scroll = s;
    return s;
}

typedef struct { uint32_t cbSize, fMask; int32_t nMin, nMax; uint32_t nPage; int32_t nPos, nTrackPos; } SCROLLINFO;
void w32_scroll_show(int hwnd, int bar, int min, int max, int page, int pos, int visible, int enabled);   /* window.c */

/* something to scroll: the range is at least a page (or 1) */
static int scrollable(int min, int max, int page) { return max - min >= (page > 0 ? page : 1); }

W32_EXPORT int SetScrollInfo(int hwnd, int bar, const SCROLLINFO *si, int redraw)
{
    (void)redraw;
    if (!si) return 0;
    pthread_mutex_lock(&W32G->lock);
    W32Scroll *s = scroll_get(hwnd, bar, 1);
    if (si->fMask & 1) { s->min = si->nMin; s->max = si->nMax; }
    if (si->fMask & 2) s->page = (int)si->nPage;
    if (si->fMask & 4) s->pos = si->nPos;
    int range = s->max - s->min + 1;
    if (s->page < 0) s->page = 0;
    if (s->page > range) s->page = range;
    int maxpos = s->max - (s->page > 0 ? s->page - 1 : 0);
    if (s->pos > maxpos) s->pos = maxpos;
    if (s->pos < s->min) s->pos = s->min;
    s->track = s->pos;
    int pos = s->pos, min = s->min, max = s->max, page = s->page;
    pthread_mutex_unlock(&W32G->lock);
    /* shown while there is something to scroll (page <= max - min); SIF_DISABLENOSCROLL keeps it shown, disabled */
    int on = scrollable(min, max, page);
    w32_scroll_show(hwnd, bar, min, max, page, pos, on || (si->fMask & 8), on);
    return pos;
}

W32_EXPORT int GetScrollInfo(int hwnd, int bar, SCROLLINFO *si)
{
    if (!si) return 0;
    W32Scroll *s = scroll_get(hwnd, bar, 0);
    if (!s) { s = scroll_get(hwnd, bar, 1); }
    if (si->fMask & 1) { si->nMin = s->min; si->nMax = s->max; }
    if (si->fMask & 2) si->nPage = (uint32_t)s->page;
    if (si->fMask & 4) si->nPos = s->pos;
    if (si->fMask & 0x10) si->nTrackPos = s->track;
    return 1;
}

W32_EXPORT int ShowScrollBar(int hwnd, int bar, int show)
{
    for (int b = 0; b < 2; b++) {
        if (bar != b && bar != 3) continue;     /* SB_HORZ, SB_VERT, SB_BOTH */
        W32Scroll *s = scroll_get(hwnd, b, 1);
        w32_scroll_show(hwnd, b, s->min, s->max, s->page, s->pos, show, scrollable(s->min, s->max, s->page));
    }
    return 1;
}

/* the thumb's place while the user drags it (GetScrollInfo's nTrackPos); from stubs/mono/ScrollBars.vb */
W32_EXPORT void w32_scroll_track(int hwnd, int bar, int pos)
{
    pthread_mutex_lock(&W32G->lock);
    scroll_get(hwnd, bar, 1)->track = pos;
    pthread_mutex_unlock(&W32G->lock);
}

/* ---------- clipboard kept in the process ---------- */
W32_EXPORT int OpenClipboard(int hwnd)
{
    if (W32G->clip_open) return 0;
    W32G->clip_open = 1; W32G->clip_owner = hwnd;
    return 1;
}
W32_EXPORT int CloseClipboard(void) { if (!W32G->clip_open) return 0; W32G->clip_open = 0; return 1; }
W32_EXPORT int EmptyClipboard(void)
{
    if (!W32G->clip_open) return 0;
    while (W32G->clip) { W32Clip *c = W32G->clip; W32G->clip = c->next; free(c); }
    return 1;
}
W32_EXPORT int SetClipboardData(int fmt, int hmem)
{
    if (!W32G->clip_open) return 0;
    W32Clip **pp = &W32G->clip;
    for (; *pp; pp = &(*pp)->next) if ((*pp)->format == fmt) { (*pp)->hmem = hmem; return hmem; }
    W32Clip *c = calloc(1, sizeof *c);
    c->format = fmt; c->hmem = hmem;
    *pp = c;
    return hmem;
}
W32_EXPORT int GetClipboardData(int fmt)
{
    if (!W32G->clip_open) return 0;
    for (W32Clip *c = W32G->clip; c; c = c->next) if (c->format == fmt) return c->hmem;
    return 0;
}
W32_EXPORT int EnumClipboardFormats(int prev)
{
    if (!W32G->clip_open) return 0;
    W32Clip *c = W32G->clip;
    if (prev) { while (c && c->format != prev) c = c->next; if (c) c = c->next; }
    return c ? c->format : 0;
}
W32_EXPORT int IsClipboardFormatAvailable(int fmt)
{
    for (W32Clip *c = W32G->clip; c; c = c->next) if (c->format == fmt) return 1;
    return 0;
}
W32_EXPORT intptr_t GetClipboardOwner(void) { return 0; }
W32_EXPORT int RegisterClipboardFormatA(const char *name)
{
    if (!name) return 0;
    pthread_mutex_lock(&W32G->lock);
    int i;
    for (i = 0; i < 256 && W32G->formats[i]; i++) if (!strcasecmp(W32G->formats[i], name)) break;
    if (i < 256 && !W32G->formats[i]) W32G->formats[i] = strdup(name);
    pthread_mutex_unlock(&W32G->lock);
    return i < 256 ? 0xC100 + i : 0;
}
W32_EXPORT int RegisterClipboardFormat(const char *name) { return RegisterClipboardFormatA(name); }

/* ---------- window properties ---------- */
W32_EXPORT int SetPropA(int hwnd, const char *name, int data)
{
    if (!name) return 0;
    for (W32Prop *p = W32G->props; p; p = p->next)
        if (p->hwnd == hwnd && !strcasecmp(p->name, name)) { p->data = data; return 1; }
    W32Prop *p = calloc(1, sizeof *p);
    p->hwnd = hwnd; p->name = strdup(name); p->data = data; p->next = W32G->props; W32G->props = p;
    return 1;
}
W32_EXPORT int GetPropA(int hwnd, const char *name)
{
    if (!name) return 0;
    for (W32Prop *p = W32G->props; p; p = p->next) if (p->hwnd == hwnd && !strcasecmp(p->name, name)) return p->data;
    return 0;
}
W32_EXPORT int RemovePropA(int hwnd, const char *name)
{
    if (!name) return 0;
    for (W32Prop **pp = &W32G->props; *pp; pp = &(*pp)->next) {
        W32Prop *p = *pp;
        if (p->hwnd == hwnd && !strcasecmp(p->name, name)) { int d = p->data; *pp = p->next; free(p->name); free(p); return d; }
    }
    return 0;
}

/* ---------- drawing helpers of user32 ---------- */
W32_EXPORT int DrawEdge(int hdc, W32RECT *rc, int edge, int flags)
{
    extern int FillRect(int, const W32RECT *, int);
    if (!rc) return 0;
    int outer_light = (edge & 1) != 0, inner_light = (edge & 4) != 0;   /* BDR_RAISEDOUTER / BDR_RAISEDINNER */
    int has_outer = (edge & 3) != 0, has_inner = (edge & 12) != 0;
    W32RECT r = *rc;
    for (int pass = 0; pass < 2; pass++) {
        if ((pass == 0 && !has_outer) || (pass == 1 && !has_inner)) continue;
        int light = pass == 0 ? outer_light : inner_light;
        int tl = light ? (pass == 0 ? 23 : 21) : (pass == 0 ? 17 : 21);   /* COLOR_x + 1 brushes */
        int br = light ? (pass == 0 ? 22 : 17) : (pass == 0 ? 21 : 23);
        if (!light && pass == 1) { tl = 22; br = 21; }
        W32RECT s;
        if (flags & 2) { s = r; s.bottom = s.top + 1; FillRect(hdc, &s, tl); }          /* BF_TOP */
        if (flags & 1) { s = r; s.right = s.left + 1; FillRect(hdc, &s, tl); }         /* BF_LEFT */
        if (flags & 8) { s = r; s.top = s.bottom - 1; FillRect(hdc, &s, br); }         /* BF_BOTTOM */
        if (flags & 4) { s = r; s.left = s.right - 1; FillRect(hdc, &s, br); }         /* BF_RIGHT */
        if (flags & 1) r.left++;
        if (flags & 2) r.top++;
        if (flags & 4) r.right--;
        if (flags & 8) r.bottom--;
    }
    if (flags & 0x800) FillRect(hdc, &r, 16);   /* BF_MIDDLE: COLOR_BTNFACE */
    if (flags & 0x2000) *rc = r;                /* BF_ADJUST */
    return 1;
}

/* scroll the pixels of a DC's rectangle by dx, dy */
W32_EXPORT int ScrollDC(int hdc, int dx, int dy, const W32RECT *scroll, uintptr_t clip, int hrgn, uintptr_t update)
{
    (void)clip; (void)hrgn; (void)update;
    W32DC *dc = w32_dc(hdc);
    W32Bitmap *b = dc ? dc_bitmap(dc) : NULL;
    if (!b || b->stock) return 0;
    W32RECT r = { 0, 0, b->width, b->height };
    if (scroll) r = *scroll;
    if (r.left < 0) r.left = 0;
    if (r.top < 0) r.top = 0;
    if (r.right > b->width) r.right = b->width;
    if (r.bottom > b->height) r.bottom = b->height;
    int w = r.right - r.left, h = r.bottom - r.top;
    if (w <= 0 || h <= 0) return 1;
    uint32_t *tmp = malloc(sizeof(uint32_t) * (size_t)w * (size_t)h);
    for (int y = 0; y < h; y++) for (int x = 0; x < w; x++) tmp[(size_t)y * w + x] = bm_get(b, r.left + x, r.top + y);
    for (int y = 0; y < h; y++) for (int x = 0; x < w; x++) {
        int tx = r.left + x + dx, ty = r.top + y + dy;
        if (tx >= r.left && tx < r.right && ty >= r.top && ty < r.bottom) bm_set(b, tx, ty, tmp[(size_t)y * w + x]);
    }
    free(tmp);
    return 1;
}

/* CopyImage: bitmaps are copied (stretched when a size is given) */
W32_EXPORT int CopyImage(int h, int type, int cx, int cy, int flags)
{
    (void)flags;
    if (type != 0) return 0;
    W32Bitmap *s = w32_get(h, W32_BITMAP);
    if (!s) return 0;
    int w = cx > 0 ? cx : s->width, hh = cy > 0 ? cy : s->height;
    W32Bitmap *d = w32_new_bitmap(w, hh, s->bpp < 8 ? 32 : s->bpp, s->bottom_up);
    if (!d) return 0;
    d->is_dib = s->is_dib;
    for (int y = 0; y < hh; y++) for (int x = 0; x < w; x++)
        bm_set(d, x, y, bm_get(s, (int)((long)x * s->width / w), (int)((long)y * s->height / hh)));
    return w32_alloc(W32_BITMAP, d);
}

/* ---------- windows, input, menus, carets, cursors: nothing of that here (window.c
 * delivers text-box messages, window texts, the window list and the foreground) ---------- */
W32_EXPORT int SendMessage(int hwnd, int msg, intptr_t wp, intptr_t lp) { (void)hwnd; (void)msg; (void)wp; (void)lp; return 0; }
W32_EXPORT int SendMessageW(int hwnd, int msg, intptr_t wp, intptr_t lp) { (void)hwnd; (void)msg; (void)wp; (void)lp; return 0; }
W32_EXPORT void ClientToScreen(int hwnd, W32POINT *p) { (void)hwnd; (void)p; }
W32_EXPORT int GetClientRect(int hwnd, W32RECT *r) { (void)hwnd; if (r) memset(r, 0, sizeof *r); return 0; }
W32_EXPORT int GetWindowRect(int hwnd, W32RECT *r) { (void)hwnd; if (r) memset(r, 0, sizeof *r); return 0; }
W32_EXPORT int ClipCursor(const W32RECT *r) { (void)r; return 1; }
W32_EXPORT int GetCursorPos(W32POINT *p) { if (p) p->x = p->y = 0; return 1; }
W32_EXPORT int GetCaretPos(W32POINT *p) { if (p) p->x = p->y = 0; return 1; }
W32_EXPORT int SetCapture(int hwnd) { (void)hwnd; return 0; }
W32_EXPORT int ReleaseCapture(void) { return 1; }
W32_EXPORT short GetAsyncKeyState(int k) { (void)k; return 0; }
W32_EXPORT void keybd_event(uint8_t vk, uint8_t scan, int flags, intptr_t extra) { (void)vk; (void)scan; (void)flags; (void)extra; }
W32_EXPORT int GetSystemMenu(int hwnd, int revert) { (void)hwnd; (void)revert; return 0; }
W32_EXPORT int DeleteMenu(int hmenu, int pos, int flags) { (void)hmenu; (void)pos; (void)flags; return 0; }
W32_EXPORT int DestroyWindow(int hwnd) { (void)hwnd; return 0; }
W32_EXPORT int ShowWindow(int hwnd, int cmd) { (void)hwnd; (void)cmd; return 0; }
W32_EXPORT int IsIconic(int hwnd) { (void)hwnd; return 0; }
W32_EXPORT int IsWindowVisible(int hwnd) { return hwnd != 0; }
W32_EXPORT int SetWindowPos(int hwnd, int after, int x, int y, int w, int h, int flags) { (void)hwnd; (void)after; (void)x; (void)y; (void)w; (void)h; (void)flags; return 1; }
W32_EXPORT int GetWindowLongA(int hwnd, int idx) { (void)hwnd; (void)idx; return 0; }
W32_EXPORT int SetWindowLongA(int hwnd, int idx, int v) { (void)hwnd; (void)idx; (void)v; return 0; }
W32_EXPORT int GetClassNameA(intptr_t hwnd, char *buf, int n) { (void)hwnd; if (buf && n > 0) buf[0] = 0; return 0; }
W32_EXPORT int FindWindowExA(int parent, int after, intptr_t cls, const char *name) { (void)parent; (void)after; (void)cls; (void)name; return 0; }
W32_EXPORT int64_t GetAncestor(int64_t hwnd, int64_t flags) { (void)hwnd; (void)flags; return 0; }
W32_EXPORT int GetWindowThreadProcessId(intptr_t hwnd, int *pid) { (void)hwnd; if (pid) *pid = 0; return 0; }
W32_EXPORT int EnumChildWindows(int hwnd, void *proc, intptr_t lp) { (void)hwnd; (void)proc; (void)lp; return 0; }
W32_EXPORT int SetLayeredWindowAttributes(int hwnd, int key, int alpha, int flags) { (void)hwnd; (void)key; (void)alpha; (void)flags; return 0; }
W32_EXPORT int GetGestureInfo(int h, void *gi) { (void)h; (void)gi; return 0; }
W32_EXPORT int CloseGestureInfoHandle(int h) { (void)h; return 0; }
/* no cursors or icons made from bitmaps here: callers keep their standard cursor */
W32_EXPORT intptr_t LoadCursor(intptr_t inst, intptr_t name) { (void)inst; (void)name; return 0; }
W32_EXPORT intptr_t LoadCursorA(intptr_t inst, intptr_t name) { (void)inst; (void)name; return 0; }
W32_EXPORT intptr_t LoadImage(intptr_t inst, const void *name, int type, int cx, int cy, int flags) { (void)inst; (void)name; (void)type; (void)cx; (void)cy; (void)flags; return 0; }
W32_EXPORT intptr_t LoadImageW(intptr_t inst, const void *name, int type, int cx, int cy, int flags) { (void)inst; (void)name; (void)type; (void)cx; (void)cy; (void)flags; return 0; }
W32_EXPORT intptr_t CreateIconIndirect(void *ii) { (void)ii; return 0; }
W32_EXPORT int GetIconInfo(intptr_t h, void *ii) { (void)h; (void)ii; return 0; }

/* ---------- DDE: there is no DDE server on this machine ---------- */
W32_EXPORT short DdeInitializeA(int *inst, void *cb, int cmd, int res) { (void)cb; (void)cmd; (void)res; if (inst) *inst = 1; return 0; }
W32_EXPORT int DdeUninitialize(int inst) { (void)inst; return 1; }
W32_EXPORT int DdeCreateStringHandleA(int inst, const char *s, int cp) { (void)inst; (void)cp; extern int GlobalAddAtomA(const char *); return s ? GlobalAddAtomA(s) : 0; }
W32_EXPORT int DdeFreeStringHandle(int inst, int h) { (void)inst; (void)h; return 1; }
W32_EXPORT int DdeQueryStringA(int inst, int h, char *buf, int n, int cp) { (void)inst; (void)h; (void)cp; if (buf && n > 0) buf[0] = 0; return 0; }
W32_EXPORT int DdeNameService(int inst, int h1, int h2, int cmd) { (void)inst; (void)h1; (void)h2; (void)cmd; return 0; }
W32_EXPORT int DdeConnect(int inst, int svc, int topic, intptr_t cc) { (void)inst; (void)svc; (void)topic; (void)cc; return 0; }
W32_EXPORT int DdeDisconnect(int conv) { (void)conv; return 0; }
W32_EXPORT int DdeClientTransaction(uintptr_t data, int cb, int conv, int item, int fmt, int type, int timeout, int *result)
{ (void)data; (void)cb; (void)conv; (void)item; (void)fmt; (void)type; (void)timeout; if (result) *result = 0; return 0; }
W32_EXPORT int DdeCreateDataHandle(int inst, uintptr_t src, int cb, int off, int item, int fmt, int cmd)
{ (void)inst; (void)src; (void)cb; (void)off; (void)item; (void)fmt; (void)cmd; return 0; }
W32_EXPORT int DdeFreeDataHandle(int h) { (void)h; return 1; }
W32_EXPORT int DdeGetData(int h, unsigned char *buf, int n, int off) { (void)h; (void)buf; (void)n; (void)off; return 0; }
