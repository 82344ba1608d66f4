/*
 * Stand-in for statextn.dll, the native statistics extension of the worksheet
 * (declared in src/XSheet.Designer.vb, called from XSheet.Tukey.vb equTukey and
 * XSheet.DunnettAndAnovaHelpers.vb equDunnett). Only the seven entry points the program calls are
 * written here; Mono loads this as libstatextn.so through the dllmap in
 * app.config.
 *
 * Conventions taken from the callers:
 *  - every array argument is passed as a pointer to its first element;
 *  - matrices (pOut, qOut, tOut) are k x k, row-major: cell (i, j) is at i*k + j;
 *  - pOut(i, j) is the p-value of group i against group j, the diagonal is 1;
 *    qOut(i, j) / tOut(i, j) hold the statistic of (mean i - mean j), diagonal 0;
 *  - paired data y is nSubj x k, row-major (subject i, group j at i*k + j);
 *  - the return value is 1 on success and 0 on bad arguments (the caller then
 *    shows *DLL_ERROR*).
 *
 * Tukey and Tukey-Kramer p-values come from the studentized range distribution
 * (ptukey of Debian's r-mathlib, libRmath). The other tests give family-wise
 * (single-step, max-|t|) p-values by Monte Carlo: the contrasts' t statistics
 * are multivariate t with the given error df, the correlation of the group
 * means taken from the design (independent / repeated-measures: equal
 * variance) or from the sample covariance of the subjects (paired). The
 * generator is this file's own xoshiro256** seeded from `seed` by splitmix64,
 * so the same seed gives the same result.
 */
#define MATHLIB_STANDALONE 1
#include <Rmath.h>
#include <math.h>
#include <stdint.h>
#include <stdlib.h>
#include <string.h>

#define EXPORT __attribute__((visibility("default")))

/* ------------------------------------------------------------------ PRNG */

typedef struct {
    uint64_t s[4];
    int has_spare;
    double spare;
} rng_t;

static uint64_t splitmix64(uint64_t *x)
{
    uint64_t z = (*x += 0x9E3779B97F4A7C15ULL);
    z = (z ^ (z >> 30)) * 0xBF58476D1CE4E5B9ULL;
    z = (z ^ (z >> 27)) * 0x94D049BB133111EBULL;
    return z ^ (z >> 31);
}

static void rng_seed(rng_t *r, uint32_t seed)
{
    uint64_t x = seed;
    for (int i = 0; i < 4; i++) r->s[i] = splitmix64(&x);
    r->has_spare = 0;
    r->spare = 0.0;
}

static inline uint64_t rotl(uint64_t x, int k) { return (x << k) | (x >> (64 - k)); }

static inline uint64_t rng_next(rng_t *r)
{
    uint64_t *s = r->s;
    uint64_t result = rotl(s[1] * 5, 7) * 9;
    uint64_t t = s[1] << 17;
    s[2] ^= s[0];
    s[3] ^= s[1];
    s[1] ^= s[2];
    s[0] ^= s[3];
    s[2] ^= t;
    s[3] = rotl(s[3], 45);
    return result;
}

/* uniform on (0, 1) */
static inline double rng_unif(rng_t *r)
{
    return ((double)(rng_next(r) >> 11) + 0.5) * (1.0 / 9007199254740992.0);
}

/* standard normal, Marsaglia's polar method */
static inline double rng_norm(rng_t *r)
{
    if (r->has_spare) {
        r->has_spare = 0;
        return r->spare;
    }
    double u, v, s;
    do {
        u = 2.0 * rng_unif(r) - 1.0;
        v = 2.0 * rng_unif(r) - 1.0;
        s = u * u + v * v;
    } while (s >= 1.0 || s == 0.0);
    double f = sqrt(-2.0 * log(s) / s);
    r->spare = v * f;
    r->has_spare = 1;
    return u * f;
}

/* gamma(shape, 1), Marsaglia and Tsang; shape < 1 by the u^(1/shape) boost */
static double rng_gamma(rng_t *r, double shape)
{
    if (shape < 1.0) {
        double g = rng_gamma(r, shape + 1.0);
        return g * pow(rng_unif(r), 1.0 / shape);
    }
    double d = shape - 1.0 / 3.0, c = 1.0 / sqrt(9.0 * d);
    for (;;) {
        double x, v;
        do {
            x = rng_norm(r);
            v = 1.0 + c * x;
        } while (v <= 0.0);
        v = v * v * v;
        double u = rng_unif(r);
        if (u < 1.0 - 0.0331 * x * x * x * x) return d * v;
        if (log(u) < 0.5 * x * x + d * (1.0 - v + log(v))) return d * v;
    }
}

/* sqrt(chi2(df) / df): the common scale of a multivariate t */
static inline double rng_chi_scale(rng_t *r, double df)
{
    if (!isfinite(df) || df > 1e8) return 1.0;
    double s = sqrt(2.0 * rng_gamma(r, 0.5 * df) / df);
    return s > 0.0 ? s : 1e-300;
}

/* ------------------------------------------------------- Monte Carlo core */

/*
 * Family-wise p-values of a single-step max-|t| test.
 * Z ~ N(0, L L') with L lower-triangular k x k (row-major); contrast c compares
 * groups a[c] and b[c]: T_c = (Z_a - Z_b) / (sd[c] * u), u = sqrt(chi2(df)/df).
 * Contrasts with sd[c] <= 0 are left out of the maximum.
 * p[c] = share of simulations with max_c' |T_c'| >= obs[c] (obs >= 0).
 */
static void mc_maxabs(int k, const double *L, int nc, const int *a, const int *b,
                      const double *sd, double df, int nSim, uint32_t seed,
                      const double *obs, double *p)
{
    rng_t r;
    rng_seed(&r, seed);
    double *e = malloc(sizeof(double) * (size_t)k);
    double *z = malloc(sizeof(double) * (size_t)k);
    double *inv = malloc(sizeof(double) * (size_t)nc);
    long long *cnt = calloc((size_t)nc, sizeof(long long));
    for (int c = 0; c < nc; c++) inv[c] = sd[c] > 0.0 ? 1.0 / sd[c] : 0.0;

    for (int s = 0; s < nSim; s++) {
        for (int i = 0; i < k; i++) e[i] = rng_norm(&r);
        for (int i = 0; i < k; i++) {
            double acc = 0.0;
            const double *row = L + (size_t)i * k;
            for (int j = 0; j <= i; j++) acc += row[j] * e[j];
            z[i] = acc;
        }
        double u = rng_chi_scale(&r, df);
        double mx = 0.0;
        for (int c = 0; c < nc; c++) {
            if (inv[c] == 0.0) continue;
            double t = fabs(z[a[c]] - z[b[c]]) * inv[c];
            if (t > mx) mx = t;
        }
        mx /= u;
        for (int c = 0; c < nc; c++)
            if (mx >= obs[c]) cnt[c]++;
    }
    for (int c = 0; c < nc; c++) p[c] = (double)cnt[c] / (double)nSim;
    free(e);
    free(z);
    free(inv);
    free(cnt);
}

/* Cholesky of a positive semi-definite k x k matrix S (row-major) into L;
 * a pivot that vanishes (linear dependence) gets a zero column. */
static void chol_psd(int k, const double *S, double *L)
{
    double scale = 0.0;
    for (int i = 0; i < k; i++)
        if (S[i * k + i] > scale) scale = S[i * k + i];
    double tol = 1e-12 * (scale > 0.0 ? scale : 1.0);
    memset(L, 0, sizeof(double) * (size_t)k * k);
    for (int j = 0; j < k; j++) {
        double d = S[j * k + j];
        for (int m = 0; m < j; m++) d -= L[j * k + m] * L[j * k + m];
        if (d <= tol) continue; /* column stays zero */
        double ljj = sqrt(d);
        L[j * k + j] = ljj;
        for (int i = j + 1; i < k; i++) {
            double v = S[i * k + j];
            for (int m = 0; m < j; m++) v -= L[i * k + m] * L[j * k + m];
            L[i * k + j] = v / ljj;
        }
    }
}

/* t = diff / se with the limits the callers can display: se 0 gives +-inf or 0 */
static double t_of(double diff, double se)
{
    if (se > 0.0) return diff / se;
    if (diff > 0.0) return HUGE_VAL;
    if (diff < 0.0) return -HUGE_VAL;
    return 0.0;
}

/* Fills pOut/tOut (k x k) for all pairs from per-pair t and family-wise p */
typedef struct {
    int nc;
    int *a, *b;
    double *sd, *obs, *t, *p;
} pairs_t;

static int pairs_alloc(pairs_t *P, int nc)
{
    P->nc = nc;
    P->a = malloc(sizeof(int) * (size_t)nc);
    P->b = malloc(sizeof(int) * (size_t)nc);
    P->sd = malloc(sizeof(double) * (size_t)nc);
    P->obs = malloc(sizeof(double) * (size_t)nc);
    P->t = malloc(sizeof(double) * (size_t)nc);
    P->p = malloc(sizeof(double) * (size_t)nc);
    return P->a && P->b && P->sd && P->obs && P->t && P->p;
}

static void pairs_free(pairs_t *P)
{
    free(P->a);
    free(P->b);
    free(P->sd);
    free(P->obs);
    free(P->t);
    free(P->p);
}

static int bad_df(double df) { return !(df > 0.0) || isnan(df); }

/* ------------------------------------------------------- Tukey (ptukey) */

static int tukey_common(const double *means, const int *ns, int k, double mse,
                        double df, double *pOut, double *qOut, int classic)
{
    if (!means || !ns || !pOut || !qOut || k < 2) return 0;
    if (!(mse >= 0.0) || bad_df(df)) return 0;
    double hmean = 0.0; /* harmonic mean of the group sizes, for the classic test */
    for (int i = 0; i < k; i++) {
        if (ns[i] <= 0) return 0;
        hmean += 1.0 / ns[i];
    }
    hmean = k / hmean;
    for (int i = 0; i < k; i++) {
        for (int j = 0; j < k; j++) {
            double *p = &pOut[i * k + j], *q = &qOut[i * k + j];
            if (i == j) {
                *p = 1.0;
                *q = 0.0;
                continue;
            }
            double se = classic ? sqrt(mse / hmean)
                                : sqrt(0.5 * mse * (1.0 / ns[i] + 1.0 / ns[j]));
            double qq = fabs(t_of(means[i] - means[j], se));
            *q = qq;
            if (isinf(qq)) *p = 0.0;
            else if (qq == 0.0) *p = 1.0;
            else *p = ptukey(qq, 1.0, (double)k, df, 0, 0);
        }
    }
    return 1;
}

EXPORT int TukeyClassicPValuesMatrix(const double *means, const int *ns, int nGroups,
                                     double mse, double dfError, double *pOut, double *qOut)
{
    return tukey_common(means, ns, nGroups, mse, dfError, pOut, qOut, 1);
}

EXPORT int TukeyKramerPValuesMatrix(const double *means, const int *ns, int nGroups,
                                    double mse, double dfError, double *pOut, double *qOut)
{
    return tukey_common(means, ns, nGroups, mse, dfError, pOut, qOut, 0);
}

/* ------------------------------------------- equal-variance designs (MC) */

/* Group means with variances mse / n[i]; all pairs (tukey) or all vs control.
 * Writes pOut (and tOut if given). */
static int equalvar_mc(const double *means, const double *nsd, int k, double mse, double df,
                       int iControl, int nSim, uint32_t seed, double *pOut, double *tOut)
{
    if (!(mse >= 0.0) || bad_df(df) || nSim <= 0) return 0;
    int nc = iControl < 0 ? k * (k - 1) / 2 : k - 1;
    pairs_t P;
    double *L = calloc((size_t)k * k, sizeof(double));
    if (!L || !pairs_alloc(&P, nc)) {
        free(L);
        return 0;
    }
    for (int i = 0; i < k; i++) L[i * k + i] = 1.0 / sqrt(nsd[i]);
    int c = 0;
    for (int i = 0; i < k; i++)
        for (int j = 0; j < k; j++) {
            if (iControl < 0 ? !(i < j) : !(i == iControl && j != i)) continue;
            P.a[c] = j; /* statistic of mean j - mean i, i = control */
            P.b[c] = i;
            P.sd[c] = sqrt(1.0 / nsd[i] + 1.0 / nsd[j]);
            P.t[c] = t_of(means[j] - means[i], sqrt(mse) * P.sd[c]);
            P.obs[c] = fabs(P.t[c]);
            c++;
        }
    if (mse == 0.0) /* no error variance: nothing to simulate */
        for (c = 0; c < nc; c++) P.p[c] = P.obs[c] > 0.0 ? 0.0 : 1.0;
    else
        mc_maxabs(k, L, nc, P.a, P.b, P.sd, df, nSim, seed, P.obs, P.p);

    for (int i = 0; i < k * k; i++) {
        pOut[i] = iControl < 0 ? 1.0 : NAN; /* Dunnett: only control row/column */
        if (tOut) tOut[i] = 0.0;
    }
    for (int i = 0; i < k; i++) pOut[i * k + i] = 1.0;
    for (c = 0; c < nc; c++) {
        int i = P.b[c], j = P.a[c];
        pOut[i * k + j] = pOut[j * k + i] = P.p[c];
        if (tOut) {
            tOut[j * k + i] = P.t[c];
            tOut[i * k + j] = 0.0 - P.t[c];
        }
    }
    pairs_free(&P);
    free(L);
    return 1;
}

EXPORT int RMTukeyLikePValuesMatrix(const double *means, int nGroups, double mse, double dfError,
                                    int nPerGrp, int nSim, uint32_t seed, double *pOut,
                                    double *tOut)
{
    if (!means || !pOut || !tOut || nGroups < 2 || nPerGrp <= 0) return 0;
    double *nsd = malloc(sizeof(double) * (size_t)nGroups);
    if (!nsd) return 0;
    for (int i = 0; i < nGroups; i++) nsd[i] = nPerGrp;
    int rc = equalvar_mc(means, nsd, nGroups, mse, dfError, -1, nSim, seed, pOut, tOut);
    free(nsd);
    return rc;
}

EXPORT int DunnettPValuesMatrix(const double *means, const int *ns, int nGroups, double mse,
                                double dfError, int iControl, int nSim, uint32_t seed,
                                double *pOut)
{
    if (!means || !ns || !pOut || nGroups < 2 || iControl < 0 || iControl >= nGroups) return 0;
    double *nsd = malloc(sizeof(double) * (size_t)nGroups);
    if (!nsd) return 0;
    int rc = 1;
    for (int i = 0; i < nGroups; i++) {
        if (ns[i] <= 0) rc = 0;
        nsd[i] = ns[i];
    }
    if (rc) rc = equalvar_mc(means, nsd, nGroups, mse, dfError, iControl, nSim, seed, pOut, NULL);
    free(nsd);
    return rc;
}

EXPORT int RMDunnettLikePValuesMatrix(const double *means, int nGroups, double mse,
                                      double dfError, int nPerGrp, int iControl, int nSim,
                                      uint32_t seed, double *pOut)
{
    if (!means || !pOut || nGroups < 2 || nPerGrp <= 0 || iControl < 0 || iControl >= nGroups)
        return 0;
    double *nsd = malloc(sizeof(double) * (size_t)nGroups);
    if (!nsd) return 0;
    for (int i = 0; i < nGroups; i++) nsd[i] = nPerGrp;
    int rc = equalvar_mc(means, nsd, nGroups, mse, dfError, iControl, nSim, seed, pOut, NULL);
    free(nsd);
    return rc;
}

/* ------------------------------------------------------ paired designs (MC) */

/* y is n x k row-major. Each pair's t uses the variance of its own subject
 * differences (df n - 1); the joint law comes from the sample covariance. */
static int paired_mc(const double *y, int n, int k, int iControl, int nSim, uint32_t seed,
                     double *pOut, double *tOut)
{
    if (!y || !pOut || n < 2 || k < 2 || nSim <= 0) return 0;
    if (iControl >= k) return 0;
    int nc = iControl < 0 ? k * (k - 1) / 2 : k - 1;
    double *m = calloc((size_t)k, sizeof(double));
    double *S = calloc((size_t)k * k, sizeof(double));
    double *L = calloc((size_t)k * k, sizeof(double));
    pairs_t P;
    if (!m || !S || !L || !pairs_alloc(&P, nc)) {
        free(m);
        free(S);
        free(L);
        return 0;
    }
    for (int s = 0; s < n; s++)
        for (int j = 0; j < k; j++) m[j] += y[s * k + j];
    for (int j = 0; j < k; j++) m[j] /= n;
    for (int s = 0; s < n; s++)
        for (int i = 0; i < k; i++)
            for (int j = 0; j < k; j++)
                S[i * k + j] += (y[s * k + i] - m[i]) * (y[s * k + j] - m[j]);
    for (int i = 0; i < k * k; i++) S[i] /= (n - 1);
    chol_psd(k, S, L);

    int c = 0;
    int any = 0;
    for (int i = 0; i < k; i++)
        for (int j = 0; j < k; j++) {
            if (iControl < 0 ? !(i < j) : !(i == iControl && j != i)) continue;
            /* variance of the subject differences y_j - y_i, straight from the data */
            double md = m[j] - m[i], ss = 0.0;
            for (int s = 0; s < n; s++) {
                double d = y[s * k + j] - y[s * k + i] - md;
                ss += d * d;
            }
            double var = ss / (n - 1);
            double scale = fabs(S[i * k + i]) + fabs(S[j * k + j]);
            if (var <= 1e-14 * scale) var = 0.0;
            P.a[c] = j;
            P.b[c] = i;
            P.sd[c] = sqrt(var);
            P.t[c] = t_of(md, sqrt(var / n));
            P.obs[c] = fabs(P.t[c]);
            if (P.sd[c] > 0.0) any = 1;
            c++;
        }
    if (!any)
        for (c = 0; c < nc; c++) P.p[c] = P.obs[c] > 0.0 ? 0.0 : 1.0;
    else
        mc_maxabs(k, L, nc, P.a, P.b, P.sd, (double)(n - 1), nSim, seed, P.obs, P.p);

    for (int i = 0; i < k * k; i++) {
        pOut[i] = iControl < 0 ? 1.0 : NAN;
        if (tOut) tOut[i] = 0.0;
    }
    for (int i = 0; i < k; i++) pOut[i * k + i] = 1.0;
    for (c = 0; c < nc; c++) {
        int i = P.b[c], j = P.a[c];
        pOut[i * k + j] = pOut[j * k + i] = P.p[c];
        if (tOut) {
            tOut[j * k + i] = P.t[c];
            tOut[i * k + j] = 0.0 - P.t[c];
        }
    }
    pairs_free(&P);
    free(m);
    free(S);
    free(L);
    return 1;
}

EXPORT int PairedTukeyLikePValuesMatrix(const double *y, int nSubj, int nGroups, int nSim,
                                        uint32_t seed, double *pOut, double *tOut)
{
    if (!tOut) return 0;
    return paired_mc(y, nSubj, nGroups, -1, nSim, seed, pOut, tOut);
}

EXPORT int PairedDunnettPValuesMatrix(const double *data, int nSubjects, int nGroups,
                                      int iControl, int nSim, uint32_t seed, double *pOut)
{
    if (iControl < 0) return 0;
    return paired_mc(data, nSubjects, nGroups, iControl, nSim, seed, pOut, NULL);
}
