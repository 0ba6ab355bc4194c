/*
 * Enumerates two request kinds, NFe and CTe.
 */
namespace DistNFe
{
    public enum TipoRequest
    {
        NFe,
        CTe
    }
}
