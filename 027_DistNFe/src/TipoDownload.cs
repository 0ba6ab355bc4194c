/*
 * Enumerates two download kinds, NFe and CTe.
 */
namespace DistNFe
{
    public enum TipoDownload
    {
        NFe,
        CTe
    }
}
