/*
 * Stand-in for gbasmsb_library.dll, the station library that 069 PBM.gbas loads from the working
 * folder to sign Farmacia Popular requests, which can't be had here. Built as gbasmsb_library.dll
 * (a Linux shared library under the Windows name, which the program checks for and loads), it
 * exports the call the program makes, cdecl, Ansi strings in and a char* out:
 *   PegaSolicitacao(cnpj, cpf, crm, uf, data)   the request's DNA: "<station>.<8 hex digits>", the
 *                                               station being the host name and the digits the
 *                                               FNV-1a hash of station|cnpj|cpf|crm|uf|data
 * The authoriser stand-in (stubs/FarmaciaPopular) checks a request's DNA with the same hash.
 * A missing argument gives an empty string. The answer lives in a static buffer until the next call.
 */
#include <stdio.h>
#include <string.h>
#include <unistd.h>

static char estacao[128];
static char retorno[512];

static const char *Estacao(void)
{
    if (gethostname(estacao, sizeof estacao - 1) != 0 || !estacao[0]) strcpy(estacao, "ESTACAO");
    return estacao;
}

static const char *Dna(const char **partes, int n)
{
    unsigned int h = 2166136261u;
    const char *s = Estacao();
    for (int i = -1; i < n; i++) {
        const char *p = i < 0 ? s : partes[i];
        if (i >= 0) {
            if (!p || !*p) { retorno[0] = 0; return retorno; }
            h = (h ^ '|') * 16777619u;
        }
        for (; *p; p++) h = (h ^ (unsigned char)*p) * 16777619u;
    }
    snprintf(retorno, sizeof retorno, "%s.%08x", s, h);
    return retorno;
}

const char *PegaSolicitacao(const char *cnpj, const char *cpf, const char *crm, const char *uf, const char *data)
{
    const char *p[] = { cnpj, cpf, crm, uf, data };
    return Dna(p, 5);
}
