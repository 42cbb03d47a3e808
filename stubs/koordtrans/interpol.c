/* Ersatz für koordtrans64.dll, Interpolation und Dreiecksvermaschung: multiquadratische
 * Interpolation (MQ2IN1, MQ2PU1, MQFORS), Natural-Neighbour-Interpolation nach Sibson (NATNPEIN,
 * NATNINT1) und natürlicher Umring (NNEIPEIN, NNEIRAUS, NNEIUMRI).
 * Alle Argumente kommen als Zeiger, wie die VB-Declares sie übergeben; Felder ab dem übergebenen
 * ersten Element, Punktnummern 1-basiert (Punkt i steht in Y[i-1], X[i-1]). Y = Rechtswert (in
 * der Ebene nach rechts), X = Hochwert (nach oben).
 *
 * Tabelle der Vermaschung (eigene Belegung, VB liest sie nicht): Eintrag t = 1..anzVMS ist ein
 * Delaunay-Dreieck, d.h. ein Voronoi-Eckpunkt, in dem sich drei Mittelsenkrechte schneiden. Seine
 * Punkte stehen gegen den Uhrzeigersinn in KTJ(t), KTI(t) und KTL(t) (NNEI*, dazu die Innenwinkel
 * an diesen Punkten in gon in STH(t), ATH(t), BTH(t)) bzw. STH(t) als ganze Zahl (NATN*, die kein
 * KTL haben). KST(i) <> 0: Punkt i ist eingefügt. Solange alle eingefügten Punkte auf einer
 * Geraden liegen, ist die Tabelle leer. Geometrische Tests rechnen relativ zum neuen bzw. zu
 * interpolierenden Punkt, damit große Rechtswerte keine Stellen kosten. */
#include <math.h>
#include <stdlib.h>

#define EPS_PUNKT 1e-6 /* Punkte gleicher Lage: 0.001 mm */

/* ----------------------------------------------------------------- multiquadratische Interpolation */

/* Fortschritt des laufenden MQ2IN1 (prozessweit, von einem anderen Thread gelesen) */
static volatile int mq_phase, mq_index;

void MQFORS(int *fortskenn, int *indST)
{
    *fortskenn = mq_phase;
    *indST = mq_index;
}

/* u(P) = USK(n+1) + USK(n+2)*yP + USK(n+3)*xP + Summe USK(j)*s(P,j) mit s = Strecke */
void MQ2PU1(const int *anzST, const double *Y, const double *X, const double *USK,
            const double *YPUN, const double *XPUN, double *UPUN)
{
    int j, n = *anzST;
    double y = *YPUN, x = *XPUN, u = USK[n] + USK[n + 1] * y + USK[n + 2] * x;
    for (j = 0; j < n; j++)
        u += USK[j] * hypot(y - Y[j], x - X[j]);
    *UPUN = u;
}

/* Ausgleichende Ebene, dann Streckenmatrix S*c = Restwerte (Hardy, ohne Glättung). Fehler:
 * 1 weniger als 3 Punkte, 2 Ebene singulär, 3 Streckenmatrix singulär, 4 kein Speicher.
 * HMX (einfach genaues Arbeitsfeld des Aufrufers) bleibt unbenutzt: gelöst wird doppelt genau. */
void MQ2IN1(const int *anzST, const double *Y, const double *X, const double *U, double *USK,
            float *HMX, int *fehlerkennung)
{
    int i, j, k, p, n = *anzST;
    double my = 0, mx = 0, mu = 0, syy = 0, sxx = 0, syx = 0, suy = 0, sux = 0, det, b1, b2;
    double *S, *r, smax = 0, f;
    (void)HMX;

    mq_index = 0;
    mq_phase = 1;
    *fehlerkennung = 1;
    if (n < 3) return;
    for (i = 0; i < n; i++) { my += Y[i]; mx += X[i]; mu += U[i]; }
    my /= n; mx /= n; mu /= n;
    for (i = 0; i < n; i++) {
        double dy = Y[i] - my, dx = X[i] - mx, du = U[i] - mu;
        syy += dy * dy; sxx += dx * dx; syx += dy * dx; suy += du * dy; sux += du * dx;
    }
    det = syy * sxx - syx * syx;
    *fehlerkennung = 2;
    if (!(det > 1e-12 * syy * sxx)) return;
    b1 = (suy * sxx - sux * syx) / det;
    b2 = (sux * syy - suy * syx) / det;

    *fehlerkennung = 4;
    S = malloc(sizeof *S * n * n);
    r = malloc(sizeof *r * n);
    if (!S || !r) { free(S); free(r); return; }
    mq_phase = 2;
    for (i = 0; i < n; i++) {
        mq_index = i + 1;
        r[i] = U[i] - (mu + b1 * (Y[i] - my) + b2 * (X[i] - mx));
    }
    mq_phase = 3;
    for (i = 0; i < n; i++) {
        mq_index = i + 1;
        for (j = 0; j < n; j++) {
            S[i * n + j] = hypot(Y[i] - Y[j], X[i] - X[j]);
            if (S[i * n + j] > smax) smax = S[i * n + j];
        }
    }
    /* Gauß mit Spaltenpivotsuche (die Diagonale ist 0) */
    mq_phase = 4;
    *fehlerkennung = 3;
    for (k = 0; k < n; k++) {
        mq_index = k + 1;
        for (p = k, i = k + 1; i < n; i++)
            if (fabs(S[i * n + k]) > fabs(S[p * n + k])) p = i;
        if (!(fabs(S[p * n + k]) > 1e-12 * smax)) { free(S); free(r); return; }
        if (p != k) {
            for (j = k; j < n; j++) { f = S[k * n + j]; S[k * n + j] = S[p * n + j]; S[p * n + j] = f; }
            f = r[k]; r[k] = r[p]; r[p] = f;
        }
        for (i = k + 1; i < n; i++) {
            f = S[i * n + k] / S[k * n + k];
            if (f == 0) continue;
            for (j = k; j < n; j++) S[i * n + j] -= f * S[k * n + j];
            r[i] -= f * r[k];
        }
    }
    mq_phase = 5;
    for (i = n - 1; i >= 0; i--) {
        mq_index = i + 1;
        f = r[i];
        for (j = i + 1; j < n; j++) f -= S[i * n + j] * USK[j];
        USK[i] = f / S[i * n + i];
    }
    USK[n] = mu - b1 * my - b2 * mx;
    USK[n + 1] = b1;
    USK[n + 2] = b2;
    free(S); free(r);
    *fehlerkennung = 0;
    mq_phase = 6;
}

/* ----------------------------------------------------------------- Dreiecksvermaschung */

typedef struct { double y, x; } Pt;

typedef struct {
    int *j, *i, *l;   /* Punkte KTJ, KTI, KTL (l = NULL: dritter Punkt in s) */
    double *s, *a, *b; /* NNEI: Winkel STH, ATH, BTH; NATN: s = dritter Punkt */
} Tab;

typedef struct {
    int n;            /* Anzahl Dreiecke */
    int (*v)[3];      /* Punktnummern gegen den Uhrzeigersinn */
    int (*nb)[3];     /* Nachbardreieck an der Kante v[k] -> v[k+1], -1 = Rand */
    double (*w)[3];   /* Innenwinkel in gon */
} Netz;

/* Punkt i relativ zu o */
static Pt punkt(const double *Y, const double *X, int i, Pt o)
{
    Pt p = { Y[i - 1] - o.y, X[i - 1] - o.x };
    return p;
}

/* > 0: a, b, c gegen den Uhrzeigersinn */
static double orient(Pt a, Pt b, Pt c)
{
    return (b.y - a.y) * (c.x - a.x) - (b.x - a.x) * (c.y - a.y);
}

/* > 0: der Ursprung liegt im Umkreis des Dreiecks a, b, c (gegen den Uhrzeigersinn) */
static double imkreis(Pt a, Pt b, Pt c)
{
    double a2 = a.y * a.y + a.x * a.x, b2 = b.y * b.y + b.x * b.x, c2 = c.y * c.y + c.x * c.x;
    return a.y * (b.x * c2 - c.x * b2) - a.x * (b.y * c2 - c.y * b2) + a2 * (b.y * c.x - c.y * b.x);
}

/* Umkreismittelpunkt von a, b, c */
static Pt umkreis(Pt a, Pt b, Pt c)
{
    Pt u = { b.y - a.y, b.x - a.x }, w = { c.y - a.y, c.x - a.x }, m;
    double d = 2 * (u.y * w.x - u.x * w.y), u2 = u.y * u.y + u.x * u.x, w2 = w.y * w.y + w.x * w.x;
    m.y = a.y + (w.x * u2 - u.x * w2) / d;
    m.x = a.x + (u.y * w2 - w.y * u2) / d;
    return m;
}

static double kreuz(Pt a, Pt b) { return a.y * b.x - a.x * b.y; }
static Pt mitte(Pt a, Pt b) { Pt m = { (a.y + b.y) / 2, (a.x + b.x) / 2 }; return m; }

/* Winkel bei a im Dreieck a, b, c in gon */
static double winkel(Pt a, Pt b, Pt c)
{
    Pt u = { b.y - a.y, b.x - a.x }, w = { c.y - a.y, c.x - a.x };
    return atan2(fabs(kreuz(u, w)), u.y * w.y + u.x * w.x) * 200 / M_PI;
}

/* Anteil s des Lotfußpunkts des Ursprungs auf der Strecke a-b (auf 0..1 beschränkt) */
static double lotfuss(Pt a, Pt b)
{
    double dy = b.y - a.y, dx = b.x - a.x, l2 = dy * dy + dx * dx, s = l2 > 0 ? -(a.y * dy + a.x * dx) / l2 : 0;
    return s < 0 ? 0 : s > 1 ? 1 : s;
}

static double abstand(Pt a, Pt b)
{
    double s = lotfuss(a, b);
    return hypot(a.y + s * (b.y - a.y), a.x + s * (b.x - a.x));
}

static int netz_neu(Netz *N, int n)
{
    N->n = n;
    N->v = calloc(n + 1, sizeof *N->v);
    N->nb = calloc(n + 1, sizeof *N->nb);
    N->w = calloc(n + 1, sizeof *N->w);
    return N->v && N->nb && N->w;
}

static void netz_frei(Netz *N)
{
    free(N->v); free(N->nb); free(N->w);
}

static int netz_lesen(Netz *N, const Tab *T, int anz)
{
    int t;
    if (!netz_neu(N, anz)) return 0;
    for (t = 0; t < anz; t++) {
        N->v[t][0] = T->j[t];
        N->v[t][1] = T->i[t];
        N->v[t][2] = T->l ? T->l[t] : (int)T->s[t];
        if (T->l && T->s) { N->w[t][0] = T->s[t]; N->w[t][1] = T->a[t]; N->w[t][2] = T->b[t]; }
    }
    return 1;
}

static void netz_schreiben(const Netz *N, Tab *T)
{
    int t;
    for (t = 0; t < N->n; t++) {
        T->j[t] = N->v[t][0];
        T->i[t] = N->v[t][1];
        if (T->l) {
            T->l[t] = N->v[t][2];
            T->s[t] = N->w[t][0]; T->a[t] = N->w[t][1]; T->b[t] = N->w[t][2];
        } else
            T->s[t] = N->v[t][2];
    }
}

typedef struct { int a, b, t, k; } Kante;

static int kante_cmp(const void *p, const void *q)
{
    const Kante *e = p, *f = q;
    return e->a != f->a ? (e->a > f->a) - (e->a < f->a) : (e->b > f->b) - (e->b < f->b);
}

/* Nachbarn über gemeinsame Kanten bestimmen */
static int netz_nachbarn(Netz *N)
{
    int t, k, m = 0;
    Kante *e = malloc(sizeof *e * (3 * N->n + 1));
    if (!e) return 0;
    for (t = 0; t < N->n; t++)
        for (k = 0; k < 3; k++) {
            int u = N->v[t][k], w = N->v[t][(k + 1) % 3];
            Kante f = { u < w ? u : w, u < w ? w : u, t, k };
            e[m++] = f;
            N->nb[t][k] = -1;
        }
    qsort(e, m, sizeof *e, kante_cmp);
    for (k = 0; k + 1 < m; k++)
        if (e[k].a == e[k + 1].a && e[k].b == e[k + 1].b) {
            N->nb[e[k].t][e[k].k] = e[k + 1].t;
            N->nb[e[k + 1].t][e[k + 1].k] = e[k].t;
            k++;
        }
    free(e);
    return 1;
}

static void netz_winkel(Netz *N, int t, const double *Y, const double *X)
{
    int k;
    Pt o = { 0, 0 }, p[3];
    for (k = 0; k < 3; k++) p[k] = punkt(Y, X, N->v[t][k], o);
    for (k = 0; k < 3; k++) N->w[t][k] = winkel(p[k], p[(k + 1) % 3], p[(k + 2) % 3]);
}

/* Dreieck a, b, c anhängen, gegen den Uhrzeigersinn gedreht */
static void netz_dazu(Netz *N, int a, int b, int c, const double *Y, const double *X)
{
    Pt o = { Y[c - 1], X[c - 1] };
    int t = N->n++;
    N->v[t][0] = a; N->v[t][1] = b; N->v[t][2] = c;
    if (orient(punkt(Y, X, a, o), punkt(Y, X, b, o), punkt(Y, X, c, o)) < 0) {
        N->v[t][0] = b; N->v[t][1] = a;
    }
    netz_winkel(N, t, Y, X);
}

typedef struct { double s; int i; } Lage;

static int lage_cmp(const void *p, const void *q)
{
    const Lage *e = p, *f = q;
    return (e->s > f->s) - (e->s < f->s);
}

/* Punkt p einfügen (Bowyer-Watson). Rückgabe 0 ok, 1 Tabelle zu klein, 2 Punkt gleicher Lage
 * (*fel = dessen Nummer), 3 kein Speicher. Die Tabelle bleibt bei Fehlern unverändert. */
static int einfuegen(int p, const double *Y, const double *X, int *KST, int maxVMS, int *anzVMS,
                     Tab *T, int *fel)
{
    Pt o = { Y[p - 1], X[p - 1] };
    Netz N, M = { 0 };
    int i, k, t, m, ns = 0, nneu = 0, ret = 3, *kon, *stapel, (*neu)[3];

    if (p == 1) *anzVMS = 0; /* neue Vermaschung */
    for (i = 1; i < p; i++) {
        Pt q = punkt(Y, X, i, o);
        if (KST[i - 1] && hypot(q.y, q.x) < EPS_PUNKT) { *fel = i; return 2; }
    }

    if (*anzVMS <= 0) {
        /* alle bisherigen Punkte auf einer Geraden: mit p das erste Dreiecksband bilden */
        Lage *g = malloc(sizeof *g * p);
        Pt a = { 0, 0 }, b;
        if (!g) return 3;
        for (m = 0, i = 1; i < p; i++) if (KST[i - 1]) g[m++].i = i;
        if (m) a = punkt(Y, X, g[0].i, o);
        b = a;
        for (i = 0; i < m; i++) {
            Pt q = punkt(Y, X, g[i].i, o);
            if (hypot(q.y - a.y, q.x - a.x) > hypot(b.y - a.y, b.x - a.x)) b = q;
        }
        if (m < 2 || orient(a, b, (Pt){ 0, 0 }) == 0) {
            free(g); KST[p - 1] = 1; *anzVMS = 0; return 0;
        }
        if (m - 1 > maxVMS) { free(g); return 1; }
        for (i = 0; i < m; i++) {
            Pt q = punkt(Y, X, g[i].i, o);
            g[i].s = (q.y - a.y) * (b.y - a.y) + (q.x - a.x) * (b.x - a.x);
        }
        qsort(g, m, sizeof *g, lage_cmp);
        if (!netz_neu(&N, m)) { free(g); netz_frei(&N); return 3; }
        N.n = 0;
        for (i = 0; i + 1 < m; i++) netz_dazu(&N, g[i].i, g[i + 1].i, p, Y, X);
        netz_schreiben(&N, T);
        *anzVMS = N.n;
        KST[p - 1] = 1;
        free(g); netz_frei(&N);
        return 0;
    }

    /* Konfliktgebiet: Dreiecke, deren Umkreis p enthält, zusammenhängend vom Dreieck mit p bzw.
     * von den Randkanten aus, die p von außen sehen */
    if (!netz_lesen(&N, T, *anzVMS)) { netz_frei(&N); return 3; }
    m = N.n;
    kon = calloc(m + 1, sizeof *kon);
    stapel = malloc(sizeof *stapel * (m + 1));
    neu = malloc(sizeof *neu * (3 * m + 1));
    if (kon && stapel && neu && netz_nachbarn(&N)) {
        Pt q[3];
        /* kon: Bit 1 Dreieck im Konflikt; Bit 2<<k: p liegt außerhalb der Randkante k */
        for (t = 0; t < m; t++) {
            int drin = 1;
            for (k = 0; k < 3; k++) q[k] = punkt(Y, X, N.v[t][k], o);
            for (k = 0; k < 3; k++) {
                Pt a = q[k], b = q[(k + 1) % 3];
                double s = kreuz(a, b);
                if (s < 0) drin = 0;
                if (N.nb[t][k] < 0 && (s < 0 || (s == 0 && a.y * b.y + a.x * b.x < 0))) kon[t] |= 2 << k;
            }
            if ((drin || kon[t]) && imkreis(q[0], q[1], q[2]) > 0) { kon[t] |= 1; stapel[ns++] = t; }
        }
        while (ns > 0) {
            t = stapel[--ns];
            for (k = 0; k < 3; k++) {
                int u = N.nb[t][k];
                if (u < 0 || (kon[u] & 1)) continue;
                for (i = 0; i < 3; i++) q[i] = punkt(Y, X, N.v[u][i], o);
                /* auch ein Nachbar, dessen gemeinsame Kante p nicht sieht, muss weichen */
                if (imkreis(q[0], q[1], q[2]) > 0 ||
                    kreuz(punkt(Y, X, N.v[t][k], o), punkt(Y, X, N.v[t][(k + 1) % 3], o)) <= 0) {
                    kon[u] |= 1; stapel[ns++] = u;
                }
            }
        }
        /* Rand des Konfliktgebiets mit p verbinden; jede Kante liefert höchstens ein Dreieck */
        for (t = 0; t < m; t++)
            for (k = 0; k < 3; k++) {
                int u = N.v[t][k], w = N.v[t][(k + 1) % 3], nb = N.nb[t][k];
                if (kon[t] & 1) {
                    if (nb >= 0 ? !(kon[nb] & 1) : !(kon[t] & (2 << k))) {
                        neu[nneu][0] = u; neu[nneu][1] = w; neu[nneu++][2] = p;
                    }
                } else if (kon[t] & (2 << k)) {
                    neu[nneu][0] = w; neu[nneu][1] = u; neu[nneu++][2] = p;
                }
            }
        for (i = 0, t = 0; t < m; t++) i += !(kon[t] & 1);
        ret = 1;
        if (i + nneu <= maxVMS) {
            ret = 3;
            if (netz_neu(&M, i + nneu)) {
                M.n = 0;
                for (t = 0; t < m; t++)
                    if (!(kon[t] & 1)) {
                        for (k = 0; k < 3; k++) { M.v[M.n][k] = N.v[t][k]; M.w[M.n][k] = N.w[t][k]; }
                        M.n++;
                    }
                for (k = 0; k < nneu; k++) netz_dazu(&M, neu[k][0], neu[k][1], neu[k][2], Y, X);
                netz_schreiben(&M, T);
                *anzVMS = M.n;
                KST[p - 1] = 1;
                ret = 0;
            }
            netz_frei(&M);
        }
    }
    free(kon); free(stapel); free(neu); netz_frei(&N);
    return ret;
}

/* Fehler: 1 Überlauf der Tabelle, 2 Punkt gleicher Lage schon vorhanden (indPASfel), 3 kein Speicher */
void NATNPEIN(const int *indPAS, const double *YST, const double *XST, int *KST, const int *maxanzVMS,
              int *anzVMS, int *KTJ, int *KTI, double *STH, double *ATH, double *BTH,
              int *fehlerkennung, int *indPASfel)
{
    Tab T = { KTJ, KTI, NULL, STH, ATH, BTH };
    *fehlerkennung = einfuegen(*indPAS, YST, XST, KST, *maxanzVMS, anzVMS, &T, indPASfel);
}

void NNEIPEIN(const int *indPAS, const double *YST, const double *XST, int *KST, const int *maxanzVMS,
              int *anzVMS, int *KTJ, int *KTI, int *KTL, int *KTR, double *STH, double *ATH,
              double *BTH, int *fehlerkennung, int *indPASfel)
{
    Tab T = { KTJ, KTI, KTL, STH, ATH, BTH };
    (void)KTR;
    *fehlerkennung = einfuegen(*indPAS, YST, XST, KST, *maxanzVMS, anzVMS, &T, indPASfel);
}

/* Natural-Neighbour-Wert nach Sibson im Punkt P. Fehler: 3 keine Dreiecke (zu wenige Punkte oder
 * alle auf einer Geraden), 4 P außerhalb des Umrings: dann gilt der Wert am nächsten Punkt des
 * Umrings (linear auf dessen Kante), 5 kein Speicher. KSS wird nicht gebraucht. */
void NATNINT1(const int *anzPAS, const double *YST, const double *XST, const double *UST, int *KST,
              int *KSS, const int *anzVMS, int *KTJ, int *KTI, double *STH, double *ATH,
              double *BTH, const double *YPUN, const double *XPUN, double *UPUN, int *fehlerkennung)
{
    Tab T = { KTJ, KTI, NULL, STH, ATH, BTH };
    Pt o = { *YPUN, *XPUN }, z = { 0, 0 }, q[3];
    Netz N = { 0 };
    int i, k, t, n = *anzPAS, m, nk = 0, innen = 0, *kav = NULL;
    double *A = NULL, summe = 0, wert = 0, dmin = HUGE_VAL;
    (void)KSS;

    *fehlerkennung = 3;
    if (*anzVMS <= 0) return;
    for (i = 1; i <= n; i++) {
        Pt p = punkt(YST, XST, i, o);
        if (KST[i - 1] && hypot(p.y, p.x) < EPS_PUNKT) { *UPUN = UST[i - 1]; *fehlerkennung = 0; return; }
    }
    *fehlerkennung = 5;
    if (!netz_lesen(&N, &T, *anzVMS)) goto ende;
    m = N.n;
    kav = malloc(sizeof *kav * m);
    A = calloc(n + 1, sizeof *A);
    if (!kav || !A) goto ende;
    /* Dreiecke, deren Umkreis P enthält (die Natural Neighbours sind ihre Ecken) */
    for (t = 0; t < m; t++) {
        for (k = 0; k < 3; k++) q[k] = punkt(YST, XST, N.v[t][k], o);
        if (kreuz(q[0], q[1]) >= 0 && kreuz(q[1], q[2]) >= 0 && kreuz(q[2], q[0]) >= 0) innen = 1;
        if (imkreis(q[0], q[1], q[2]) > 0) kav[nk++] = t;
    }
    if (!innen) {
        /* außerhalb: nächste Randkante */
        if (!netz_nachbarn(&N)) goto ende;
        for (t = 0; t < m; t++)
            for (k = 0; k < 3; k++) {
                int u = N.v[t][k], w = N.v[t][(k + 1) % 3];
                Pt a = punkt(YST, XST, u, o), b = punkt(YST, XST, w, o);
                if (N.nb[t][k] < 0 && abstand(a, b) < dmin) {
                    dmin = abstand(a, b);
                    wert = UST[u - 1] + lotfuss(a, b) * (UST[w - 1] - UST[u - 1]);
                }
            }
        *UPUN = wert;
        *fehlerkennung = 4;
        goto ende;
    }
    /* Fläche, die P jedem Nachbarn a wegnimmt (Watson): je Konfliktdreieck (a, b, c) mit
     * Umkreismittelpunkt C die Anteile Mitte(a,b) -> C -> Mitte(a,c), je Randkante a -> b des
     * Konfliktgebiets mit g = Umkreismittelpunkt(P, a, b) die Anteile Mitte(P,a) -> g -> Mitte(a,b)
     * bei a und Mitte(b,a) -> g -> Mitte(P,b) bei b (Kreuzprodukte, P im Ursprung). */
    for (i = 0; i < nk; i++) {
        Pt C;
        t = kav[i];
        for (k = 0; k < 3; k++) q[k] = punkt(YST, XST, N.v[t][k], o);
        C = umkreis(q[0], q[1], q[2]);
        for (k = 0; k < 3; k++) {
            Pt a = q[k], b = q[(k + 1) % 3], c = q[(k + 2) % 3];
            int j, rand = 1;
            A[N.v[t][k]] += kreuz(mitte(a, b), C) + kreuz(C, mitte(a, c));
            for (j = 0; j < nk; j++) {
                int *v = N.v[kav[j]];
                if ((v[0] == N.v[t][(k + 1) % 3] && v[1] == N.v[t][k]) ||
                    (v[1] == N.v[t][(k + 1) % 3] && v[2] == N.v[t][k]) ||
                    (v[2] == N.v[t][(k + 1) % 3] && v[0] == N.v[t][k])) rand = 0;
            }
            if (rand) {
                Pt g;
                int u = N.v[t][k], w = N.v[t][(k + 1) % 3];
                if (abstand(a, b) < EPS_PUNKT) {
                    /* P auf dem Umring: linear auf der Kante */
                    *UPUN = UST[u - 1] + lotfuss(a, b) * (UST[w - 1] - UST[u - 1]);
                    *fehlerkennung = 0;
                    goto ende;
                }
                g = umkreis(z, a, b);
                A[u] += kreuz(mitte(z, a), g) + kreuz(g, mitte(a, b));
                A[w] += kreuz(mitte(b, a), g) + kreuz(g, mitte(z, b));
            }
        }
    }
    for (i = 1; i <= n; i++)
        if (A[i] != 0) { summe += A[i]; wert += A[i] * UST[i - 1]; }
    *fehlerkennung = 3;
    if (!(summe != 0) || !isfinite(wert / summe)) goto ende;
    *UPUN = wert / summe;
    *fehlerkennung = 0;
ende:
    free(kav); free(A); netz_frei(&N);
}

/* Randdreiecke abtragen: ein Dreieck an einer Randkante fällt, wenn sein dritter Punkt noch nicht
 * auf dem Rand liegt und der Winkel dort (der neue Außenwinkel des Umrings) mindestens minAuwi gon
 * beträgt; so lange, bis keines mehr fällt. Fehler: 5 minAuwi nicht in 100..200 gon, 3 kein
 * Speicher; die Tabelle bleibt dann unverändert. */
void NNEIRAUS(int *anzVMS, int *KTJ, int *KTI, int *KTL, int *KTR, double *STH, double *ATH,
              double *BTH, const double *minAuwi, int *fehlerkennung)
{
    Tab T = { KTJ, KTI, KTL, STH, ATH, BTH };
    Netz N = { 0 };
    int t, k, i, m, np = 0, weg = 1, *rand = NULL, *ab = NULL;
    (void)KTR;

    *fehlerkennung = 5;
    if (!(*minAuwi >= 100 && *minAuwi <= 200)) return;
    *fehlerkennung = 3;
    if (*anzVMS <= 0) { *fehlerkennung = 0; return; }
    if (!netz_lesen(&N, &T, *anzVMS)) goto ende;
    m = N.n;
    for (t = 0; t < m; t++)
        for (k = 0; k < 3; k++) if (N.v[t][k] > np) np = N.v[t][k];
    rand = malloc(sizeof *rand * (np + 1));
    ab = malloc(sizeof *ab * (m + 1));
    if (!rand || !ab) goto ende;
    while (weg) {
        weg = 0;
        if (!netz_nachbarn(&N)) goto ende;
        for (i = 0; i <= np; i++) rand[i] = 0;
        for (t = 0; t < N.n; t++)
            for (k = 0; k < 3; k++)
                if (N.nb[t][k] < 0) rand[N.v[t][k]] = rand[N.v[t][(k + 1) % 3]] = 1;
        for (t = 0; t < N.n; t++) {
            ab[t] = 0;
            for (k = 0; k < 3 && !ab[t]; k++) {
                int c = N.v[t][(k + 2) % 3];
                if (N.nb[t][k] < 0 && !rand[c] && N.w[t][(k + 2) % 3] >= *minAuwi) {
                    ab[t] = 1;
                    rand[c] = 1;
                    weg = 1;
                }
            }
        }
        for (i = 0, t = 0; t < N.n; t++)
            if (!ab[t]) {
                for (k = 0; k < 3; k++) { N.v[i][k] = N.v[t][k]; N.w[i][k] = N.w[t][k]; }
                i++;
            }
        N.n = i;
    }
    netz_schreiben(&N, &T);
    *anzVMS = N.n;
    *fehlerkennung = 0;
ende:
    free(rand); free(ab); netz_frei(&N);
}

/* Randkante (t, k) -> nächste Randkante gegen den Uhrzeigersinn: um ihren Endpunkt drehen */
static int naechste(const Netz *N, int e)
{
    int t = e / 3, k = (e + 1) % 3, w = N->v[t][k], i;
    for (i = 0; N->nb[t][k] >= 0 && i < N->n; i++) {
        t = N->nb[t][k];
        for (k = 0; k < 2 && N->v[t][k] != w; k++) {}
    }
    return 3 * t + k;
}

/* Umring ablaufen, ein Punkt je Aufruf: returnkennung -1 beginnt bei der Randkante mit der
 * kleinsten Anfangspunktnummer und liefert deren Punkte in indPAS1, indPAS2; jeder weitere Aufruf
 * liefert in indPAS2 den nächsten Punkt gegen den Uhrzeigersinn, returnkennung 1 mit dem Punkt,
 * der den Umring schließt. indVMS merkt sich die zuletzt gelieferte Kante (3*(t-1)+k+1).
 * Fehler: 1 kein Umring (leere oder nicht passende Tabelle), 3 kein Speicher. */
void NNEIUMRI(const int *anzVMS, int *KTJ, int *KTI, int *KTL, int *KTR, int *indVMS, int *indPAS1,
              int *indPAS2, int *returnkennung, int *fehlerkennung)
{
    Tab T = { KTJ, KTI, KTL, NULL, NULL, NULL };
    Netz N = { 0 };
    int t, k, e = -1, e0 = -1;
    (void)KTR;

    *fehlerkennung = 1;
    if (*anzVMS <= 0) goto ende;
    *fehlerkennung = 3;
    if (!netz_lesen(&N, &T, *anzVMS) || !netz_nachbarn(&N)) goto ende;
    *fehlerkennung = 1;
    for (t = 0; t < N.n; t++)
        for (k = 0; k < 3; k++)
            if (N.nb[t][k] < 0 && (e0 < 0 || N.v[t][k] < N.v[e0 / 3][e0 % 3])) e0 = 3 * t + k;
    if (*returnkennung == -1)
        e = e0;
    else if (*indVMS >= 1 && *indVMS <= 3 * N.n && N.nb[(*indVMS - 1) / 3][(*indVMS - 1) % 3] < 0)
        e = naechste(&N, *indVMS - 1);
    if (e < 0) goto ende;
    *indPAS1 = N.v[e / 3][e % 3];
    *indPAS2 = N.v[e / 3][(e % 3 + 1) % 3];
    *indVMS = e + 1;
    *returnkennung = *returnkennung != -1 && naechste(&N, e) == e0;
    *fehlerkennung = 0;
ende:
    if (*fehlerkennung) *returnkennung = 1;
    netz_frei(&N);
}
