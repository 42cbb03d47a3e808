/* Ersatz für koordtrans64.dll, Umringpolygone: bestimmender (konvexer) Umring einer Punktmenge
 * (UMRPOL) und Punkt-in-Polygon-Test (UMRPIP). Argumente als Zeiger wie die VB-Declares, Felder
 * ab dem übergebenen ersten Element. Y = Rechtswert (in der Ebene nach rechts), X = Hochwert. */
#include <math.h>
#include <stdlib.h>

typedef struct { double y, x; int i; } Ecke;

static int yx_cmp(const void *p, const void *q)
{
    const Ecke *e = p, *f = q;
    if (e->y != f->y) return e->y < f->y ? -1 : 1;
    return (e->x > f->x) - (e->x < f->x);
}

/* > 0: Knick von a über b nach c gegen den Uhrzeigersinn */
static double orient(const double *Y, const double *X, int a, int b, int c)
{
    return (Y[b] - Y[a]) * (X[c] - X[a]) - (X[b] - X[a]) * (Y[c] - Y[a]);
}

/* Konvexe Hülle (Andrew), gegen den Uhrzeigersinn ab dem Punkt mit kleinstem Rechtswert, ohne
 * Punkte auf geraden Kanten und ohne Schlusspunkt; anzPOL <= anzALL. */
void UMRPOL(const int *anzALL, const double *YALL, const double *XALL, int *anzPOL, double *YPOL,
            double *XPOL)
{
    int i, k = 0, t, n = *anzALL, *h = malloc(sizeof *h * (2 * n + 1));
    Ecke *e = malloc(sizeof *e * (n + 1));

    *anzPOL = 0;
    if (!e || !h || n < 1) { free(e); free(h); return; }
    for (i = 0; i < n; i++) { e[i].y = YALL[i]; e[i].x = XALL[i]; e[i].i = i; }
    qsort(e, n, sizeof *e, yx_cmp);
    for (i = 0; i < n; i++) { /* untere Kette */
        while (k >= 2 && orient(YALL, XALL, h[k - 2], h[k - 1], e[i].i) <= 0) k--;
        h[k++] = e[i].i;
    }
    for (t = k + 1, i = n - 2; i >= 0; i--) { /* obere Kette */
        while (k >= t && orient(YALL, XALL, h[k - 2], h[k - 1], e[i].i) <= 0) k--;
        h[k++] = e[i].i;
    }
    if (k > 1) k--; /* der Startpunkt steht am Ende noch einmal */
    if (k == 2 && YALL[h[0]] == YALL[h[1]] && XALL[h[0]] == XALL[h[1]]) k = 1;
    for (i = 0; i < k; i++) { YPOL[i] = YALL[h[i]]; XPOL[i] = XALL[h[i]]; }
    *anzPOL = k;
    free(e); free(h);
}

/* pruefkennung 0 außerhalb, 1 innerhalb, 2 auf dem Rand (0.001 mm); ein wiederholter Schlusspunkt
 * stört nicht. fehlerkennung 1: weniger als 3 Polygonpunkte. */
void UMRPIP(const double *YWHO, const double *XWHO, const double *YPOL, const double *XPOL,
            const int *anzPOL, int *pruefkennung, int *fehlerkennung)
{
    int i, n = *anzPOL, innen = 0;
    double y = *YWHO, x = *XWHO;

    *pruefkennung = 0;
    *fehlerkennung = 1;
    if (n < 3) return;
    *fehlerkennung = 0;
    for (i = 0; i < n; i++) {
        int j = (i + 1) % n;
        double ay = YPOL[i] - y, ax = XPOL[i] - x, by = YPOL[j] - y, bx = XPOL[j] - x;
        double dy = by - ay, dx = bx - ax, l2 = dy * dy + dx * dx;
        double s = l2 > 0 ? -(ay * dy + ax * dx) / l2 : 0;
        s = s < 0 ? 0 : s > 1 ? 1 : s;
        if (hypot(ay + s * dy, ax + s * dx) < 1e-6) { *pruefkennung = 2; return; }
        if ((ax > 0) != (bx > 0) && (ay * bx - ax * by) * (bx - ax) > 0) innen = !innen;
    }
    *pruefkennung = innen;
}
