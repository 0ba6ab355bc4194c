/*
 * Enumerates eight XML kinds, split between NFe and CTe variants.
 */
namespace DistNFe
{
    public enum TipoXML
    {
        resNFe,
        resCTe,
        resEvento,
        resEventoCTe,
        nfeProc,
        cteProc,
        procEventoNFe,
        procEventoCTe
    }
}
