/*
 * Stand-in for the three calls of the Windows library kernel32 that the program's cppInterop classes
 * (005 Auxiliares, 017 clsSATImprime) declare to load a vendor's library by name, which Mono hasn't.
 * Built as libkernel32.so beside the assemblies, where Mono finds it for "kernel32" and
 * "kernel32.dll". LoadLibrary opens the file with dlopen; a name without a folder is taken from the
 * working folder, as Windows looks there first. GetProcAddress is dlsym, FreeLibrary dlclose.
 */
#include <dlfcn.h>
#include <stdio.h>
#include <string.h>

void *LoadLibrary(const char *nome)
{
    char caminho[4096];
    if (!nome || !*nome) return NULL;
    if (!strchr(nome, '/') && !strchr(nome, '\\')) {
        snprintf(caminho, sizeof caminho, "./%s", nome);
        void *h = dlopen(caminho, RTLD_NOW);
        if (h) return h;
    }
    return dlopen(nome, RTLD_NOW);
}

void *GetProcAddress(void *modulo, const char *nome)
{
    return modulo && nome ? dlsym(modulo, nome) : NULL;
}

int FreeLibrary(void *modulo)
{
    return modulo && dlclose(modulo) == 0;
}
