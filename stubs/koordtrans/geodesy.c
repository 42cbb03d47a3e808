/* Ersatz für koordtrans64.dll, geodätische Routinen: Liste der Bezugssysteme (DEFSYSTEM),
 * Gauß-Krüger/UTM <-> geographische Koordinaten und Streifenwechsel (GKOGEG, GEGGKO, GKGGEG,
 * GKOMER), TK25-Blattnummer (BL2TK25), DHDN <-> ETRS89 (DHDN2ETRS_N, ETRS2DHDN_N). Abbildung und
 * Datumsübergang rechnet PROJ (libproj); Systemliste, Zonenpräfix und TK25 stehen hier.
 * Alle Argumente kommen als Zeiger, wie die VB-Declares sie übergeben (lenTkNumm als Wert);
 * geographische Koordinaten in Grad, der Rechtswert trägt die Streifen-/Zonennummer als
 * Millionenpräfix (GK 4468372 -> 4, UTM 32691566 -> 32). */
#include <math.h>
#include <pthread.h>
#include <stdio.h>
#include <string.h>
#include <proj.h>

#define ANZSYS 10

/* Ellipsoidkennung -> PROJ-Name: 1 Bessel 1841, 4 GRS80 */
static const char *const ellipsoid[] = { NULL, "bessel", NULL, NULL, "GRS80" };

/* Bezugssysteme 1..ANZSYS, prozessweit; ell = 0: nicht definiert */
static struct { int ell, abb; } sys[ANZSYS + 1];
static pthread_mutex_t sperre = PTHREAD_MUTEX_INITIALIZER;

/* Datumsübergang DHDN -> ETRS89, 7-Parameter-Helmert EPSG:1776 (Position Vector) */
static const char helmert[] =
    "+proj=pipeline +step +proj=unitconvert +xy_in=deg +xy_out=rad"
    " +step +proj=cart +ellps=bessel"
    " +step +proj=helmert +x=598.1 +y=73.7 +z=418.2 +rx=0.202 +ry=0.045 +rz=-2.455 +s=6.7"
    " +convention=position_vector"
    " +step +inv +proj=cart +ellps=GRS80 +step +proj=unitconvert +xy_in=rad +xy_out=deg";

/* PROJ-Operation def in Richtung dir auf (*a, *b) anwenden; 0 = ok. Nur unter sperre rufen. */
static int proj_rechnen(const char *def, PJ_DIRECTION dir, double *a, double *b)
{
    PJ *P = proj_create(PJ_DEFAULT_CTX, def);
    PJ_COORD c;
    if (!P) return -1;
    c = proj_trans(P, dir, proj_coord(*a, *b, 0, 0));
    proj_destroy(P);
    if (!isfinite(c.v[0]) || !isfinite(c.v[1])) return -1;
    *a = c.v[0];
    *b = c.v[1];
    return 0;
}

/* Gaußsche Abbildung des Systems s im Streifen z: PJ_FWD (Länge, Breite) -> (Rechtswert mit
 * Präfix, Hochwert), PJ_INV zurück. Fehler: 1 System nicht definiert, 4 Streifen nicht
 * erlaubt oder Punkt nicht abbildbar. */
static int abbilden(int s, int z, PJ_DIRECTION dir, double *a, double *b)
{
    char def[200];
    int gk;
    if (s < 1 || s > ANZSYS || !sys[s].ell) return 1;
    gk = sys[s].abb == 1;    /* 1 Gauß-Krüger, 3°-Streifen; 2 UTM, 6°-Zonen */
    if (z < 1 || z > (gk ? 120 : 60)) return 4;
    snprintf(def, sizeof def, "+proj=pipeline +step +proj=unitconvert +xy_in=deg +xy_out=rad"
             " +step +proj=tmerc +lon_0=%d +k=%s +x_0=%d +y_0=0 +ellps=%s",
             gk ? 3 * z : 6 * z - 183, gk ? "1" : "0.9996", z * 1000000 + 500000,
             ellipsoid[sys[s].ell]);
    return proj_rechnen(def, dir, a, b) ? 4 : 0;
}

/* Streifen aus dem Präfix des Rechtswertes */
static int streifen(double y) { return (int)floor(y / 1000000.0); }

void DEFSYSTEM(const int *bezsysindex, const int *ellipsoidkennung, const int *abbildungskennung,
               int *fehlerkennung)
{
    int s = *bezsysindex, e = *ellipsoidkennung, a = *abbildungskennung, f = 0;
    if (s < 1 || s > ANZSYS) f = 1;
    else if (e < 1 || e > 4 || !ellipsoid[e]) f = 2;
    else if (a != 1 && a != 2) f = 3;
    pthread_mutex_lock(&sperre);
    if (!f) { sys[s].ell = e; sys[s].abb = a; }
    pthread_mutex_unlock(&sperre);
    *fehlerkennung = f;
}

void GKOGEG(const int *bezsysindex, const double *rechtswert, const double *hochwert,
            double *geogr_breite, double *geogr_laenge, int *fehlerkennung)
{
    double l = *rechtswert, b = *hochwert;
    int f;
    pthread_mutex_lock(&sperre);
    f = abbilden(*bezsysindex, streifen(l), PJ_INV, &l, &b);
    pthread_mutex_unlock(&sperre);
    if (!f) { *geogr_breite = b; *geogr_laenge = l; }
    *fehlerkennung = f;
}

/* Wie GKOGEG im Streifen meridiankennziffer; der Rechtswert darf ohne Präfix kommen. Ein
 * anderes Präfix gibt die Warnung 5 (Ergebnis gilt). umrechnungskennung: Aufrufer geben 0. */
void GKGGEG(const int *bezsysindex, const double *rechtswert, const double *hochwert,
            const int *meridiankennziffer, double *geogr_breite, double *geogr_laenge,
            const int *umrechnungskennung, int *fehlerkennung)
{
    int z = *meridiankennziffer, p = streifen(*rechtswert), f;
    double l = *rechtswert + (z - p) * 1000000.0, b = *hochwert;
    (void)umrechnungskennung;
    pthread_mutex_lock(&sperre);
    f = abbilden(*bezsysindex, z, PJ_INV, &l, &b);
    pthread_mutex_unlock(&sperre);
    if (!f) { *geogr_breite = b; *geogr_laenge = l; }
    *fehlerkennung = f ? f : (p && p != z) ? 5 : 0;
}

/* umrechnungskennung: Aufrufer geben 3; der Rechtswert kommt immer mit Präfix zurück. */
void GEGGKO(const int *bezsysindex, const double *geogr_breite, const double *geogr_laenge,
            const int *meridiankennziffer, double *rechtswert, double *hochwert,
            const int *umrechnungskennung, int *fehlerkennung)
{
    double a = *geogr_laenge, b = *geogr_breite;
    int f;
    (void)umrechnungskennung;
    pthread_mutex_lock(&sperre);
    f = abbilden(*bezsysindex, *meridiankennziffer, PJ_FWD, &a, &b);
    pthread_mutex_unlock(&sperre);
    if (!f) { *rechtswert = a; *hochwert = b; }
    *fehlerkennung = f;
}

/* Streifenwechsel: aus dem Streifen des Präfixes in den Streifen meridiankennziffer. */
void GKOMER(const int *bezsysindex, const double *rechts_ein, const double *hoch_ein,
            const int *meridiankennziffer, double *rechts_aus, double *hoch_aus,
            const int *umrechnungskennung, int *fehlerkennung)
{
    double a = *rechts_ein, b = *hoch_ein;
    int s = *bezsysindex, f;
    (void)umrechnungskennung;
    pthread_mutex_lock(&sperre);
    f = abbilden(s, streifen(a), PJ_INV, &a, &b);
    if (!f) f = abbilden(s, *meridiankennziffer, PJ_FWD, &a, &b);
    pthread_mutex_unlock(&sperre);
    if (!f) { *rechts_aus = a; *hoch_aus = b; }
    *fehlerkennung = f;
}

/* TK25-Blattnummer ZZSS aus Breite und Länge (DHDN) in Minuten. Blätter 6' x 10'; Zeile 01
 * beginnt im Norden bei 55°54', Spalte 01 im Westen bei 5°50'; ein Blatt enthält seinen Süd-
 * und Westrand (Rundungsreserve für Gitterwerte wie (49 * 10 / 60) * 60). Außerhalb: Leerzeichen. */
void BL2TK25(const double *geoBreMin, const double *geoLenMin, char *TkNumm, int lenTkNumm)
{
    int zeile = 559 - (int)floor(*geoBreMin / 6.0 + 1e-7);
    int spalte = (int)floor(*geoLenMin / 10.0 + 1e-7) - 34;
    char nr[16];
    int n = lenTkNumm < 4 ? lenTkNumm : 4;
    if (lenTkNumm <= 0) return;
    memset(TkNumm, ' ', lenTkNumm);
    if (zeile >= 1 && zeile <= 99 && spalte >= 1 && spalte <= 99) {
        snprintf(nr, sizeof nr, "%02d%02d", zeile, spalte);
        memcpy(TkNumm, nr, n);
    }
}

static void datum(PJ_DIRECTION dir, const double *bre, const double *len, double *bre2,
                  double *len2)
{
    double l = *len, b = *bre;
    int f;
    pthread_mutex_lock(&sperre);
    f = proj_rechnen(helmert, dir, &l, &b);
    pthread_mutex_unlock(&sperre);
    if (!f) { *bre2 = b; *len2 = l; }
}

void DHDN2ETRS_N(const double *geoBreDHDN, const double *geoLenDHDN, double *geoBreETRS,
                 double *geoLenETRS)
{
    datum(PJ_FWD, geoBreDHDN, geoLenDHDN, geoBreETRS, geoLenETRS);
}

void ETRS2DHDN_N(const double *geoBreETRS, const double *geoLenETRS, double *geoBreDHDN,
                 double *geoLenDHDN)
{
    datum(PJ_INV, geoBreETRS, geoLenETRS, geoBreDHDN, geoLenDHDN);
}
