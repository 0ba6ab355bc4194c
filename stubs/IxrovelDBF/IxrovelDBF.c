/*
 * Stand-in for IxrovelDBF.dll, the Windows library behind 021 ADOSeven.DBF (its "Declare ... Lib
 * "IxrovelDBF.dll"" calls), which can't be had here. Built as libIxrovelDBF.so, Mono loads it for
 * those calls unchanged. It reads and writes dBASE (.dbf) tables itself: open a table in a work area,
 * walk its live records (deleted ones are skipped), read a field by name as text, seek a key, and
 * replace a field of the current record. It has none of the vendor's index files (.cdx): a temporary
 * index opened with a field list ("Nr_vda;") orders the records by those fields; any other tag keeps
 * the file's order and seeks on the record's leading fields. Text is stored in Latin-1 and handed
 * over as UTF-8, as Mono marshals strings here. Paths may use backslashes and any letter case.
 */
#include <ctype.h>
#include <dirent.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>

#define AREAS 64
#define BUF 255

typedef struct { char nome[12]; char tipo; int tam; int dec; int pos; } Campo;

typedef struct {
    int usado;
    char alias[64];
    FILE *arq;
    int nreg, cab, tamreg, ncampos;
    Campo *campos;
    unsigned char *reg;          /* the current record, as read */
    int *ordem, n, atual;        /* live records in the active order; atual == n is EOF */
    int chave[16], nchave;       /* fields of the temporary index */
    char tag[64];
    int usaChave;                /* 1 when the temporary index is active */
} Area;

static Area areas[AREAS];

static int igual(const char *a, const char *b) {
    while (*a && *b && toupper((unsigned char)*a) == toupper((unsigned char)*b)) { a++; b++; }
    return *a == 0 && *b == 0;
}

/* Maps a Windows path onto this machine: "\" becomes "/", and each part is matched ignoring case. */
static FILE *abre(const char *sArq) {
    char p[4096], r[4096] = "";
    size_t i, k = 0;
    for (i = 0; sArq[i] && k < sizeof p - 1; i++) {
        char c = sArq[i] == '\\' ? '/' : sArq[i];
        if (c == '/' && k > 0 && p[k - 1] == '/') continue;
        p[k++] = c;
    }
    p[k] = 0;
    FILE *f = fopen(p, "r+b");
    if (!f) f = fopen(p, "rb");
    if (f) return f;
    char *s = p, *t;
    if (*s == '/') { strcpy(r, "/"); s++; } else strcpy(r, ".");
    while (s && *s) {
        t = strchr(s, '/');
        if (t) *t = 0;
        DIR *d = opendir(r);
        struct dirent *e;
        char achado[1024] = "";
        while (d && (e = readdir(d)) != NULL) if (igual(e->d_name, s)) { strcpy(achado, e->d_name); break; }
        if (d) closedir(d);
        if (!achado[0]) return NULL;
        if (strlen(r) + strlen(achado) + 2 >= sizeof r) return NULL;
        if (r[strlen(r) - 1] != '/') strcat(r, "/");
        strcat(r, achado);
        s = t ? t + 1 : NULL;
    }
    FILE *f2 = fopen(r, "r+b");
    return f2 ? f2 : fopen(r, "rb");
}

static Area *area(int i) { return (i >= 0 && i < AREAS && areas[i].usado) ? &areas[i] : NULL; }

static Campo *campo(Area *a, const char *sNome) {
    for (int i = 0; i < a->ncampos; i++) if (igual(a->campos[i].nome, sNome)) return &a->campos[i];
    return NULL;
}

static int le(Area *a, int iReg) {
    fseek(a->arq, (long)a->cab + (long)iReg * a->tamreg, SEEK_SET);
    return fread(a->reg, 1, a->tamreg, a->arq) == (size_t)a->tamreg;
}

/* The key of record iReg under the active order, into s (no larger than 1024). */
static void chave(Area *a, int iReg, char *s) {
    static unsigned char r[65536];
    fseek(a->arq, (long)a->cab + (long)iReg * a->tamreg, SEEK_SET);
    if (fread(r, 1, a->tamreg, a->arq) != (size_t)a->tamreg) { s[0] = 0; return; }
    int k = 0;
    if (a->usaChave) {
        for (int i = 0; i < a->nchave; i++) {
            Campo *c = &a->campos[a->chave[i]];
            for (int j = 0; j < c->tam && k < 1023; j++) s[k++] = r[c->pos + j];
        }
    } else {
        for (int j = 1; j < a->tamreg && k < 1023; j++) s[k++] = r[j];
    }
    s[k] = 0;
}

static Area *ordenando;
static int compara(const void *x, const void *y) {
    static char a[1024], b[1024];
    chave(ordenando, *(const int *)x, a);
    chave(ordenando, *(const int *)y, b);
    int c = strcmp(a, b);
    return c ? c : *(const int *)x - *(const int *)y;
}

static void ordena(Area *a) {
    a->n = 0;
    for (int i = 0; i < a->nreg; i++) {
        if (!le(a, i)) break;
        if (a->reg[0] != '*') a->ordem[a->n++] = i;
    }
    if (a->usaChave) { ordenando = a; qsort(a->ordem, a->n, sizeof(int), compara); }
    a->atual = a->n;
}

static void vai(Area *a, int i) {
    a->atual = i < 0 ? 0 : (i > a->n ? a->n : i);
    if (a->atual < a->n) le(a, a->ordem[a->atual]);
}

/* Latin-1 bytes to UTF-8, at most iMax bytes with the closing zero. */
static void paraUtf8(const unsigned char *s, int iTam, char *d, int iMax) {
    int k = 0;
    for (int i = 0; i < iTam && s[i]; i++) {
        if (s[i] < 0x80) { if (k + 1 >= iMax) break; d[k++] = (char)s[i]; }
        else { if (k + 2 >= iMax) break; d[k++] = (char)(0xC0 | (s[i] >> 6)); d[k++] = (char)(0x80 | (s[i] & 0x3F)); }
    }
    d[k] = 0;
}

/* UTF-8 to Latin-1 (characters past Latin-1 become "?"). */
static int paraLatin1(const char *s, unsigned char *d, int iMax) {
    const unsigned char *u = (const unsigned char *)s;
    int k = 0;
    while (*u && k < iMax) {
        if (*u < 0x80) d[k++] = *u++;
        else if ((*u & 0xE0) == 0xC0 && u[1]) { int c = ((u[0] & 0x1F) << 6) | (u[1] & 0x3F); d[k++] = c < 256 ? (unsigned char)c : '?'; u += 2; }
        else { d[k++] = '?'; u++; while ((*u & 0xC0) == 0x80) u++; }
    }
    return k;
}

int APOIniciaBD(char cTpOpen, char *sAlias, char *sFile, char *sPathArqInd, char *sIndice, char *sTagName,
                char *sOpcInd, int bExclusive, int bTagSeq, int bDispMSG, int bASCII) {
    int i, livre = -1;
    for (i = 0; i < AREAS; i++) {
        if (areas[i].usado && igual(areas[i].alias, sAlias)) return -2;
        if (!areas[i].usado && livre < 0) livre = i;
    }
    if (livre < 0) return -1;
    FILE *f = abre(sFile);
    if (!f) return -1;
    unsigned char h[32];
    if (fread(h, 1, 32, f) != 32) { fclose(f); return -1; }
    Area *a = &areas[livre];
    memset(a, 0, sizeof *a);
    a->arq = f;
    a->nreg = h[4] | h[5] << 8 | h[6] << 16 | h[7] << 24;
    a->cab = h[8] | h[9] << 8;
    a->tamreg = h[10] | h[11] << 8;
    a->campos = calloc((a->cab - 32) / 32 + 1, sizeof(Campo));
    int pos = 1;
    while (fread(h, 1, 32, f) == 32 && h[0] != 0x0D) {
        Campo *c = &a->campos[a->ncampos++];
        memcpy(c->nome, h, 11);
        c->tipo = (char)h[11];
        c->tam = h[16];
        c->dec = h[17];
        if (c->tipo == 'C') c->tam |= h[17] << 8, c->dec = 0;
        c->pos = pos;
        pos += c->tam;
    }
    a->reg = malloc(a->tamreg + 1);
    a->ordem = malloc(sizeof(int) * (a->nreg + 1));
    strncpy(a->alias, sAlias, sizeof a->alias - 1);
    if (cTpOpen == 'A' && sIndice && *sIndice) {
        char lista[256], *p;
        strncpy(lista, sIndice, 255);
        lista[255] = 0;
        for (p = strtok(lista, ";"); p && a->nchave < 16; p = strtok(NULL, ";")) {
            Campo *c = campo(a, p);
            if (c) a->chave[a->nchave++] = (int)(c - a->campos);
        }
        strncpy(a->tag, sTagName ? sTagName : "", sizeof a->tag - 1);
        a->usaChave = a->nchave > 0;
    }
    a->usado = 1;
    ordena(a);
    vai(a, 0);
    return livre;
}

int APOUsed(char *sAlias) {
    for (int i = 0; i < AREAS; i++) if (areas[i].usado && igual(areas[i].alias, sAlias)) return i;
    return -1;
}

int APOFechaBD(int iAlias) {
    Area *a = area(iAlias);
    if (!a) return 0;
    fclose(a->arq);
    free(a->campos); free(a->reg); free(a->ordem);
    memset(a, 0, sizeof *a);
    return 1;
}

int APOIndex(int iAlias, char *sOrder) {
    Area *a = area(iAlias);
    if (!a) return 0;
    a->usaChave = a->nchave > 0 && igual(a->tag, sOrder);
    ordena(a);
    vai(a, 0);
    return 1;
}

int APOFirst(int iAlias) { Area *a = area(iAlias); if (!a) return 0; vai(a, 0); return a->atual < a->n; }
int APOLast(int iAlias) { Area *a = area(iAlias); if (!a) return 0; vai(a, a->n - 1); return a->atual < a->n; }
int APONext(int iAlias) { Area *a = area(iAlias); if (!a) return 0; vai(a, a->atual + 1); return a->atual < a->n; }
int APOPrior(int iAlias) { Area *a = area(iAlias); if (!a || a->atual == 0) return 0; vai(a, a->atual - 1); return 1; }
int APOEOF(int iAlias) { Area *a = area(iAlias); return !a || a->atual >= a->n; }
int APOBOF(int iAlias) { Area *a = area(iAlias); return !a || a->n == 0; }
int APORecCount(int iAlias) { Area *a = area(iAlias); return a ? a->nreg : 0; }
int APORecNo(int iAlias) { Area *a = area(iAlias); return a && a->atual < a->n ? a->ordem[a->atual] + 1 : 0; }

/* Seeks the first record whose key starts with sChave; with bNear a miss stops on the next greater key. */
int APOFind(int iAlias, char *sChave, int bExact, int bNear) {
    Area *a = area(iAlias);
    if (!a) return 0;
    unsigned char k[1024];
    char r[1024];
    int n = paraLatin1(sChave, k, 1023);
    k[n] = 0;
    for (int i = 0; i < a->n; i++) {
        chave(a, a->ordem[i], r);
        int c = strncmp(r, (char *)k, n);
        if (c == 0) { vai(a, i); return 1; }
        if (bNear && c > 0) { vai(a, i); return 0; }
    }
    vai(a, a->n);
    return 0;
}

static int valor(int iAlias, char *sCampo, char *Conteudo, int bFormatado) {
    Area *a = area(iAlias);
    if (!a) return 0;
    Campo *c = campo(a, sCampo);
    if (!c) return 0;
    if (a->atual >= a->n) { Conteudo[0] = 0; return 1; }
    const unsigned char *v = a->reg + c->pos;
    int t = c->tam;
    if (c->tipo != 'C' && c->tipo != 'M') {
        while (t > 0 && *v == ' ') { v++; t--; }
        while (t > 0 && v[t - 1] == ' ') t--;
    }
    if (bFormatado && c->tipo == 'D' && t == 8) {
        char d[11];
        snprintf(d, sizeof d, "%.2s/%.2s/%.4s", v + 6, v + 4, v);
        strcpy(Conteudo, d);
        return 1;
    }
    paraUtf8(v, t, Conteudo, BUF);
    return 1;
}

int APOFieldByName(int iAlias, char *sCampo, char *Conteudo, int iConteudo) { return valor(iAlias, sCampo, Conteudo, 0); }
int APOFieldGet(int iAlias, char *sCampo, char *Conteudo, int iConteudo) { return valor(iAlias, sCampo, Conteudo, 1); }

int APOLength(int iAlias, char *sCampo) {
    Area *a = area(iAlias);
    Campo *c = a ? campo(a, sCampo) : NULL;
    return c ? c->tam : 0;
}

int APOEdit(int iAlias) { Area *a = area(iAlias); return a && a->atual < a->n; }
int APORLock(int iAlias) { return APOEdit(iAlias); }
int APOUnLock(int iAlias) { return area(iAlias) != NULL; }

/* Puts sConteudo in the current record's field: text to the left, numbers to the right. */
int APOReplace(int iAlias, char *pCampo, char *pConteudo) {
    Area *a = area(iAlias);
    Campo *c = a ? campo(a, pCampo) : NULL;
    if (!c || a->atual >= a->n) return 0;
    unsigned char v[65536];
    int n = paraLatin1(pConteudo, v, c->tam);
    unsigned char *d = a->reg + c->pos;
    memset(d, ' ', c->tam);
    if (c->tipo == 'N' || c->tipo == 'F') memcpy(d + c->tam - n, v, n);
    else memcpy(d, v, n);
    return 1;
}

int APOPost(int iAlias) {
    Area *a = area(iAlias);
    if (!a || a->atual >= a->n) return 0;
    fseek(a->arq, (long)a->cab + (long)a->ordem[a->atual] * a->tamreg, SEEK_SET);
    int ok = fwrite(a->reg, 1, a->tamreg, a->arq) == (size_t)a->tamreg;
    fflush(a->arq);
    return ok;
}
