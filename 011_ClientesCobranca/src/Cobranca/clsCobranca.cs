/*
 * Builds a bank collection remittance text file from the titles ticked in a grid and writes it
 * under a REMESSA folder. The constructor checks for an open SQL Server connection and loads the
 * bank and account registry. GerarRemessa then takes the next two-digit file sequence from the
 * configuration store and calls Registro_Header, Registro_Detalhe and Registro_Trailer in that
 * order on one StringBuilder, passing the record counter, value total and lot sequence between
 * them by ref. Each record method writes the multi-segment layout marked Banco do Brasil when the
 * bank is bco001, and the 400-column layout marked Safra for every other value.
 */
using System;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using System.IO;
using System.ComponentModel;
using System.Data;
using Conexao;
using Auxiliares;

namespace Cobranca
{
    /// <summary>
    /// Keeps the form, the command and the bank registry for one session; every record method reads
    /// company data from Publicas.drEmpresa, so that row must be loaded before a file is generated.
    /// </summary>
    public class clsCobranca
    {
        private System.Windows.Forms.Form oTela;
        /// <summary>
        /// The constructor always replaces this initial instance with the command it is given.
        /// </summary>
        private GenericCommand oCommand = new GenericCommand();
        private Conexao.ADOSeven.GenericSql oAdo = new Conexao.ADOSeven.GenericSql(); 

        /// <summary>
        /// Holds the banks and their accounts; GerarRemessa picks one bank and one of its accounts
        /// by position in this registry.
        /// </summary>
        public CadastroBanco oCadastroBanco;
        /// <summary>
        /// The record methods test only bco001; Safra, Itaú, Caixa and CNAB240 all produce the same
        /// 400-column layout, so a new member only gets its own layout if a branch is added in each
        /// of the three Registro_ methods.
        /// </summary>
        public enum Bancos
        {
            [Description("Safra")]
            bco422,
            [Description("Itaú")]
            bco341,
            [Description("Caixa Econômica Federal")]
            bco104,
            [Description("Padrão CNAB240")]
            bcoCNAB240,
            [Description("Banco do Brasil")]
            bco001,
        }

        /// <summary>
        /// Requires a command whose connection is an SqlConnection already in the Open state; if
        /// the connection is of another type, the as-cast gives null and reading State throws.
        /// </summary>
        public clsCobranca(System.Windows.Forms.Form poTela, GenericCommand poCommand)
        {
            oTela = poTela;
            oCommand = poCommand;

            // A null command or a command without a connection stops construction before any
            // database work is tried.
            if (oCommand == null || oCommand.Connection == null)
            {
                throw new Exception("Conexão não Informada !");
            }
            else
            {
                // The loop body runs only once: it breaks on an open connection and throws on any
                // other state, so it never waits or retries.
                for (; ; )
                {
                    if ((oCommand.Connection as System.Data.SqlClient.SqlConnection).State == ConnectionState.Open)
                    {
                        break;
                    }
                    else
                    {
                        throw new Exception("Sem Conexão com a Base de Dados !");
                    }
                }
            }


            try
            {
                // The registry is built over the same form and command; any error it raises is
                // rethrown unchanged, so the caller never receives a half-built object.
                oCadastroBanco = new CadastroBanco(oTela, oCommand);
            }
            catch (Exception)
            {
                throw;
            }
        }

        /// <summary>
        /// Returns true only when a non-empty file was written. It returns false without writing
        /// anything when the registry or its bank list is missing or either position is negative.
        /// Any failure, including an out-of-range position or a bad grid cell, comes back as a new
        /// Exception whose message starts with "Erro GerarRemessa" followed by the inner message.
        /// </summary>
        public bool GerarRemessa(Bancos enumBanco, int iPosBanco, int iPosConta, System.Windows.Forms.DataGridView dgvDetalhe)
        {
            bool bRetorno = false;
            StringBuilder sbRemessaTXT;
            try
            {
                if (oCadastroBanco != null &&
                   oCadastroBanco.oDadosBanco != null &&
                   iPosBanco > -1 &&
                   iPosConta > -1)
                {
                    string sArquivo, sRota, sIDE;
                    sIDE = "0";
                    // The sequence is consumed and saved before any record is built, so a later
                    // failure still moves the stored number forward.
                    sIDE = GetIDEBanco();
                    if (sIDE == String.Empty)
                    {
                        throw new Exception("Erro ao Buscar Sequencial de Remessas !");
                    }

                    // This builder is only a placeholder, because Registro_Header assigns a new
                    // StringBuilder through its ref parameter and the later calls write to that
                    // one.
                    sbRemessaTXT = new StringBuilder();

                    //Header do Arquivo
                    int iRegistros = 0;
                    // iRegistros, dValorTotal and iSeq start at zero and are threaded by ref. The
                    // header raises the count first, the detail adds the selected rows and returns
                    // the total value and the last lot sequence, and the trailer uses these
                    // results, so the three calls must stay in this order.
                    int iSeq; decimal dValorTotal;
                    dValorTotal = 0; iSeq = 0;
                    Registro_Header(oCadastroBanco.oDadosBanco[iPosBanco],
                                    oCadastroBanco.oDadosBanco[iPosBanco].oDadosConta[iPosConta],
                                    ref iRegistros,
                                    ref sbRemessaTXT, enumBanco, sIDE);

                    //Detalhes do Arquivo
                    Registro_Detalhe(oCadastroBanco.oDadosBanco[iPosBanco],
                                    oCadastroBanco.oDadosBanco[iPosBanco].oDadosConta[iPosConta],
                                    dgvDetalhe, ref iRegistros,
                                    ref sbRemessaTXT, enumBanco, ref dValorTotal, ref iSeq);

                    //Trailler do Arquivo
                    Registro_Trailer(oCadastroBanco.oDadosBanco[iPosBanco].oDadosConta[iPosConta],
                                    ref iRegistros,
                                    ref sbRemessaTXT, enumBanco, dValorTotal, iSeq);

                    // With no ticked rows the header and trailer still fill the builder, so a file
                    // holding only those records is written.
                    if (sbRemessaTXT.ToString() != String.Empty)
                    {
                        // The relative path resolves against the process's current directory, not
                        // the folder of the executable.
                        sRota = "REMESSA" + System.IO.Path.DirectorySeparatorChar;

                        if (!System.IO.Directory.Exists(sRota))
                        {
                            System.IO.Directory.CreateDirectory(sRota);
                        }

                        // The file name follows the registry's bank code, not enumBanco: code 341
                        // gets an "IT" name, every other code an "R" name.
                        if (oCadastroBanco.oDadosBanco[iPosBanco].sCodBanco == "341")
                        {
                            // Takes the billing date from the company row, removes the slashes,
                            // and keeps the four characters that follow the first four.
                            sArquivo = (Publicas.objDATA.DToS((DateTime)Publicas.drEmpresa["dta_faturamento"])).Replace("/", "");
                            sArquivo = sArquivo.Substring(4, 4);
                            // The sequence is padded to two digits; GetIDEBanco keeps it between 1
                            // and 99, so the name never widens.
                            sArquivo = System.IO.Path.Combine(sRota, "IT" + sIDE.PadLeft(2, '0') + sArquivo + ".REM");
                        }
                        else
                        {
                            // Keeps two characters from position 4 and everything from position 6,
                            // then builds "R", the bank code, these date characters, the two-digit
                            // sequence and ".REM".
                            sArquivo = (Publicas.objDATA.DToS((DateTime)Publicas.drEmpresa["dta_faturamento"])).Replace("/", "");
                            sArquivo = sArquivo.Substring(4, 2) + sArquivo.Substring(6);
                            sArquivo = System.IO.Path.Combine(sRota, "R" + oCadastroBanco.oDadosBanco[iPosBanco].sCodBanco + sArquivo + sIDE.PadLeft(2, '0') + ".REM");
                        }

                        // Removes a file left by an earlier run with the same sequence on the same
                        // date; File.Delete does not throw when the path does not exist.
                        System.IO.File.Delete(sArquivo);

                        // Written in the system's ANSI code page, one byte a character, so accented
                        // names and addresses keep the bank's fixed columns.
                        using (StreamWriter outputFile = new StreamWriter(sArquivo, false, Encoding.Default))
                            outputFile.Write(sbRemessaTXT.ToString());

                        // The message box is shown only after the write succeeds, and it shows the
                        // full relative path of the file.
                        bRetorno = true;
                        MessageBox.Show("Arquivo Gerado com Sucesso !\n" + sArquivo, "Atenção !", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    }
                }
            }
            catch (Exception e)
            {
                // Errors from the helpers are wrapped once more, so the message seen by the caller
                // holds the chain of method prefixes.
                bRetorno = false;
                throw new Exception("Erro GerarRemessa /n" + e.Message);
            }
            return bRetorno;
        }

        /// <summary>
        /// Reads the "Sequencial" key of section "Cobranca_Geral" for the current store and adds
        /// one. It wraps back to 1 above 99 and writes the new value before returning it. Example:
        /// a stored "41" returns "42", a stored "99" returns "1", and text that does not parse
        /// counts as 0, so it returns "1".
        /// </summary>
        private string GetIDEBanco()
        {
            string sRetorno = "";
            try
            {
                string sSecao = "Cobranca_Geral";
                sRetorno = "0";

                // sRetorno is set to "0" before the read and is passed by ref, so the stored value
                // replaces it. The last argument differs between this read ("WR") and the write
                // below ("W").
                Almevik.ProPublicas.Configuracao(oTela, sSecao, "Sequencial", ref sRetorno,
                                                        Almevik.ProPublicas.ConfiguracaoEnum.iString,
                                                        "", Almevik.ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.MsSql,
                                                        "WR");
                int iRetorno;
                // The TryParse result is ignored; a failed parse leaves iRetorno at 0.
                int.TryParse(sRetorno, out iRetorno);
                iRetorno++;

                // The limit keeps the sequence to two digits, which the file name pads with
                // PadLeft(2, '0').
                if (iRetorno > 99)
                {
                    iRetorno = 1;
                }

                sRetorno = iRetorno.ToString();
                // The incremented value is saved at once, so every call consumes a number even if
                // the file is never written.
                Almevik.ProPublicas.Configuracao(oTela, sSecao, "Sequencial", ref sRetorno,
                                        Almevik.ProPublicas.ConfiguracaoEnum.iString,
                                        "", Almevik.ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.MsSql,
                                        "W");
            }
            catch (Exception)
            {
                throw;
            }

            return sRetorno;
        }

        /// <summary>
        /// Starts a new StringBuilder and returns it through the ref parameter, dropping whatever
        /// the caller passed in. It adds one to iRegistros, so the counter is 1 afterwards when it
        /// started at 0. For bco001 it writes two lines, the file header and the lot header. For
        /// any other bank it writes one 400-column line.
        /// </summary>
        private void Registro_Header(CadastroBanco.DadosBanco oDadosBanco, CadastroBanco.DadosConta oDadosConta, ref int iRegistros, ref StringBuilder sbRemessaTXT, Bancos enumBanco, string sIde)
        {

            try
            {
                sbRemessaTXT = new StringBuilder();
                iRegistros++;
                // The fields below are written in their fixed order with fixed widths; moving,
                // adding or resizing one shifts every column after it.
                if (enumBanco == Bancos.bco001)
                {
                    //Banco do Brasil
                    /*Inicio Registro Header do Arquivo*/
                    sbRemessaTXT.Append("001");
                    sbRemessaTXT.Append("0000");
                    sbRemessaTXT.Append("0");
                    sbRemessaTXT.Append(Publicas.objSTR.PadL("", 9, ' '));

                    // A document of at most 11 characters is marked "1", a longer one "2". The
                    // test runs on the raw CNPJ text, before the dots, slash and dash are removed
                    // for the next field.
                    sbRemessaTXT.Append(Publicas.drEmpresa["NRO_CNPJ"].ToString().Length <= 11 ? "1" : "2");
                    // Removes the dots, the slash and the dash, then left-pads with zeros to 14
                    // characters.
                    sbRemessaTXT.Append(Publicas.objSTR.PadL(Publicas.drEmpresa["NRO_CNPJ"].ToString().Replace(".", "").Replace("/", "").Replace("-", ""), 14, '0'));
                    sbRemessaTXT.Append(Publicas.objSTR.PadL(oDadosConta.sConvenio, 9, '0'));
                    sbRemessaTXT.Append(Publicas.objSTR.PadL(oDadosConta.sInstCOB1, 4, '0'));
                    sbRemessaTXT.Append(Publicas.objSTR.PadL(oDadosConta.sCdCar, 2, '0'));
                    sbRemessaTXT.Append(Publicas.objSTR.PadL(oDadosConta.sTpCob, 3, '0'));
                    sbRemessaTXT.Append(Publicas.objSTR.PadL("", 2, ' '));
                    sbRemessaTXT.Append(Publicas.objSTR.PadL(oDadosConta.sAgencia, 5, '0'));
                    sbRemessaTXT.Append(Publicas.objSTR.PadL(oDadosConta.sDigAgencia, 1, '0'));
                    sbRemessaTXT.Append(Publicas.objSTR.PadL(oDadosConta.sConta, 12, '0'));
                    sbRemessaTXT.Append(Publicas.objSTR.PadL(oDadosConta.sDigConta, 1, '0'));
                    sbRemessaTXT.Append("0");
                    sbRemessaTXT.Append(Publicas.objSTR.PadR(Publicas.drEmpresa["DSC_RAZAO_SOCIAL"].ToString(), 30, ' '));
                    sbRemessaTXT.Append(Publicas.objSTR.PadR(oDadosBanco.sDscBanco, 30, ' '));
                    sbRemessaTXT.Append(Publicas.objSTR.PadR("", 10, ' '));
                    sbRemessaTXT.Append("1");
                    // The billing date from the company row goes in with its slashes removed,
                    // followed by the current time with its colons removed.
                    sbRemessaTXT.Append(Publicas.objDATA.DToC((DateTime)Publicas.drEmpresa["dta_faturamento"]).Replace("/", ""));
                    sbRemessaTXT.Append(Publicas.objDATA.DToHS(DateTime.Now).Replace(":", ""));


                    // The value returned by GetIDEBanco goes into this header as a six-digit
                    // zero-padded number, so a sequence of 7 becomes "000007".
                    sbRemessaTXT.Append(Publicas.objSTR.PadL(sIde.ToString(), 6, '0'));
                    sbRemessaTXT.Append("083");
                    sbRemessaTXT.Append("00000");
                    sbRemessaTXT.Append(Publicas.objSTR.PadR("", 20, ' '));
                    sbRemessaTXT.Append(Publicas.objSTR.PadR("", 20, ' '));
                    sbRemessaTXT.Append(Publicas.objSTR.PadR("", 29, ' '));
                    sbRemessaTXT.Append("\n");

                    /*Fim Registro Header do Arquivo*/
                    /*Inicio Registro Header do Lote*/

                    sbRemessaTXT.Append("001");
                    // The lot header uses the same company and account fields as the file header,
                    // but the document number here is 15 characters wide instead of 14.
                    sbRemessaTXT.Append("0001");
                    sbRemessaTXT.Append("1");
                    sbRemessaTXT.Append("R");
                    sbRemessaTXT.Append("01");
                    sbRemessaTXT.Append(Publicas.objSTR.PadL("", 2, ' '));
                    sbRemessaTXT.Append("042");
                    sbRemessaTXT.Append(" ");
                    sbRemessaTXT.Append(Publicas.drEmpresa["NRO_CNPJ"].ToString().Length <= 11 ? "1" : "2");
                    sbRemessaTXT.Append(Publicas.objSTR.PadL(Publicas.drEmpresa["NRO_CNPJ"].ToString().Replace(".", "").Replace("/", "").Replace("-", ""), 15, '0'));
                    sbRemessaTXT.Append(Publicas.objSTR.PadL(oDadosConta.sConvenio, 9, '0'));
                    sbRemessaTXT.Append(Publicas.objSTR.PadL(oDadosConta.sInstCOB1, 4, '0'));
                    sbRemessaTXT.Append(Publicas.objSTR.PadL(oDadosConta.sCdCar, 2, '0'));
                    sbRemessaTXT.Append(Publicas.objSTR.PadL(oDadosConta.sTpCob, 3, '0'));
                    sbRemessaTXT.Append(Publicas.objSTR.PadL("", 2, ' '));
                    sbRemessaTXT.Append(Publicas.objSTR.PadL(oDadosConta.sAgencia, 5, '0'));
                    sbRemessaTXT.Append(Publicas.objSTR.PadL(oDadosConta.sDigAgencia, 1, '0'));
                    sbRemessaTXT.Append(Publicas.objSTR.PadL(oDadosConta.sConta, 12, '0'));
                    sbRemessaTXT.Append(Publicas.objSTR.PadL(oDadosConta.sDigConta, 1, '0'));
                    sbRemessaTXT.Append("0");
                    sbRemessaTXT.Append(Publicas.objSTR.PadR(Publicas.drEmpresa["DSC_RAZAO_SOCIAL"].ToString(), 30, ' '));
                    sbRemessaTXT.Append(Publicas.objSTR.PadR("", 40, ' '));
                    sbRemessaTXT.Append(Publicas.objSTR.PadR("", 40, ' '));
                    // Writes the number 1 as eight zero-padded digits, "00000001".
                    sbRemessaTXT.Append(Publicas.objSTR.PadL("1", 8, '0'));
                    sbRemessaTXT.Append(Publicas.objDATA.DToC((DateTime)Publicas.drEmpresa["dta_faturamento"]).Replace("/", ""));
                    sbRemessaTXT.Append(Publicas.objSTR.PadL("", 8, ' '));
                    sbRemessaTXT.Append(Publicas.objSTR.PadL("", 33, ' '));
                    sbRemessaTXT.Append("\n");


                    /*Fim Registro Header do Lote*/
                }
                else
                {
                    //Header do Safra
                    sbRemessaTXT.Append("0");
                    sbRemessaTXT.Append("1");
                    // Writes "REM.TST" when the account's test flag is "S" and "REMESSA"
                    // otherwise. The PadRight and Substring pair, used on every field of this
                    // layout, forces each value to exactly its width by padding short text and
                    // cutting long text.
                    sbRemessaTXT.Append((oDadosConta.sIsTeste == "S" ? "REM.TST" : "REMESSA").PadRight(7).Substring(0, 7));
                    sbRemessaTXT.Append("01");
                    sbRemessaTXT.Append("COBRANCA".PadRight(15, ' ').Substring(0, 15));
                    sbRemessaTXT.Append(oDadosConta.sAgencia.PadLeft(4, '0').Substring(0, 4));
                    sbRemessaTXT.Append("00");
                    sbRemessaTXT.Append(oDadosConta.sConta.PadLeft(5, '0').Substring(0, 5));
                    sbRemessaTXT.Append(oDadosConta.sDigConta.PadLeft(1, '0').Substring(0, 1));
                    sbRemessaTXT.Append("".PadRight(8, ' '));
                    // The company name is trimmed, padded to 100 characters and then cut to its
                    // first 30, so the field is always 30 columns.
                    sbRemessaTXT.Append(Publicas.drEmpresa["DSC_RAZAO_SOCIAL"].ToString().Trim().PadRight(100).Substring(0, 30));
                    sbRemessaTXT.Append(oDadosBanco.sBanco.PadLeft(3, '0').Substring(0, 3));
                    sbRemessaTXT.Append(oDadosBanco.sDscBanco.PadRight(15).Substring(0, 15));
                    string sDataMov = Publicas.objDATA.DToC((DateTime)Publicas.drEmpresa["dta_faturamento"]).Replace("/", "");
                    // Drops the two characters at positions 4 and 5 of the slash-free date,
                    // turning eight characters into six; text shorter than six characters makes
                    // Substring throw.
                    sDataMov = sDataMov.Substring(0, 4) + sDataMov.Substring(6);
                    sbRemessaTXT.Append(sDataMov.PadRight(6).Substring(0, 6));
                    // The widths in this branch add up to 400 columns with the sequence below, and
                    // the 294 blank columns fill the gap before it.
                    sbRemessaTXT.Append("".PadRight(294, ' '));
                    // The header always carries sequence 000001, because the counter has just gone
                    // from 0 to 1.
                    sbRemessaTXT.Append(iRegistros.ToString().PadLeft(6, '0').Substring(0, 6));
                    sbRemessaTXT.AppendLine("");

                }


            }
            catch (Exception e)
            {
                throw new Exception("Erro Registro_Header /n" + e.Message);
            }
        }

        //Registros do detalhe
        private void Registro_Detalhe(CadastroBanco.DadosBanco oDadosBanco, CadastroBanco.DadosConta oDadosConta, System.Windows.Forms.DataGridView dgvRegistros, ref int iRegistros, ref StringBuilder sbRemessaTXT, Bancos enumBanco, ref decimal dValorTotal, ref int iSeq)
        {
            // Writes one record group for each grid row whose "seleciona" cell is ticked, in grid
            // order. It adds to iRegistros for every line it writes and reads the cells by column
            // name, so a missing column or a null or wrongly typed value throws. Every error is
            // rethrown with the prefix "Erro Registro_Detalhe".
            try
            {
                string sAux;
                DateTime dtAux = new DateTime();
                // In the bco001 branch each ticked row writes three lines, P, Q and R. iSeq
                // numbers them 1, 2, 3 for the first row and 4, 5, 6 for the second, and
                // dValorTotal adds up vlr_pagamento.
                if (enumBanco == Bancos.bco001)
                {
                    //Detalhes do Banco do Brasil
                    dValorTotal = 0;
                    iSeq = 0;
                    foreach (DataGridViewRow drTitulo in dgvRegistros.Rows)
                    {
                        // EditedFormattedValue reflects a checkbox change that has not yet been
                        // committed to the cell value, so a tick the user just made is counted.
                        if ((bool)drTitulo.Cells["seleciona"].EditedFormattedValue == true)
                        {
                            iRegistros++;
                            iSeq++;
                            // The cast requires the cell to hold a boxed decimal; a null or any
                            // other numeric type throws.
                            dValorTotal += (decimal)drTitulo.Cells["vlr_pagamento"].Value;

                            // The day after the due date is used for both the interest date on
                            // segment P and the fine date on segment R.
                            dtAux = (DateTime)drTitulo.Cells["vencimento"].Value;
                            dtAux = dtAux.AddDays(1);

                            // Blank or null fine and interest rates are stored back on the shared
                            // account object as "0,00", so the account keeps that value after this
                            // call.
                            oDadosConta.sMultaPerc = (oDadosConta.sMultaPerc ?? "").Trim();
                            if (oDadosConta.sMultaPerc == "")
                                oDadosConta.sMultaPerc = "0,00";

                            oDadosConta.sJurosMora = (oDadosConta.sJurosMora ?? "").Trim();
                            if (oDadosConta.sJurosMora == "")
                                oDadosConta.sJurosMora = "0,00";

                            /*Inicio Segmento P*/
                            sbRemessaTXT.Append("001");
                            sbRemessaTXT.Append("0001");
                            sbRemessaTXT.Append("3");
                            sbRemessaTXT.Append(Publicas.objSTR.PadL(iSeq.ToString(), 5, '0'));
                            sbRemessaTXT.Append("P");
                            sbRemessaTXT.Append(" ");
                            sbRemessaTXT.Append("01");
                            sbRemessaTXT.Append(Publicas.objSTR.PadL(oDadosConta.sAgencia, 5, '0'));
                            sbRemessaTXT.Append(Publicas.objSTR.PadL(oDadosConta.sDigAgencia, 1, '0'));
                            sbRemessaTXT.Append(Publicas.objSTR.PadL(oDadosConta.sConta, 12, '0'));
                            sbRemessaTXT.Append(Publicas.objSTR.PadL(oDadosConta.sDigConta, 1, '0'));
                            sbRemessaTXT.Append("0");

                            // Builds the 20-column title identifier from the agreement padded to 7
                            // digits and the title number padded to 10, then pads 3 spaces on the
                            // right. Example: agreement "1234567" and title "89" give
                            // "12345670000000089" followed by three spaces.
                            sAux = Publicas.objSTR.PadL(oDadosConta.sConvenio, 7, '0') + Publicas.objSTR.PadL(drTitulo.Cells["TITULO"].Value.ToString(), 10, '0');

                            sbRemessaTXT.Append(Publicas.objSTR.PadR(sAux, 20, ' '));
                            sbRemessaTXT.Append(Publicas.objSTR.PadL(oDadosConta.sCodCarteira, 1, '0'));
                            sbRemessaTXT.Append("0");
                            sbRemessaTXT.Append("0");
                            sbRemessaTXT.Append("0");
                            sbRemessaTXT.Append("2");
                            sAux = drTitulo.Cells["TITULO"].Value.ToString();
                            sbRemessaTXT.Append(Publicas.objSTR.PadR(sAux, 15, ' '));
                            // The due date is written without its slashes.
                            sbRemessaTXT.Append(Publicas.objDATA.DToC((DateTime)drTitulo.Cells["vencimento"].Value).Replace("/", ""));
                            // FormatDec gives the amount with two decimals; removing both
                            // separators leaves whole cents, so a text of "150,00" becomes "15000"
                            // and then "000000000015000" in 15 columns.
                            sbRemessaTXT.Append(Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(drTitulo.Cells["vlr_pagamento"].Value.ToString().Trim(), 2, true).Replace(",", "").Replace(".", ""), 15, '0'));
                            sbRemessaTXT.Append("00000");
                            sbRemessaTXT.Append(" ");
                            sbRemessaTXT.Append("02");
                            sbRemessaTXT.Append("N");

                            sbRemessaTXT.Append(Publicas.objDATA.DToC((DateTime)drTitulo.Cells["emissao"].Value).Replace("/", ""));

                            // A daily interest of zero or less in the grid is replaced by the
                            // account's rate and written back into the grid cell, so the grid
                            // shows the account rate after the file is built. decimal.Parse reads
                            // that rate with the current culture.
                            if ((decimal)drTitulo.Cells["JUROS_DIA"].Value <= 0) //Usa o Juros da Tabela de Contas
                                drTitulo.Cells["JUROS_DIA"].Value = decimal.Parse(oDadosConta.sJurosMora);

                            sbRemessaTXT.Append(((decimal)drTitulo.Cells["JUROS_DIA"].Value) > 0 ? "1" : "1");
                            sbRemessaTXT.Append(Publicas.objDATA.DToC(dtAux).Replace("/", ""));
                            sbRemessaTXT.Append(Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(drTitulo.Cells["JUROS_DIA"].Value.ToString().Trim(), 2, true).Replace(",", "").Replace(".", ""), 15, '0'));

                             
                            // When a discount is given, the flag is "1" and the discount date is
                            // the issue date. Otherwise the flag is "0" and the date is eight
                            // zeros; the amount field is written either way.
                            sbRemessaTXT.Append((decimal)drTitulo.Cells["desconto"].Value > 0 ? "1" : "0");
                            sbRemessaTXT.Append((decimal)drTitulo.Cells["desconto"].Value > 0 ? Publicas.objDATA.DToC((DateTime)drTitulo.Cells["emissao"].Value).Replace("/", "") : "00000000");
                            sbRemessaTXT.Append(Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(drTitulo.Cells["desconto"].Value.ToString().Trim(), 2, true).Replace(",", "").Replace(".", ""), 15, '0'));
                            sbRemessaTXT.Append(Publicas.objSTR.PadL(Publicas.objAUX.FormatDec("0", 2, true).Replace(",", "").Replace(".", ""), 15, '0'));
                            sbRemessaTXT.Append(Publicas.objSTR.PadL(Publicas.objAUX.FormatDec("0", 2, true).Replace(",", "").Replace(".", ""), 15, '0'));

                            // The title number is repeated here, right-padded to 25 columns.
                            sbRemessaTXT.Append(Publicas.objSTR.PadR(drTitulo.Cells["TITULO"].Value.ToString().Trim(), 25, ' ')); //uso da empresa (25), Período de Ref. da Cobrança
                            sbRemessaTXT.Append("3");
                            sbRemessaTXT.Append("00");
                            sbRemessaTXT.Append("0");
                            sbRemessaTXT.Append("000");
                            sbRemessaTXT.Append("09");
                            sbRemessaTXT.Append("0000000000");
                            sbRemessaTXT.Append(" ");
                            sbRemessaTXT.Append("\n");
                            /*Fim Segmento P*/

                            /*Inicio Segmento Q*/
                            iRegistros++;
                            // Each segment adds one to both the file record count and the lot
                            // sequence before it is written.
                            iSeq++;
                            sbRemessaTXT.Append("001");
                            sbRemessaTXT.Append("0001");
                            sbRemessaTXT.Append("3");
                            sbRemessaTXT.Append(Publicas.objSTR.PadL(iSeq.ToString(), 5, '0'));
                            sbRemessaTXT.Append("Q");
                            sbRemessaTXT.Append(" ");
                            sbRemessaTXT.Append("01");
                            // Removes dots and slashes from the payer's document; a result of at
                            // most 11 characters is marked "1", a longer one "2", and the same
                            // stripped text fills 15 columns.
                            sbRemessaTXT.Append(drTitulo.Cells["CNPJ_CPF"].Value.ToString().Trim().Replace(".", "").Replace("/", "").Length <= 11 ? "1" : "2");
                            sbRemessaTXT.Append(Publicas.objSTR.PadL(drTitulo.Cells["CNPJ_CPF"].Value.ToString().Trim().Replace(".", "").Replace("/", ""), 15, '0'));
                            sbRemessaTXT.Append(Publicas.objSTR.PadR(drTitulo.Cells["NOME"].Value.ToString().Trim(), 40, ' '));
                            // The street and the property number are joined with a comma, with no
                            // space, and the text is padded to 40 columns.
                            sbRemessaTXT.Append(Publicas.objSTR.PadR(drTitulo.Cells["ENDERECO"].Value.ToString().Trim() + "," + drTitulo.Cells["NRO_IMOVEL"].Value.ToString().Trim(), 40, ' '));
                            sbRemessaTXT.Append(Publicas.objSTR.PadR(drTitulo.Cells["BAIRRO"].Value.ToString().Trim(), 15, ' '));
                            // The postal code, without its dash, is split into its first five
                            // characters and its last three. A code shorter than five characters
                            // gives blank fields, and the three-character part is written only
                            // when the code has at least eight characters. Example: "01310-100"
                            // gives "01310" and "100".
                            sAux = drTitulo.Cells["CEP"].Value.ToString().Trim().Replace("-", "");
                            sAux = (sAux.Length >= 5) ? sAux.Substring(0, 5) : "";
                            sbRemessaTXT.Append(Publicas.objSTR.PadR(sAux, 5, ' '));
                            sAux = drTitulo.Cells["CEP"].Value.ToString().Trim().Replace("-", "");
                            sAux = (sAux.Length >= 8) ? sAux.Substring(5, 3) : "";
                            sbRemessaTXT.Append(Publicas.objSTR.PadR(sAux, 3, ' '));
                            sbRemessaTXT.Append(Publicas.objSTR.PadR(drTitulo.Cells["CIDADE"].Value.ToString().Trim(), 15, ' '));
                            sbRemessaTXT.Append(Publicas.objSTR.PadR(drTitulo.Cells["ESTADO"].Value.ToString().Trim(), 2, ' '));
                            sbRemessaTXT.Append("0");
                            sbRemessaTXT.Append(Publicas.objSTR.PadL("0", 15, '0'));
                            sbRemessaTXT.Append(Publicas.objSTR.PadR("", 40, ' '));
                            sbRemessaTXT.Append(Publicas.objSTR.PadR("0", 3, '0'));
                            sbRemessaTXT.Append(Publicas.objSTR.PadR("", 20, ' '));
                            sbRemessaTXT.Append(Publicas.objSTR.PadR("", 8, ' '));
                            sbRemessaTXT.Append("\n");
                            /*Fim Segmento Q*/

                            /*Inicio Segmento R*/
                            iRegistros++;
                            iSeq++;
                            sbRemessaTXT.Append("001");
                            sbRemessaTXT.Append("0001");
                            sbRemessaTXT.Append("3");
                            sbRemessaTXT.Append(Publicas.objSTR.PadL(iSeq.ToString(), 5, '0'));
                            sbRemessaTXT.Append("R");
                            sbRemessaTXT.Append(" ");
                            sbRemessaTXT.Append("01");

                            sbRemessaTXT.Append("0");
                            sbRemessaTXT.Append(Publicas.objSTR.PadL("0", 8, '0'));
                            sbRemessaTXT.Append(Publicas.objSTR.PadL("0", 15, '0'));

                            sbRemessaTXT.Append("0");
                            sbRemessaTXT.Append(Publicas.objSTR.PadR("0", 8, '0'));
                            sbRemessaTXT.Append(Publicas.objSTR.PadR("0", 15, '0'));


                            // The fine is read with decimal.Parse under the current culture. A
                            // positive rate writes the flag "1" and the day after the due date; a
                            // rate of zero writes "0" and eight zeros.
                            sbRemessaTXT.Append((decimal.Parse(oDadosConta.sMultaPerc) > 0) ? "1" : "0");
                            sbRemessaTXT.Append((decimal.Parse(oDadosConta.sMultaPerc) > 0) ? Publicas.objDATA.DToC(dtAux).Replace("/", "") : "00000000");
                            sbRemessaTXT.Append(Publicas.objSTR.PadL(Publicas.objAUX.FormatDec(oDadosConta.sMultaPerc.Trim(), 2, true).Replace(",", "").Replace(".", ""), 15, '0'));

                            sbRemessaTXT.Append(Publicas.objSTR.PadR("", 10, ' '));
                            sbRemessaTXT.Append(Publicas.objSTR.PadR("", 40, ' '));
                            sbRemessaTXT.Append(Publicas.objSTR.PadR("", 40, ' '));
                            sbRemessaTXT.Append(Publicas.objSTR.PadR("", 20, ' '));


                            sbRemessaTXT.Append(Publicas.objSTR.PadR("0", 8, '0'));
                            sbRemessaTXT.Append(Publicas.objSTR.PadR("0", 3, '0'));
                            sbRemessaTXT.Append(Publicas.objSTR.PadR("0", 5, '0'));

                            sbRemessaTXT.Append(" ");
                            sbRemessaTXT.Append(Publicas.objSTR.PadR("0", 12, '0'));
                            sbRemessaTXT.Append(" ");
                            sbRemessaTXT.Append(" ");
                            sbRemessaTXT.Append("0");
                            sbRemessaTXT.Append(Publicas.objSTR.PadR("", 9, ' '));
                            sbRemessaTXT.Append("\n");
                            /*Fim Segmento R*/
                        }
                    }
                    //Fim do Detalhe do Banco do Brasil
                }
                else
                {
                    //Detalhe do Safra
                    foreach (DataGridViewRow drTitulo in dgvRegistros.Rows)
                    {
                        // In this branch each ticked row writes a single 400-column line. Its
                        // fields add up to 400 columns, and every value is cut or padded to its
                        // width.
                        if ((bool)drTitulo.Cells["seleciona"].EditedFormattedValue == true)
                        {
                            //Processar cada registro

                            iRegistros++;

                            sbRemessaTXT.Append("1");
                            string sNroCnpj = Publicas.drEmpresa["nro_cnpj"].ToString().Trim();
                            // The company document is trimmed but not stripped of punctuation,
                            // marked "01" when at most 11 characters long and "02" when longer,
                            // then left-padded to 14 characters.
                            sbRemessaTXT.Append(sNroCnpj.Length <= 11 ? "01" : "02");
                            sbRemessaTXT.Append(sNroCnpj.PadLeft(14, '0').Substring(0, 14));
                            sbRemessaTXT.Append(oDadosConta.sAgencia.PadLeft(4, '0').Substring(0, 4));
                            sbRemessaTXT.Append("00"); //ZEROS
                            sbRemessaTXT.Append(oDadosConta.sConta.PadLeft(5, '0').Substring(0, 5));
                            sbRemessaTXT.Append(oDadosConta.sDigConta.PadLeft(1, '0').Substring(0, 1));
                            sbRemessaTXT.Append("".PadRight(4, ' '));
                            sbRemessaTXT.Append("0000");
                            string sSeuNumero = drTitulo.Cells["TITULO"].Value.ToString();
                            // The title number fills a 25-column field, padded with spaces on the
                            // right and cut if longer.
                            sbRemessaTXT.Append(sSeuNumero.PadRight(25).Substring(0, 25));

                            // An eight-character form of the title is built here. A number longer
                            // than 8 characters skips its first character and keeps the next
                            // eight; a shorter one is left-padded with zeros. Example: "123" gives
                            // "00000123", and "123456789" gives "23456789".
                            sSeuNumero = drTitulo.Cells["TITULO"].Value.ToString();
                            if (sSeuNumero.Length > 8)
                            {
                                sSeuNumero = sSeuNumero.Substring(1, 8);
                            }
                            else
                            {
                                sSeuNumero = Publicas.objSTR.PadL(sSeuNumero, 8, '0');
                            }

                            sbRemessaTXT.Append(sSeuNumero.PadRight(8).Substring(0, 8));
                            sbRemessaTXT.Append("".PadRight(13, '0'));
                            sbRemessaTXT.Append(oDadosConta.sCdCar.PadLeft(3, '0').Substring(0, 3));

                            sbRemessaTXT.Append("".PadRight(21, '0'));

                            sbRemessaTXT.Append(oDadosConta.cTpCar.PadLeft(1, '0').Substring(0, 1));
                            sbRemessaTXT.Append("01"); //DM

                            sSeuNumero = drTitulo.Cells["TITULO"].Value.ToString();
                            // The title number appears a third time, here in 10 columns.
                            sbRemessaTXT.Append(sSeuNumero.PadRight(10).Substring(0, 10));

                            string sData;
                            sData = Publicas.objDATA.DToC((DateTime)drTitulo.Cells["vencimento"].Value).Replace("/", "");
                            // Each date in this layout keeps six of the eight slash-free
                            // characters, as the header does with the movement date.
                            sData = sData.Substring(0, 4) + sData.Substring(6);
                            sbRemessaTXT.Append(sData.PadRight(6).Substring(0, 6));

                            string sValor;
                            sValor = Publicas.objAUX.FormatDec(drTitulo.Cells["vlr_pagamento"].Value.ToString().Trim(), 2, true).Replace(",", "").Replace(".", ""); ;
                            sbRemessaTXT.Append(sValor.PadLeft(13, '0').Substring(0, 13));

                            // The bank code comes from sCodBanco, while the header line uses
                            // sBanco.
                            sbRemessaTXT.Append(oDadosBanco.sCodBanco.PadLeft(3, '0').Substring(0, 3));
                            sbRemessaTXT.Append("00000"); //Choque, Zero se for via Correio

                            sbRemessaTXT.Append(oDadosConta.sEspTit.PadLeft(2, '0').Substring(0, 2));
                            sbRemessaTXT.Append("A"); //Ac = A

                            sData = Publicas.objDATA.DToC((DateTime)Publicas.drEmpresa["dta_faturamento"]).Replace("/", "");
                            sData = sData.Substring(0, 4) + sData.Substring(6);
                            sbRemessaTXT.Append(sData.PadRight(6).Substring(0, 6));

                            sbRemessaTXT.Append(oDadosConta.sInstCOB1.PadLeft(2, '0').Substring(0, 2));
                            sbRemessaTXT.Append(oDadosConta.sInstCOB2.PadLeft(2, '0').Substring(0, 2));

                            // The grid's JUROS column supplies this value; it is converted to
                            // cents the same way as the payment amount and left-padded to 13
                            // columns.
                            sValor = Publicas.objAUX.FormatDec(drTitulo.Cells["JUROS"].Value.ToString().Trim(), 2, true).Replace(",", "").Replace(".", ""); ;
                            sbRemessaTXT.Append(sValor.PadLeft(13, '0').Substring(0, 13));

                            sData = Publicas.objDATA.DToC((DateTime)drTitulo.Cells["vencimento"].Value).Replace("/", "");
                            sData = sData.Substring(0, 4) + sData.Substring(6);
                            sbRemessaTXT.Append(sData.PadRight(6).Substring(0, 6));

                            sValor = Publicas.objAUX.FormatDec(drTitulo.Cells["desconto"].Value.ToString().Trim(), 2, true).Replace(",", "").Replace(".", ""); ;
                            sbRemessaTXT.Append(sValor.PadLeft(13, '0').Substring(0, 13));

                            sbRemessaTXT.Append("".PadRight(13, '0'));

                            sbRemessaTXT.Append("".PadRight(13, '0'));

                            // The payer's document is only trimmed: "01" for at most 11 characters
                            // and "02" for longer, then left-padded to 14 columns.
                            string sCNPJCPF = drTitulo.Cells["CNPJ_CPF"].Value.ToString().Trim();
                            sbRemessaTXT.Append(sCNPJCPF.Length <= 11 ? "01" : "02");
                            sbRemessaTXT.Append(sCNPJCPF.PadLeft(14, '0').Substring(0, 14));

                            string sNome = drTitulo.Cells["NOME"].Value.ToString().Trim();
                            sbRemessaTXT.Append(sNome.PadRight(30).Substring(0, 30));

                            sbRemessaTXT.Append("".PadRight(10, ' '));

                            // The property number is appended after ", " only when it is not
                            // empty, so a blank number leaves just the street. The result is cut
                            // to 40 columns.
                            string sEndereco = drTitulo.Cells["NRO_IMOVEL"].Value.ToString().Trim();

                            sEndereco = drTitulo.Cells["ENDERECO"].Value.ToString().Trim() + (sEndereco == string.Empty ? "" : ", " + sEndereco);
                            sbRemessaTXT.Append(sEndereco.PadRight(40).Substring(0, 40));

                            string sBairro = drTitulo.Cells["BAIRRO"].Value.ToString().Trim();
                            sbRemessaTXT.Append(sBairro.PadRight(12).Substring(0, 12));

                            // Dashes and dots are removed from the postal code before it fills its
                            // 8 columns.
                            string sCEP = drTitulo.Cells["CEP"].Value.ToString().Trim().Replace("-", "").Replace(".", "");
                            sbRemessaTXT.Append(sCEP.PadRight(8).Substring(0, 8));

                            string sCidade = drTitulo.Cells["CIDADE"].Value.ToString().Trim();
                            sbRemessaTXT.Append(sCidade.PadRight(15).Substring(0, 15));

                            string sEstado = drTitulo.Cells["ESTADO"].Value.ToString().Trim();
                            sbRemessaTXT.Append(sEstado.PadRight(2).Substring(0, 2));
                            sbRemessaTXT.Append("".PadRight(30, ' '));
                            sbRemessaTXT.Append("".PadRight(4, ' '));

                            sData = Publicas.objDATA.DToC((DateTime)drTitulo.Cells["vencimento"].Value).Replace("/", "");
                            sData = sData.Substring(0, 4) + sData.Substring(6);
                            sbRemessaTXT.Append(sData.PadRight(6).Substring(0, 6));
                            sbRemessaTXT.Append(oDadosConta.sQtDias.PadLeft(2, '0').Substring(0, 2));
                            sbRemessaTXT.Append("".PadRight(1, ' '));
                            // The line ends with the running count as its sequence, so after a
                            // header numbered 1, two ticked rows are numbered 000002 and 000003.
                            sbRemessaTXT.Append(iRegistros.ToString().PadLeft(6, '0').Substring(0, 6));
                            sbRemessaTXT.AppendLine("");

                        }
                    }
                }

            }
            catch (Exception e)
            {
                throw new Exception("Erro Registro_Detalhe /n" + e.Message);
            }
        }

        /// <summary>
        /// Closes the file using the counter left by the detail. For bco001 it writes the lot
        /// trailer and then the file trailer; for any other bank it writes one 400-column line.
        /// dValorTotal and iSeq are passed in, but neither branch writes them.
        /// </summary>
        private void Registro_Trailer(CadastroBanco.DadosConta oDadosConta, ref int iRegistros, ref StringBuilder sbRemessaTXT, Bancos enumBanco, decimal dValorTotal, int iSeq)
        {
            try
            {
                // The field widths of each bco001 line here add up to 240 columns.
                if (enumBanco == Bancos.bco001)
                {

                    /*Trailler do Lote - Banco do Brasil */
                    iRegistros++;
                    sbRemessaTXT.Append("001");
                    sbRemessaTXT.Append("0001");
                    sbRemessaTXT.Append("5");
                    sbRemessaTXT.Append(Publicas.objSTR.PadL("", 9, ' '));
                    // The count has just been raised for this line, so with two ticked rows it
                    // goes 1 for the header, 7 after six detail segments, and 8 here.
                    sbRemessaTXT.Append(Publicas.objSTR.PadL(iRegistros.ToString(), 6, '0'));
                    sbRemessaTXT.Append(Publicas.objSTR.PadL("", 217, ' '));
                    sbRemessaTXT.Append("\n");
                    /*Fim Trailler do Lote */
                    /*Trailler do Arquivo */
                    iRegistros += 2; //Trailler do Lote e Trailler do Arquivo
                    sbRemessaTXT.Append("001");
                    sbRemessaTXT.Append("9999");
                    sbRemessaTXT.Append("9");
                    sbRemessaTXT.Append(Publicas.objSTR.PadL("", 9, ' '));
                    sbRemessaTXT.Append(Publicas.objSTR.PadL("1", 6, '0'));
                    // The count is raised by two before this line; following the example above it
                    // goes from 8 to 10, written as "000010". The "1" in the field before it is a
                    // fixed count of lots.
                    sbRemessaTXT.Append(Publicas.objSTR.PadL(iRegistros.ToString(), 6, '0'));
                    sbRemessaTXT.Append(Publicas.objSTR.PadL("0", 6, '0'));
                    sbRemessaTXT.Append(Publicas.objSTR.PadR("", 205, ' '));
                }
                else
                {
                    //Trailler do Safra
                    iRegistros++;
                    // The Safra trailer takes one more sequence number; with two ticked rows it
                    // becomes 000004.
                    sbRemessaTXT.Append("9");
                    sbRemessaTXT.Append("".PadRight(393, ' '));
                    // The 393 blank columns place the six-digit sequence so that the line ends at
                    // column 400, like the header and the detail lines.
                    sbRemessaTXT.Append(iRegistros.ToString().PadLeft(6, '0').Substring(0, 6));
                    sbRemessaTXT.Append("\n");

                }


            }
            catch (Exception e)
            {
                throw new Exception("Erro Registro_Trailer /n" + e.Message);
            }
        }

    }
}
