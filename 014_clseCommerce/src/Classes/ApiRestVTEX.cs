/*
 * Exposes static entry points that each build a fresh clsVTEX, connect it with IniciarWC, load its
 * settings into a new eCommerceAtivos through clsVTEX.DadosConfiguracao in read mode ("R"), and
 * then issue one call through clsVTEX.Comunicar. Comunicar hands back the raw HTTP result.
 * GetCategoryAll and GetBrandList deserialize the JSON body into typed lists. No state is shared
 * between calls, so every request repeats the connect-and-configure sequence.
 */
using System.Collections.Generic;
using System.Windows.Forms;
using Auxiliares;

namespace clseCommerce.Classes
{
    public static class ApiRestVTEX
    {
        /// <summary>
        /// sFuncao must match a clsVTEX.enumVTEX_Funcoes name, because it is converted to that enum
        /// before the call. When IniciarWC returns false, the caller gets a result with
        /// RetornoCodigo -1 and empty message and body strings, so it can tell a failed connection
        /// apart from an HTTP status.
        /// </summary>
        public static clseCommerce.Classes.JSON.RetornoHTTP.Rootobject Comunicar(IWin32Window wTela
            , string sFuncao , string sDadosEncio
            , Auxiliar.TipoConexao tpConexao = Auxiliares.Auxiliar.TipoConexao.NaoDefinido)
        {
            clsVTEX oe = new clsVTEX();
            clseCommerce.Classes.JSON.RetornoHTTP.Rootobject oRootOb = new clseCommerce.Classes.JSON.RetornoHTTP.Rootobject();
            oRootOb.RetornoCodigo = -1;
            oRootOb.RetornoMensagem = "";
            oRootOb.APIRestResult = "";

            bool bConectado = oe.IniciarWC(wTela, tpConexao);
            if (bConectado)
            {
                oe.oDadoseCommerce = new eCommerce.eCommerceAtivos("", "", "A");

                oRootOb = new clseCommerce.Classes.JSON.RetornoHTTP.Rootobject();

                // Settings must be loaded into oDadoseCommerce before Comunicar, since that object
                // is the one attached to the instance just above.
                clsVTEX.DadosConfiguracao(wTela, oe.oDadoseCommerce, tpConexao, "R");

                oRootOb = oe.Comunicar(clsEnum.ToEnumFromString<clsVTEX.enumVTEX_Funcoes>(sFuncao), sDadosEncio);
            }
            return oRootOb;
        }

        public static string GerKeyWord(string sLink)
        {
            clsVTEX oe = new clsVTEX();
            return oe.GerKeyWord(sLink);
        }

        public static string GerLinkId(string sLink)
        {
            clsVTEX oe = new clsVTEX();
            return oe.GerLinkId(sLink);
        }

        /// <summary>
        /// Returns null when the connection fails, when the status is anything but 200, or when the
        /// body is empty. A list is built only from a 200 response with a non-empty body.
        /// </summary>
        public static List<clseCommerce.Classes.JSON.Category_Tree.Rootobject> GetCategoryAll(IWin32Window wTela, Auxiliar.TipoConexao tpConexao = Auxiliares.Auxiliar.TipoConexao.NaoDefinido)
        {
            clsXMLJSonClass cXML;
            clsVTEX oclsVTEX = new clsVTEX();

            List<clseCommerce.Classes.JSON.Category_Tree.Rootobject> ListCategoria = null;

            bool bConectado = oclsVTEX.IniciarWC(wTela, tpConexao);
            if (bConectado)
            {
                oclsVTEX.oDadoseCommerce = new eCommerce.eCommerceAtivos("", "", "A");
                    
                clseCommerce.Classes.JSON.RetornoHTTP.Rootobject oRootOb = new clseCommerce.Classes.JSON.RetornoHTTP.Rootobject();

                clsVTEX.DadosConfiguracao(wTela, oclsVTEX.oDadoseCommerce, tpConexao, "R");

                oRootOb = oclsVTEX.Comunicar(clsVTEX.enumVTEX_Funcoes.CategoryTree, "3");
                if (oRootOb.RetornoCodigo == 200)
                {
                    cXML = new clsXMLJSonClass();

                    if (oRootOb.APIRestResult != string.Empty)
                    {
                        ListCategoria = cXML.GerarJSonToClass<List<clseCommerce.Classes.JSON.Category_Tree.Rootobject>>(oRootOb.APIRestResult);
                    }
                }
            }

            return ListCategoria;
        }

        /// <summary>
        /// Follows the same connect, configure and status-200 sequence as GetCategoryAll, but sends
        /// an empty argument. It returns null on any failure or on an empty body.
        /// </summary>
        public static List<clseCommerce.Classes.JSON.Brand_List.Rootobject> GetBrandList(IWin32Window wTela, Auxiliar.TipoConexao tpConexao = Auxiliares.Auxiliar.TipoConexao.NaoDefinido)
        {
            clsXMLJSonClass cXML;
            clsVTEX oclsVTEX = new clsVTEX();

            List<clseCommerce.Classes.JSON.Brand_List.Rootobject> ListBrandList = null;

            bool bConectado = oclsVTEX.IniciarWC(wTela, tpConexao);
            if (bConectado)
            {
                oclsVTEX.oDadoseCommerce = new eCommerce.eCommerceAtivos("", "", "A");

                clseCommerce.Classes.JSON.RetornoHTTP.Rootobject oRootOb = new clseCommerce.Classes.JSON.RetornoHTTP.Rootobject();

                clsVTEX.DadosConfiguracao(wTela, oclsVTEX.oDadoseCommerce, tpConexao, "R");

                oRootOb = oclsVTEX.Comunicar(clsVTEX.enumVTEX_Funcoes.BrandList, "");
                if (oRootOb.RetornoCodigo == 200)
                {
                    cXML = new clsXMLJSonClass();
                    if (oRootOb.APIRestResult != string.Empty)
                    {
                        List<clseCommerce.Classes.JSON.Brand_List.Rootobject> bl = cXML.GerarJSonToClass<List<clseCommerce.Classes.JSON.Brand_List.Rootobject>>(oRootOb.APIRestResult);
                        ListBrandList = bl;
                    }
                }
            }

            return ListBrandList;
        }
    }
}
