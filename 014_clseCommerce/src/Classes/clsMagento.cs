/*
 * Pushes store products from a SQL query to a Magento SOAP service. Executar sets the order:
 * IniciarWS opens the client and logs in to obtain a session token in oDadoseCommerce.Token,
 * ConectarBaseDados opens the database, and Atualizar_Produto reads the promotion rows and creates
 * or updates each product. The shared fields _wsMgt, oComando, oAdo and oConexao are filled by
 * those first steps and read by the later ones. Progress and errors are appended to
 * eCommerce._sbLog and shown through oeComm.onDisplayMessage. The static DadosConfiguracao and
 * DefaultDadosConfiguracao read, write or preset the URL, credentials and the
 * Cadastrar/Preco/Estoque flags that control what gets sent.
 */
using Conexao;
using static Conexao.ADOSeven;
using static Conexao.Util;
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Net;
using System.ServiceModel;
using clseCommerce.srvMagento;
using Almevik;
using Auxiliares;
using System.Windows.Forms;
using Auxiliares.Extensoes;
using clseCommerce.Classes.JSON.Category_Tree;
using System.IO;
using clseCommerce.Classes.JSON.Category;

namespace clseCommerce.Classes
{
    internal class clsMagento
    {
        #region "Atributos"

        #region "Webservice"
        private clseCommerce.srvMagento.PortTypeClient _wsMgt;
        #endregion

        #region "classes"
        private Conexao.ADOSeven.GenericSql oAdo;
        #endregion

        #region "declaraçao"
        private Server strDados;
        private GenericCommand oComando;
        private object oConexao;
        #endregion

        #region "Variáveis Gerais"
        public eCommerce oeComm;
        public eCommerce.eCommerceAtivos oDadoseCommerce;
        public string _sMensagem = "";
        #endregion

        #endregion "Atributos"

        #region "Métodos"

        /// <summary>
        /// Uses oComando and oAdo, so ConectarBaseDados must have succeeded first, and it uses
        /// _wsMgt and the token from IniciarWS. An exception thrown for one row lands in the outer
        /// catch and stops the remaining rows.
        /// </summary>
        private void Atualizar_Produto()
        {
            catalogProductCreateEntity oPrd;
            DataTable dt = null;
            Exception oEx = null;
            try
            {
                oComando.CommandText = ClassComando.SelectProdutosPromocao();
                oComando.Parameters.Clear();
                oComando.Parameters.AddWithValue("@CODLOJA", Almevik.ProPublicas.sCodLoja);
                oComando.Parameters.AddWithValue("@DTFATAT", Publicas.drEmpresa["DTA_FATURAMENTO"]);
                
                //GRAVARLOG
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tProdutos_x_Promocao");
                eCommerce._sbLog.AppendLine(" \t\t\tLOJA    : " + Almevik.ProPublicas.sCodLoja);
                eCommerce._sbLog.AppendLine(" \t\t\tDT_FATAT: " + Publicas.drEmpresa["DTA_FATURAMENTO"].ToString());

                if (oAdo.GenericReadSql(ref dt, oComando, "TB_PROMOCAO", ref oEx, true))
                {
                    bool returnCreate = true;

                    for (int i = 0; i <= dt.Rows.Count - 1; i++)
                    {
                        // The stop and suspend flags are checked before each row, so a request to
                        // halt takes effect between products rather than in the middle of one.
                        if (eCommerce.bTerminar || eCommerce.bSuspend)
                            break;
                            
                        oeComm.onDisplayMessage("Produto " + (i + 1) + " / " + dt.Rows.Count + "\n" + dt.Rows[i]["DSC_PRODUTO"], false);
                        oPrd = null;

                        // The create path always fills price and stock, whatever the Preco and
                        // Estoque flags say. returnCreate is passed as WSProdutoIncluir's
                        // bJaExiste, so it ends up true only when Magento reported the SKU as
                        // already existing.
                        if (oDadoseCommerce.Cadastrar)
                        {
                            //Cadastrar se provavelmente não exista
                            catalogProductAdditionalAttributesEntity oExtensao = new catalogProductAdditionalAttributesEntity();
                            associativeEntity oIt = new associativeEntity();
                            associativeEntity[] oArr = { new associativeEntity() };
                            // Every created product receives this same fixed categories array, and
                            // the barcode attribute below is set to COD_PRODUTO.
                            string[] parCategorias = { "ID", "3" };
                            
                            BuscaPreco(dt.Rows[i], ref oPrd);
                            BuscaEstoque(dt.Rows[i], ref oPrd);

                            oIt.key = "codigo_de_barra";
                            oIt.value = dt.Rows[i]["COD_PRODUTO"].ToString().Trim();

                            oArr[0] = (oIt);
                            oExtensao.single_data = oArr;

                            oPrd.additional_attributes = oExtensao;
                            oPrd.categories = parCategorias;

                            oPrd.name = dt.Rows[i]["DSC_PRODUTO"].ToString().Trim();
                            oPrd.description = "Sem descricao";
                            oPrd.short_description = "Sem descricao simples";
                            oPrd.status = "1";
                            oPrd.weight = "1.0000";
                            oPrd.tax_class_id = "0";

                            WSProdutoIncluir(dt.Rows[i]["COD_PRODUTO"].ToString(), oPrd, ref returnCreate);
                        }
                        else
                        {
                            // With creation turned off, each row goes straight to the update step.
                            returnCreate = true;
                        }

                        // After a successful create, returnCreate is false and the update is
                        // skipped, because the create already carried price and stock. Existing
                        // SKUs, or all rows when Cadastrar is off, get the update.
                        if (returnCreate)
                        {
                            // A new entity is started so the update carries only the fields chosen
                            // by the Preco and Estoque flags. If both flags are off, oPrd stays
                            // null and no update call is made.
                            oPrd = null;

                            if (oDadoseCommerce.Preco)
                                BuscaPreco(dt.Rows[i], ref oPrd);

                            if (oDadoseCommerce.Estoque)
                                BuscaEstoque(dt.Rows[i], ref oPrd);

                            if (oPrd != null)
                                WSProdutoUpdate(dt.Rows[i]["COD_PRODUTO"].ToString(), oPrd);
                        }
                    }
                }
                else
                {
                    oeComm.onDisplayMessage("Magento: " + "Produtos_x_Promocao: " + "Nao Localizados", true);
                    //GRAVARLOG
                    eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tProdutos_x_Promocao: " + "Nao Localizados");
                }
            }
            catch (Exception ex)
            {
                //GRAVARLOG
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tclsMagento.Atualizar_Produto");
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("Magento" + "\n" + ex.Message, true);
            }
        }

        /// <summary>
        /// Creates the entity when oPrd is null, so it can run before or after BuscaPreco on the
        /// same object. QTA_ESTOQUE must unbox as decimal; any other type or a DBNull throws, and
        /// that is rethrown with this method's name. Example: 3.7 truncates to 3, giving qty "3"
        /// and is_in_stock 1; 0.5 truncates to 0, giving is_in_stock 0 with is_in_stockSpecified
        /// false.
        /// </summary>
        private void BuscaEstoque(DataRow drDados, ref srvMagento.catalogProductCreateEntity oPrd)
        {
            try
            {
                if (oPrd == null)
                    oPrd = new srvMagento.catalogProductCreateEntity();

                decimal dQtd = Math.Truncate((decimal)drDados["QTA_ESTOQUE"]);
                oPrd.stock_data = new srvMagento.catalogInventoryStockItemUpdateEntity();
                oPrd.stock_data.qty = dQtd.ToString();
                oPrd.stock_data.is_in_stock = dQtd > 0 ? 1 : 0;
                oPrd.stock_data.is_in_stockSpecified = dQtd > 0;
            }
            catch (Exception ex)
            {
                throw new Exception("clsMagento.BuscaEstoque: " + ex.Message);
            }
        }

        /// <summary>
        /// Both price columns must unbox as decimal. A promotion value of zero or less sends an
        /// empty special_price.
        /// </summary>
        private void BuscaPreco(DataRow drDados, ref srvMagento.catalogProductCreateEntity oPrd)
        {
            try
            {
                if (oPrd == null)
                    oPrd = new srvMagento.catalogProductCreateEntity();

                decimal dPrecoVenda = (decimal)drDados["VALOR_VENDA"];
                decimal dPrecoPromocao = (decimal)drDados["VALOR_PROMOCAO"];

                dPrecoVenda = Auxiliares.Publicas.objAUX.Trunca(dPrecoVenda, 2);
                dPrecoPromocao = Auxiliares.Publicas.objAUX.Trunca(dPrecoPromocao, 2);

                // decimal.ToString follows the current culture, so a comma separator is replaced
                // to give the service a dot, for example "12,50" becomes "12.50".
                oPrd.price = dPrecoVenda.ToString().Replace(",", ".").Trim();
                if (dPrecoPromocao > decimal.Zero)
                    oPrd.special_price = dPrecoPromocao.ToString().Replace(",", ".").Trim();
                else
                    oPrd.special_price = string.Empty;
            }
            catch (Exception ex)
            {
                throw new Exception("clsMagento.BuscaPreco: " + ex.Message);
            }
        }

        /// <summary>
        /// Returns false when VerDadosInicial fails or anything throws. In that case oComando gets
        /// no connection and Executar skips the product work. The finally block logs the outcome
        /// either way.
        /// </summary>
        private bool ConectarBaseDados()
        {
            bool bRetorno = false;
            bool reAcao = true;

            try
            {
                oConexao = new System.Data.SqlClient.SqlConnection();
                oComando = new GenericCommand();
                oAdo = new Conexao.ADOSeven.GenericSql();

                strDados = new Server();
                bRetorno = Almevik.ProPublicas.VerDadosInicial(oeComm.Tela, ref strDados, ref oConexao, false, false, ref Almevik.ProPublicas.sCodLoja, ref reAcao, false, false, oeComm.ConectarEm, false);
                if (bRetorno)
                    oComando.Connection = (System.Data.SqlClient.SqlConnection)oConexao;

                //GRAVARLOG
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\t" + "ConectarBaseDados: " + oeComm.ConectarEm);
            }
            catch (Exception ex)
            {
                _sMensagem = "ConectarBaseDados: " + "\n" + ex.Message;
                oeComm.onDisplayMessage("Magento" + "\n" + ex.Message, true);
            }
            finally
            {
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\t" + "ConectarBaseDados: " + (bRetorno ? "CONECTADO AO BANCO DE DADOS" : "ERRO AO CONECTAR A BASE DE DADOS"));
            }

            return bRetorno;
        }

        private bool ConectarMagento(ref string sLogin)
        {
            bool bErro = true;

            // ServicePointManager.SecurityProtocol is process-wide, so this setting also affects
            // every other HTTP connection the application opens.
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12 | SecurityProtocolType.Tls11 | SecurityProtocolType.Tls;

            try
            {
                try
                {
                    sLogin = _wsMgt.login(oDadoseCommerce.Usuario, oDadoseCommerce.Senha);
                    bErro = false;
                }
                catch (CommunicationException exCom)
                {
                    _sMensagem = exCom.Message;
                    bErro = true;
                }
            }
            catch (Exception ex)
            {
                //GRAVARLOG
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tclsMagento.ConectarMagento");
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);

                _sMensagem = "ConectarMagento: " + "\n" + ex.Message;
                bErro = true;
                oeComm.onDisplayMessage("Magento" + "\n" + ex.Message, true);
            }

            return !bErro;
        }

        private void DesconectarBaseDados()
        {
            try
            {
                oAdo.GenericDisconnect(ref oConexao);
            }
            catch (Exception ex)
            {
                _sMensagem = "DesconectarBaseDados: " + "\n" + ex.Message;
            }
        }

        /// <summary>
        /// The token is cleared first so that a failed login can never leave an earlier session
        /// token behind. The client is built once and reused; on an exception it is reset to null
        /// so the next call rebuilds it.
        /// </summary>
        private bool IniciarWS()
        {
            bool retorno = false;

            try
            {
                //WSIniciar
                oDadoseCommerce.Token = "";
                BasicHttpBinding myHttpBinding = new BasicHttpBinding();
                // 524288 bytes is 512 KB, the largest response the binding accepts. Transport
                // security requires the configured URL to use https.
                myHttpBinding.MaxReceivedMessageSize = 524288;
                myHttpBinding.Security.Mode = BasicHttpSecurityMode.Transport;
                
                if (this._wsMgt == null)
                    _wsMgt = new clseCommerce.srvMagento.PortTypeClient(myHttpBinding, new System.ServiceModel.EndpointAddress(oDadoseCommerce.URL)); 

                if (this._wsMgt != null)
                    retorno = ConectarMagento(ref oDadoseCommerce.Token);

                // Success needs both a login without error and a non-empty session token.
                retorno = retorno && !string.IsNullOrEmpty(oDadoseCommerce.Token);

            }
            catch (Exception ex)
            {
                //GRAVARLOG
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tclsMagento.IniciarWS");
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                _sMensagem = "IniciarWS: " + "\n" + ex.Message;
                _wsMgt = null;
                oeComm.onDisplayMessage("Magento" + "\n" + ex.Message, true);
            }
            finally
            {
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\t" + "TOKEN    : " + (string.IsNullOrEmpty(oDadoseCommerce.Token) ? "" : "********"));
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\t" + "IniciarWS: " + (retorno ? "CONECTADO" : "NAO CONECTADO"));

                if (!retorno)
                    oeComm.onDisplayMessage("Erro ao Conectar MAGENTO" + "\n" + "Verifique Usuário e Senha", true);
            }

            return retorno;
        }

        /// <summary>
        /// sGravarLer is passed through to ProPublicas.Configuracao for every key, and the same
        /// method either reads or writes through the ref arguments. The booleans travel as "S"/"N":
        /// the current flag is converted to text, sent, and then parsed back, so any value other
        /// than "S" becomes false. The password is masked in the log. Exceptions are logged and
        /// rethrown with this method's prefix.
        /// </summary>
        public static void DadosConfiguracao(IWin32Window wTela, eCommerce.eCommerceAtivos oAtivos, Auxiliar.TipoConexao tpConexao, String sGravarLer)
        {
            try
            {
                string sPlataforma = Publicas.enumeCommerce.Magento.ToString();
                string sPlataformaDesc = Publicas.EnumDescription(Publicas.enumeCommerce.Magento);
                string sOutros = "";

                ProPublicas.Configuracao(wTela, sPlataforma, "URL", ref oAtivos.URL, ProPublicas.ConfiguracaoEnum.AppConfig, string.Empty, Almevik.ProPublicas.sCodLoja, tpConexao, sGravarLer);
                ProPublicas.Configuracao(wTela, sPlataforma, "Usuario", ref oAtivos.Usuario, ProPublicas.ConfiguracaoEnum.AppConfig, string.Empty, Almevik.ProPublicas.sCodLoja, tpConexao, sGravarLer);
                ProPublicas.Configuracao(wTela, sPlataforma, "Senha", ref oAtivos.Senha, ProPublicas.ConfiguracaoEnum.AppConfig, string.Empty, Almevik.ProPublicas.sCodLoja, tpConexao, sGravarLer);

                sOutros = oAtivos.Cadastrar ? "S" : "N";
                ProPublicas.Configuracao(wTela, sPlataforma, "Cadastrar", ref sOutros, ProPublicas.ConfiguracaoEnum.AppConfig, string.Empty, Almevik.ProPublicas.sCodLoja, tpConexao, sGravarLer);
                oAtivos.Cadastrar = (sOutros == "S");

                sOutros = oAtivos.Preco ? "S" : "N";
                ProPublicas.Configuracao(wTela, sPlataforma, "Preco", ref sOutros, ProPublicas.ConfiguracaoEnum.AppConfig, string.Empty, Almevik.ProPublicas.sCodLoja, tpConexao, sGravarLer);
                oAtivos.Preco = (sOutros == "S");

                sOutros = oAtivos.Estoque ? "S" : "N";
                ProPublicas.Configuracao(wTela, sPlataforma, "Estoque", ref sOutros, ProPublicas.ConfiguracaoEnum.AppConfig, string.Empty, Almevik.ProPublicas.sCodLoja, tpConexao, sGravarLer);
                oAtivos.Estoque = (sOutros == "S");

                //GRAVARLOG
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss"));
                eCommerce._sbLog.AppendLine(" \t\t\tURL       : " + oAtivos.URL);
                eCommerce._sbLog.AppendLine(" \t\t\tUSUARIO   : " + oAtivos.Usuario);
                eCommerce._sbLog.AppendLine(" \t\t\tSENHA     : " + (string.IsNullOrEmpty(oAtivos.Senha) ? "" : "********"));
                eCommerce._sbLog.AppendLine(" \t\t\tCADASTRAR : " + oAtivos.Cadastrar.ToString());
                eCommerce._sbLog.AppendLine(" \t\t\tPRECO     : " + oAtivos.Preco.ToString());
                eCommerce._sbLog.AppendLine(" \t\t\tESTOQUE   : " + oAtivos.Estoque.ToString());
            }
            catch (Exception ex)
            {
                //GRAVARLOG
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tclsMagento.DadosConfiguracao");
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);

                throw new Exception("clsMagento.DadosConfiguracao: " + ex.Message);
            }
        }

        /// <summary>
        /// Resets every setting to defaults with all three flags on. When either of the two
        /// relative file paths exists, a second fixed set of values replaces those defaults.
        /// </summary>
        public static void DefaultDadosConfiguracao(eCommerce.eCommerceAtivos oAtivos)
        {
            oAtivos.URL = @"https://[endpoint_estabelecimento]/api/v2_soap/";
            oAtivos.Usuario = "";
            oAtivos.Senha = "";
            oAtivos.Cadastrar = true;
            oAtivos.Preco = true;
            oAtivos.Estoque = true;

            if (File.Exists("..\\..\\FormEvteVik.vb") || File.Exists("..\\..\\Form1.cs"))
            {
                oAtivos.URL = @"https://loja-exemplo.example/api/v2_soap/";
                oAtivos.Usuario = "usuario_teste";
                oAtivos.Senha = "<SENHA>";
                oAtivos.Cadastrar = true;
                oAtivos.Preco = true;
                oAtivos.Estoque = true;
            }
        }

        public void Executar(string psIntegracao)
        {
            try
            {
                // The order matters: the SOAP login comes first and the database second, and
                // products are synced only when both succeed and at least one flag is on.
                if (this.IniciarWS())
                {
                    if (ConectarBaseDados()) 
                    {
                        //PRODUTOS
                        if ((oDadoseCommerce.Cadastrar || oDadoseCommerce.Preco || oDadoseCommerce.Estoque) && !eCommerce.bTerminar && !eCommerce.bSuspend)
                            Atualizar_Produto();
                    }
                }
            }
            catch (Exception ex)
            {
                _sMensagem = "Executar: " + "\n" + ex.Message;
                //GRAVARLOG
                eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\tclsMagento.Executar");
                eCommerce._sbLog.AppendLine(" \t\t\t" + ex.Message);
                oeComm.onDisplayMessage("Magento" + "\n" + ex.Message, true);
            }
            finally
            {
                // Runs even when connecting failed. The try/catch inside DesconectarBaseDados
                // stops a disconnect error from escaping this block. The session is closed only
                // when a token was obtained.
                DesconectarBaseDados();

                //FINALIZAR WebService
                if (_wsMgt != null && !string.IsNullOrEmpty(oDadoseCommerce.Token))
                    _wsMgt.endSession(oDadoseCommerce.Token);
            }
        }

        /// <summary>
        /// The product is created as type "simple" with attribute set "4" and sCodigo as its SKU,
        /// and it counts as created when the returned id is above zero. Faults are logged and
        /// swallowed. A fault with code "1" whose message contains either uniqueness phrase sets
        /// bJaExiste instead, which lets the caller go on to update. Non-fault exceptions are
        /// wrapped and rethrown, which ends Atualizar_Produto's loop.
        /// </summary>
        private bool WSProdutoIncluir(string sCodigo, catalogProductCreateEntity oPrd, ref bool bJaExiste)
        {
            bool retorno = false;
            bJaExiste = false;

            try
            {
                retorno = _wsMgt.catalogProductCreate(oDadoseCommerce.Token, "simple", "4", sCodigo, oPrd, null) > 0;
            }
            catch (System.ServiceModel.FaultException exFault)
            {
                if (exFault.Code.Name == "1")
                {
                    if (exFault.Message.IndexOf("must be unique", StringComparison.InvariantCultureIgnoreCase) > 0 || exFault.Message.IndexOf("tem de ser unico", StringComparison.InvariantCultureIgnoreCase) > 0) 
                    {
                        bJaExiste = true;
                    }
                    else
                    {
                        //GRAVARLOG
                        eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\t" + "(FAULT) clsMagento.WSProdutoIncluir");
                        eCommerce._sbLog.AppendLine(" \t\t\t" + "Produto: " + sCodigo);
                        eCommerce._sbLog.AppendLine(" \t\t\t" + exFault.Message);
                    }
                }
                else
                {
                    //GRAVARLOG
                    eCommerce._sbLog.AppendLine(DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") + "\t" + "(FAULT) clsMagento.WSProdutoIncluir");
                    eCommerce._sbLog.AppendLine(" \t\t\t" + "Produto: " + sCodigo);
                    eCommerce._sbLog.AppendLine(" \t\t\t" + exFault.Message);
                }
            }
            catch (Exception ex)
            {
                throw new Exception("WSProdutoIncluir" + "\n" + "EAN: " + sCodigo + "\n" + ex.Message);
            }

            return retorno;
        }

        private bool WSProdutoUpdate(string sCodigo, catalogProductCreateEntity oPrd)
        {
            bool retorno = false;

            try
            {
                // The product is identified by SKU, which matches the sCodigo used when it was
                // created. Any exception, faults included, is wrapped with the code and rethrown
                // to Atualizar_Produto.
                retorno = _wsMgt.catalogProductUpdate(oDadoseCommerce.Token, sCodigo, oPrd, null, "sku");
            }
            catch (Exception ex)
            {
                throw new Exception("WSProdutoUpdate" + "\n" + "EAN: " + sCodigo + "\n" + ex.Message);
            }

            return retorno;
        }
        #endregion "Métodos"
    }
}
