/* Stand-in for the two INI calls of Windows' kernel32 (GetPrivateProfileStringA,
 * WritePrivateProfileStringA) that the projects declare with Lib "kernel32". Built as
 * libkernel32.so next to the program, where Mono's Declare finds it. Windows behaviour kept:
 * section and key names case-insensitive, values trimmed and one pair of quotes dropped,
 * default when missing, return value = characters copied (UTF-8, as Mono passes strings),
 * buffer cut at nSize-1, file names without regard to case,
 * a NULL key deletes the section, a NULL value deletes the key, new sections and keys
 * appended, backslash paths accepted. */
#include <ctype.h>
#include <dirent.h>
#include <sys/stat.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>

typedef struct { char **zeilen; int anzahl; } Datei;

/* Backslashes become slashes, and each part of the path that does not exist as written is
 * matched without regard to case, as Windows file names are. */
static char *pfad_wandeln(const char *pfad) {
    char *p = strdup(pfad);
    for (char *c = p; *c; c++) if (*c == '\\') *c = '/';
    struct stat st;
    if (stat(p, &st) == 0) return p;
    char *ergebnis = calloc(strlen(p) + 2, 1);
    char *rest = p, *stelle;
    if (*rest == '/') { strcpy(ergebnis, "/"); rest++; }
    for (char *teil = strtok_r(rest, "/", &stelle); teil; teil = strtok_r(NULL, "/", &stelle)) {
        size_t laenge = strlen(ergebnis);
        DIR *ordner = opendir(laenge ? ergebnis : ".");
        struct dirent *e;
        char *name = NULL;  /* a copy: the next readdir may reuse the entry */
        while (ordner && (e = readdir(ordner)))
            if (strcasecmp(e->d_name, teil) == 0) { free(name); name = strdup(e->d_name); if (!strcmp(name, teil)) break; }
        if (laenge && ergebnis[laenge - 1] != '/') strcat(ergebnis, "/");
        strcat(ergebnis, name ? name : teil);
        free(name);
        if (ordner) closedir(ordner);
    }
    free(p);
    return ergebnis;
}

static void datei_lesen(const char *pfad, Datei *d) {
    d->zeilen = NULL; d->anzahl = 0;
    char *p = pfad_wandeln(pfad);
    FILE *f = fopen(p, "rb");
    free(p);
    if (!f) return;
    char *zeile = NULL; size_t groesse = 0; ssize_t n;
    while ((n = getline(&zeile, &groesse, f)) >= 0) {
        while (n > 0 && (zeile[n - 1] == '\n' || zeile[n - 1] == '\r')) zeile[--n] = 0;
        d->zeilen = realloc(d->zeilen, sizeof(char *) * (d->anzahl + 1));
        d->zeilen[d->anzahl++] = strdup(zeile);
    }
    free(zeile);
    fclose(f);
}

static void datei_frei(Datei *d) {
    for (int i = 0; i < d->anzahl; i++) free(d->zeilen[i]);
    free(d->zeilen);
}

/* Start and length of a trimmed stretch of s. */
static const char *trim(const char *s, size_t *len) {
    while (*s == ' ' || *s == '\t') s++;
    size_t n = strlen(s);
    while (n > 0 && (s[n - 1] == ' ' || s[n - 1] == '\t')) n--;
    *len = n;
    return s;
}

static int ist_abschnitt(const char *zeile, const char *name) {
    size_t n; const char *s = trim(zeile, &n);
    if (n < 2 || s[0] != '[') return 0;
    const char *ende = memchr(s, ']', n);
    if (!ende) return 0;
    if (!name) return 1;
    return (size_t)(ende - s - 1) == strlen(name) && strncasecmp(s + 1, name, strlen(name)) == 0;
}

/* Returns the value of the line when it holds the key, else NULL. */
static const char *ist_schluessel(const char *zeile, const char *name) {
    const char *gleich = strchr(zeile, '=');
    if (!gleich) return NULL;
    size_t n; const char *s = trim(zeile, &n);
    size_t laenge = gleich - s;
    while (laenge > 0 && (s[laenge - 1] == ' ' || s[laenge - 1] == '\t')) laenge--;
    if (laenge != strlen(name) || strncasecmp(s, name, laenge) != 0) return NULL;
    return gleich + 1;
}

static int abschnitt_suchen(Datei *d, const char *name) {
    for (int i = 0; i < d->anzahl; i++) if (ist_abschnitt(d->zeilen[i], name)) return i;
    return -1;
}

/* First line after the section's last line. */
static int abschnitt_ende(Datei *d, int kopf) {
    int i = kopf + 1;
    while (i < d->anzahl && !ist_abschnitt(d->zeilen[i], NULL)) i++;
    return i;
}

int GetPrivateProfileStringA(const char *abschnitt, const char *schluessel, const char *vorgabe,
                             char *puffer, int groesse, const char *pfad) {
    if (!puffer || groesse <= 0) return 0;
    Datei d; datei_lesen(pfad ? pfad : "", &d);
    const char *wert = NULL;
    int kopf = abschnitt && schluessel ? abschnitt_suchen(&d, abschnitt) : -1;
    if (kopf >= 0) {
        int ende = abschnitt_ende(&d, kopf);
        for (int i = kopf + 1; i < ende && !wert; i++) wert = ist_schluessel(d.zeilen[i], schluessel);
    }
    size_t n; const char *s = trim(wert ? wert : (vorgabe ? vorgabe : ""), &n);
    if (wert && n >= 2 && (s[0] == '"' || s[0] == '\'') && s[n - 1] == s[0]) { s++; n -= 2; }
    if (n > (size_t)groesse - 1) n = groesse - 1;
    while (n > 0 && n < strlen(s) && (s[n] & 0xC0) == 0x80) n--;  /* no cut inside a character */
    memcpy(puffer, s, n);
    puffer[n] = 0;
    /* Mono hands strings over as UTF-8: the caller counts characters, not bytes. */
    int zeichen = 0;
    for (size_t i = 0; i < n; i++) if ((puffer[i] & 0xC0) != 0x80) zeichen++;
    datei_frei(&d);
    return zeichen;
}

int WritePrivateProfileStringA(const char *abschnitt, const char *schluessel, const char *wert,
                               const char *pfad) {
    if (!abschnitt || !pfad) return 0;
    Datei d; datei_lesen(pfad, &d);
    int kopf = abschnitt_suchen(&d, abschnitt);
    char *neu = NULL;
    int von = 0, bis = 0; /* lines [von, bis) are replaced by neu (when set) */
    if (!schluessel) {
        if (kopf < 0) { datei_frei(&d); return 1; }
        von = kopf; bis = abschnitt_ende(&d, kopf);
    } else {
        if (wert) {
            neu = malloc(strlen(schluessel) + strlen(wert) + 2);
            sprintf(neu, "%s=%s", schluessel, wert);
        }
        if (kopf < 0) {
            if (!wert) { datei_frei(&d); return 1; }
            d.zeilen = realloc(d.zeilen, sizeof(char *) * (d.anzahl + 1));
            d.zeilen[d.anzahl] = malloc(strlen(abschnitt) + 3);
            sprintf(d.zeilen[d.anzahl++], "[%s]", abschnitt);
            kopf = d.anzahl - 1;
        }
        int ende = abschnitt_ende(&d, kopf);
        von = bis = ende;
        while (von > kopf + 1 && d.zeilen[von - 1][0] == 0) von = --bis;
        for (int i = kopf + 1; i < ende; i++)
            if (ist_schluessel(d.zeilen[i], schluessel)) { von = i; bis = i + 1; break; }
    }
    char *p = pfad_wandeln(pfad);
    FILE *f = fopen(p, "wb");
    free(p);
    if (f) {
        for (int i = 0; i < d.anzahl || i == von; i++) {
            if (i == von && neu) fprintf(f, "%s\r\n", neu);
            if (i >= d.anzahl) break;
            if (i < von || i >= bis) fprintf(f, "%s\r\n", d.zeilen[i]);
        }
        fclose(f);
    }
    free(neu);
    datei_frei(&d);
    return f != NULL;
}
