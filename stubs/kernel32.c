/* Stand-in for Windows' profile functions (kernel32: GetPrivateProfileIntA,
 * GetPrivateProfileStringA, WritePrivateProfileStringA), which do not exist outside Windows.
 * Built with gcc into libkernel32.so beside Talrotro.dll, where Mono finds it for
 * Declare ... Lib "kernel32". It reads and writes a plain INI file: "[section]" and
 * "key=value" lines, section and key names matched without regard to case. */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <ctype.h>

/* Reads the whole file into a NUL-terminated buffer; NULL when it cannot be read. */
static char *lirefichier(const char *fichier, size_t *taille)
{
    FILE *f = fopen(fichier, "rb");
    char *texte;
    long n;
    if (f == NULL) return NULL;
    fseek(f, 0, SEEK_END);
    n = ftell(f);
    fseek(f, 0, SEEK_SET);
    texte = malloc(n + 1);
    if (texte == NULL || fread(texte, 1, n, f) != (size_t)n) { free(texte); fclose(f); return NULL; }
    texte[n] = '\0';
    fclose(f);
    *taille = n;
    return texte;
}

/* Does [debut, fin) hold nom, once surrounding blanks are dropped? */
static int memenom(const char *debut, const char *fin, const char *nom)
{
    while (debut < fin && isspace((unsigned char)*debut)) debut++;
    while (fin > debut && isspace((unsigned char)fin[-1])) fin--;
    return (size_t)(fin - debut) == strlen(nom) && strncasecmp(debut, nom, fin - debut) == 0;
}

/* Finds the key in the section. On success *ligne and *finligne bound the key's line and
 * *valeur, *finvaleur its value. *finsection is where a new key of the section goes, or NULL
 * when the section is missing. Returns 1 when the key is found. */
static int chercher(const char *texte, const char *section, const char *cle, const char **ligne,
                    const char **finligne, const char **valeur, const char **finvaleur, const char **finsection)
{
    const char *p = texte, *fin, *egal, *d;
    int danssection = 0;
    *finsection = NULL;
    while (*p) {
        fin = strchr(p, '\n');
        if (fin == NULL) fin = p + strlen(p);
        d = p;
        while (d < fin && isspace((unsigned char)*d)) d++;
        if (d < fin && *d == '[') {
            const char *ferme = memchr(d, ']', fin - d);
            danssection = ferme != NULL && memenom(d + 1, ferme, section);
        } else if (danssection) {
            egal = memchr(p, '=', fin - p);
            if (egal != NULL && memenom(p, egal, cle)) {
                *ligne = p;
                *finligne = *fin ? fin + 1 : fin;
                *valeur = egal + 1;
                *finvaleur = fin;
                while (*valeur < fin && isspace((unsigned char)**valeur)) (*valeur)++;
                while (*finvaleur > *valeur && isspace((unsigned char)(*finvaleur)[-1])) (*finvaleur)--;
                return 1;
            }
        }
        p = *fin ? fin + 1 : fin;
        if (danssection) *finsection = p;
    }
    return 0;
}

int GetPrivateProfileStringA(const char *section, const char *cle, const char *defaut,
                             char *retour, int taille, const char *fichier)
{
    size_t n;
    char *texte = lirefichier(fichier, &n);
    const char *ligne, *finligne, *valeur = defaut ? defaut : "", *finvaleur, *finsection;
    int copie = (int)strlen(valeur);
    if (taille <= 0) { free(texte); return 0; }
    if (texte != NULL && section != NULL && cle != NULL &&
        chercher(texte, section, cle, &ligne, &finligne, &valeur, &finvaleur, &finsection))
        copie = (int)(finvaleur - valeur);
    if (copie > taille - 1) copie = taille - 1;
    memcpy(retour, valeur, copie);
    retour[copie] = '\0';
    free(texte);
    return copie;
}

int GetPrivateProfileIntA(const char *section, const char *cle, int defaut, const char *fichier)
{
    char valeur[64];
    if (GetPrivateProfileStringA(section, cle, "", valeur, sizeof valeur, fichier) == 0) return defaut;
    return (int)strtol(valeur, NULL, 10);
}

int WritePrivateProfileStringA(const char *section, const char *cle, const char *valeur, const char *fichier)
{
    size_t n = 0;
    char *texte = lirefichier(fichier, &n);
    const char *ligne, *finligne, *v, *fv, *finsection, *debut, *suite;
    FILE *f;
    int trouve;
    if (section == NULL || cle == NULL) { free(texte); return 0; }
    if (valeur == NULL) valeur = "";
    if (texte == NULL) texte = calloc(1, 1);
    trouve = chercher(texte, section, cle, &ligne, &finligne, &v, &fv, &finsection);
    if (trouve) {
        debut = ligne;          /* the key's line is replaced in place */
        suite = finligne;
    } else if (finsection != NULL) {
        debut = suite = finsection;   /* a new key goes at the end of its section */
    } else {
        debut = suite = texte + n;    /* a new section goes at the end of the file */
    }
    f = fopen(fichier, "wb");
    if (f == NULL) { free(texte); return 0; }
    fwrite(texte, 1, debut - texte, f);
    if (debut > texte && debut[-1] != '\n') fputc('\n', f);
    if (!trouve && finsection == NULL)
        fprintf(f, "[%s]\n", section);
    fprintf(f, "%s=%s\n", cle, valeur);
    fputs(suite, f);
    fclose(f);
    free(texte);
    return 1;
}
