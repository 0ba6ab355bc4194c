/*
 * Reads a bank return file picked by the user and reconciles its titles with the database, or
 * opens the generation form. Controle dispatches on the action text: "Gerar" shows oFormGerar, and
 * "Receber" asks for the bank in FormBanco, then for a file, and parses it with a per-bank layout
 * into in-memory tables of paid, registered and rejected titles. For each non-empty table it
 * queries candidates with CommandCobranca.SelectTitBol plus an OR'd filter, narrows each read
 * title to exact matches through TituloLido, and sends the resulting update statements as one
 * batch. Each outcome is added to a text report, which is written under REMESSA in the current
 * directory and then opened.
 */
using System;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using Conexao;
using static Conexao.ADOSeven;
using System.Data;
using Auxiliares;
using System.IO;

namespace Clientes_Cobranca
{
    /// <summary>
    /// Holds one generation form and the receive workflow; all per-run state lives in locals of
    /// Controle, so nothing from one return file carries into the next call.
    /// </summary>
    class ControlCobranca
    {
        /// <summary>
        /// Created once with the instance and shown modally by the "Gerar" action, which disposes
        /// it as soon as the dialog closes.
        /// </summary>
        FormGerar oFormGerar = new FormGerar();

        /// <summary>
        /// Doubles each single quote so a value can sit inside a '...' literal, both in the SQL
        /// text and in DataTable.Select filters, which escape quotes the same way. For example O'B
        /// becomes O''B. A null comes back unchanged.
        /// </summary>
        private static string SqlTexto(string sValor)
        {
            return sValor == null ? sValor : sValor.Replace("'", "''");
        }

        /// <summary>
        /// The rows the query returned for one title of the file, matched in memory on number,
        /// due date and value. For Itaú the number is compared without its leading zeros, as the
        /// query allows. DTA_VENCIMENTO2 must come back from SelectTitBol in the same yyyyMMdd
        /// text form built from the file.
        /// </summary>
        private static DataRow[] TituloLido(DataTable dtSelect, DataRow drLido, bool bItau, Auxiliar Aux)
        {
            // For bank 001 the filter reads NRO_TITULO_FINANCEIRO = 'n' AND DTA_VENCIMENTO2 =
            // 'AAAAMMDD' AND VLR_TITULO = 123.45. The value is FormatDec's text with any comma
            // turned into a dot, because Select expressions read numbers with a dot. For Itaú the
            // number test moves into Where, so a stored "00012345" and a file "12345" both reduce
            // to "12345" and match.
            return dtSelect.Select((bItau ? "" : "NRO_TITULO_FINANCEIRO = '" + SqlTexto(drLido["NRO_TITULO_FINANCEIRO"].ToString()) + "' AND ") + "DTA_VENCIMENTO2 = '" + SqlTexto(drLido["DTA_VENCIMENTO"].ToString()) + "' AND  VLR_TITULO = " + Aux.FormatDec(drLido["VLR_TITULO"].ToString(), 2, false).Replace(",", "."))
                .Where(r => !bItau || r["NRO_TITULO_FINANCEIRO"].ToString().Trim().TrimStart('0') == drLido["NRO_TITULO_FINANCEIRO"].ToString().TrimStart('0')).ToArray();
        }

        /// <summary>
        /// Runs one menu action against _oTela as owner window. Only "Gerar" and "Receber" are
        /// handled; any other sResult does nothing. Errors in "Receber" are rethrown with a
        /// "Controle.Receber" prefix, and the progress window and bank form are always released.
        /// </summary>
        public void Controle(String sResult, Form _oTela)
        {
            OpenFileDialog oFD = new OpenFileDialog();
            StreamReader oSR;
            String sLinha, sNroTitulo, sSql, sArqCon,sDtVenc, sDtPag, sCodRej, sNomeFantasia;
            decimal dVlrTitulo, dVlrPag;
            // Paid titles read from the file. It is the only table filled for bank 001; for 341
            // only rows with a positive paid value go here.
            DataTable oDTLidoCrl = new DataTable();
            DataTable oDTSelectCobranca = new DataTable();
            // Registered and rejected titles, filled only by the 341 layout; for 001 they keep no
            // columns and no rows, so their sections are skipped.
            DataTable oDTRegistrados = new DataTable();
            DataTable oDTRejeitados = new DataTable();
            int iCont = 0;
            FrmShowAlert oShowAlert = new FrmShowAlert();
            FormBanco oTelaBanco = new FormBanco();
            DataRow[] drSelect;
            StringBuilder oSTConcat = new StringBuilder();
            StringBuilder oSTUpLoca = new StringBuilder();
            Data oData = new Data();
            GenericSql oAco = new GenericSql();
            GenericCommand oCommand = new GenericCommand();
            Exception oErro = new Exception();
            Auxiliar Aux = new Auxiliar();
            // True when the file yielded at least one title. It decides whether a report path is
            // prepared in sArqCon and whether the report is opened at the end.
            Boolean _bComRetorno = false;

            // The switch compares the exact text, so case or spacing differences fall through with
            // no action.
            switch (sResult)
            {
                case "Gerar":
                    oFormGerar.ShowDialog(_oTela);
                    oFormGerar.Dispose();
                    break;
                case "Receber":
                    try
                    {
                        // The command reuses the shared GenericConnection; every SELECT and
                        // batched UPDATE below runs through this same oCommand, with only
                        // CommandText changed.
                        oCommand.Connection = GenericCommand.GenericConnection;

                        oSTConcat = new StringBuilder();
                        oSTUpLoca = new StringBuilder();
                        //Abrir Tela para receber a Cobrança
                        oTelaBanco.ShowDialog(_oTela);

                        sArqCon = String.Empty;

                        // Goes on only when the bank form ended with _bF9 false and a bank code
                        // filled; otherwise the method just closes the progress window.
                        if (!oTelaBanco._bF9 && oTelaBanco._sCodBanco != "")
                        {
                            oFD.Multiselect = false;
                            oFD.Title = "Retorno";
                            // The dialog result is not read; a cancelled dialog leaves FileName
                            // empty, and the File.Exists test below then fails and shows "Arquivo
                            // Não Encontrado!".
                            oFD.ShowDialog(_oTela);

                            if (File.Exists(oFD.FileName))
                            {
                                // The alert window is modeless and refreshed by hand after each
                                // text change, because the loop runs on the UI thread and would
                                // not repaint otherwise.
                                oShowAlert.Show(_oTela);
                                oShowAlert.lblMSG.Text = "Lendo Arquivo de Retorno";
                                oShowAlert.Refresh();
                                oShowAlert.lblMSG.Refresh();

                                // Each bank code has its own fixed-position layout; an unknown
                                // code shows a message and returns at once, and the finally block
                                // still closes the alert and disposes the bank form.
                                switch (oTelaBanco._sCodBanco)
                                {
                                    case "001"://Brasil
                                        oDTLidoCrl.Columns.Add("NRO_TITULO_FINANCEIRO");
                                        oDTLidoCrl.Columns.Add("DTA_VENCIMENTO");
                                        oDTLidoCrl.Columns.Add("VLR_TITULO");
                                        oDTLidoCrl.Columns.Add("VLR_PAGAMENTO");
                                        oDTLidoCrl.Columns.Add("DTA_PAGAMENTO");

                                        // The using covers only the while loop; the reader is
                                        // disposed when the loop ends, and the Close and Dispose
                                        // after it act on the same object.
                                        using (oSR = new StreamReader(oFD.FileName, Encoding.Default))
                                        // LE O ARQUIVO DO COMECO AO FIM
                                        while (!oSR.EndOfStream)
                                        {
                                            iCont += 1;
                                            sLinha = oSR.ReadLine();
                                            oShowAlert.lblMSG.Text = "Linha " + iCont;
                                            oShowAlert.Refresh();
                                            oShowAlert.lblMSG.Refresh();

                                            // Only movement 06 rows are taken, in T and U pairs.
                                            // The segment letter sits at index 13 and the movement
                                            // at 15–16. Lines of other segments or movements are
                                            // skipped.
                                            if (sLinha != "" && sLinha.Substring(13, 1) == "T" && sLinha.Substring(15, 2) == "06") //se for o segmento T e o movimento 06 é liquidado (quitado) linha detalhe
                                            {
                                                sNroTitulo = sLinha.Substring(58, 15).Trim();
                                                sDtVenc = sLinha.Substring(73, 8);
                                                // Dates in this layout are DDMMAAAA and are
                                                // rearranged to AAAAMMDD, the form DTA_VENCIMENTO is
                                                // queried with and TituloLido compares against
                                                // DTA_VENCIMENTO2.
                                                sDtVenc = sDtVenc.Substring(4, 4) + sDtVenc.Substring(2, 2) + sDtVenc.Substring(0, 2);
                                                // Values carry two implied decimals, so
                                                // "000000000012345" divided by 100 gives 123.45.
                                                dVlrTitulo = Convert.ToDecimal(sLinha.Substring(81, 15)) / 100;
                                                oDTLidoCrl.Rows.Add(sNroTitulo, sDtVenc, dVlrTitulo);
                                            }
                                            else if (sLinha != "" && sLinha.Substring(13, 1) == "U" && sLinha.Substring(15, 2) == "06") //se for o segmento U e o movimento 06 é liquidado (quitado) linha resumo
                                            {
                                                dVlrPag = Convert.ToDecimal(sLinha.Substring(77, 15)) / 100; //Valor Pagto
                                                sDtPag = sLinha.Substring(145, 8);
                                                sDtPag = sDtPag.Substring(4, 4) + sDtPag.Substring(2, 2) + sDtPag.Substring(0, 2);
                                                // The U segment has no number of its own, so its
                                                // paid value and date are written onto the last row
                                                // added, which must be the T row just before it. A U
                                                // with no earlier T in the file has no row to
                                                // update.
                                                oDTLidoCrl.Rows[oDTLidoCrl.Rows.Count - 1]["VLR_PAGAMENTO"] = dVlrPag;
                                                oDTLidoCrl.Rows[oDTLidoCrl.Rows.Count - 1]["DTA_PAGAMENTO"] = sDtPag;
                                            }

                                        }

                                        oSR.Close();
                                        oSR.Dispose();

                                        _bComRetorno = oDTLidoCrl.Rows.Count > 0;
                                        break;
                                    case "341":
                                        oDTLidoCrl.Columns.Add("NRO_TITULO_FINANCEIRO");
                                        oDTLidoCrl.Columns.Add("DTA_VENCIMENTO");
                                        oDTLidoCrl.Columns.Add("VLR_TITULO");
                                        oDTLidoCrl.Columns.Add("VLR_PAGAMENTO");
                                        oDTLidoCrl.Columns.Add("DTA_PAGAMENTO");
                                        oDTRegistrados.Columns.Add("NRO_TITULO_FINANCEIRO");
                                        oDTRegistrados.Columns.Add("DTA_VENCIMENTO");
                                        oDTRegistrados.Columns.Add("VLR_TITULO");
                                        oDTRejeitados.Columns.Add("NRO_TITULO_FINANCEIRO");
                                        oDTRejeitados.Columns.Add("DTA_VENCIMENTO");
                                        oDTRejeitados.Columns.Add("VLR_TITULO");
                                        oDTRejeitados.Columns.Add("NOME_FANTASIA");
                                        oDTRejeitados.Columns.Add("COD_REJEICAO");

                                        sLinha = String.Empty;

                                        using (oSR = new StreamReader(oFD.FileName, Encoding.Default))
                                        // LE O ARQUIVO DO COMECO AO FIM
                                        while (!oSR.EndOfStream)
                                        {
                                            iCont += 1;
                                            sLinha = oSR.ReadLine();


                                            // Only records whose first character is "1" are
                                            // processed; any other line is blanked so the check
                                            // below skips it while still counting it for the
                                            // progress text.
                                            if (sLinha.Substring(0, 1) != "1")
                                            {
                                                sLinha = String.Empty;
                                            }

                                            oShowAlert.lblMSG.Text = "Linha " + iCont;
                                            oShowAlert.Refresh();
                                            oShowAlert.lblMSG.Refresh();

                                            if (sLinha != "")
                                            {
                                                //Aceita Nosso Numero e SEU Númerio Titulo
                                                //Ocorrencia Durante o Percurso do Título ; 02 RegistradoD; 03 REJEITADO ; 06 LIQUIDADO ; 07 BAIXADO PG CLIENTE CÂMARA; 08 BAIXA POR ACERTO D BASE; 10 BAIXAD; 11 EM CARTÓRIO — — — —

                                                sSql = sLinha.Substring(108, 2).Trim();
                                                // sSql holds the two-character occurrence code; the
                                                // title number is the trimmed 10 characters from
                                                // index 116 and may come without the leading zeros
                                                // the database keeps.
                                                sNroTitulo = sLinha.Substring(116, 10).Trim();
                                                sDtVenc = sLinha.Substring(146, 6);
                                                // This layout has a six-digit DDMMAA date, rebuilt
                                                // as "20" + AA + MM + DD, so every year is placed in
                                                // the 2000s.
                                                sDtVenc = "20" + sDtVenc.Substring(4, 2) + sDtVenc.Substring(2, 2) + sDtVenc.Substring(0, 2);
                                                dVlrTitulo = Convert.ToDecimal(sLinha.Substring(152, 13)) / 100;
                                                dVlrPag = Convert.ToDecimal(sLinha.Substring(253, 13)) / 100; //Valor Pagto
                                                sDtPag = sLinha.Substring(295, 6);
                                                // A blank payment date is left as spaces instead of
                                                // being rearranged, since registered and rejected
                                                // records carry no payment.
                                                if (sDtPag.Trim() != String.Empty)
                                                {
                                                    sDtPag = "20" + sDtPag.Substring(4, 2) + sDtPag.Substring(2, 2) + sDtPag.Substring(0, 2);
                                                }
                                                sCodRej = sLinha.Substring(324, 30).Trim();
                                                sNomeFantasia = sLinha.Substring(377, 14).Trim();

                                                // Codes 06, 07, 08 and 10 all count as paid, yet a
                                                // row is kept only when the paid value is above
                                                // zero; paid records with zero are dropped silently.
                                                if (sSql == "06" || sSql == "07" || sSql == "08" || sSql == "10") //liquidacao (quitado) : 06 - por credito em C/C; 7- Por Credito Em Cobrança; 8- Por Acerto de Conta e 10 - Baixado Conf. Instruções                                  // Quitados
                                                {
                                                    if (dVlrPag > 0)
                                                    {
                                                        oDTLidoCrl.Rows.Add(sNroTitulo, sDtVenc, dVlrTitulo, dVlrPag, sDtPag);
                                                    }
                                                }
                                                else if (sSql == "02" && sNroTitulo != String.Empty && sDtVenc != String.Empty) // Registrado
                                                {
                                                    oDTRegistrados.Rows.Add(sNroTitulo, sDtVenc, dVlrTitulo);
                                                }
                                                else if (sSql == "03" && sNroTitulo != String.Empty && sDtVenc != String.Empty)//Rejeitados
                                                {
                                                    oDTRejeitados.Rows.Add(sNroTitulo, sDtVenc, dVlrTitulo, sCodRej, sNomeFantasia);
                                                }
                                            }

                                        }

                                        oSR.Close();
                                        oSR.Dispose();

                                        // For 341 any of the three tables counts, so a file with
                                        // only registrations or rejections still gets a report
                                        // path.
                                        _bComRetorno = (oDTLidoCrl.Rows.Count > 0 || oDTRegistrados.Rows.Count > 0 || oDTRejeitados.Rows.Count > 0);
                                        break;
                                    default:
                                        MessageBox.Show(_oTela, "Em Desenvolvimento", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                                        return;
                                }//switch (oTelaBanco._sCodBanco)

                                if (_bComRetorno)
                                {
                                    sArqCon = Directory.GetCurrentDirectory();
                                    // The report name is "CR" plus oData.DToST for the current
                                    // time with colons removed. An older file of that name is
                                    // deleted so the report opened later holds only this run.
                                    sArqCon = sArqCon + "\\REMESSA\\CR" + oData.DToST(DateTime.Now, false).Replace(":", "") + ".txt";
                                    if (File.Exists(sArqCon))
                                    {
                                        File.Delete(sArqCon);
                                    }
                                }
                                else
                                {
                                    // With no title read, sArqCon stays empty; the tables are then
                                    // empty too, so no report is written and this message explains
                                    // why.
                                    MessageBox.Show(_oTela, "Não Foi Possível Achar Titulo no Banco de Dados Para esse Arquivo de Remessa!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                                }

                                if (oDTLidoCrl.Rows.Count > 0) // Verifica quitados
                                {
                                    oShowAlert.lblMSG.Text = "Verificando Quitados";
                                    oShowAlert.Refresh();
                                    oShowAlert.lblMSG.Refresh();

                                    oSTUpLoca.Clear();
                                    // Builds SelectTitBol text followed by " AND (" and one group
                                    // per read title. With two titles it becomes " AND (" + "(A" +
                                    // ") or " + "(B" + "))": each group leaves its bracket open,
                                    // the next ") or " closes it, and the final "))" closes the
                                    // last group and the outer bracket.
                                    oSTUpLoca.AppendLine(CommandCobranca.SelectTitBol());
                                    oSTUpLoca.AppendLine(" AND (");
                                    for (int i = 0; i < oDTLidoCrl.Rows.Count; i++)
                                    {
                                        if (i > 0)
                                            oSTUpLoca.Append(") or ");

                                        if (oTelaBanco._sCodBanco == "341")
                                        {
                                            // Itaú numbers may lack the leading zeros stored in
                                            // the database, so four forms are tried. For file
                                            // number "1234567" the database builds "01234567"; a
                                            // stored "1234567" padded with eight zeros and cut to
                                            // its right 8 characters also gives "01234567" and
                                            // matches. The query is broad on purpose; TituloLido
                                            // then narrows to exact number, date and value.
                                            oSTUpLoca.AppendLine("( ( NRO_TITULO_FINANCEIRO = '" + SqlTexto(oDTLidoCrl.Rows[i]["NRO_TITULO_FINANCEIRO"].ToString()) + "' OR " +
                                            " NRO_TITULO_FINANCEIRO = '0' + '" + SqlTexto(oDTLidoCrl.Rows[i]["NRO_TITULO_FINANCEIRO"].ToString()) + "' OR " +
                                            " RIGHT((REPLICATE('0',8) + NRO_TITULO_FINANCEIRO), 9) = '0' + '" + SqlTexto(oDTLidoCrl.Rows[i]["NRO_TITULO_FINANCEIRO"].ToString()) + "' OR " +
                                            " RIGHT((REPLICATE('0',8) + NRO_TITULO_FINANCEIRO), 8) = '0' + '" + SqlTexto(oDTLidoCrl.Rows[i]["NRO_TITULO_FINANCEIRO"].ToString()) + "') " +
                                            " AND DTA_VENCIMENTO = '" + SqlTexto(oDTLidoCrl.Rows[i]["DTA_VENCIMENTO"].ToString()) + "'");
                                        }
                                        else
                                            oSTUpLoca.AppendLine("(NRO_TITULO_FINANCEIRO = '" + SqlTexto(oDTLidoCrl.Rows[i]["NRO_TITULO_FINANCEIRO"].ToString()) + "'  AND DTA_VENCIMENTO = '" + SqlTexto(oDTLidoCrl.Rows[i]["DTA_VENCIMENTO"].ToString()) + "'");

                                    }//for
                                    oSTUpLoca.AppendLine("))");

                                    oCommand.CommandText = oSTUpLoca.ToString();
                                    // The rows come back into oDTSelectCobranca, the one table
                                    // shared by the three sections; each section reads into it
                                    // again before matching.
                                    oAco.GenericReadSql(ref oDTSelectCobranca, oCommand, "Ttitulo", ref oErro, true);

                                    if (oDTSelectCobranca.Rows.Count > 0)
                                    {
                                        oSTUpLoca.Clear();
                                        for (int i = 0; i < oDTLidoCrl.Rows.Count; i++)
                                        {
                                            // This second match runs in memory against the rows
                                            // the query returned.
                                            drSelect = TituloLido(oDTSelectCobranca, oDTLidoCrl.Rows[i], oTelaBanco._sCodBanco == "341", Aux);

                                            // Exactly one match is updated and reported with "S-";
                                            // several matches are reported as ambiguous and left
                                            // unchanged; none is reported with "F-". The database
                                            // is changed only for single matches.
                                            if (drSelect.Length == 1)
                                            {
                                                // The number passed to UpdateTitulo is the stored
                                                // one from drSelect, not the file's, so the
                                                // statement names the database's exact form (with
                                                // zeros for Itaú); date, values and payment date
                                                // come from the file.
                                                oSTUpLoca.AppendLine(CommandCobranca.UpdateTitulo(drSelect[0]["NRO_TITULO_FINANCEIRO"].ToString(), oDTLidoCrl.Rows[i]["DTA_VENCIMENTO"].ToString(), Convert.ToDecimal(oDTLidoCrl.Rows[i]["VLR_TITULO"].ToString()), Convert.ToDecimal(oDTLidoCrl.Rows[i]["VLR_PAGAMENTO"].ToString()), oDTLidoCrl.Rows[i]["DTA_PAGAMENTO"].ToString()));
                                                oSTConcat.AppendLine("S-Titulo Quitado: " + oDTLidoCrl.Rows[i]["NRO_TITULO_FINANCEIRO"].ToString() + " Vencimento: " + oData.SToC(oDTLidoCrl.Rows[i]["DTA_VENCIMENTO"].ToString()) + " Valor :" + Aux.FormatDec(oDTLidoCrl.Rows[i]["VLR_TITULO"].ToString(), 2, false));
                                            }
                                            else if (drSelect.Length > 1)
                                            {
                                                oSTConcat.AppendLine("Foi Encontrado Mais de um Titulo para: " + oDTLidoCrl.Rows[i]["NRO_TITULO_FINANCEIRO"].ToString() + " Vencimento: " + oData.SToC(oDTLidoCrl.Rows[i]["DTA_VENCIMENTO"].ToString()) + " Valor :" + Aux.FormatDec(oDTLidoCrl.Rows[i]["VLR_TITULO"].ToString(), 2, false));
                                            }
                                            else
                                            {
                                                oSTConcat.AppendLine("F-Titulo: " + oDTLidoCrl.Rows[i]["NRO_TITULO_FINANCEIRO"].ToString() + " Vencimento: " + oData.SToC(oDTLidoCrl.Rows[i]["DTA_VENCIMENTO"].ToString()) + " Valor :" + Aux.FormatDec(oDTLidoCrl.Rows[i]["VLR_TITULO"].ToString(), 2, false));
                                            }

                                        }//for

                                        // The updates gathered for every single-matched title go
                                        // out as one batch; if none matched singly, nothing is run
                                        // and a message says no title was found.
                                        if (oSTUpLoca.ToString() != "")
                                        {
                                            oCommand.CommandText = oSTUpLoca.ToString();
                                            oAco.GenericExecSqlNonQuery(oCommand, false, false, true, true);
                                        }
                                        else
                                        {
                                            MessageBox.Show(_oTela, "Não Foi Possível Achar Titulo no Banco de Dados Para esse Arquivo de Remessa!", "Atenção (Título)", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                                        }
                                    }
                                    else
                                    {
                                        // When the query found no candidate at all, every paid
                                        // title is listed as failed under a single heading, with
                                        // no update sent.
                                        oSTConcat.AppendLine("F-Titulo(s) Quitado(s): ");
                                        for (int i = 0; i < oDTLidoCrl.Rows.Count; i++)
                                        {
                                            oSTConcat.AppendLine(oDTLidoCrl.Rows[i]["NRO_TITULO_FINANCEIRO"].ToString() + " Vencimento: " + oData.SToC(oDTLidoCrl.Rows[i]["DTA_VENCIMENTO"].ToString()) + " Valor :" + Aux.FormatDec(oDTLidoCrl.Rows[i]["VLR_TITULO"].ToString(), 2, false));
                                        }
                                    }//else if (oDTSelectCobranca.Rows.Count > 0)
                                }//if (oDTLidoCrl.Rows.Count > 0)

                                // Same flow as the paid section, filled only by 341 occurrence 02.
                                // The match marks the title with "R" through UpdateTituloBolRem
                                // and passes no payment data.
                                if (oDTRegistrados.Rows.Count > 0) // Verifica Registrados
                                {
                                    oShowAlert.lblMSG.Text = "Verificando Registrados";
                                    oShowAlert.Refresh();
                                    oShowAlert.lblMSG.Refresh();

                                    oSTUpLoca.Clear();
                                    oSTUpLoca.AppendLine(CommandCobranca.SelectTitBol());
                                    oSTUpLoca.AppendLine(" AND (");
                                    for (int i = 0; i < oDTRegistrados.Rows.Count; i++)
                                    {
                                        if (i > 0)
                                            oSTUpLoca.Append(") or ");

                                        if (oTelaBanco._sCodBanco == "341")
                                        {
                                            oSTUpLoca.AppendLine("( ( NRO_TITULO_FINANCEIRO = '" + SqlTexto(oDTRegistrados.Rows[i]["NRO_TITULO_FINANCEIRO"].ToString()) + "' OR " +
                                            " NRO_TITULO_FINANCEIRO = '0' + '" + SqlTexto(oDTRegistrados.Rows[i]["NRO_TITULO_FINANCEIRO"].ToString()) + "' OR " +
                                            " RIGHT((REPLICATE('0',8) + NRO_TITULO_FINANCEIRO), 9) = '0' + '" + SqlTexto(oDTRegistrados.Rows[i]["NRO_TITULO_FINANCEIRO"].ToString()) + "' OR " +
                                            " RIGHT((REPLICATE('0',8) + NRO_TITULO_FINANCEIRO), 8) = '0' + '" + SqlTexto(oDTRegistrados.Rows[i]["NRO_TITULO_FINANCEIRO"].ToString()) + "') " +
                                            " AND DTA_VENCIMENTO = '" + SqlTexto(oDTRegistrados.Rows[i]["DTA_VENCIMENTO"].ToString()) + "'");
                                        }
                                        else
                                            oSTUpLoca.AppendLine("(NRO_TITULO_FINANCEIRO = '" + SqlTexto(oDTRegistrados.Rows[i]["NRO_TITULO_FINANCEIRO"].ToString()) + "'  AND DTA_VENCIMENTO = '" + SqlTexto(oDTRegistrados.Rows[i]["DTA_VENCIMENTO"].ToString()) + "'");

                                    }//for
                                    oSTUpLoca.AppendLine("))");

                                    oCommand.CommandText = oSTUpLoca.ToString();
                                    oAco.GenericReadSql(ref oDTSelectCobranca, oCommand, "Ttitulo", ref oErro, true);

                                    if (oDTSelectCobranca.Rows.Count > 0)
                                    {
                                        oSTUpLoca.Clear();
                                        for (int i = 0; i < oDTRegistrados.Rows.Count; i++)
                                        {
                                            // The same in-memory match as for paid titles; the
                                            // registered table has VLR_TITULO, which the Select
                                            // filter needs.
                                            drSelect = TituloLido(oDTSelectCobranca, oDTRegistrados.Rows[i], oTelaBanco._sCodBanco == "341", Aux);

                                            if (drSelect.Length == 1)
                                            {
                                                oSTUpLoca.AppendLine(CommandCobranca.UpdateTituloBolRem(drSelect[0]["NRO_TITULO_FINANCEIRO"].ToString(), oDTRegistrados.Rows[i]["DTA_VENCIMENTO"].ToString(), Convert.ToDecimal(oDTRegistrados.Rows[i]["VLR_TITULO"].ToString()), "R", String.Empty));
                                                oSTConcat.AppendLine("S-Titulo Registrado: " + oDTRegistrados.Rows[i]["NRO_TITULO_FINANCEIRO"].ToString() + " Vencimento: " + oData.SToC(oDTRegistrados.Rows[i]["DTA_VENCIMENTO"].ToString()) + " Valor :" + Aux.FormatDec(oDTRegistrados.Rows[i]["VLR_TITULO"].ToString(), 2, false));
                                            }
                                            else if (drSelect.Length > 1)
                                            {
                                                oSTConcat.AppendLine("Foi Encontrado Mais de um Titulo para: " + oDTRegistrados.Rows[i]["NRO_TITULO_FINANCEIRO"].ToString() + " Vencimento: " + oData.SToC(oDTRegistrados.Rows[i]["DTA_VENCIMENTO"].ToString()) + " Valor :" + Aux.FormatDec(oDTRegistrados.Rows[i]["VLR_TITULO"].ToString(), 2, false));
                                            }
                                            else
                                            {
                                                oSTConcat.AppendLine("F-Titulo: " + oDTRegistrados.Rows[i]["NRO_TITULO_FINANCEIRO"].ToString() + " Vencimento: " + oData.SToC(oDTRegistrados.Rows[i]["DTA_VENCIMENTO"].ToString()) + " Valor :" + Aux.FormatDec(oDTRegistrados.Rows[i]["VLR_TITULO"].ToString(), 2, false));
                                            }

                                        }//for

                                        // Unlike the paid section, an empty batch here shows no
                                        // message; the failures are already in the report.
                                        if (oSTUpLoca.ToString() != "")
                                        {
                                            oCommand.CommandText = oSTUpLoca.ToString();
                                            oAco.GenericExecSqlNonQuery(oCommand, false, false, true, true);
                                        }
                                    }
                                    else
                                    {
                                        oSTConcat.AppendLine("F-Titulo(s) Regitrado(s): ");
                                        for (int i = 0; i < oDTRegistrados.Rows.Count; i++)
                                        {
                                            oSTConcat.AppendLine(oDTRegistrados.Rows[i]["NRO_TITULO_FINANCEIRO"].ToString() + " Vencimento: " + oData.SToC(oDTRegistrados.Rows[i]["DTA_VENCIMENTO"].ToString()) + " Valor :" + Aux.FormatDec(oDTRegistrados.Rows[i]["VLR_TITULO"].ToString(), 2, false));
                                        }
                                    }//else if (oDTSelectCobranca.Rows.Count > 0)
                                }//if (oDTRegistrados.Rows.Count > 0))

                                // Filled only by 341 occurrence 03. A single match is marked with
                                // "N" through UpdateTituloBolRem, and the report lines add the
                                // client name and the rejection text read from the file.
                                if (oDTRejeitados.Rows.Count > 0) // Verifica Rejeitados
                                {
                                    oShowAlert.lblMSG.Text = "Verificando Rejeitados";
                                    oShowAlert.Refresh();
                                    oShowAlert.lblMSG.Refresh();

                                    oSTUpLoca.Clear();
                                    oSTUpLoca.AppendLine(CommandCobranca.SelectTitBol());
                                    oSTUpLoca.AppendLine(" AND (");
                                    for (int i = 0; i < oDTRejeitados.Rows.Count; i++)
                                    {
                                        if (i > 0)
                                            oSTUpLoca.Append(") or ");
                                        if (oTelaBanco._sCodBanco == "341")
                                        {
                                            oSTUpLoca.AppendLine("( ( NRO_TITULO_FINANCEIRO = '" + SqlTexto(oDTRejeitados.Rows[i]["NRO_TITULO_FINANCEIRO"].ToString()) + "' OR " +
                                            " NRO_TITULO_FINANCEIRO = '0' + '" + SqlTexto(oDTRejeitados.Rows[i]["NRO_TITULO_FINANCEIRO"].ToString()) + "' OR " +
                                            " RIGHT((REPLICATE('0',8) + NRO_TITULO_FINANCEIRO), 9) = '0' + '" + SqlTexto(oDTRejeitados.Rows[i]["NRO_TITULO_FINANCEIRO"].ToString()) + "' OR " +
                                            " RIGHT((REPLICATE('0',8) + NRO_TITULO_FINANCEIRO), 8) = '0' + '" + SqlTexto(oDTRejeitados.Rows[i]["NRO_TITULO_FINANCEIRO"].ToString()) + "') " +
                                            " AND DTA_VENCIMENTO = '" + SqlTexto(oDTRejeitados.Rows[i]["DTA_VENCIMENTO"].ToString()) + "'");
                                        }
                                        else
                                        oSTUpLoca.AppendLine("(NRO_TITULO_FINANCEIRO = '" + SqlTexto(oDTRejeitados.Rows[i]["NRO_TITULO_FINANCEIRO"].ToString()) + "'  AND DTA_VENCIMENTO = '" + SqlTexto(oDTRejeitados.Rows[i]["DTA_VENCIMENTO"].ToString()) + "'");

                                    }//for
                                    oSTUpLoca.AppendLine("))");

                                    oCommand.CommandText = oSTUpLoca.ToString();
                                    oAco.GenericReadSql(ref oDTSelectCobranca, oCommand, "Ttitulo", ref oErro, true);

                                    if (oDTSelectCobranca.Rows.Count > 0)
                                    {
                                        oSTUpLoca.Clear();
                                        for (int i = 0; i < oDTRejeitados.Rows.Count; i++)
                                        {
                                            drSelect = TituloLido(oDTSelectCobranca, oDTRejeitados.Rows[i], oTelaBanco._sCodBanco == "341", Aux);

                                            if (drSelect.Length == 1)
                                            {
                                                // The status letter passed here is "N", against "R"
                                                // for registered titles; the empty last argument
                                                // matches the registered call.
                                                oSTUpLoca.AppendLine(CommandCobranca.UpdateTituloBolRem(drSelect[0]["NRO_TITULO_FINANCEIRO"].ToString(), oDTRejeitados.Rows[i]["DTA_VENCIMENTO"].ToString(), Convert.ToDecimal(oDTRejeitados.Rows[i]["VLR_TITULO"].ToString()), "N", String.Empty));
                                                oSTConcat.AppendLine("S-Titulo Rejeitado: " + oDTRejeitados.Rows[i]["NRO_TITULO_FINANCEIRO"].ToString() + " Cliente: " + oDTRejeitados.Rows[i]["NOME_FANTASIA"].ToString() + " Vencimento: " + oData.SToC(oDTRejeitados.Rows[i]["DTA_VENCIMENTO"].ToString()) + " Valor :" + Aux.FormatDec(oDTRejeitados.Rows[i]["VLR_TITULO"].ToString(), 2, false) + " - " + oDTRejeitados.Rows[i]["COD_REJEICAO"].ToString());
                                            }
                                            else if (drSelect.Length > 1)
                                            {
                                                oSTConcat.AppendLine("Foi Encontrado Mais de um Titulo para: " + oDTRejeitados.Rows[i]["NRO_TITULO_FINANCEIRO"].ToString() + " Vencimento: " + oData.SToC(oDTRejeitados.Rows[i]["DTA_VENCIMENTO"].ToString()) + " Valor :" + Aux.FormatDec(oDTRejeitados.Rows[i]["VLR_TITULO"].ToString(), 2, false) + " - " + oDTRejeitados.Rows[i]["COD_REJEICAO"].ToString());
                                            }
                                            else
                                            {
                                                oSTConcat.AppendLine("F-Titulo Rejeitado: " + oDTRejeitados.Rows[i]["NRO_TITULO_FINANCEIRO"].ToString() + " Cliente: " + oDTRejeitados.Rows[i]["NOME_FANTASIA"].ToString() + " Vencimento: " + oData.SToC(oDTRejeitados.Rows[i]["DTA_VENCIMENTO"].ToString()) + " Valor :" + Aux.FormatDec(oDTRejeitados.Rows[i]["VLR_TITULO"].ToString(), 2, false) + " - " + oDTRejeitados.Rows[i]["COD_REJEICAO"].ToString());
                                            }

                                        }//for

                                        if (oSTUpLoca.ToString() != "")
                                        {
                                            oCommand.CommandText = oSTUpLoca.ToString();
                                            oAco.GenericExecSqlNonQuery(oCommand, false, false, true, true);
                                        }
                                    }
                                    else
                                    {
                                        // With no candidate in the database, every rejected title
                                        // is listed as failed, each with its rejection text.
                                        oSTConcat.AppendLine("F-Titulo(s) Rejeitado(s): ");
                                        for (int i = 0; i < oDTRejeitados.Rows.Count; i++)
                                        {
                                            oSTConcat.AppendLine(oDTRejeitados.Rows[i]["NRO_TITULO_FINANCEIRO"].ToString() + " Vencimento: " + oData.SToC(oDTRejeitados.Rows[i]["DTA_VENCIMENTO"].ToString()) + " Valor :" + Aux.FormatDec(oDTRejeitados.Rows[i]["VLR_TITULO"].ToString(), 2, false) + " - " + oDTRejeitados.Rows[i]["COD_REJEICAO"].ToString());

                                        }
                                    }//else if (oDTSelectCobranca.Rows.Count > 0)
                                }//if (oDTRejeitados.Rows.Count > 0)

                                // The report is written only when some line was added. That
                                // happens only if a table has rows, which also set _bComRetorno
                                // and gave sArqCon a path.
                                if (oSTConcat.ToString() != "")
                                {
                                    // OpenOrCreate is used, but the file was deleted above, so the
                                    // report always starts empty; it is written in the system
                                    // default encoding like the files read.
                                    StreamWriter _StreamWriter = new StreamWriter(new FileStream(sArqCon, FileMode.OpenOrCreate), Encoding.Default);
                                    _StreamWriter.WriteLine(oSTConcat.ToString());
                                    _StreamWriter.Close();
                                    _StreamWriter.Dispose();
                                    oSTConcat.Clear();

                                    // Opens the report in the program the shell associates with
                                    // .txt files.
                                    if (_bComRetorno && File.Exists(sArqCon))
                                        System.Diagnostics.Process.Start(sArqCon);
                                }//(oSTConcat.ToString() != "")))

                                // Reached when the file held no usable title for either layout;
                                // the alert is closed first so the message box is not hidden
                                // behind it.
                                if (oDTLidoCrl.Rows.Count == 0 && oDTRegistrados.Rows.Count == 0 && oDTRejeitados.Rows.Count == 0)
                                {
                                    Auxiliar.FechaShow(ref oShowAlert);
                                    MessageBox.Show(_oTela, "Não Existe Titulos no Arquivo Para Quitação, Regsitro ou Rejeição!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                                }
                                else if ((oDTLidoCrl.Rows.Count > 0 || oDTRegistrados.Rows.Count > 0 || oDTRejeitados.Rows.Count > 0) && _bComRetorno && !File.Exists(sArqCon))
                                {
                                    Auxiliar.FechaShow(ref oShowAlert);
                                    MessageBox.Show(_oTela, "Não Foi Encontrado Titulo No Banco de Dados!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                                }
                            }//if (File.Exists(oFD.FileName))
                            else
                            {
                                Auxiliar.FechaShow(ref oShowAlert);
                                MessageBox.Show(_oTela, "Arquivo Não Encontrado!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                            }
                        }//if (!oTelaBanco._bF9)
                        // Closes the alert on the normal path; the finally block closes it again
                        // so an exception does not leave it open.
                        Auxiliar.FechaShow(ref oShowAlert);
                    }
                    catch (Exception oException)
                    {
                        // Only the message is kept, prefixed with "Controle.Receber"; the caller
                        // gets a new exception without the original stack trace or inner
                        // exception.
                        throw new Exception("Controle.Receber \n" + oException.Message);
                    }
                    finally
                    {
                        Auxiliar.FechaShow(ref oShowAlert);
                        // The bank form is created once per call and disposed here on every path
                        // of "Receber", including the early return for an unknown bank.
                        oTelaBanco.Dispose();
                    }
                    break;
            }//switch (sResult)
        }//public void Controle
    }//class ControlCobranca

}//namespace Clientes_Cobranca
