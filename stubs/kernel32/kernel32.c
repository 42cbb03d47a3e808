/* Ersatz für kernel32.dll, nur die INI-Funktionen GetPrivateProfileStringA und
 * WritePrivateProfileStringA, wie modFB712EngTools und ClsELNOLIODoc sie deklarieren (alle
 * Strings ANSI, lpReturnedString ist der Puffer des Aufrufers mit nSize Zeichen).
 * Wie unter Windows: Abschnitte und Schlüssel ohne Unterschied der Groß-/Kleinschreibung,
 * Werte ohne Leerraum am Rand und ohne umschließende Anführungszeichen; fehlt Datei, Abschnitt
 * oder Schlüssel, gilt lpDefault (ohne Leerzeichen am Ende). Schreiben legt Datei, Abschnitt und
 * Schlüssel an oder ändert den Wert; Schlüssel NULL löscht den Abschnitt, Wert NULL den
 * Schlüssel. Neue Zeilen enden mit CR LF, alle anderen Zeilen bleiben, wie sie sind.
 * Mono reicht ANSI-Strings als UTF-8 herein und liest den Puffer als UTF-8 zurück: kein Zeichen
 * wird zerschnitten, auch keines, das von einem früheren Wert hinter dem Nullbyte steht, und die
 * Rückgabe zählt wie unter Windows Zeichen (die Aufrufer nehmen Left(Puffer, Rückgabe)).
 * '\' im Dateinamen gilt wie unter Windows als Verzeichnistrenner. */
#include <ctype.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>

/* Datei ganz lesen; NULL, wenn sie fehlt. */
static char *lies(const char *datei, size_t *n)
{
    FILE *f = fopen(datei, "rb");
    char *p;
    if (!f) return NULL;
    fseek(f, 0, SEEK_END);
    *n = (size_t)ftell(f);
    rewind(f);
    p = malloc(*n + 1);
    if (p && fread(p, 1, *n, f) != *n) { free(p); p = NULL; }
    if (p) p[*n] = 0;
    fclose(f);
    return p;
}

static char *pfad(const char *datei)
{
    char *p = strdup(datei), *c;
    for (c = p; *c; c++) if (*c == '\\') *c = '/';
    return p;
}

/* [a, e) ohne Leerraum am Rand */
static void trimme(const char **a, const char **e)
{
    while (*a < *e && isspace((unsigned char)**a)) (*a)++;
    while (*e > *a && isspace((unsigned char)(*e)[-1])) (*e)--;
}

static int gleich(const char *a, const char *e, const char *name)
{
    return (size_t)(e - a) == strlen(name) && strncasecmp(a, name, e - a) == 0;
}

/* Zeile [a, e) (ohne Zeilenende): Art 1 = Abschnittskopf, 2 = Schlüssel=Wert, 0 = sonst;
 * *na, *ne Name, *wa, *we Wert. */
static int zeile(const char *a, const char *e, const char **na, const char **ne,
                 const char **wa, const char **we)
{
    const char *g;
    trimme(&a, &e);
    if (a < e && *a == '[') {
        for (g = a + 1; g < e && *g != ']'; g++) ;
        *na = a + 1; *ne = g;
        trimme(na, ne);
        return 1;
    }
    if (a == e || *a == ';') return 0;
    for (g = a; g < e && *g != '='; g++) ;
    if (g == e) return 0;
    *na = a; *ne = g; *wa = g + 1; *we = e;
    trimme(na, ne);
    trimme(wa, we);
    return 2;
}

/* Sucht Abschnitt und Schlüssel (schluessel NULL: nur den Abschnitt). Ergebnis: Anfang der
 * Kopfzeile des Abschnitts oder NULL; *ende hinter der letzten nicht leeren Zeile des
 * Abschnitts, ka/ke die Zeile des Schlüssels (ka NULL, wenn er fehlt), wa/we sein Wert. */
static const char *suche(const char *text, const char *abschnitt, const char *schluessel,
                         const char **ende, const char **ka, const char **ke,
                         const char **wa, const char **we)
{
    const char *z = text, *e, *na, *ne, *kopf = NULL;
    *ka = NULL;
    for (; *z; z = *e ? e + 1 : e) {
        for (e = z; *e && *e != '\n'; e++) ;
        int art = zeile(z, e > z && e[-1] == '\r' ? e - 1 : e, &na, &ne, wa, we);
        if (art == 1) {
            if (kopf) break;
            if (gleich(na, ne, abschnitt)) { kopf = z; *ende = *e ? e + 1 : e; }
        } else if (kopf) {
            if (art == 2 && schluessel && !*ka && gleich(na, ne, schluessel)) {
                *ka = z; *ke = *e ? e + 1 : e;
                return kopf;
            }
            if (e > z && !(e - z == 1 && *z == '\r')) *ende = *e ? e + 1 : e;
        }
    }
    return kopf;
}

int GetPrivateProfileStringA(const char *lpAppName, const char *lpKeyName,
                             const char *lpDefault, char *lpReturnedString, int nSize,
                             const char *lpFileName)
{
    const char *wa = lpDefault ? lpDefault : "", *we, *ende, *ka, *ke, *va, *ve;
    size_t n, len, i;
    int zeichen = 0;
    char *datei, *text = NULL;
    if (!lpReturnedString || nSize <= 0) return 0;
    we = wa + strlen(wa);
    while (we > wa && we[-1] == ' ') we--;
    if (lpAppName && lpKeyName && lpFileName) {
        datei = pfad(lpFileName);
        text = lies(datei, &n);
        free(datei);
        if (text && suche(text, lpAppName, lpKeyName, &ende, &ka, &ke, &va, &ve) && ka) {
            wa = va; we = ve;
            if (we - wa >= 2 && (*wa == '"' || *wa == '\'') && we[-1] == *wa) { wa++; we--; }
        }
    }
    len = (size_t)(we - wa);
    if (len > (size_t)nSize - 1)
        for (len = (size_t)nSize - 1; len > 0 && (wa[len] & 0xC0) == 0x80; len--) ;
    memcpy(lpReturnedString, wa, len);
    lpReturnedString[len] = 0;
    /* Reste eines früheren Wertes direkt dahinter: angeschnittenes Zeichen tilgen */
    for (i = len + 1; i < (size_t)nSize && (lpReturnedString[i] & 0xC0) == 0x80; i++)
        lpReturnedString[i] = 0;
    for (i = 0; i < len; i++) zeichen += (wa[i] & 0xC0) != 0x80;
    free(text);
    return zeichen;
}

int WritePrivateProfileStringA(const char *lpAppName, const char *lpKeyName,
                               const char *lpString, const char *lpFileName)
{
    const char *kopf, *ende = NULL, *ka, *ke, *wa, *we;
    const char *vor, *nach;             /* Text vor und nach der neuen/entfallenden Stelle */
    size_t n = 0;
    char *datei, *text;
    FILE *f;
    int ok;
    if (!lpAppName || !lpFileName) return 0;
    datei = pfad(lpFileName);
    text = lies(datei, &n);
    if (!text) text = calloc(1, 1);
    kopf = suche(text, lpAppName, lpKeyName, &ende, &ka, &ke, &wa, &we);
    if (!lpKeyName) {                   /* Abschnitt löschen */
        vor = kopf; nach = kopf ? ende : NULL;
        if (kopf) while (*nach == '\r' || *nach == '\n') nach++;
    } else if (ka) {                    /* Schlüssel ersetzen oder löschen */
        vor = ka; nach = ke;
    } else if (!lpString) {
        vor = nach = NULL;
    } else if (kopf) {                  /* neuer Schlüssel am Ende des Abschnitts */
        vor = nach = ende;
    } else {                            /* neuer Abschnitt am Ende der Datei */
        vor = nach = text + n;
    }
    if (!vor) { free(text); free(datei); return 1; }
    f = fopen(datei, "wb");
    free(datei);
    if (!f) { free(text); return 0; }
    fwrite(text, 1, (size_t)(vor - text), f);
    if (lpKeyName && lpString) {
        if (!kopf) {
            if (vor > text && vor[-1] != '\n') fputs("\r\n", f);
            if (vor > text) fputs("\r\n", f);
            fprintf(f, "[%s]\r\n", lpAppName);
        } else if (!ka && vor > text && vor[-1] != '\n') {
            fputs("\r\n", f);
        }
        fprintf(f, "%s=%s\r\n", lpKeyName, lpString);
    }
    fputs(nach, f);
    ok = ferror(f) == 0;
    ok = (fclose(f) == 0) && ok;
    free(text);
    return ok;
}
