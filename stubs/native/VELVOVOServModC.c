/* Working replacement of VELVOVOServModC.dll (Windows only): MedianFilter, as the
   SpectrumAnalyzer plug-in declares it. out[i] is the median of in[i-f..i+f], the window
   cut at the ends. Returns 0, or -1 for bad arguments. */
short MedianFilter(double *in, int n, int f, double *out)
{
    double w[1025];
    int i, j, k, lo, hi, m;
    if (n < 1 || f < 0 || 2 * f + 1 > 1025) return -1;
    for (i = 0; i < n; i++) {
        lo = i - f < 0 ? 0 : i - f;
        hi = i + f > n - 1 ? n - 1 : i + f;
        m = 0;
        for (j = lo; j <= hi; j++) {            /* insertion into the sorted window */
            for (k = m; k > 0 && w[k - 1] > in[j]; k--) w[k] = w[k - 1];
            w[k] = in[j];
            m++;
        }
        out[i] = m % 2 ? w[m / 2] : (w[m / 2 - 1] + w[m / 2]) / 2;
    }
    return 0;
}
