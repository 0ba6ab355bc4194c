/*
 * Runs one WEBFARMAS call by function name. It creates a fresh clsWEBFARMAS, loads its URL, user,
 * password and Cadastrar flag through DadosConfiguracao in read mode, and hands the call to that
 * instance's Comunicar. GerKeyWord and GerLinkId just forward to new instances.
 */
using System.Net.Http;
using System.Windows.Forms;

using Auxiliares;

using static Auxiliares.clsEnum;

namespace clseCommerce.Classes
{
    public static class ApiRestWEBFARMAS
    {
        public static JSON.RetornoHTTP.Rootobject Comunicar(IWin32Window wTela, string sFuncao, string sDadosEncio, Auxiliar.TipoConexao tpConexao = Auxiliar.TipoConexao.Remota)
        {
            clsWEBFARMAS oWEBFARMAS = new clsWEBFARMAS();
            clseCommerce.Classes.JSON.RetornoHTTP.Rootobject oRetHttp = new clseCommerce.Classes.JSON.RetornoHTTP.Rootobject();

            // These starting values are what the caller gets when IniciarWC reports false: code -1
            // with empty message and body.
            oRetHttp.RetornoCodigo = -1;
            oRetHttp.RetornoMensagem = "";
            oRetHttp.APIRestResult = "";

            if (oWEBFARMAS.IniciarWC(wTela, tpConexao))
            {
                oWEBFARMAS.oDadoseCommerce = new eCommerce.eCommerceAtivos("", "", "A");
                oRetHttp = new clseCommerce.Classes.JSON.RetornoHTTP.Rootobject();

                clsWEBFARMAS.DadosConfiguracao(wTela, oWEBFARMAS.oDadoseCommerce, tpConexao, "R");
                
                // sFuncao must match an enumWEBFARMAS_Funcoes member name such as "GetToken". This
                // path never calls GetToken, so an Authorization header is sent only if the
                // settings already carry a token.
                oRetHttp = oWEBFARMAS.Comunicar(clsEnum.ToEnumFromString<clsWEBFARMAS.enumWEBFARMAS_Funcoes>(sFuncao), sDadosEncio);
            }

            return oRetHttp;
        }

        public static string GerKeyWord(string sLink)
        {
            clsWEBFARMAS oWEBFARMAS = new clsWEBFARMAS();
            return oWEBFARMAS.GerKeyWord(sLink);
        }

        public static string GerLinkId(string sLink)
        {
            clsWEBFARMAS oWEBFARMAS = new clsWEBFARMAS();
            return oWEBFARMAS.GerLinkId(sLink);
        }
    }
}
