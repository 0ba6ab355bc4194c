/*
 * Builds, for the current store, an in-memory list of billing banks, each holding its accounts,
 * and keeps their billing settings in step with two external sources. The constructor runs
 * GetConfiguracoes at once, which loads the bank/account rows from the database and groups them by
 * bank code. It then overlays one matched account per bank from a legacy INI file, and finally
 * passes every account through the per-account configuration store. PutConfiguracoes later sends
 * the in-memory values back to that store, and the public oDadosBanco list is the state all steps
 * share.
 */
using System;
using System.Collections.Generic;
using System.Data;
using Almevik;
using Auxiliares;
using Clientes_Cobranca;
using Conexao;

namespace Cobranca
{
    public class CadastroBanco
    {
        /// <summary>
        /// Reused for every query here; its parameters are cleared before each command text is set.
        /// </summary>
        private GenericCommand oCommand;
        /// <summary>
        /// Form handed to ProPublicas.Configuracao during loading; PutConfiguracoes takes its own
        /// form instead.
        /// </summary>
        private System.Windows.Forms.Form oTela;
        /// <summary>
        /// Null until BuscaBancosContasBD succeeds, and it holds one entry per distinct bank code.
        /// </summary>
        public List<DadosBanco> oDadosBanco;

        /// <summary>
        /// All loading happens here, so any database, INI or configuration failure is thrown from
        /// the constructor and no instance is returned.
        /// </summary>
        public CadastroBanco(System.Windows.Forms.Form poTela, GenericCommand poCommand)
        {
            oTela       = poTela;
            oCommand    = poCommand;
            oDadosBanco = null;

            GetConfiguracoes();
        }

        #region Mapeamento dos Bancos/Contas na Propria Base de Dados

        /// <summary>
        /// Rebuilds oDadosBanco from the store's bank/account rows. Rows are grouped by cod_banco,
        /// and within a bank an account is kept once per distinct carteira/agência/conta triple.
        /// Example: rows (341,109,1234,5678), (341,109,1234,5678) and (341,109,1234,9999) give one
        /// bank with two accounts.
        /// </summary>
        private void BuscaBancosContasBD()
        {
            CommandCobranca oSqlCommand  = new CommandCobranca();
            Conexao.ADOSeven.GenericSql oSqlCommad = new Conexao.ADOSeven.GenericSql();
            DataTable dtBanco;
            Exception oExcept = new Exception();

            try
            {
                oCommand.Parameters.Clear();
                oCommand.CommandText = oSqlCommand.SelectBancoConta(ProPublicas.sCodLoja);

                dtBanco = new DataTable();

                oSqlCommad.GenericReadSql(ref dtBanco, oCommand, "Bancos_Contas", ref oExcept, true);
                // No rows means there is nothing to configure, so loading stops here with a
                // message asking for banks/accounts to be registered.
                if (dtBanco == null || dtBanco.Rows.Count < 1)
                    throw new Exception("Necessário Cadastrar Bancos/Contas !");

                // Replaces any earlier list, so calling this again discards previously loaded
                // settings.
                oDadosBanco = new List<CadastroBanco.DadosBanco>();

                foreach (DataRow oRow in dtBanco.Rows)
                {
                    int npos = -1;
                    // Linear search keeps banks in the order their first row appears; both sBanco
                    // and sCodBanco are filled from cod_banco.
                    npos = oDadosBanco.FindIndex(oItem => oItem.sCodBanco == oRow["cod_banco"].ToString());
                    if (npos < 0)
                    {
                        oDadosBanco.Add(new DadosBanco()
                        {
                            sBanco = oRow["cod_banco"].ToString(),
                            sCodBanco = oRow["cod_banco"].ToString(),
                            sDscBanco = oRow["dsc_banco"].ToString(),
                            oDadosConta = new List<CadastroBanco.DadosConta>()
                        });
                        // Points npos at the bank just appended so the account step below uses it.
                        npos = oDadosBanco.Count - 1;
                    }

                    if (oDadosBanco[npos].oDadosConta.FindIndex(oItem => oItem.sCdCar == oRow["nro_carteira"].ToString() && oItem.sAgencia == oRow["nro_agencia"].ToString() && oItem.sConta == oRow["nro_conta"].ToString()) < 0)
                    {
                        // These literals are the starting values: espécie "01", not in test mode,
                        // "05" days and cobrança type "R". The INI overlay and the configuration
                        // step may replace them later, while fields left unset here stay null.
                        oDadosBanco[npos].oDadosConta.Add(new CadastroBanco.DadosConta
                        {
                            sAgencia = oRow["nro_agencia"].ToString(),
                            cTpCar = "",
                            sCdCar = oRow["nro_carteira"].ToString(),
                            sConta = oRow["nro_conta"].ToString(),
                            sDigAgencia = oRow["dig_agencia"].ToString(),
                            sDigConta = oRow["dig_conta"].ToString(),
                            sEspTit = "01",
                            sInstCOB1 = "",
                            sInstCOB2 = "",
                            sIsTeste = "N",
                            sQtDias = "05",
                            sTpCob = "R",
                        });
                    }
                }
            }
            catch (Exception e)
            {
                // Any failure comes out as a new plain Exception that carries only the original
                // message text.
                throw new Exception(e.Message);
            }
        }

        #endregion

        #region Mapeamento no Arquivo 7Shop do Fox

        /// <summary>
        /// Runs every account through ProPublicas.Configuracao, one call per setting, under a
        /// section named from bank code, carteira, agência and conta. For example, bank "341",
        /// carteira "109", agência "1234", conta "5678" gives "Cobranca_341_109_1234_5678". Each
        /// field is passed by ref, and sFuncao is forwarded unchanged: "RW" when loading and "W"
        /// from PutConfiguracoes.
        /// </summary>
        private void BuscaConfiguracao(System.Windows.Forms.Form poTela, string sFuncao)
        {
            try
            {
                foreach (DadosBanco dadosbanco in oDadosBanco)
                {
                    clsCobranca.Bancos banco;
                    try
                    {
                        banco = clsEnum.ToEnumFromString<clsCobranca.Bancos>("bco" + dadosbanco.sCodBanco);
                    }
                    catch (Exception)
                    {
                    }

                    string sESecao;
                    string sPrefixo = "Cobranca_" + dadosbanco.sCodBanco + "_";

                    // Each section key includes the account triple, so accounts of the same bank
                    // keep separate settings.
                    foreach (DadosConta dadosconta in dadosbanco.oDadosConta)
                    {
                        sESecao = sPrefixo + dadosconta.sCdCar + "_" + dadosconta.sAgencia + "_" + dadosconta.sConta;

                        ProPublicas.Configuracao(poTela, sESecao, "Tipo de Cobranca", ref dadosconta.sTpCob, ProPublicas.ConfiguracaoEnum.Cobranca, "", ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.Fox, sFuncao);
                        ProPublicas.Configuracao(poTela, sESecao, "Tipo de Carteira", ref dadosconta.cTpCar, ProPublicas.ConfiguracaoEnum.Cobranca, "", ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.Fox, sFuncao);
                        ProPublicas.Configuracao(poTela, sESecao, "Especie do Titulo", ref dadosconta.sEspTit, ProPublicas.ConfiguracaoEnum.Cobranca, "", ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.Fox, sFuncao);
                        ProPublicas.Configuracao(poTela, sESecao, "Fase de Testes", ref dadosconta.sIsTeste, ProPublicas.ConfiguracaoEnum.Cobranca, "", ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.Fox, sFuncao);
                        ProPublicas.Configuracao(poTela, sESecao, "Instrucao Cobranca 01", ref dadosconta.sInstCOB1, ProPublicas.ConfiguracaoEnum.Cobranca, "", ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.Fox, sFuncao);
                        ProPublicas.Configuracao(poTela, sESecao, "Instrucao Cobranca 02", ref dadosconta.sInstCOB2, ProPublicas.ConfiguracaoEnum.Cobranca, "", ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.Fox, sFuncao);
                        ProPublicas.Configuracao(poTela, sESecao, "Quantidade Dias", ref dadosconta.sQtDias, ProPublicas.ConfiguracaoEnum.Cobranca, "", ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.Fox, sFuncao);
                        ProPublicas.Configuracao(poTela, sESecao, "Convenio", ref dadosconta.sConvenio, ProPublicas.ConfiguracaoEnum.Cobranca, "", ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.Fox, sFuncao);
                        ProPublicas.Configuracao(poTela, sESecao, "Multa Percentual", ref dadosconta.sMultaPerc, ProPublicas.ConfiguracaoEnum.Cobranca, "", ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.Fox, sFuncao);
                        // Null or blank penalty percentage becomes "0,00", written with a comma
                        // decimal separator; the interest value below is treated the same way.
                        dadosconta.sMultaPerc = (dadosconta.sMultaPerc ?? "").Trim();
                        if (dadosconta.sMultaPerc == "")
                            dadosconta.sMultaPerc = "0,00";
                        ProPublicas.Configuracao(poTela, sESecao, "JurosMora Percentual", ref dadosconta.sJurosMora, ProPublicas.ConfiguracaoEnum.Cobranca, "", ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.Fox, sFuncao);
                        dadosconta.sJurosMora = (dadosconta.sJurosMora ?? "").Trim();
                        if (dadosconta.sJurosMora == "")
                            dadosconta.sJurosMora = "0,00";
                        ProPublicas.Configuracao(poTela, sESecao, "Codigo Carteira", ref dadosconta.sCodCarteira, ProPublicas.ConfiguracaoEnum.Cobranca, "", ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.Fox, sFuncao);
                        ProPublicas.Configuracao(poTela, sESecao, "Endereco", ref dadosconta.sEndereco, ProPublicas.ConfiguracaoEnum.Cobranca, "", ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.Fox, sFuncao);
                        ProPublicas.Configuracao(poTela, sESecao, "Token", ref dadosconta.sToken, ProPublicas.ConfiguracaoEnum.Cobranca, "", ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.Fox, sFuncao);
                        ProPublicas.Configuracao(poTela, sESecao, "Banco", ref dadosconta.sBanco, ProPublicas.ConfiguracaoEnum.Cobranca, "", ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.Fox, sFuncao);
                    }
                }
            }
            catch (Exception)
            {
                throw;
            }
        }

        /// <summary>
        /// Overlays legacy INI settings onto at most one account per bank. The bank code picks the
        /// INI file and section name, then the section's Agencia, Conta Cob and Codigo de Carteira
        /// values identify which loaded account to update. If no account matches, or any of those
        /// three values is empty, the bank's accounts keep their current values.
        /// </summary>
        private void BuscaConfiguracaoFox()
        {
            DadosConta oDadosConta;
            try
            {
                foreach (DadosBanco dadosbanco in oDadosBanco)
                {
                    clsCobranca.Bancos banco;
                    try
                    {
                        // Unknown codes, where "bco" + code is not a member of clsCobranca.Bancos,
                        // fall through to the generic CNAB240 branch of the switch.
                        banco = clsEnum.ToEnumFromString<clsCobranca.Bancos>("bco" + dadosbanco.sCodBanco);
                    }
                    catch (Exception)
                    {
                        banco = clsCobranca.Bancos.bcoCNAB240;
                    }

                    string sBanco = "";
                    string sArqIni = "";
                    int npos = -1;

                    // A fresh probe for each bank. Only its agência, conta and carteira are sent
                    // to the INI file, and they are used just to find the matching account. "112"
                    // is the carteira the probe starts with.
                    oDadosConta = new CadastroBanco.DadosConta();
                    oDadosConta.sTpCob = "R";
                    oDadosConta.sAgencia = "";
                    oDadosConta.sConta = "";
                    oDadosConta.sDigConta = "";
                    oDadosConta.sCdCar = "112";
                    oDadosConta.cTpCar = "";
                    oDadosConta.sEspTit = "";
                    oDadosConta.sIsTeste = "N";

                    switch (banco)
                    {
                        // Bank 422 is the only case that reads 7shop.ini from the Windows folder
                        // and takes its section name from the enum description; every other case
                        // uses apotheke.ini in the current directory.
                        case clsCobranca.Bancos.bco422:
                            {
                                sBanco = clsEnum.ToDescriptionFromEnum(banco);
                                sArqIni = Environment.GetFolderPath(Environment.SpecialFolder.Windows);
                                sArqIni = System.IO.Path.Combine(sArqIni, "7shop.ini");

                                oDadosConta.sEspTit = "01";
                                oDadosConta.cTpCar = "3";
                                oDadosConta.sInstCOB1 = "";
                                oDadosConta.sInstCOB2 = "";
                                oDadosConta.sQtDias = "";
                            }
                            break;
                        case clsCobranca.Bancos.bco341:
                            {
                                sBanco = "ITAU";
                                sArqIni = System.IO.Path.Combine(Environment.CurrentDirectory, "apotheke.ini");

                                oDadosConta.sEspTit = "01";
                                oDadosConta.cTpCar = "D";
                                oDadosConta.sInstCOB1 = "00";
                                oDadosConta.sInstCOB2 = "00";
                                oDadosConta.sQtDias = "05";
                            }
                            break;
                        case clsCobranca.Bancos.bco104:
                            {
                                sBanco = "Caixa Economica Federal";
                                sArqIni = System.IO.Path.Combine(Environment.CurrentDirectory, "apotheke.ini");

                                oDadosConta.cTpCar = "1";
                                oDadosConta.sInstCOB1 = "";
                                oDadosConta.sInstCOB2 = "";
                                oDadosConta.sQtDias = "";
                            }
                            break;
                        default:
                            {
                                // The generic branch names the INI section after the bank
                                // description from the database, falling back to "CNAB240" when
                                // the description is blank.
                                if ((dadosbanco.sDscBanco ?? "").Trim() != "")
                                    sBanco = dadosbanco.sDscBanco.Trim();
                                else
                                    sBanco = "CNAB240";
                                sArqIni = System.IO.Path.Combine(Environment.CurrentDirectory, "apotheke.ini");

                                oDadosConta.sEspTit = "01";
                                oDadosConta.cTpCar = "D";
                                oDadosConta.sInstCOB1 = "00";
                                oDadosConta.sInstCOB2 = "00";
                                oDadosConta.sQtDias = "05";
                            }
                            break;
                    }

                    // npos stays -1 unless both a section and a file were chosen and all three
                    // identifying values are non-empty.
                    if (sBanco != string.Empty && sArqIni != string.Empty)
                    {
                        Auxiliares.Publicas.objINI.VarInis(sBanco, "Agencia", ref oDadosConta.sAgencia, sArqIni, "RW");
                        Auxiliares.Publicas.objINI.VarInis(sBanco, "Conta Cob", ref oDadosConta.sConta, sArqIni, "RW");
                        Auxiliares.Publicas.objINI.VarInis(sBanco, "Codigo de Carteira", ref oDadosConta.sCdCar, sArqIni, "RW");

                        if (oDadosConta.sAgencia != string.Empty && oDadosConta.sConta != string.Empty && oDadosConta.sCdCar != string.Empty)
                        {
                            // The match needs carteira, agência and conta all equal to what the
                            // INI section holds; the digit fields are not compared.
                            npos = dadosbanco.oDadosConta.FindIndex(oItem => oItem.sCdCar == oDadosConta.sCdCar && oItem.sAgencia == oDadosConta.sAgencia && oItem.sConta == oDadosConta.sConta);
                        }
                    }

                    if (npos > -1)
                    {
                        // The values are written straight into the matched account in oDadosBanco,
                        // so they replace the database defaults before BuscaConfiguracao runs.
                        Auxiliares.Publicas.objINI.VarInis(sBanco, "Tipo de Cobranca", ref dadosbanco.oDadosConta[npos].sTpCob, sArqIni, "RW");
                        Auxiliares.Publicas.objINI.VarInis(sBanco, "Tipo de Carteira", ref dadosbanco.oDadosConta[npos].cTpCar, sArqIni, "RW");
                        Auxiliares.Publicas.objINI.VarInis(sBanco, "Especie do Titulo", ref dadosbanco.oDadosConta[npos].sEspTit, sArqIni, "RW");
                        Auxiliares.Publicas.objINI.VarInis(sBanco, "Fase de Testes", ref dadosbanco.oDadosConta[npos].sIsTeste, sArqIni, "RW");
                        Auxiliares.Publicas.objINI.VarInis(sBanco, "Instrucao Cobranca 01", ref dadosbanco.oDadosConta[npos].sInstCOB1, sArqIni, "RW");
                        Auxiliares.Publicas.objINI.VarInis(sBanco, "Instrucao Cobranca 02", ref dadosbanco.oDadosConta[npos].sInstCOB2, sArqIni, "RW");
                        Auxiliares.Publicas.objINI.VarInis(sBanco, "Quantidade Dias", ref dadosbanco.oDadosConta[npos].sQtDias, sArqIni, "RW");
                    }
                }
            }
            catch (Exception)
            {
                throw;
            }
        }
        #endregion

        /// <summary>
        /// The order matters. The database load creates the list that the other two steps iterate,
        /// and the INI overlay runs before the per-account configuration. Because of this, values
        /// the configuration step assigns through its ref parameters replace the INI ones.
        /// </summary>
        private void GetConfiguracoes()
        {
            try
            {
                BuscaBancosContasBD();
                // Stops before the INI and configuration steps, which iterate oDadosBanco.
                if (oDadosBanco == null || oDadosBanco.Count < 1)
                    throw new System.Exception("Dados dos Bancos/Contas Inválidos, Verifique !");
                BuscaConfiguracaoFox();
                BuscaConfiguracao(oTela, "RW");
            }
            catch (Exception)
            {
                throw;
            }
        }

        #region Put...

        /// <summary>
        /// Sends the current in-memory account settings to the configuration store in "W" mode.
        /// Callers edit oDadosBanco entries first, and this method needs a loaded, non-empty list.
        /// </summary>
        public void PutConfiguracoes(System.Windows.Forms.Form poTela)
        {
            try
            {
                if (oDadosBanco == null || oDadosBanco.Count < 1)
                    throw new System.Exception("Dados do Banco/Conta Inválidos !");

                BuscaConfiguracao(poTela, "W");
            }
            catch (Exception)
            {
                throw;
            }
        }

        #endregion

        #region Nested Types

        /// <summary>
        /// A bank and its accounts. When loaded from the database, sBanco and sCodBanco hold the
        /// same cod_banco text.
        /// </summary>
        public class DadosBanco
        {
            public List<DadosConta> oDadosConta;
            public string sBanco;
            public string sCodBanco;
            public string sDscBanco;

            public DadosBanco()
            {
            }

            public DadosBanco(string psBanco, string psCodBanco, string psDscBanco)
            {
                sBanco = psBanco;
                sCodBanco = psCodBanco;
                sDscBanco = psDscBanco;
            }

            public DadosBanco(string psBanco, string psCodBanco, string psDscBanco, DadosConta poDadosConta)
            {
                sBanco = psBanco;
                sCodBanco = psCodBanco;
                sDscBanco = psDscBanco;
                // The field is always null in a new instance at this point, so a new list is
                // always created to hold the single account passed in.
                if (oDadosConta == null)
                    oDadosConta = new List<DadosConta>();
                oDadosConta.Add(poDadosConta);
            }
        }

        /// <summary>
        /// Billing settings of one account, kept as text. Numeric-looking values such as "05" days
        /// or "0,00" percentages stay strings and are passed by ref to the INI and configuration
        /// readers.
        /// </summary>
        public class DadosConta
        {
            public string cTpCar;
            public string sAgencia;
            public string sBanco;
            public string sCdCar;
            public string sCodCarteira;
            public string sConta;
            public string sConvenio;
            public string sDigAgencia;
            public string sDigConta;
            public string sEndereco;
            public string sEspTit;
            public string sInstCOB1;
            public string sInstCOB2;
            public string sIsTeste;
            public string sJurosMora;
            public string sMultaPerc;
            public string sQtDias;
            public string sToken;
            public string sTpCob;
        }

        #endregion
    }

}
