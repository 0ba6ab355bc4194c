/*
 * Sends requests to an iFood Mercado client from static entry points, each call building its own
 * clsiFoodMercado instance so no state is shared between calls. Every request method follows the
 * same order: IniciarWC opens the connection, a default eCommerceAtivos record is assigned to
 * oDadoseCommerce, DadosConfiguracao loads settings for that record, and only then is the client's
 * Comunicar called. Comunicar hands back the raw HTTP result, while GetCategoryAll and
 * GetBrandList turn a 200 response body into typed lists.
 */
using System.Collections.Generic;
using System.Windows.Forms;

using Auxiliares;

namespace clseCommerce.Classes
{
    public static class ApiRestiFoodMercado
    {
        /// <summary>
        /// sFuncao is converted by name into enumiFoodMercado_Funcoes, so it must match one of that
        /// enum's member names.
        /// </summary>
        public static JSON.RetornoHTTP.Rootobject Comunicar(System.Windows.Forms.IWin32Window wTela, string sFuncao, string sDadosEncio, Auxiliares.Auxiliar.TipoConexao tpConexao = Auxiliar.TipoConexao.PadrãoSite)
        {
            clsiFoodMercado clsiFoodMercado = new clsiFoodMercado();
            JSON.RetornoHTTP.Rootobject rJSON = new JSON.RetornoHTTP.Rootobject();

            // These defaults are what the caller gets when IniciarWC fails, so a RetornoCodigo of
            // -1 means no request was sent.
            rJSON.RetornoCodigo = -1;
            rJSON.RetornoMensagem = "";
            rJSON.APIRestResult = "";

            if (clsiFoodMercado.IniciarWC(wTela, tpConexao))
            {
                // oDadoseCommerce must be set before DadosConfiguracao, which takes that same
                // record as an argument.
                eCommerce.eCommerceAtivos erPrimeiro = new eCommerce.eCommerceAtivos("", "", "A");
                clsiFoodMercado.oDadoseCommerce = erPrimeiro;

                // This fresh object is overwritten by the result of Comunicar below.
                rJSON = new JSON.RetornoHTTP.Rootobject();

                clsiFoodMercado.DadosConfiguracao(wTela, clsiFoodMercado.oDadoseCommerce, tpConexao, "R");
                // If the request runs, the client's own result object is returned unchanged, with
                // no check of its status code here.
                rJSON = clsiFoodMercado.Comunicar(clsEnum.ToEnumFromString<clsiFoodMercado.enumiFoodMercado_Funcoes>(sFuncao), sDadosEncio);
            }

            return rJSON;

        }

        #region "Funções Iniciadas"

        /// <summary>
        /// Unlike the request methods, this and GerLinkId skip IniciarWC and configuration and
        /// simply delegate to a new client instance.
        /// </summary>
        public static string GerKeyWord(string sLink)
        {
            clsiFoodMercado clsiFoodMercado = new clsiFoodMercado();
            return clsiFoodMercado.GerKeyWord(sLink);
        }

        public static string GerLinkId(string sLink)
        {
            clsiFoodMercado clsiFoodMercado = new clsiFoodMercado();
            return clsiFoodMercado.GerLinkId(sLink);
        }

        /// <summary>
        /// Returns null when the connection does not start, when the status is not 200, or when the
        /// body is empty, so callers must check for null.
        /// </summary>
        public static List<JSON.Category_Tree.Rootobject> GetCategoryAll(System.Windows.Forms.IWin32Window wTela, Auxiliar.TipoConexao tpConexao = Auxiliar.TipoConexao.PadrãoSite)
        {
            Auxiliares.clsXMLJSonClass clsXMLJSon; ;
            clsiFoodMercado clsiFoodMercado = new clsiFoodMercado();
            List<JSON.Category_Tree.Rootobject> lstCategorias = null;

            if (clsiFoodMercado.IniciarWC(wTela, tpConexao))
            {
                eCommerce.eCommerceAtivos erPrimeiro = new eCommerce.eCommerceAtivos("", "", "A");
                clsiFoodMercado.oDadoseCommerce = erPrimeiro;

                JSON.RetornoHTTP.Rootobject rJSON = new JSON.RetornoHTTP.Rootobject();

                clsiFoodMercado.DadosConfiguracao(wTela, clsiFoodMercado.oDadoseCommerce, tpConexao, "R");
                // Requests the category tree with the fixed payload "3".
                rJSON = clsiFoodMercado.Comunicar(clsiFoodMercado.enumiFoodMercado_Funcoes.CategoryTree, "3");
                if (rJSON.RetornoCodigo == 200)
                {
                    clsXMLJSon = new Auxiliares.clsXMLJSonClass();
                    // An empty body skips deserialization, so the list stays null rather than
                    // empty.
                    if (rJSON.APIRestResult != string.Empty)
                    {
                        lstCategorias = clsXMLJSon.GerarJSonToClass<List<JSON.Category_Tree.Rootobject>>(rJSON.APIRestResult);
                    }
                }
            }

            return lstCategorias;
        }

        /// <summary>
        /// Follows the same steps as GetCategoryAll but requests BrandList with an empty payload;
        /// lstCategorias here holds brands.
        /// </summary>
        public static List<JSON.Brand_List.Rootobject> GetBrandList(System.Windows.Forms.IWin32Window wTela, Auxiliar.TipoConexao tpConexao = Auxiliar.TipoConexao.PadrãoSite)
        {
            Auxiliares.clsXMLJSonClass clsXMLJSon; ;
            clsiFoodMercado clsiFoodMercado = new clsiFoodMercado();
            List<JSON.Brand_List.Rootobject> lstCategorias = null;

            if (clsiFoodMercado.IniciarWC(wTela, tpConexao))
            {
                eCommerce.eCommerceAtivos erPrimeiro = new eCommerce.eCommerceAtivos("", "", "A");
                clsiFoodMercado.oDadoseCommerce = erPrimeiro;

                JSON.RetornoHTTP.Rootobject rJSON = new JSON.RetornoHTTP.Rootobject();

                clsiFoodMercado.DadosConfiguracao(wTela, clsiFoodMercado.oDadoseCommerce, tpConexao, "R");
                rJSON = clsiFoodMercado.Comunicar(clsiFoodMercado.enumiFoodMercado_Funcoes.BrandList, "");
                // Any status other than 200 leaves the result null, with no error passed back to
                // the caller.
                if (rJSON.RetornoCodigo == 200)
                {
                    clsXMLJSon = new Auxiliares.clsXMLJSonClass();
                    if (rJSON.APIRestResult != string.Empty)
                    {
                        lstCategorias = clsXMLJSon.GerarJSonToClass<List<JSON.Brand_List.Rootobject>>(rJSON.APIRestResult);
                    }
                }
            }

            return lstCategorias;
        }

        #endregion
    }
}
