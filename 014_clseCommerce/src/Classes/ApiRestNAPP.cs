/*
 * Wraps requests to a NAPP web client behind static helpers. Each call builds its own clsNAPP and
 * runs the same setup in order: IniciarWC, then assigning an eCommerceAtivos built with "A", then
 * DadosConfiguracao with "R", then one Comunicar request. Comunicar returns the raw result, while
 * GetCategoryAll and GetBrandList turn a successful JSON body into typed lists. No state is kept
 * between calls.
 */
using Auxiliares;
using System.Collections.Generic;
using System.Windows.Forms;
using static clseCommerce.Classes.JSON.RetornoHTTP;
using System.Net;
using static clseCommerce.eCommerce;
using Brand_List = clseCommerce.Classes.JSON.Brand_List;
using Category_Tree = clseCommerce.Classes.JSON.Category_Tree;

namespace clseCommerce.Classes
{
    public static class ApiRestNAPP
    {
        public static Rootobject Comunicar(IWin32Window wTela, string sFuncao, string sDadosEncio, Auxiliar.TipoConexao tpConexao = Auxiliar.TipoConexao.Normal)
        {
            var wNapp = new clsNAPP();
            // This default, with code -1, is what the caller gets when IniciarWC fails, which
            // keeps a failed connection apart from any HTTP status code.
            var pRetorno = new Rootobject
            {
                RetornoCodigo = -1,
                RetornoMensagem = "",
                APIRestResult = ""
            };
            if (wNapp.IniciarWC(wTela, tpConexao))
            {
                wNapp.oDadoseCommerce = new eCommerceAtivos("", "", "A");
                pRetorno = new Rootobject();
                clsNAPP.DadosConfiguracao(wTela, wNapp.oDadoseCommerce, tpConexao, "R");
                // sFuncao is converted by name into an enumNAPP_Funcoes value, so it should match
                // the name of one of that enum's members.
                pRetorno = wNapp.Comunicar(clsEnum.ToEnumFromString<clsNAPP.enumNAPP_Funcoes>(sFuncao), sDadosEncio);
            }

            return pRetorno;
        }

        public static List<Category_Tree.Rootobject> GetCategoryAll(IWin32Window wTela, Auxiliar.TipoConexao tpConexao = Auxiliar.TipoConexao.Normal)
        {
            var wNapp = new clsNAPP();
            // The result stays null if the connection fails, the status is not 200, or the body is
            // empty, so callers must test for null rather than for an empty list.
            List<Category_Tree.Rootobject> oLstRetorno = null;
            if (wNapp.IniciarWC(wTela, tpConexao))
            {
                wNapp.oDadoseCommerce = new eCommerceAtivos("", "", "A");
                var pRetorno = new Rootobject();
                clsNAPP.DadosConfiguracao(wTela, wNapp.oDadoseCommerce, tpConexao, "R");
                pRetorno = wNapp.Comunicar(clsNAPP.enumNAPP_Funcoes.CategoryTree, "3");
                // Only 200 OK counts as success here; any other code, such as 201 or 204, leaves
                // the result null.
                if (pRetorno.RetornoCodigo == (int) HttpStatusCode.OK)
                {
                    var wGerarJson = new clsXMLJSonClass();
                    if (pRetorno.APIRestResult != string.Empty)
                    {
                        oLstRetorno = wGerarJson.GerarJSonToClass<List<Category_Tree.Rootobject>>(pRetorno.APIRestResult);
                    }
                }
            }
            return oLstRetorno;
        }

        public static List<Brand_List.Rootobject> GetBrandList(IWin32Window wTela, Auxiliar.TipoConexao tpConexao = Auxiliar.TipoConexao.Normal)
        {
            var wNapp = new clsNAPP();
            // This has the same null rules as GetCategoryAll.
            List<Brand_List.Rootobject> oLstRetorno = null;
            if (wNapp.IniciarWC(wTela, tpConexao))
            {
                wNapp.oDadoseCommerce = new eCommerceAtivos("", "", "A");
                var pRetorno = new Rootobject();
                clsNAPP.DadosConfiguracao(wTela, wNapp.oDadoseCommerce, tpConexao, "R");
                // The brand list request is sent with empty data, unlike the category request.
                pRetorno = wNapp.Comunicar(clsNAPP.enumNAPP_Funcoes.BrandList, "");
                if (pRetorno.RetornoCodigo == (int) HttpStatusCode.OK)
                {
                    var wGerarJson = new clsXMLJSonClass();
                    if (pRetorno.APIRestResult != string.Empty)
                    {
                        oLstRetorno = wGerarJson.GerarJSonToClass<List<Brand_List.Rootobject>>(pRetorno.APIRestResult);
                    }
                }
            }
            return oLstRetorno;
        }
    }
}
