/* Stand-in for eofft.dll, the native FFT of PelmeLin (App/EoFFTNative.vb), for Mono on Linux
 * (mapped by a dllmap in PelmeLin.exe.config). Written from the callers, which all call
 *   EoFFTInit(2, N, direction, 0, 0, winpars, 130, pre, post, &length)
 * and then EoFFT(handle, re, im) on two Single arrays of N values, transformed in place. A forward
 * transform takes real data (the callers leave the last trace's values in im), an inverse the pair
 * of a real signal's spectrum: it reads bins 0 to N/2 and takes the upper half as their mirror, so
 * bins a caller zeroes above its cut-off (the upper half among them) do not halve the result. The
 * forward transform (direction 1) is scaled by 1/N, so twice a bin's magnitude is the amplitude
 * of that frequency; the inverse (direction -1) is not, so forward then inverse gives the samples
 * back. WINDOWS = 0 (the only value passed) means no window: the window data are all 1.
 * winpars and the preWINDOWS flags are taken as given and do not change the data. */
#include <math.h>
#include <stdlib.h>
#include <string.h>

typedef struct { int n, inverse; } plan;
#define MAXPLANS 256
static plan *plans[MAXPLANS];

int EoFFTInit(int layout, int n, int direction, int options, int windows, int winpars, int prewindows,
              double *prefftout, double *postfftout, int *nlength)
{
    int h;
    (void)layout; (void)options; (void)winpars; (void)prewindows;
    if (n < 1 || windows != 0) return -1;
    for (h = 1; h < MAXPLANS && plans[h]; h++) ;
    if (h == MAXPLANS) return -1;
    plans[h] = malloc(sizeof(plan));
    plans[h]->n = n;
    plans[h]->inverse = direction < 0;
    if (prefftout) *prefftout = 0;
    if (postfftout) *postfftout = 0;
    if (nlength) *nlength = n;
    return h;
}

static plan *get(int h) { return h > 0 && h < MAXPLANS ? plans[h] : NULL; }

/* Discrete Fourier transform of n points, radix-2 when n is a power of two. */
static void transform(double *re, double *im, int n, int inverse)
{
    double sign = inverse ? 1.0 : -1.0;
    int i, j, k, len;
    if ((n & (n - 1)) == 0) {
        for (i = 1, j = 0; i < n; i++) {
            int bit = n >> 1;
            for (; j & bit; bit >>= 1) j ^= bit;
            j ^= bit;
            if (i < j) {
                double t = re[i]; re[i] = re[j]; re[j] = t;
                t = im[i]; im[i] = im[j]; im[j] = t;
            }
        }
        for (len = 2; len <= n; len <<= 1) {
            double a = sign * 2 * M_PI / len;
            for (i = 0; i < n; i += len)
                for (k = 0; k < len / 2; k++) {
                    double wr = cos(a * k), wi = sin(a * k);
                    double *ur = &re[i + k], *ui = &im[i + k], *vr = &re[i + k + len / 2], *vi = &im[i + k + len / 2];
                    double tr = *vr * wr - *vi * wi, ti = *vr * wi + *vi * wr;
                    *vr = *ur - tr; *vi = *ui - ti;
                    *ur += tr; *ui += ti;
                }
        }
    } else {
        double *r = calloc(n, sizeof(double)), *m = calloc(n, sizeof(double));
        for (k = 0; k < n; k++)
            for (i = 0; i < n; i++) {
                double a = sign * 2 * M_PI * (double)k * i / n;
                r[k] += re[i] * cos(a) - im[i] * sin(a);
                m[k] += re[i] * sin(a) + im[i] * cos(a);
            }
        memcpy(re, r, n * sizeof(double));
        memcpy(im, m, n * sizeof(double));
        free(r); free(m);
    }
}

/* re and im hold n Singles each; im may be 0 (no imaginary input, only the real part returned). */
int EoFFT(int h, float *re, float *im)
{
    plan *p = get(h);
    double *r, *m, scale;
    int i;
    if (!p || !re) return -1;
    r = malloc(p->n * sizeof(double));
    m = malloc(p->n * sizeof(double));
    for (i = 0; i < p->n; i++) { r[i] = re[i]; m[i] = im && p->inverse ? im[i] : 0; }
    if (p->inverse)
        for (i = 1; i < (p->n + 1) / 2; i++) { r[p->n - i] = r[i]; m[p->n - i] = -m[i]; }
    transform(r, m, p->n, p->inverse);
    scale = p->inverse ? 1.0 : 1.0 / p->n;
    for (i = 0; i < p->n; i++) {
        re[i] = (float)(r[i] * scale);
        if (im) im[i] = (float)(m[i] * scale);
    }
    free(r); free(m);
    return p->n;
}

void EoFFTClose(int h)
{
    if (get(h)) { free(plans[h]); plans[h] = NULL; }
}

int EoFFTGetSize(int h)
{
    plan *p = get(h);
    return p ? p->n : 0;
}

/* The window applied: none, so every coefficient is 1. */
void EoFFTCopyWindowData(int h, float *arr)
{
    plan *p = get(h);
    int i;
    if (p && arr)
        for (i = 0; i < p->n; i++) arr[i] = 1.0f;
}
