/*
 * Stand-in for the one call of the Windows library wininet that 021 ADOSeven.IsConnectedToInternet
 * declares, InternetGetConnectedState, which Mono hasn't. Built as libwininet.so beside the
 * assemblies, where Mono finds it for "wininet". It answers this machine's own state: connected, by
 * LAN, when a network interface other than loopback is up; else not connected.
 */
#include <ifaddrs.h>
#include <net/if.h>

#define INTERNET_CONNECTION_LAN 0x02

int InternetGetConnectedState(unsigned int *flags, unsigned int reserved)
{
    struct ifaddrs *lista, *i;
    int conectado = 0;
    (void)reserved;
    if (getifaddrs(&lista) == 0) {
        for (i = lista; i; i = i->ifa_next)
            if ((i->ifa_flags & IFF_UP) && !(i->ifa_flags & IFF_LOOPBACK)) conectado = 1;
        freeifaddrs(lista);
    }
    if (flags) *flags = conectado ? INTERNET_CONNECTION_LAN : 0;
    return conectado;
}
