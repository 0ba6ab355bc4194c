/*
 * Wraps calls to the AtendeClienteService web client as static async methods. Each method runs the
 * blocking call inside Task.Run and creates and disposes a new client for that call. Most methods
 * point the client at oDadosCorreios.URL and send the user and password from the same object.
 * Results reach the caller through locals captured by the lambda. Any failure is replaced by a new
 * exception whose message is a method tag followed by the original message.
 */
using clsCorreios.wsCorreios;
using static clsCorreios.Classes.clsRetornoConsulta;
using System;
using System.Threading.Tasks;

namespace clsCorreios.Classes
{
    class clsSIGEP
    {
        /// <summary>
        /// Blocks one label within the given client PLP, with tipoBloqueio.FRAUDE_BLOQUEIO and
        /// acao.DEVOLVIDO_AO_REMETENTE fixed. Each value is followed by true so the proxy sends it.
        /// Returns the reply cut at its first comma.
        /// </summary>
        public static async Task<string> BloquearObjeto(DadosCorreios oDadosCorreios, long iIdPLPCliente, string sEtiqueta)
        {
            string sResult = "";
            await Task.Run(() =>
            {
                try
                {
                    using (AtendeClienteService ws = new AtendeClienteService())
                    {
                        ws.Url = oDadosCorreios.URL;
                        sResult = ws.bloquearObjeto(sEtiqueta,
                                                    iIdPLPCliente,
                                                    true,
                                                    tipoBloqueio.FRAUDE_BLOQUEIO,
                                                    true,
                                                    acao.DEVOLVIDO_AO_REMETENTE,
                                                    true,
                                                    oDadosCorreios.Usuario,
                                                    oDadosCorreios.Senha);
                        // A null reply becomes "", so the caller gets an empty string and the
                        // comma cut below is skipped.
                        sResult = sResult ?? "";
                        if (sResult != string.Empty)
                        {
                            // Keeps only the text before the first comma, so "A-1,B-2" becomes
                            // "A-1". A non-empty reply with no comma makes IndexOf return -1, so
                            // Substring throws and the catch rewraps the error.
                            sResult = sResult.Substring(0, sResult.IndexOf(","));
                        }
                    }
                }
                catch (Exception ex)
                {
                    // Only the original message is kept; the inner exception is not attached.
                    // Because the throw happens inside Task.Run, the caller sees it at the await.
                    throw new Exception("SIGEP.BloquearObjeto.WS: \n" + ex.Message);
                }
            });
            return sResult;
        }

        /// <summary>
        /// Unlike the other methods, this one sets no URL and sends no credentials, so it uses the
        /// client's built-in endpoint.
        /// </summary>
        public static async Task<clsCEP> ConsultarCEP(string sCEP)
        {
            clsCEP oCEP = null;
            await Task.Run(() =>
            {
                try
                {
                    oCEP = new clsCEP();
                    // Every failure is rethrown, so any object that reaches the caller has Codigo
                    // 1; the -1 never leaves this method.
                    oCEP.Codigo = -1;
                    // Strips dots and hyphens and trims, so "01.310-100" is sent as "01310100". A
                    // null code throws here and is rewrapped.
                    sCEP = sCEP.Replace(".", "").Replace("-", "").Trim();
                    using (AtendeClienteService ws = new AtendeClienteService())
                    {
                        enderecoERP oEndercoERP = ws.consultaCEP(sCEP);
                        oCEP.Bairro = oEndercoERP.bairro;
                        oCEP.CEP = oEndercoERP.cep;
                        oCEP.Codigo = 1; //Como estár no try, o metodo caiu no catch se der erro
                        oCEP.Complemento = oEndercoERP.complemento2;
                        oCEP.Logradouro = oEndercoERP.end;
                        oCEP.Localidade = oEndercoERP.cidade;
                        oCEP.UF = oEndercoERP.uf;
                        oCEP.Unidade = oEndercoERP.unidadesPostagem;
                    }
                }
                catch (Exception ex)
                {
                    throw new Exception("SIGEP.ConsultarCEP.WS: \n" + ex.Message);
                }
            });
            return oCEP;
        }

        /// <summary>
        /// Sends the PLP XML, the client PLP id, the posting card and the labels. Returns the id
        /// from the service, or -1 when the result is not confirmed.
        /// </summary>
        public static async Task<long> FecharPLP(DadosCorreios oDadosCorreios, long iIdPLPCliente, string[] asEtiqueta, string sXML)
        {
            long lResult = -1;
            bool bResult = false;
            await Task.Run(() =>
            {
                try
                {
                    using (AtendeClienteService ws = new AtendeClienteService())
                    {
                        ws.Url = oDadosCorreios.URL;
                        ws.fechaPlpVariosServicos(sXML,
                                                  iIdPLPCliente,
                                                  true,
                                                  oDadosCorreios.CartaoPostagem,
                                                  asEtiqueta,
                                                  oDadosCorreios.Usuario,
                                                  oDadosCorreios.Senha,
                                                  out lResult,
                                                  out bResult);
                        // Both the second out value and a positive id are required: id 0 with
                        // true, or id 5 with false, counts as failure.
                        bResult = bResult && lResult > 0;
                    }
                }
                catch (Exception ex)
                {
                    throw new Exception("SIGEP.FecharPLP.WS: \n" + ex.Message);
                }
                finally
                {
                    // This runs on every exit and forces the single -1 sentinel on failure. When
                    // an exception is propagating, nothing is returned.
                    if (!bResult) lResult = -1;
                }
            });
            return lResult;
        }

        /// <summary>
        /// Requests iqtdEtiquetas labels for the configured CNPJ and service id. The "C" argument
        /// and the true flags are passed as they stand. The reply is cut at its first comma, as in
        /// BloquearObjeto.
        /// </summary>
        public static async Task<string> GetEtiquetas(DadosCorreios oDadosCorreios, int iqtdEtiquetas)
        {
            //Retorno Exemplo de SUCESSO: numeraInicial-digitoVerificador, etiqueta-digitoVerificador
            //	"OA106246803BR-5,SQ106246816BR-5"
            string sResult = "";
            await Task.Run(() =>
            {
                try
                {
                    using (AtendeClienteService ws = new AtendeClienteService())
                    {
                        ws.Url = oDadosCorreios.URL;
                        sResult = ws.solicitaEtiquetas("C",
                                                       oDadosCorreios.CNPJEmitente,
                                                       oDadosCorreios.IdServico,
                                                       true,
                                                       iqtdEtiquetas,
                                                       true,
                                                       oDadosCorreios.Usuario,
                                                       oDadosCorreios.Senha);
                        sResult = sResult ?? "";
                        if (sResult != string.Empty)
                        {
                            // With the sample reply above, this returns "OA106246803BR-5".
                            sResult = sResult.Substring(0, sResult.IndexOf(","));
                        }
                    }
                }
                catch (Exception ex)
                {
                    throw new Exception("SIGEP.GetEtiquetas.WS: \n" + ex.Message);
                }
            });
            return sResult;
        }

        public static async Task<string> GetXMLPLP(DadosCorreios oDadosCorreios, long lidPlpMaster)
        {
            string sResult = "";
            await Task.Run(() =>
            {
                try
                {
                    using (AtendeClienteService ws = new AtendeClienteService())
                    {
                        ws.Url = oDadosCorreios.URL;
                        // The second argument marks the id as present only when it is positive, so
                        // an id of 0 or less is sent as absent.
                        sResult = ws.solicitaXmlPlp(lidPlpMaster,
                                                    lidPlpMaster > 0,
                                                    oDadosCorreios.Usuario,
                                                    oDadosCorreios.Senha);
                        sResult = sResult ?? "";
                    }
                }
                catch (Exception ex)
                {
                    throw new Exception("SIGEP.GetXMLPLP.WS: \n" + ex.Message);
                }
            });
            return sResult; //Retorna o XML
        }

        /// <summary>
        /// Wraps the single label in a one-element array and returns the service's int array
        /// unchanged, which is null when the reply is null.
        /// </summary>
        public static async Task<int[]> GerarDigitoVerificador(string sEtiqueta, DadosCorreios oDadosCorreios)
        {
            int[] aiResult = null;
            string[] asEtiqueta = new string[] { sEtiqueta };

            await Task.Run(() =>
            {
                try
                {
                    using (AtendeClienteService ws = new AtendeClienteService())
                    {
                        ws.Url = oDadosCorreios.URL;
                        aiResult = ws.geraDigitoVerificadorEtiquetas(asEtiqueta,
                                                              oDadosCorreios.Usuario,
                                                              oDadosCorreios.Senha);
                    }
                }
                catch (Exception ex)
                {
                    throw new Exception("SIGEP.GerarDigitoVerificador.WS: \n" + ex.Message);
                }
            });
            return aiResult;
        }

        
		#region [ Cartão Postagem ]

		public static async Task<clienteERP> GetServicosCartao(DadosCorreios oDadosCorreios)
        {
            clienteERP oResult = null;
            await Task.Run(() =>
            {
                try
                {
                    // This empty instance is replaced by the service reply, so a null reply yields
                    // null rather than an empty object.
                    oResult = new clienteERP();
                    using (AtendeClienteService ws = new AtendeClienteService())
                    {
                        ws.Url = oDadosCorreios.URL;
                        oResult = ws.buscaCliente(oDadosCorreios.IdContrato,
                                                  oDadosCorreios.CartaoPostagem,
                                                  oDadosCorreios.Usuario,
                                                  oDadosCorreios.Senha);
                    }
                }
                catch (Exception ex)
                {
                    throw new Exception("SIGEP.GetServicosCartao.WS: \n" + ex.Message);
                }
            });
            return oResult;
        }

        public static async Task<statusCartao> GetStatusCartao(DadosCorreios oDadosCorreios)
        {
            // Desconhecido only gives the variable a starting value. The out argument overwrites
            // it whenever the call returns, and a failing call throws, so a returned status always
            // comes from the service.
            statusCartao stsCartao = statusCartao.Desconhecido;
            await Task.Run(() =>
            {
                try
                {
                    bool breturnSpecified = false;
                    using (AtendeClienteService ws = new AtendeClienteService())
                    {
                        ws.Url = oDadosCorreios.URL;
                        ws.getStatusCartaoPostagem(oDadosCorreios.CartaoPostagem,
                                                   oDadosCorreios.Usuario,
                                                   oDadosCorreios.Senha,
                                                   out stsCartao,
                                                   out breturnSpecified);
                    }
                }
                catch (Exception ex)
                {
                    throw new Exception("SIGEP.GetStatusCartao.WS: \n" + ex.Message);
                }
            });
            return stsCartao;
        }
        #endregion
    }
}
