#region Resumo de Implementações
/*
* Classe:           ApiRestFarmaciaAPP
* Data Criação:     21/02/2021
* Objetivo:         Comunicação com a API RestFarmácia.APP
*/
#endregion
#region Minhas Bibliotecas
using System.Windows.Forms;
using Auxiliares;
using static clseCommerce.eCommerce;
using System.Collections.Generic;
using RetornoHTTP = clseCommerce.Classes.JSON.RetornoHTTP;
using Category_Tree = clseCommerce.Classes.JSON.Category_Tree;
using Brand_List = clseCommerce.Classes.JSON.Brand_List;
#endregion

namespace clseCommerce.Classes
{
    /// <summary>
    /// Static entry points that each create a new clsFarmaciaAPP, open its connection with
    /// IniciarWC, set an empty eCommerceAtivos record on it, load configuration into that record
    /// through DadosConfiguracao, and only then call the instance Comunicar with a function code
    /// and request data. Comunicar hands back the raw HTTP result, while GetCategoryAll and
    /// GetBrandList turn the response body into typed lists. GerKeyWord and GerLinkId pass a link
    /// straight to a new instance. Each call works on its own instance, so the connect, configure
    /// and communicate order is repeated in every request method.
    /// </summary>
    public static class ApiRestFarmaciaAPP
    {
        /// <summary>
        /// Comunica com API
        /// </summary>
        /// <param name="wTela"></param>
        /// <param name="sFuncao"></param>
        /// <param name="sDadosEncio"></param>
        /// <param name="tpConexao"></param>
        /// <returns></returns>
        public static RetornoHTTP.Rootobject Comunicar(IWin32Window wTela, string sFuncao,string sDadosEncio, Auxiliar.TipoConexao tpConexao = Auxiliar.TipoConexao.Principal)
        {
            clsFarmaciaAPP oFarmaciaAPP = new clsFarmaciaAPP();
            RetornoHTTP.Rootobject oRetorno = new RetornoHTTP.Rootobject();

            // These defaults, code -1 with an empty message and body, are what the caller gets
            // when IniciarWC returns false, which keeps a connection failure apart from any HTTP
            // status.
            oRetorno.RetornoCodigo = -1;
            oRetorno.RetornoMensagem = "";
            oRetorno.APIRestResult = "";

            if (oFarmaciaAPP.IniciarWC(wTela, tpConexao))
            {
                // The record must exist before DadosConfiguracao, because that call receives it
                // and loads the configuration into it.
                oFarmaciaAPP.oDadoseCommerce = new eCommerceAtivos("", "", "A");
                oRetorno = new RetornoHTTP.Rootobject();
                clsFarmaciaAPP.DadosConfiguracao(wTela, oFarmaciaAPP.oDadoseCommerce, tpConexao, "R");
                // sFuncao is converted by name into enumFarmaciaAPP_Funcoes, so it must hold the
                // text of a member of that enum.
                oRetorno = oFarmaciaAPP.Comunicar(clsEnum.ToEnumFromString<clsFarmaciaAPP.enumFarmaciaAPP_Funcoes>(sFuncao), sDadosEncio);
            }

            return oRetorno;

        }
        /// <summary>
        /// Gerar KeyWord com Link do site
        /// </summary>
        /// <param name="sLink"></param>
        /// <returns></returns>
        public static string GerKeyWord(string sLink)
        {
            // Nothing is set on the instance before the call, so it depends on neither IniciarWC
            // nor configuration.
            clsFarmaciaAPP oFarmaciaAPP = new clsFarmaciaAPP();
            return oFarmaciaAPP.GerKeyWord(sLink);

        }

        /// <summary>
        /// Gerar LinkId com Link do site
        /// </summary>
        /// <param name="sLink"></param>
        /// <returns></returns>
        public static string GerLinkId(string sLink)
        {
            // Like GerKeyWord, this only forwards the link to a fresh instance without opening a
            // connection.
            clsFarmaciaAPP oFarmaciaAPP = new clsFarmaciaAPP();
            return oFarmaciaAPP.GerLinkId(sLink);

        }

        /// <summary>
        /// Pesquisar Todos os Nós
        /// </summary>
        /// <param name="wTela"></param>
        /// <param name="tpConexao"></param>
        public static List<Category_Tree.Rootobject> GetCategoryAll(IWin32Window wTela, Auxiliar.TipoConexao tpConexao = Auxiliar.TipoConexao.Principal )
        {
            Auxiliares.clsXMLJSonClass clsJSON;
            clsFarmaciaAPP oFarmaciaAPP = new clsFarmaciaAPP();
            // Stays null when the connection fails, the status is not 200 or the body is empty, so
            // callers must test for null rather than an empty list.
            List<Category_Tree.Rootobject> lstRetorno = null;
            if (oFarmaciaAPP.IniciarWC(wTela, tpConexao))
            {
                oFarmaciaAPP.oDadoseCommerce = new eCommerceAtivos("", "", "A");
                RetornoHTTP.Rootobject oRetorno = new RetornoHTTP.Rootobject();
                clsFarmaciaAPP.DadosConfiguracao(wTela, oFarmaciaAPP.oDadoseCommerce, tpConexao, "R");
                // Requests the CategoryTree function with the fixed data "3" after the same setup
                // steps as Comunicar above.
                oRetorno = oFarmaciaAPP.Comunicar(clsFarmaciaAPP.enumFarmaciaAPP_Funcoes.CategoryTree, "3");

                // Only status 200 is deserialized; any other code, including the -1 default,
                // leaves the result null.
                if (oRetorno.RetornoCodigo == 200)
                {
                    clsJSON = new clsXMLJSonClass();
                    /* Carregar Dados do Retorno em Objetos*/
                    if (oRetorno.APIRestResult != string.Empty)
                    {
                        lstRetorno = clsJSON.GerarJSonToClass<List<Category_Tree.Rootobject>>(oRetorno.APIRestResult);
                    }
                }
            }

            return lstRetorno;
        }

        /// <summary>
        /// Pesquisar Todos de Marca
        /// </summary>
        /// <param name="wTela"></param>
        /// <param name="tpConexao"></param>
        public static List<Brand_List.Rootobject> GetBrandList(IWin32Window wTela, Auxiliar.TipoConexao tpConexao = Auxiliar.TipoConexao.Principal)
        {
            Auxiliares.clsXMLJSonClass clsJSON;
            clsFarmaciaAPP oFarmaciaAPP = new clsFarmaciaAPP();
            // Same null convention as GetCategoryAll: connection failure, a status other than 200
            // or an empty body all return null.
            List<Brand_List.Rootobject> lstRetorno = null;

            if (oFarmaciaAPP.IniciarWC(wTela, tpConexao))
            {
                oFarmaciaAPP.oDadoseCommerce = new eCommerceAtivos("", "", "A");
                RetornoHTTP.Rootobject oRetorno = new RetornoHTTP.Rootobject();
                clsFarmaciaAPP.DadosConfiguracao(wTela, oFarmaciaAPP.oDadoseCommerce, tpConexao, "R");
                // BrandList is called with empty request data, unlike the category call.
                oRetorno = oFarmaciaAPP.Comunicar(clsFarmaciaAPP.enumFarmaciaAPP_Funcoes.BrandList, "");

                if (oRetorno.RetornoCodigo == 200)
                {
                    clsJSON = new clsXMLJSonClass();
                    /* Carregar Dados do Retorno em Objetos*/
                    if (oRetorno.APIRestResult != string.Empty)
                    {
                        lstRetorno = clsJSON.GerarJSonToClass<List<Brand_List.Rootobject>>(oRetorno.APIRestResult);
                    }
                }
            }

            return lstRetorno;
        }
    }
}
