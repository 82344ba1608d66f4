/*
 * Stand-in for VbEval.dll, the native expression evaluator the program calls
 * (declarations: src/modMain.vb "VbEval.dll").
 * Built as libvbeval.so; the program's .exe.config maps "VbEval.dll" to it.
 * Written from the callers only. The statistics functions are handed on to
 * Debian's r-mathlib (libRmath).
 *
 * Language (as the callers use it): statements separated by ':', the value of
 * the last statement is the result; "name=expr" at the start of a statement
 * assigns; names are case-insensitive; numbers like 1, .5, 1e-3, 2j or 2i (imaginary);
 * + - * / ^ (right-assoc., binds tighter than unary minus), comparisons
 * < <= > >= = == <> != giving 1 or 0; if(c,a,b) evaluates only the branch it
 * takes; pi; the functions in the table below; "clear" clears all variables.
 * In the error mode EEM_DefaultShow a failed Eval shows its error in a message
 * box: System.Windows.Forms.MessageBox.Show through Mono's embedding API (the
 * running mono exports it); without Mono it goes to stderr.
 */
#define MATHLIB_STANDALONE
#define _GNU_SOURCE
#include <Rmath.h>
#include <complex.h>
#include <ctype.h>
#include <dlfcn.h>
#include <locale.h>
#include <math.h>
#include <setjmp.h>
#include <stdarg.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>

#define EXPORT __attribute__((visibility("default")))

typedef struct { double Real, Imag; } Complex;

typedef Complex (*EvalCallbackFn)(char **name, short *npara, Complex *x1, Complex *x2, Complex *x3);

/* Error codes returned by EvalError(): the numbers follow the caller's table
   (src/MfMake.DataSheet.vb EvalErrorMessage) */
enum { ERR_NONE = 0, ERR_SYNTAX = 2, ERR_PAREN = 3, ERR_UNDEF_FUNC = 5, ERR_ARGS = 7,
       ERR_DIV_ZERO = 8, ERR_DOMAIN = 8, ERR_UNDEF_VAR = 11 };

enum { EEM_DefaultShow = 0, EEM_NoShow = 1 };
enum { AUD_DefaultAllow = 0, AUD_RaiseError = 1 };

#define NAME_MAX_LEN 255
#define VERSION_MAJOR 5
#define VERSION_MINOR 0

/* ---------------------------------------------------------------- variables */

typedef struct {
    char *name;          /* upper-cased */
    Complex val;         /* value when not shared */
    double *nptr;        /* NumShared binding */
    Complex *cptr;       /* CmpShared binding */
} Var;

static Var *vars;
static int nvars, capvars;

static int last_error;
static char error_text[512];
static int error_mode = EEM_DefaultShow;
static int allow_mode = AUD_DefaultAllow;
static EvalCallbackFn callback;

static void upcase_copy(char *dst, const char *src, size_t n)
{
    size_t i = 0;
    if (src)
        for (; src[i] && i < n - 1; i++)
            dst[i] = (src[i] >= 'a' && src[i] <= 'z') ? (char)(src[i] - 32) : src[i];
    dst[i] = 0;
}

static Var *find_var(const char *upname)
{
    for (int i = 0; i < nvars; i++)
        if (strcmp(vars[i].name, upname) == 0)
            return &vars[i];
    return NULL;
}

static Var *add_var(const char *upname)
{
    Var *v = find_var(upname);
    if (v) return v;
    if (nvars == capvars) {
        int nc = capvars ? capvars * 2 : 32;
        Var *nv = realloc(vars, sizeof(Var) * nc);
        if (!nv) return NULL;
        vars = nv; capvars = nc;
    }
    v = &vars[nvars++];
    v->name = strdup(upname);
    v->val.Real = v->val.Imag = 0;
    v->nptr = NULL; v->cptr = NULL;
    return v;
}

static Complex var_get(const Var *v)
{
    Complex r;
    if (v->cptr) return *v->cptr;
    if (v->nptr) { r.Real = *v->nptr; r.Imag = 0; return r; }
    return v->val;
}

static void var_put(Var *v, Complex c)
{
    if (v->cptr) *v->cptr = c;
    else if (v->nptr) *v->nptr = c.Real;
    else v->val = c;
}

static void clear_vars(void)
{
    for (int i = 0; i < nvars; i++) free(vars[i].name);
    nvars = 0;
}

/* ------------------------------------------------------------------ parser */

typedef double complex cplx;

typedef struct {
    const char *s;   /* whole text */
    const char *p;   /* current position */
    int skip;        /* >0 while parsing a branch that is not taken: no effects, no errors */
    int depth;       /* nesting of parse_expr, bounded to protect the stack */
    jmp_buf jb;
} Ctx;

static void fail(Ctx *c, int code, const char *fmt, ...)
{
    va_list ap;
    last_error = code;
    va_start(ap, fmt);
    vsnprintf(error_text, sizeof error_text, fmt, ap);
    va_end(ap);
    longjmp(c->jb, 1);
}

static int is_id_start(unsigned char ch) { return isalpha(ch) || ch == '_' || ch >= 0x80; }
static int is_id_char(unsigned char ch) { return isalnum(ch) || ch == '_' || ch >= 0x80; }

static void skip_ws(Ctx *c)
{
    for (;;) {
        unsigned char ch = (unsigned char)*c->p;
        if (ch == ' ' || ch == '\t' || ch == '\r' || ch == '\n') c->p++;
        else if (ch == 0xE3 && (unsigned char)c->p[1] == 0x80 && (unsigned char)c->p[2] == 0x80)
            c->p += 3;   /* full-width space (UTF-8) */
        else break;
    }
}

/* reads an identifier at c->p (after whitespace); returns its length, 0 if none */
static int read_name(Ctx *c, char *buf)
{
    const char *q = c->p;
    int n = 0;
    if (!is_id_start((unsigned char)*q)) return 0;
    while (is_id_char((unsigned char)*q)) {
        if (n >= NAME_MAX_LEN) fail(c, ERR_SYNTAX, "名前が長すぎます");
        buf[n++] = (*q >= 'a' && *q <= 'z') ? (char)(*q - 32) : *q;
        q++;
    }
    buf[n] = 0;
    c->p = q;
    return n;
}

static cplx parse_expr(Ctx *c);

static cplx mk(double re, double im) { return CMPLX(re, im); }

/* a value with no imaginary part gets +0 there, so -x stays on the upper side of branch cuts */
static cplx norm0(cplx z) { return cimag(z) == 0 ? CMPLX(creal(z), 0.0) : z; }

static void check_div(Ctx *c, cplx d)
{
    if (!c->skip && creal(d) == 0 && cimag(d) == 0)
        fail(c, ERR_DIV_ZERO, "0で除算しました");
}

static cplx cdiv(Ctx *c, cplx a, cplx b)
{
    check_div(c, b);
    if (c->skip && b == 0) return 0;
    if (cimag(a) == 0 && cimag(b) == 0) return creal(a) / creal(b);
    return a / b;
}

static cplx cpow_int(cplx z, long n)
{
    cplx r = 1;
    int neg = n < 0;
    unsigned long m = neg ? (unsigned long)(-n) : (unsigned long)n;
    while (m) {
        if (m & 1) r *= z;
        z *= z;
        m >>= 1;
    }
    return neg ? 1 / r : r;
}

static cplx power(Ctx *c, cplx a, cplx b)
{
    a = norm0(a); b = norm0(b);
    if (cimag(a) == 0 && cimag(b) == 0) {
        double x = creal(a), y = creal(b);
        if (x == 0 && y < 0) {
            check_div(c, 0);
            return 0;
        }
        if (x >= 0 || y == floor(y)) return pow(x, y);
    }
    if (cimag(b) == 0 && creal(b) == floor(creal(b)) && fabs(creal(b)) <= 64)
        return cpow_int(a, (long)creal(b));
    if (a == 0) return 0;
    return cexp(b * clog(a));
}

/* ---------------------------------------------------------------- functions */

static double r_(cplx z) { return creal(z); }

/* log(0) is an error */
static void need_real_pos(Ctx *c, const char *fname, cplx z)
{
    if (!c->skip && creal(z) == 0 && cimag(z) == 0)
        fail(c, ERR_DOMAIN, "%s: 引数が範囲外です", fname);
}

static void fail_args(Ctx *c, const char *f, int n, int k)
{
    if (!c->skip)
        fail(c, ERR_ARGS, "%s: 引数の数が違います（%d個必要、%d個指定）", f, k, n);
}

static cplx call_builtin(Ctx *c, const char *f, int n, cplx *a, int *found)
{
    *found = 1;
    for (int i = 0; i < n; i++) a[i] = norm0(a[i]);
/* IS: the name matches; a wrong argument count is an error */
#define IS(name, k) (strcmp(f, name) == 0 && (n == (k) || (fail_args(c, f, n, k), 0)))
#define REAL1(name, expr) if (IS(name, 1)) { double x = r_(a[0]); (void)x; return (expr); }
    {
        /* one complex argument */
        if (IS("SIN", 1)) return cimag(a[0]) == 0 ? sin(r_(a[0])) : csin(a[0]);
        if (IS("COS", 1)) return cimag(a[0]) == 0 ? cos(r_(a[0])) : ccos(a[0]);
        if (IS("TAN", 1)) return cimag(a[0]) == 0 ? tan(r_(a[0])) : ctan(a[0]);
        if (IS("SEC", 1)) { cplx d = cimag(a[0]) == 0 ? cos(r_(a[0])) : ccos(a[0]); return cdiv(c, 1, d); }
        if (IS("CSC", 1)) { cplx d = cimag(a[0]) == 0 ? sin(r_(a[0])) : csin(a[0]); return cdiv(c, 1, d); }
        if (IS("COT", 1)) { cplx d = cimag(a[0]) == 0 ? tan(r_(a[0])) : ctan(a[0]); return cdiv(c, 1, d); }
        if (IS("SINH", 1)) return cimag(a[0]) == 0 ? sinh(r_(a[0])) : csinh(a[0]);
        if (IS("COSH", 1)) return cimag(a[0]) == 0 ? cosh(r_(a[0])) : ccosh(a[0]);
        if (IS("TANH", 1)) return cimag(a[0]) == 0 ? tanh(r_(a[0])) : ctanh(a[0]);
        if (IS("ATN", 1) || IS("ATAN", 1)) return cimag(a[0]) == 0 ? atan(r_(a[0])) : catan(a[0]);
        if (IS("ASIN", 1)) return (cimag(a[0]) == 0 && fabs(r_(a[0])) <= 1) ? asin(r_(a[0])) : casin(a[0]);
        if (IS("ACOS", 1)) return (cimag(a[0]) == 0 && fabs(r_(a[0])) <= 1) ? acos(r_(a[0])) : cacos(a[0]);
        if (IS("EXP", 1)) return cimag(a[0]) == 0 ? exp(r_(a[0])) : cexp(a[0]);
        if (IS("LOG", 1) || IS("LN", 1)) {
            need_real_pos(c, f, a[0]);
            return (cimag(a[0]) == 0 && r_(a[0]) > 0) ? log(r_(a[0])) : clog(a[0]);
        }
        if (IS("LOG10", 1)) {
            need_real_pos(c, f, a[0]);
            return (cimag(a[0]) == 0 && r_(a[0]) > 0) ? log10(r_(a[0])) : clog(a[0]) / M_LN10;
        }
        if (IS("SQR", 1) || IS("SQRT", 1))
            return (cimag(a[0]) == 0 && r_(a[0]) >= 0) ? sqrt(r_(a[0])) : csqrt(a[0]);
        if (IS("ABS", 1)) return cimag(a[0]) == 0 ? fabs(r_(a[0])) : cabs(a[0]);
        if (IS("ARG", 1)) return carg(a[0]);
        if (IS("RE", 1) || IS("REAL", 1)) return creal(a[0]);
        if (IS("IM", 1) || IS("IMAG", 1)) return cimag(a[0]);
        if (IS("CONJ", 1)) return conj(a[0]);
        REAL1("INT", floor(x))
        REAL1("FIX", trunc(x))
        REAL1("SGN", (double)((x > 0) - (x < 0)))
        REAL1("ROUND", floor(x + 0.5))
        REAL1("GAMMA", gammafn(x))
        REAL1("P_NORM", pnorm(x, 0.0, 1.0, 0, 0))
        REAL1("INV_NORM", qnorm(x, 0.0, 1.0, 0, 0))
        if (IS("VER", 1)) return mk(VERSION_MAJOR, VERSION_MINOR);
        /* two arguments */
        if (IS("MOD", 2)) {
            double x = r_(a[0]), y = r_(a[1]);
            check_div(c, y);
            if (y == 0) return 0;
            return x - y * floor(x / y);
        }
        if (IS("ATAN2", 2)) return atan2(r_(a[0]), r_(a[1]));
        if (IS("P_T", 2)) return pt(r_(a[0]), r_(a[1]), 0, 0);
        if (IS("P_CHI", 2)) return pchisq(r_(a[0]), r_(a[1]), 0, 0);
        if (IS("INV_T", 2)) return qt(r_(a[0]), r_(a[1]), 0, 0);
        if (IS("COMPLEX", 2)) return mk(r_(a[0]), r_(a[1]));
        if (IS("POW", 2)) return power(c, a[0], a[1]);
        /* three arguments */
        if (IS("P_F", 3)) return pf(r_(a[0]), r_(a[1]), r_(a[2]), 0, 0);
        /* any number of arguments */
        if ((strcmp(f, "MAX") == 0 || strcmp(f, "MIN") == 0) && n >= 1) {
            int mx = f[1] == 'A', best = 0;
            for (int i = 1; i < n; i++)
                if (mx ? r_(a[i]) > r_(a[best]) : r_(a[i]) < r_(a[best])) best = i;
            return a[best];
        }
    }
#undef IS
#undef REAL1
    *found = 0;
    return 0;
}

#define MAX_ARGS 16

/* name( already read, '(' consumed; parses the arguments and calls */
static cplx call_function(Ctx *c, const char *name)
{
    cplx a[MAX_ARGS];
    int n = 0;

    skip_ws(c);
    if (strcmp(name, "IF") == 0) {
        cplx cond = parse_expr(c), r = 0;
        int take = cond != 0;
        skip_ws(c);
        if (*c->p != ',') fail(c, ERR_ARGS, "if: 引数の数が違います（3個必要）");
        c->p++;
        if (!take) c->skip++;
        cplx t = parse_expr(c);
        if (!take) c->skip--;
        skip_ws(c);
        if (*c->p != ',') fail(c, ERR_ARGS, "if: 引数の数が違います（3個必要）");
        c->p++;
        if (take) c->skip++;
        cplx e = parse_expr(c);
        if (take) c->skip--;
        skip_ws(c);
        if (*c->p != ')') fail(c, ERR_PAREN, "構文エラー: ')' がありません");
        c->p++;
        r = take ? t : e;
        return r;
    }
    if (*c->p != ')') {
        for (;;) {
            if (n >= MAX_ARGS) fail(c, ERR_ARGS, "%s: 引数が多すぎます", name);
            a[n++] = parse_expr(c);
            skip_ws(c);
            if (*c->p == ',') { c->p++; continue; }
            break;
        }
    }
    skip_ws(c);
    if (*c->p != ')') fail(c, ERR_PAREN, "構文エラー: ')' がありません");
    c->p++;
    if (c->skip) return 0;

    int found;
    cplx r = call_builtin(c, name, n, a, &found);
    if (found) return r;

    if (callback && n <= 3) {
        Complex x[3] = { {0, 0}, {0, 0}, {0, 0} };
        for (int i = 0; i < n; i++) { x[i].Real = creal(a[i]); x[i].Imag = cimag(a[i]); }
        short np = (short)n;
        char buf[NAME_MAX_LEN + 1];
        char *nm = strcpy(buf, name);
        Complex res = callback(&nm, &np, &x[0], &x[1], &x[2]);
        /* Mono's marshaller leaves our buffer alone and hands back a new malloc'ed copy of
           the (ByRef) name, which is ours to free. */
        if (nm != buf) free(nm);
        return mk(res.Real, res.Imag);
    }
    fail(c, ERR_UNDEF_FUNC, "未定義の関数です: %s", name);
    return 0;
}

static cplx get_variable(Ctx *c, const char *name)
{
    Var *v = find_var(name);
    if (v) return mk(var_get(v).Real, var_get(v).Imag);
    if (strcmp(name, "PI") == 0) return M_PI;
    if (c->skip) return 0;
    if (allow_mode == AUD_RaiseError)
        fail(c, ERR_UNDEF_VAR, "未定義の変数です: %s", name);
    add_var(name);   /* an undefined name reads as 0 and counts as used */
    return 0;
}

static cplx parse_number(Ctx *c)
{
    static locale_t cloc;
    const char *q = c->p;
    char buf[128];
    int n = 0;
    while (isdigit((unsigned char)*q)) q++;
    if (*q == '.') { q++; while (isdigit((unsigned char)*q)) q++; }
    if (q == c->p + 1 && *c->p == '.') fail(c, ERR_SYNTAX, "構文エラー: 数値が正しくありません");
    if ((*q == 'e' || *q == 'E') &&
        (isdigit((unsigned char)q[1]) ||
         ((q[1] == '+' || q[1] == '-') && isdigit((unsigned char)q[2])))) {
        q += 2;
        while (isdigit((unsigned char)*q)) q++;
    }
    n = (int)(q - c->p);
    if (n >= (int)sizeof buf) fail(c, ERR_SYNTAX, "構文エラー: 数値が長すぎます");
    memcpy(buf, c->p, n);
    buf[n] = 0;
    if (!cloc) cloc = newlocale(LC_NUMERIC_MASK, "C", (locale_t)0);
    double d = strtod_l(buf, NULL, cloc);
    c->p = q;
    if ((*q == 'j' || *q == 'J' || *q == 'i' || *q == 'I') && !is_id_char((unsigned char)q[1])) {
        c->p++;
        return mk(0, d);
    }
    if (is_id_char((unsigned char)*c->p) || *c->p == '.')
        fail(c, ERR_SYNTAX, "構文エラー: 数値の後に不正な文字があります");
    return d;
}

static cplx parse_unary(Ctx *c);

static cplx parse_primary(Ctx *c)
{
    char name[NAME_MAX_LEN + 1];
    skip_ws(c);
    unsigned char ch = (unsigned char)*c->p;
    if (ch == '(') {
        c->p++;
        cplx v = parse_expr(c);
        skip_ws(c);
        if (*c->p != ')') fail(c, ERR_PAREN, "構文エラー: ')' がありません");
        c->p++;
        return v;
    }
    if (isdigit(ch) || ch == '.') return parse_number(c);
    if (read_name(c, name)) {
        skip_ws(c);
        if (*c->p == '(') {
            c->p++;
            return call_function(c, name);
        }
        return get_variable(c, name);
    }
    if (ch == 0) fail(c, ERR_SYNTAX, "構文エラー: 式が途中で終わっています");
    fail(c, ERR_SYNTAX, "構文エラー: '%c' は使えません", ch);
    return 0;
}

static cplx parse_power(Ctx *c)
{
    cplx b = parse_primary(c);
    skip_ws(c);
    if (*c->p == '^') {
        c->p++;
        if (++c->depth > 256) fail(c, ERR_SYNTAX, "式が複雑すぎます");
        cplx e = parse_unary(c);   /* right associative, allows 2^-1 */
        c->depth--;
        if (c->skip) return 0;
        return power(c, b, e);
    }
    return b;
}

static cplx parse_unary(Ctx *c)
{
    int neg = 0;
    for (;;) {
        skip_ws(c);
        if (*c->p == '-') neg = !neg;
        else if (*c->p != '+') break;
        c->p++;
    }
    cplx v = parse_power(c);
    return neg ? -v : v;
}

static cplx parse_mul(Ctx *c)
{
    cplx v = parse_unary(c);
    for (;;) {
        skip_ws(c);
        char op = *c->p;
        if (op != '*' && op != '/') return v;
        c->p++;
        cplx w = parse_unary(c);
        if (op == '*') v = (cimag(v) == 0 && cimag(w) == 0) ? creal(v) * creal(w) : v * w;
        else v = cdiv(c, v, w);
    }
}

static cplx parse_add(Ctx *c)
{
    cplx v = parse_mul(c);
    for (;;) {
        skip_ws(c);
        char op = *c->p;
        if (op != '+' && op != '-') return v;
        c->p++;
        cplx w = parse_mul(c);
        v = op == '+' ? v + w : v - w;
    }
}

static cplx parse_expr(Ctx *c)
{
    if (++c->depth > 256) fail(c, ERR_SYNTAX, "式が複雑すぎます");
    cplx v = parse_add(c);
    for (;;) {
        skip_ws(c);
        const char *q = c->p;
        int op;  /* 1 <, 2 <=, 3 >, 4 >=, 5 =, 6 <> */
        if (q[0] == '<' && q[1] == '=') { op = 2; q += 2; }
        else if (q[0] == '<' && q[1] == '>') { op = 6; q += 2; }
        else if (q[0] == '>' && q[1] == '=') { op = 4; q += 2; }
        else if (q[0] == '=' && q[1] == '=') { op = 5; q += 2; }
        else if (q[0] == '!' && q[1] == '=') { op = 6; q += 2; }
        else if (q[0] == '=' && q[1] == '<') { op = 2; q += 2; }
        else if (q[0] == '=' && q[1] == '>') { op = 4; q += 2; }
        else if (q[0] == '<') { op = 1; q++; }
        else if (q[0] == '>') { op = 3; q++; }
        else if (q[0] == '=') { op = 5; q++; }
        else { c->depth--; return v; }
        c->p = q;
        cplx w = parse_add(c);
        double a = creal(v), b = creal(w);
        int r;
        switch (op) {
        case 1: r = a < b; break;
        case 2: r = a <= b; break;
        case 3: r = a > b; break;
        case 4: r = a >= b; break;
        case 5: r = v == w; break;
        default: r = v != w; break;
        }
        v = r;
    }
}

static cplx parse_statement(Ctx *c)
{
    char name[NAME_MAX_LEN + 1];
    skip_ws(c);
    const char *start = c->p;
    if (read_name(c, name)) {
        skip_ws(c);
        if (c->p[0] == '=' && c->p[1] != '=' && c->p[1] != '<' && c->p[1] != '>') {
            c->p++;
            cplx v = parse_expr(c);
            Var *var = add_var(name);
            if (!var) fail(c, ERR_SYNTAX, "メモリが足りません");
            Complex cv = { creal(v), cimag(v) };
            var_put(var, cv);
            return v;
        }
        if (strcmp(name, "CLEAR") == 0 && (*c->p == ':' || *c->p == 0)) {
            clear_vars();
            return 0;
        }
    }
    c->p = start;
    return parse_expr(c);
}

/* the error text and the expression in a message box (MessageBox.Show(text, caption,
 * OK, Exclamation)) on the caller's thread; on stderr when that can't be had */
static void show_error(const char *s)
{
    static void *(*domain_get)(void), *(*image_loaded)(const char *), *(*class_from_name)(void *, const char *, const char *),
        *(*desc_new)(const char *, int), *(*desc_search)(void *, void *), *(*string_new)(void *, const char *),
        *(*runtime_invoke)(void *, void *, void **, void **);
    static void *show;
    char text[sizeof error_text + 1024];
    snprintf(text, sizeof text, "%s\n\n%s", error_text, s);
    if (!show && (*(void **)&domain_get = dlsym(RTLD_DEFAULT, "mono_domain_get")) && domain_get()) {
        *(void **)&image_loaded = dlsym(RTLD_DEFAULT, "mono_image_loaded");
        *(void **)&class_from_name = dlsym(RTLD_DEFAULT, "mono_class_from_name");
        *(void **)&desc_new = dlsym(RTLD_DEFAULT, "mono_method_desc_new");
        *(void **)&desc_search = dlsym(RTLD_DEFAULT, "mono_method_desc_search_in_class");
        *(void **)&string_new = dlsym(RTLD_DEFAULT, "mono_string_new");
        *(void **)&runtime_invoke = dlsym(RTLD_DEFAULT, "mono_runtime_invoke");
        void *img = image_loaded ? image_loaded("System.Windows.Forms") : NULL;
        void *klass = img ? class_from_name(img, "System.Windows.Forms", "MessageBox") : NULL;
        if (klass && desc_new && desc_search && string_new && runtime_invoke)
            show = desc_search(desc_new("MessageBox:Show(string,string,System.Windows.Forms.MessageBoxButtons,"
                                        "System.Windows.Forms.MessageBoxIcon)", 1), klass);
    }
    if (!show) { fprintf(stderr, "VbEval: %s\n", text); return; }
    int buttons = 0, icon = 0x30;
    void *exc = NULL;
    void *args[4] = { string_new(domain_get(), text), string_new(domain_get(), "VbEval"), &buttons, &icon };
    runtime_invoke(show, NULL, args, &exc);
}

static Complex evaluate(const char *s)
{
    Ctx c;
    Complex res = { 0, 0 };
    cplx v = 0;
    last_error = ERR_NONE;
    error_text[0] = 0;
    if (!s) return res;
    c.s = c.p = s;
    c.skip = 0;
    c.depth = 0;
    if (setjmp(c.jb)) {
        if (error_mode == EEM_DefaultShow)
            show_error(s);
        return res;
    }
    for (;;) {
        skip_ws(&c);
        if (*c.p == ':') { c.p++; continue; }   /* empty statement */
        if (*c.p == 0) break;
        v = parse_statement(&c);
        skip_ws(&c);
        if (*c.p == ':') { c.p++; continue; }
        if (*c.p == 0) break;
        if (*c.p == ')') fail(&c, ERR_PAREN, "構文エラー: '(' がありません");
        fail(&c, ERR_SYNTAX, "構文エラー: '%c' の位置が正しくありません", *c.p);
    }
    v = norm0(v);
    res.Real = creal(v);
    res.Imag = cimag(v);
    return res;
}

/* -------------------------------------------------------------- entry points */

EXPORT void EvalReg(int reg) { (void)reg; }

EXPORT Complex Eval(const char *s) { return evaluate(s); }

EXPORT void NumSet(const char *name, double v)
{
    char up[NAME_MAX_LEN + 1];
    upcase_copy(up, name, sizeof up);
    Var *var = add_var(up);
    if (!var) return;
    var->nptr = NULL; var->cptr = NULL;   /* a plain set replaces a binding */
    var->val.Real = v; var->val.Imag = 0;
}

EXPORT void CmpSet(const char *name, double re, double im)
{
    char up[NAME_MAX_LEN + 1];
    upcase_copy(up, name, sizeof up);
    Var *var = add_var(up);
    if (!var) return;
    var->nptr = NULL; var->cptr = NULL;
    var->val.Real = re; var->val.Imag = im;
}

EXPORT void NumShared(const char *name, double *p)
{
    char up[NAME_MAX_LEN + 1];
    upcase_copy(up, name, sizeof up);
    Var *var = add_var(up);
    if (!var) return;
    var->cptr = NULL;
    var->nptr = p;
}

EXPORT void CmpShared(const char *name, Complex *p)
{
    char up[NAME_MAX_LEN + 1];
    upcase_copy(up, name, sizeof up);
    Var *var = add_var(up);
    if (!var) return;
    var->nptr = NULL;
    var->cptr = p;
}

EXPORT int IsVarUsed(const char *name)
{
    char up[NAME_MAX_LEN + 1];
    upcase_copy(up, name, sizeof up);
    return find_var(up) != NULL;
}

EXPORT double NumGet(const char *name)
{
    char up[NAME_MAX_LEN + 1];
    upcase_copy(up, name, sizeof up);
    Var *v = find_var(up);
    return v ? var_get(v).Real : 0.0;
}

EXPORT Complex CmpGet(const char *name)
{
    char up[NAME_MAX_LEN + 1];
    Complex z = { 0, 0 };
    upcase_copy(up, name, sizeof up);
    Var *v = find_var(up);
    return v ? var_get(v) : z;
}

EXPORT int EvalError(void) { return last_error; }

EXPORT void VarClear(void) { clear_vars(); }

EXPORT void SetEvalErrorMode(int mode) { error_mode = mode; }

EXPORT int GetEvalErrorMode(void) { return error_mode; }

EXPORT void SetAllowUndefined(int mode) { allow_mode = mode; }

/* The caller's marshaller frees the returned string, so each call hands out a new copy. */
EXPORT char *EvalErrorText(void) { return strdup(error_text); }

EXPORT void EvalCallback(EvalCallbackFn fn) { callback = fn; }
