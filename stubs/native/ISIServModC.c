/* Working replacement of ISIServModC.dll (Windows only): quickSort and RegressionLin,
   as FMRApp's modMain declares them. */
#include <math.h>

/* Sorts arr[start..end] (inclusive) ascending. */
void quickSort(double *arr, int start, int end)
{
    while (start < end) {
        double pivot = arr[(start + end) / 2];
        int i = start, j = end;
        while (i <= j) {
            while (arr[i] < pivot) i++;
            while (arr[j] > pivot) j--;
            if (i <= j) { double t = arr[i]; arr[i] = arr[j]; arr[j] = t; i++; j--; }
        }
        if (j - start < end - i) { quickSort(arr, start, j); start = i; }
        else { quickSort(arr, i, end); end = j; }
    }
}

/* Least-squares line y = offs + slope*x through the n points x[0..n-1], y[0..n-1];
   r gets the correlation coefficient (the callers square it). Returns 0, or -1 when
   the points do not fix a line. */
short RegressionLin(double *x, double *y, int n, double *offs, double *slope, double *r)
{
    double sx = 0, sy = 0, sxx = 0, syy = 0, sxy = 0, dx, dy;
    int i;
    *offs = 0; *slope = 0; *r = 0;
    if (n < 2) return -1;
    for (i = 0; i < n; i++) {
        sx += x[i]; sy += y[i]; sxx += x[i] * x[i]; syy += y[i] * y[i]; sxy += x[i] * y[i];
    }
    dx = n * sxx - sx * sx;
    dy = n * syy - sy * sy;
    if (dx == 0) return -1;
    *slope = (n * sxy - sx * sy) / dx;
    *offs = (sy - *slope * sx) / n;
    *r = dy > 0 ? (n * sxy - sx * sy) / sqrt(dx * dy) : 1;
    return 0;
}
