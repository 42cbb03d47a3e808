/* Ersatz für NivFG.dll (Fehlergrenzen im Nivellement), nur die Routinen, die NivDatenLib ruft:
 * ZulWiderspruchStrecke (_WSTR@24, Differenz Hin-/Rückmessung einer Strecke der Länge s km) und
 * ZulWiderspruchSchleife (_WSCH@24, Schleifenschluss bei Umfang u km). Ergebnis ist der
 * zulässige Bereich [-a*sqrt(s), +a*sqrt(s)] in mm (untere und obere Grenze), a je Ordnung
 * 1..4 nach den üblichen Werten 2, 3, 4 und 6 mm; dieselben Werte für alle 16 Länder
 * (Länderschlüssel 1..16), da die Landesvorgaben des Originals nicht vorliegen.
 * Rückgabe lrtn: 0 gültig, -1 unbekanntes Land, -2 Ordnung ohne Fehlergrenze (Grenzen dann 0).
 * Alle Argumente kommen als Zeiger, wie die VB-Declares sie übergeben. Die dekorierten
 * Windows-Namen (_WSTR@24) kann ein ELF-Symbol nicht tragen; NivDatenLib.dll.config
 * (dllentry) bildet sie für Mono auf wstr/wsch ab. */
#include <math.h>

static const double faktor[] = { 0.0, 2.0, 3.0, 4.0, 6.0 };

static void zulbereich(const int *land, const int *ordnung, const double *s,
                       double *unten, double *oben, int *lrtn)
{
    *unten = 0.0;
    *oben = 0.0;
    if (*land < 1 || *land > 16) {
        *lrtn = -1;
    } else if (*ordnung < 1 || *ordnung > 4) {
        *lrtn = -2;
    } else {
        *oben = faktor[*ordnung] * sqrt(*s);
        *unten = -*oben;
        *lrtn = 0;
    }
}

void wstr(int *land, int *ordnung, double *s, double *zsu, double *zso, int *lrtn)
{
    zulbereich(land, ordnung, s, zsu, zso, lrtn);
}

void wsch(int *land, int *ordnung, double *u, double *fgu, double *fgo, int *lrtn)
{
    zulbereich(land, ordnung, u, fgu, fgo, lrtn);
}
