/* window.c - part of libwin32.so: stands for user32's windows side under Mono's
 * WinForms, whose window handles are X11 window ids.
 * - SetScrollInfo's and ShowScrollBar's scroll bars are shown as Mono's scroll bars
 *   (stubs/mono/ScrollBars.vb) on the control with that handle.
 * - SendMessageA's edit-control messages (selection, replace, cut, copy, paste,
 *   clear, undo, text) and GetWindowTextA go to Mono's controls through Mono's
 *   embedding API: System.Windows.Forms.Control.FromHandle, then the control's
 *   own members (TextBoxBase / ComboBox).
 * - oleaut32's VarFormat (kernel.c) formats through the VB run-time's Strings.Format, the
 *   VARIANT read by Marshal.GetObjectForNativeVariant, the text given as a BSTR of Mono's.
 * - GetWindow's top-level list (GetDesktopWindow's GW_CHILD, then GW_HWNDNEXT),
 *   the titles of windows of other processes, GetForegroundWindow and
 *   SetForegroundWindow come from the X server through Xlib (libX11, loaded at
 *   run time): the window manager's client list and active window where one
 *   runs, else the root's children in stacking order, the topmost shown one in
 *   front. A top-level window of this process is answered with its Mono handle. */
#include <ctype.h>
#include <dlfcn.h>
#include <pthread.h>
#include <stdlib.h>
#include <string.h>
#include "win32.h"
#include "util.h"

/* ---------- Mono's embedding API (the running mono exports it) ---------- */
#define MONO_FUNCS(X) \
 X(void *, mono_get_root_domain, (void)) \
 X(void *, mono_domain_get, (void)) \
 X(void *, mono_thread_attach, (void *domain)) \
 X(void *, mono_image_loaded, (const char *name)) \
 X(void *, mono_class_from_name, (void *image, const char *ns, const char *name)) \
 X(void *, mono_class_get_method_from_name, (void *klass, const char *name, int nargs)) \
 X(void *, mono_class_get_parent, (void *klass)) \
 X(const char *, mono_class_get_name, (void *klass)) \
 X(void *, mono_runtime_invoke, (void *method, void *obj, void **args, void **exc)) \
 X(void *, mono_object_get_class, (void *obj)) \
 X(void *, mono_object_unbox, (void *obj)) \
 X(void *, mono_string_new, (void *domain, const char *utf8)) \
 X(char *, mono_string_to_utf8, (void *str)) \
 X(int, mono_string_length, (void *str)) \
 X(void, mono_free, (void *p))
#define MONO_DEF(ret, name, args) static ret (*p_##name) args;
MONO_FUNCS(MONO_DEF)

static void *mono_swf;   /* System.Windows.Forms' image */

static int mono_load(void)
{
    static int loaded = -1;
    if (loaded < 0) {
#define MONO_SYM(ret, name, args) *(void **)&p_##name = dlsym(RTLD_DEFAULT, #name);
        MONO_FUNCS(MONO_SYM)
        loaded = p_mono_domain_get && p_mono_free ? 1 : 0;
    }
    if (!loaded) return 0;
    if (!p_mono_domain_get()) p_mono_thread_attach(p_mono_get_root_domain());   /* a thread Mono does not know yet */
    if (!mono_swf) mono_swf = p_mono_image_loaded("System.Windows.Forms");
    return mono_swf != NULL;
}

/* calls obj's member name (looked up from obj's own class up), or a static one of klass;
 * NULL when there is none or it throws */
static void *mono_call(void *klass, void *obj, const char *name, int nargs, void **args)
{
    void *m = NULL, *exc = NULL;
    for (void *k = obj ? p_mono_object_get_class(obj) : klass; k && !m; k = p_mono_class_get_parent(k))
        m = p_mono_class_get_method_from_name(k, name, nargs);
    if (!m) return NULL;
    void *r = p_mono_runtime_invoke(m, obj, args, &exc);
    return exc ? NULL : r;
}

static int mono_int(void *boxed) { return boxed ? *(int32_t *)p_mono_object_unbox(boxed) : 0; }

/* the control of this process with that handle, or NULL */
static void *control(int hwnd)
{
    static void *klass;
    if (!hwnd || !mono_load()) return NULL;
    if (!klass) klass = p_mono_class_from_name(mono_swf, "System.Windows.Forms", "Control");
    intptr_t h = hwnd;
    void *args[1] = { &h };
    return klass ? mono_call(klass, NULL, "FromHandle", 1, args) : NULL;
}

/* the Mono handle of an X window of this process (a form's outer window too), or 0 */
static int mono_handle(unsigned long xid)
{
    static void *klass;
    if (!mono_load()) return 0;
    if (!klass) klass = p_mono_class_from_name(mono_swf, "System.Windows.Forms", "Hwnd");
    intptr_t w = (intptr_t)xid;
    void *args[1] = { &w };
    void *r = klass ? mono_call(klass, NULL, "GetHandleFromWindow", 1, args) : NULL;
    return r ? (int)*(intptr_t *)p_mono_object_unbox(r) : 0;
}

/* a string in the caller's application domain (the program may run in one of its own) */
static void *mono_text(const char *utf8) { return p_mono_string_new(p_mono_domain_get(), utf8 ? utf8 : ""); }

/* a control's Text as UTF-8 (the A functions' strings under Mono), malloc'd */
static char *control_text(void *c)
{
    void *s = mono_call(NULL, c, "get_Text", 0, NULL);
    char *u = s ? p_mono_string_to_utf8(s) : NULL;
    char *r = strdup(u ? u : "");
    if (u) p_mono_free(u);
    return r;
}

/* copies a UTF-8 text into buf of n bytes, not splitting a character; returns the bytes copied */
static int copy_text(const char *t, char *buf, int n)
{
    if (!buf || n <= 0) return 0;
    int len = (int)strlen(t);
    if (len > n - 1) { len = n - 1; while (len > 0 && ((unsigned char)t[len] & 0xC0) == 0x80) len--; }
    memcpy(buf, t, (size_t)len);
    buf[len] = 0;
    return len;
}

/* ---------- SendMessageA: the edit-control messages the program sends ---------- */
W32_EXPORT int SendMessageA(int hwnd, int msg, intptr_t wp, intptr_t lp)
{
    void *c = control(hwnd);
    if (!c) return 0;
    void *args[2];
    int a, b, r = 0;
    char *t;
    switch (msg) {
    case 0x000C:    /* WM_SETTEXT */
        args[0] = mono_text(P(lp));
        mono_call(NULL, c, "set_Text", 1, args);
        return 1;
    case 0x000D:    /* WM_GETTEXT: wp bytes at lp */
        t = control_text(c);
        r = copy_text(t, P(lp), (int)wp);
        free(t);
        return r;
    case 0x000E:    /* WM_GETTEXTLENGTH */
        t = control_text(c);
        r = (int)strlen(t);
        free(t);
        return r;
    case 0x00B0:    /* EM_GETSEL: start and end into *wp, *lp */
        a = mono_int(mono_call(NULL, c, "get_SelectionStart", 0, NULL));
        b = a + mono_int(mono_call(NULL, c, "get_SelectionLength", 0, NULL));
        if (P(wp)) *(int32_t *)P(wp) = a;
        if (P(lp)) *(int32_t *)P(lp) = b;
        return (a & 0xFFFF) | (b << 16);
    case 0x00B1: {  /* EM_SETSEL: from wp to lp; 0, -1 all; a start of -1 drops the selection */
        void *s = mono_call(NULL, c, "get_Text", 0, NULL);
        int len = s ? p_mono_string_length(s) : 0;
        a = (int)wp; b = (int)lp;
        if (a < 0) a = b = mono_int(mono_call(NULL, c, "get_SelectionStart", 0, NULL));
        if (b < 0 || b > len) b = len;
        if (a > len) a = len;
        if (b < a) { int x = a; a = b; b = x; }
        b -= a;
        args[0] = &a; args[1] = &b;
        mono_call(NULL, c, "Select", 2, args);
        return 1;
    }
    case 0x00B7:    /* EM_SCROLLCARET */
        mono_call(NULL, c, "ScrollToCaret", 0, NULL);
        return 1;
    case 0x00C2:    /* EM_REPLACESEL */
        args[0] = mono_text(P(lp));
        mono_call(NULL, c, "set_SelectedText", 1, args);
        return 0;
    case 0x0303:    /* WM_CLEAR */
        args[0] = mono_text("");
        mono_call(NULL, c, "set_SelectedText", 1, args);
        return 0;
    case 0x0300: mono_call(NULL, c, "Cut", 0, NULL); return 0;     /* WM_CUT */
    case 0x0301: mono_call(NULL, c, "Copy", 0, NULL); return 0;    /* WM_COPY */
    case 0x0302: mono_call(NULL, c, "Paste", 0, NULL); return 0;   /* WM_PASTE */
    case 0x0304: case 0x00C7: mono_call(NULL, c, "Undo", 0, NULL); return 1;   /* WM_UNDO, EM_UNDO */
    case 0x00C6: {  /* EM_CANUNDO */
        void *v = mono_call(NULL, c, "get_CanUndo", 0, NULL);
        return v ? *(uint8_t *)p_mono_object_unbox(v) : 0;
    }
    case 0x00D6: {  /* EM_POSFROMCHAR: x in the low word, y in the high word */
        a = (int)wp;
        args[0] = &a;
        void *v = mono_call(NULL, c, "GetPositionFromCharIndex", 1, args);
        int32_t *pt = v ? p_mono_object_unbox(v) : NULL;
        return pt ? (pt[0] & 0xFFFF) | (pt[1] << 16) : 0;
    }
    default:
        return 0;
    }
}

/* ---------- a window's standard scroll bars (SetScrollInfo, ShowScrollBar) ---------- */
/* Mono's windows have none: NativeScrollBars (stubs/mono/ScrollBars.vb, compiled into the
 * program) shows Mono's scroll bars on the control and raises its Scroll event when the user
 * moves one, as WM_HSCROLL/WM_VSCROLL do on Windows */
void w32_scroll_show(int hwnd, int bar, int min, int max, int page, int pos, int visible, int enabled)
{
    static void *show;
    if (!control(hwnd)) return;
    if (!show) {
        void *img = p_mono_image_loaded("MetafileComposer");
        void *k = img ? p_mono_class_from_name(img, "MetafileComposer", "NativeScrollBars") : NULL;
        show = k ? p_mono_class_get_method_from_name(k, "Show", 8) : NULL;
        if (!show) return;
    }
    void *args[8] = { &hwnd, &bar, &min, &max, &page, &pos, &visible, &enabled }, *exc = NULL;
    p_mono_runtime_invoke(show, NULL, args, &exc);
}

/* ---------- oleaut32 VarFormat (kernel.c) through the VB run-time's Format ---------- */
static int lower(char c) { return tolower((unsigned char)c); }
static int at(const char *f, const char *s) { while (*s && lower(*f) == *s) f++, s++; return !*s; }

/* VarFormat's number format as one of Format's into o (room for twice its length and 2): an E+,
 * E-, e+ or e- outside quotes and escapes with no 0 or # after it gets a 0, as VarFormat writes
 * the exponent in as few digits as it needs there and Format would take it as text */
static void number_format(const char *f, char *o)
{
    for (int q = 0; *f; ) {
        if (*f == '"') q = !q;
        else if (!q && *f == '\\' && f[1]) *o++ = *f++;
        else if (!q && lower(*f) == 'e' && (f[1] == '+' || f[1] == '-') && f[2] != '0' && f[2] != '#')
            { *o++ = *f++; *o++ = *f++; *o++ = '0'; continue; }
        *o++ = *f++;
    }
}

/* VarFormat's date format as one of .NET's into o (room for twice its length and 2): y, d, h,
 * m, n, s in any case, m after h or before s and n the minute, AM/PM and A/P the half day;
 * other letters stay literal, and a named format ("Long Date") stays as it is */
static void date_format(const char *f, char *o)
{
    static const char *named[] = { "general date", "long date", "medium date", "short date",
                                   "long time", "medium time", "short time" };
    char *o0 = o;
    int h12 = 0, hour = 0;
    for (int i = 0; i < 7; i++)
        if (at(f, named[i]) && !f[strlen(named[i])]) { while ((*o++ = *f++)); return; }
    for (const char *q = f; *q; q++) h12 |= at(q, "am/pm") || at(q, "a/p");
    while (*f) {
        int c = lower(*f), n = 1, out = c;
        if (at(f, "am/pm") || at(f, "a/p")) { *o++ = 't'; if (at(f, "am/pm")) *o++ = 't', f += 2; f += 3; continue; }
        if (*f == '\\' && f[1]) { *o++ = *f++; *o++ = *f++; continue; }
        if (*f == '"') { do *o++ = *f++; while (*f && *f != '"'); if (*f) *o++ = *f++; continue; }
        if (c < 'a' || c > 'z') { *o++ = *f++; continue; }
        if (!strchr("ydhmns", c)) { *o++ = '\\'; *o++ = *f++; continue; }
        while (lower(f[n]) == c) n++;
        const char *nx = f + n;
        while (*nx && (lower(*nx) < 'a' || lower(*nx) > 'z')) nx++;
        if (c == 'h') out = h12 ? 'h' : 'H';
        if (c == 'm') out = hour || lower(*nx) == 's' ? 'm' : 'M';
        if (c == 'n') out = 'm';
        hour = c == 'h';
        for (f += n; n--; ) *o++ = (char)out;
    }
    *o = 0;
    if (o - o0 == 1) { o0[1] = o0[0]; o0[0] = '%'; o0[2] = 0; }   /* one letter is a standard format in .NET */
}

/* whether fmt formats a date: y, d, h, m, n or s outside quotes and escapes before any 0, # or .
 * (VarFormat takes the kind from the first placeholder; after a number's, those letters are
 * text, as in 0.0 mm), and not one of the named number formats */
static int date_letters(const char *f)
{
    static const char *named[] = { "general number", "currency", "fixed", "standard", "percent",
                                   "scientific", "yes/no", "true/false", "on/off" };
    for (int i = 0; i < 9; i++)
        if (at(f, named[i]) && !f[strlen(named[i])]) return 0;
    for (; *f; f++)
        if (*f == '\\' && f[1]) f++;
        else if (*f == '"') while (f[1] && *++f != '"');
        else if (strchr("0#.", *f)) return 0;
        else if (strchr("ydhmns", lower(*f))) return 1;
    return 0;
}

/* the VARIANT at var formatted with fmt (a text taken as its number, else under a date format
 * its date, else given back as it is; a number under a date format taken as the OLE date it
 * stands for), as a new BSTR; NULL when Mono or the run-time is not there */
void *w32_var_format(void *var, const char *fmt)
{
    static void *marshal, *strings, *conv, *date;
    if (!var || !mono_load()) return NULL;
    if (!conv) {
        void *cor = p_mono_image_loaded("mscorlib"), *vb = p_mono_image_loaded("Microsoft.VisualBasic");
        marshal = cor ? p_mono_class_from_name(cor, "System.Runtime.InteropServices", "Marshal") : NULL;
        strings = vb ? p_mono_class_from_name(vb, "Microsoft.VisualBasic", "Strings") : NULL;
        conv = vb ? p_mono_class_from_name(vb, "Microsoft.VisualBasic.CompilerServices", "Conversions") : NULL;
        date = cor ? p_mono_class_from_name(cor, "System", "DateTime") : NULL;
        if (!marshal || !strings || !conv || !date) return conv = NULL;
    }
    void *args[2] = { &var, NULL }, *v = mono_call(marshal, NULL, "GetObjectForNativeVariant", 1, args), *s, *d;
    const char *cls = v ? p_mono_class_get_name(p_mono_object_get_class(v)) : "";
    if (!strcmp(cls, "String")) {
        args[0] = v;
        if ((d = mono_call(conv, NULL, "ToDouble", 1, args)) || (date_letters(fmt ? fmt : "") && (d = mono_call(conv, NULL, "ToDate", 1, args))))
            v = d, cls = p_mono_class_get_name(p_mono_object_get_class(v));
    }
    if ((!strcmp(cls, "Double") || !strcmp(cls, "Single")) && date_letters(fmt ? fmt : "")) {
        double x = *cls == 'S' ? *(float *)p_mono_object_unbox(v) : *(double *)p_mono_object_unbox(v);
        args[0] = &x;
        if ((d = mono_call(date, NULL, "FromOADate", 1, args))) v = d, cls = "DateTime";
    }
    char *f = calloc(strlen(fmt ? fmt : "") * 2 + 2, 1);
    if (!strcmp(cls, "DateTime")) date_format(fmt ? fmt : "", f);
    else number_format(fmt ? fmt : "", f);
    args[0] = v;
    args[1] = mono_text(f);
    free(f);
    s = !strcmp(cls, "String") ? v : mono_call(strings, NULL, "Format", 2, args);
    args[0] = s;
    void *b = s ? mono_call(marshal, NULL, "StringToBSTR", 1, args) : NULL;
    return b ? *(void **)p_mono_object_unbox(b) : NULL;
}

/* ---------- top-level windows through Xlib ---------- */
typedef unsigned long XID;
typedef struct {        /* XWindowAttributes */
    int x, y, width, height, border_width, depth;
    void *visual; XID root; int c_class, bit_gravity, win_gravity, backing_store;
    unsigned long backing_planes, backing_pixel; int save_under; XID colormap;
    int map_installed, map_state; long all_event_masks, your_event_mask, do_not_propagate_mask;
    int override_redirect; void *screen;
} XWinAttr;
typedef union {         /* XEvent as XClientMessageEvent */
    struct { int type; unsigned long serial; int send_event; void *display; XID window, message_type; int format; long l[5]; } c;
    long pad[24];
} XEv;

#define X11_FUNCS(X) \
 X(void *, XOpenDisplay, (const char *name)) \
 X(XID, XDefaultRootWindow, (void *d)) \
 X(XID, XInternAtom, (void *d, const char *name, int only_if_exists)) \
 X(int, XQueryTree, (void *d, XID w, XID *root, XID *parent, XID **children, unsigned int *n)) \
 X(int, XGetWindowProperty, (void *d, XID w, XID prop, long off, long len, int del, XID type, XID *rtype, int *rfmt, unsigned long *n, unsigned long *after, unsigned char **data)) \
 X(int, XGetWindowAttributes, (void *d, XID w, XWinAttr *a)) \
 X(int, XRaiseWindow, (void *d, XID w)) \
 X(int, XSendEvent, (void *d, XID w, int propagate, long mask, XEv *ev)) \
 X(int, XSync, (void *d, int discard)) \
 X(int, XFree, (void *p)) \
 X(void *, XSetErrorHandler, (void *handler))
#define X11_DEF(ret, name, args) static ret (*p_##name) args;
X11_FUNCS(X11_DEF)

static pthread_mutex_t xlock = PTHREAD_MUTEX_INITIALIZER;
static void *xd;        /* our own connection to Mono's display */
static XID xroot;
static void *xold;      /* the error handler (Mono's) while ours is in */

/* X errors (a window of another program that went away) are ignored while we ask */
static int x_ignore(void *d, void *e) { (void)d; (void)e; return 0; }

/* takes the lock and opens the display on first use; 0 when there is none */
static int x_begin(void)
{
    static int loaded = -1;
    pthread_mutex_lock(&xlock);
    if (loaded < 0) {
        void *h = dlopen("libX11.so.6", RTLD_LAZY);
        loaded = 0;
        if (h) {
#define X11_SYM(ret, name, args) *(void **)&p_##name = dlsym(h, #name);
            X11_FUNCS(X11_SYM)
            xd = p_XSetErrorHandler ? p_XOpenDisplay(NULL) : NULL;
            if (xd) { xroot = p_XDefaultRootWindow(xd); loaded = 1; }
        }
    }
    if (!loaded) { pthread_mutex_unlock(&xlock); return 0; }
    xold = p_XSetErrorHandler(x_ignore);
    return 1;
}

static void x_end(void)
{
    p_XSync(xd, 0);
    p_XSetErrorHandler(xold);
    pthread_mutex_unlock(&xlock);
}

/* a property of w as malloc'd data (NUL-terminated), *n items; NULL when not there */
static unsigned char *x_prop(XID w, const char *name, XID type, unsigned long *n)
{
    XID rtype = 0; int rfmt = 0; unsigned long cnt = 0, after = 0; unsigned char *data = NULL;
    if (p_XGetWindowProperty(xd, w, p_XInternAtom(xd, name, 0), 0, 65536, 0, type, &rtype, &rfmt, &cnt, &after, &data) != 0 || !data) return NULL;
    if (!rtype) { p_XFree(data); return NULL; }
    size_t size = rfmt == 32 ? cnt * sizeof(long) : rfmt == 16 ? cnt * 2 : cnt;
    unsigned char *r = malloc(size + 1);
    memcpy(r, data, size); r[size] = 0;
    p_XFree(data);
    if (n) *n = cnt;
    return r;
}

/* the top-level windows, topmost first (malloc'd); *wm: a window manager keeps the list */
static int x_toplevels(XID **out, int *wm)
{
    unsigned long n = 0;
    XID *list = (XID *)x_prop(xroot, "_NET_CLIENT_LIST_STACKING", 33 /* XA_WINDOW */, &n);
    *wm = list != NULL;
    if (!list) {
        XID r, p, *ch = NULL; unsigned int m = 0;
        if (!p_XQueryTree(xd, xroot, &r, &p, &ch, &m)) m = 0;
        list = malloc(sizeof(XID) * (m + 1));
        if (ch) { memcpy(list, ch, sizeof(XID) * m); p_XFree(ch); }
        n = m;
    }
    for (unsigned long i = 0; i < n / 2; i++) { XID t = list[i]; list[i] = list[n - 1 - i]; list[n - 1 - i] = t; }
    *out = list;
    return (int)n;
}

/* the handle the program knows a top-level window by */
static int handle_of(XID w) { int h = mono_handle(w); return h ? h : (int)w; }

/* the X window of a top-level handle in the list, or 0 */
static XID x_find(const XID *list, int n, int hwnd)
{
    for (int i = 0; i < n; i++) if ((int)list[i] == hwnd || handle_of(list[i]) == hwnd) return list[i];
    return 0;
}

/* GetWindow: the desktop's first child, the next top-level window; nothing else here */
W32_EXPORT int GetWindow(int hwnd, int cmd)
{
    extern int GetDesktopWindow(void);
    XID *list, w = 0; int wm, r = 0;
    if ((cmd != 5 || hwnd != GetDesktopWindow()) && cmd != 2) return 0;   /* GW_CHILD, GW_HWNDNEXT */
    if (!x_begin()) return 0;
    int n = x_toplevels(&list, &wm);
    if (cmd == 5) w = n > 0 ? list[0] : 0;
    else for (int i = 0; i + 1 < n; i++) if ((int)list[i] == hwnd || handle_of(list[i]) == hwnd) { w = list[i + 1]; break; }
    free(list);
    x_end();
    if (w) r = handle_of(w);
    return r;
}

/* a window's title: this process's control's Text, else the X window's name */
static char *window_text(int hwnd)
{
    void *c = control(hwnd);
    if (c) return control_text(c);
    char *t = NULL;
    if (hwnd && x_begin()) {
        t = (char *)x_prop((XID)(unsigned)hwnd, "_NET_WM_NAME", p_XInternAtom(xd, "UTF8_STRING", 0), NULL);
        if (!t) t = (char *)x_prop((XID)(unsigned)hwnd, "WM_NAME", 31 /* XA_STRING */, NULL);
        x_end();
    }
    return t ? t : strdup("");
}

W32_EXPORT int GetWindowTextA(int hwnd, char *buf, int n)
{
    char *t = window_text(hwnd);
    int r = copy_text(t, buf, n);
    free(t);
    return r;
}

W32_EXPORT int GetWindowTextLengthA(int hwnd)
{
    char *t = window_text(hwnd);
    int r = (int)strlen(t);
    free(t);
    return r;
}

/* the window manager's active window, else the topmost shown top-level window */
W32_EXPORT int GetForegroundWindow(void)
{
    XID *list, w = 0; int wm;
    if (!x_begin()) return 0;
    XID *act = (XID *)x_prop(xroot, "_NET_ACTIVE_WINDOW", 33, NULL);
    if (act) { w = act[0]; free(act); }
    else {
        int n = x_toplevels(&list, &wm);
        XWinAttr a;
        for (int i = 0; i < n && !w; i++)
            if (p_XGetWindowAttributes(xd, list[i], &a) && a.map_state == 2 /* IsViewable */ && !a.override_redirect) w = list[i];
        free(list);
    }
    x_end();
    return w ? handle_of(w) : 0;
}
W32_EXPORT int GetForeGroundWindow(void) { return GetForegroundWindow(); }

/* asks the window manager to activate the window, or raises it where there is none */
W32_EXPORT int SetForegroundWindow(int hwnd)
{
    XID *list; int wm;
    if (!hwnd || !x_begin()) return 0;
    int n = x_toplevels(&list, &wm);
    XID w = x_find(list, n, hwnd);
    free(list);
    if (w && wm) {
        XEv ev;
        memset(&ev, 0, sizeof ev);
        ev.c.type = 33;     /* ClientMessage */
        ev.c.window = w;
        ev.c.message_type = p_XInternAtom(xd, "_NET_ACTIVE_WINDOW", 0);
        ev.c.format = 32;
        ev.c.l[0] = 2;      /* asked for by the user's choice */
        p_XSendEvent(xd, xroot, 0, (1L << 19) | (1L << 20), &ev);   /* SubstructureNotify/Redirect */
    } else if (w) p_XRaiseWindow(xd, w);
    x_end();
    return w != 0;
}
