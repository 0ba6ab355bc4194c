/*
 * Turns pipe-delimited request files into Invoicy web-service calls and writes each outcome to a
 * response file. ProcessNFe_S reads the ID, B and XMLINVOICY records to send the embedded NF-e
 * under a replacement number. ProcessNFe_X reads the ID record to void a number range. Both pass
 * their result structure to RespostaAC from a finally block. RespostaAC chooses the response
 * layout from the class-level sAcao and gets its status and processing codes from
 * VerificarStatusGNe, which also branches on sAcao. RetornaNumero converts number text to a
 * decimal.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using Auxiliares;
using ClassNota;



partial class clsInvoicyIntegrador
    {

    #region "Transmisao"

        /// <summary>
        /// Sends the NF-e built from the XMLINVOICY record, numbered with the ID record's final
        /// number, and writes the outcome to sFileR. Returns an empty string unless the ID numbers
        /// are missing, an exception occurs or the file has no lines; a rejected send still returns
        /// empty, with its details going only into sFileR.
        /// </summary>
        private string ProcessNFe_S(string sFile, string sFileR)
        {
            SMessages oSms = new SMessages();

            ClassPublicas.strEnvio pStruct = new ClassPublicas.strEnvio();
            ClassPublicas.strResposta pRetorno = new ClassPublicas.strResposta();


            string[] sFileLines = null;
            string sFileLine = "";

            string sResult_Ret = "";
            string sLine = "";

            bool bResult_Ret = false;



            //Verificando Arquivo
            onDisplayLogTarefa("      Verificando Arquivo");

            // ReadAllLines throws when the file is missing, and this call sits outside the try, so
            // the exception reaches the caller and no response file is written.
            sFileLines = System.IO.File.ReadAllLines(sFile, System.Text.Encoding.GetEncoding(EncodingFile));

            // An empty file skips the whole try/finally, so no response file is written and only
            // the message below is returned.
            if (sFileLines != null && sFileLines.Count() > 0)
                {

                //Alimentando Dados da NFe para Envio
                onDisplayLogTarefa("      Alimentando Dados da NFe para Envio");

                pStruct = new ClassPublicas.strEnvio();
                pRetorno = new ClassPublicas.strResposta();
                try
                    {

                    pStruct.sCodInt = "I";
                    pStruct.sDscInt = "Invoicy WS";


                    foreach (var sFileLine_IN in sFileLines)
                        {

                        sFileLine = sFileLine_IN.TrimEnd(' ');

                        if (sFileLine != string.Empty)
                            {

                            // The first pipe field names the record type, and lines of any other
                            // type are ignored. Fields are indexed from zero, so a line with too
                            // few fields throws IndexOutOfRangeException, which is caught below as
                            // status -999999.
                            sLine = (sFileLine.Split('|')[0] ?? "").Trim();
                            switch (sLine)
                                {
                                case "ID":
                                    // ID layout is field 3 for the initial number, field 4 for the
                                    // series and an optional non-blank field 5 for the final
                                    // number; e.g. "ID|x|y|123|1|456" gives initial 123, series 1
                                    // and final 456.
                                    pStruct.sSerie = (sFileLine.Split('|')[4] ?? "").Trim();
                                    pStruct.sNumeroInicial = (sFileLine.Split('|')[3] ?? "").Trim();
                                    if (sFileLine.Split('|').Count() > 5)
                                        {
                                        if ((sFileLine.Split('|')[5] ?? "").Trim() != string.Empty)
                                            pStruct.sNumeroFinal = (sFileLine.Split('|')[5] ?? "").Trim();
                                        }
                                    break;
                                case "B":
                                    // In a B record, field 5 is taken as the model.
                                    pStruct.sModelo = (sFileLine.Split('|')[5] ?? "").Trim();
                                    break;
                                case "XMLINVOICY":
                                    pRetorno.sXMLInvoicy = (sFileLine.Split('|')[1] ?? "").Trim();
                                    // The XML is deserialized and its ide.nNF is set to
                                    // sNumeroFinal at this point, so the ID line must come before
                                    // the XMLINVOICY line; otherwise nNF gets whatever
                                    // sNumeroFinal held before.
                                    pStruct.oEnvio = clsInvoicy.GerarClasse<Invoicy.Envio>(pRetorno.sXMLInvoicy);
                                    (pStruct.oEnvio as Invoicy.Envio).ide.nNF = pStruct.sNumeroFinal;
                                    // The billing invoice number follows the note number: if its
                                    // trimmed value equals the initial number it becomes the final
                                    // number. For example, nFat "123" with initial 123 and final
                                    // 456 becomes "456", and any other value is kept.
                                    if ((pStruct.oEnvio as Invoicy.Envio).cobr != null && (pStruct.oEnvio as Invoicy.Envio).cobr.fat != null)
                                        {
                                        (pStruct.oEnvio as Invoicy.Envio).cobr.fat.nFat = ((pStruct.oEnvio as Invoicy.Envio).cobr.fat.nFat ?? "").Trim();
                                        if (
                                                    (pStruct.oEnvio as Invoicy.Envio).cobr.fat.nFat != string.Empty
                                                &&  (pStruct.oEnvio as Invoicy.Envio).cobr.fat.nFat == pStruct.sNumeroInicial
                                            )
                                                (pStruct.oEnvio as Invoicy.Envio).cobr.fat.nFat = pStruct.sNumeroFinal;
                                        }

                                    break;
                                }

                            }
                        }

                    // Uses an empty XML text when no XMLINVOICY record was read, so the response
                    // file gets an empty field.
                    pRetorno.sXMLInvoicy = pRetorno.sXMLInvoicy ?? "";
                    // Both numbers are required. A missing one sets status -555555 and skips
                    // sending, but the finally block still writes this status to the response
                    // file.
                    if (string.IsNullOrEmpty(pStruct.sNumeroFinal) || string.IsNullOrEmpty(pStruct.sNumeroInicial))
                        {
                        sResult_Ret = "Dados XML Origem, Invalido";
                        pRetorno.Status = "-555555";
                        pRetorno.Msg = sResult_Ret;
                        }


                    if (!string.IsNullOrEmpty(pStruct.sNumeroFinal) && !string.IsNullOrEmpty(pStruct.sNumeroInicial))
                        {

                        // Without an XMLINVOICY record, the literal "Substituicao" is stored as
                        // the XML text and oEnvio stays unset.
                        if (pRetorno.sXMLInvoicy == string.Empty) pRetorno.sXMLInvoicy = "Substituicao";

                        onDisplayLogTarefa("      Enviando NFe (Substituicao) nnF " + pStruct.sNumeroFinal + " de " + pStruct.sNumeroInicial);

                        oSms = new SMessages();

                        bool bResult = false;

                        // Calls the EnviarNFe standard function with both structures by ref;
                        // pRetorno is then read by RetornoOk here and by RespostaAC in the finally
                        // block.
                        bResult_Ret = clsInvoicy.Executar_FuncoesPadrao(formTela, clsEnum.ToDescriptionFromEnum(clsInvoicy.enumFuncoesPadroes.EnviarNFe), "1", ref pStruct, ref pRetorno);
                        // Success needs both the call and RetornoOk, and the short-circuit skips
                        // RetornoOk when the call already failed.
                        bResult_Ret = bResult_Ret && clsInvoicy.WS.RetornoOk(ref pRetorno);

                        // Printing is offered only when the XML and PDF paths are set and both
                        // files exist.
                        bResult = bResult_Ret && !string.IsNullOrEmpty(pRetorno.sFileXML) && !string.IsNullOrEmpty(pRetorno.sFilePDF) && File.Exists(pRetorno.sFileXML) && File.Exists(pRetorno.sFilePDF);
                        if (bResult_Ret && bResult)
                        {

                                // In connector integration mode with sConectorImprimir "S" no
                                // prompt appears. In every other case the user is asked, and OK
                                // opens the PDF through Process.Start with its associated program.
                                if (!ClassNota.clsInvoicy.IsConector(ClassNota.clsInvoicy._enumTipoIntegracao) || ClassNota.clsInvoicy.WS.oCfgInvoicy.sConectorImprimir != "S")
                                {
                                    if (oSms.SvMsgBox("Atenção", pRetorno.SitDescricaoSefaz, MessageBoxIcon.Question, "OK;Cancel", "Imprimir;Cancelar", ref formTela, DialogResult.OK, ContentAlignment.MiddleCenter) == DialogResult.OK)
                                        System.Diagnostics.Process.Start(pRetorno.sFilePDF);

                                }
                        }
                        }



                    }
                catch (Exception pErr)
                    {
                    // Any exception becomes status -999999 with its message, and the full
                    // exception text is returned. bResult_Ret keeps the value it held, and the
                    // finally block writes the response unless Status is "*".
                    pRetorno.Status = "-999999";
                    pRetorno.Msg = pErr.Message;
                    sResult_Ret = pErr.ToString();
                    }
                finally
                    {
                    //INTEG. COM RETORNO
                    if (pRetorno.Status != "*") RespostaAC(bResult_Ret, sFileR, pRetorno);
                    }
                }
                

            //Não foi Possível ler Arquivo, ou Conteúdo Inválido !
            else
                sResult_Ret = "Não foi Possível ler Arquivo, ou Conteúdo Inválido !";


            // Holds error text only; success and service-side failures return an empty string.
            return sResult_Ret;
            #endregion
            }

    #region "Inutilizacao"

    /// <summary>
    /// Reads the ID record of sFile, requests inutilização of the number range through the ADM
    /// function, and writes the outcome to sFileR. Returns the same kinds of text as ProcessNFe_S.
    /// </summary>
    private string ProcessNFe_X(string sFile, string sFileR)
        {
        ClassPublicas.strEnvio pStruct = new ClassPublicas.strEnvio();
        ClassPublicas.strResposta pRetorno = new ClassPublicas.strResposta();


        string[] sFileLines = null;
        string sFileLine = "";
        string sFileLine_Tmp = "";

        string sResult_Ret = "";

        bool bResult_Ret = false;



        //Verificando Arquivo
        onDisplayLogTarefa("      Verificando Arquivo");

        sFileLines = System.IO.File.ReadAllLines(sFile, System.Text.Encoding.GetEncoding(EncodingFile));

        if (sFileLines != null && sFileLines.Count() > 0)
            {

            //Alimentando Dados da NFe para Envio
            onDisplayLogTarefa("      Alimentando Dados da NFe para Envio");

            pStruct = new ClassPublicas.strEnvio();
            pRetorno = new ClassPublicas.strResposta();
            try
                {

                pStruct.sCodInt = "I";
                pStruct.sDscInt = "Invoicy WS";

                foreach (var sFileLine_IN in sFileLines)
                    {

                    sFileLine = sFileLine_IN.TrimEnd(' ');

                    if (sFileLine != string.Empty)
                        {

                        sFileLine_Tmp = (sFileLine.Split('|')[0] ?? "").Trim();
                        // Only ID records matter here. If several appear, the last one wins,
                        // because each resets the numbers and the series.
                        if (sFileLine_Tmp == "ID")
                            {
                            pStruct.sNumeroInicial = (sFileLine.Split('|')[3] ?? "").Trim();
                            pStruct.sNumeroFinal = "";
                            pStruct.sSerie = (sFileLine.Split('|')[4] ?? "").Trim();

                            if (sFileLine.Split('|').Count() > 5)
                                {
                                if ((sFileLine.Split('|')[5] ?? "").Trim() != string.Empty)
                                    pStruct.sNumeroFinal = (sFileLine.Split('|')[5] ?? "").Trim();
                                }

                            // A single number is voided when field 5 is absent or blank; e.g.
                            // "ID|x|y|123|1" gives the range 123 to 123. A fixed justification
                            // text is always sent.
                            if (pStruct.sNumeroFinal == string.Empty) pStruct.sNumeroFinal = pStruct.sNumeroInicial;

                            pStruct.sJustificativa = "Inutilizado pelo PDV. Solicitado pelo Usuario do Sistema.";

                            }

                        }
                    }

                // sNumeroInicial may still be null when no ID line exists; in that case nothing
                // is sent.
                if (!string.IsNullOrEmpty(pStruct.sNumeroInicial))
                    {

                    // The log shows one number when both ends match, and otherwise a range such as
                    // "De 123 Até 456".
                    onDisplayLogTarefa("      Inutilizar NFe " + ((pStruct.sNumeroFinal == pStruct.sNumeroInicial) ? pStruct.sNumeroInicial : "De " + pStruct.sNumeroInicial + " Até " + pStruct.sNumeroFinal ));

                    SMessages oSms = new SMessages();

                    // Success requires both the Inutilizacao ADM call and RetornoOk, as in
                    // ProcessNFe_S.
                    bResult_Ret = clsInvoicy.Executar_ADM(formTela, clsEnum.ToDescriptionFromEnum(clsInvoicy.enum_ADM.Inutilizacao), "1", ref pStruct, ref pRetorno);
                    bResult_Ret = bResult_Ret && clsInvoicy.WS.RetornoOk(ref pRetorno);


                    }

                }
            catch (Exception pErr)
                {
                // Uses the same error handling and finally-written response as ProcessNFe_S.
                pRetorno.Status = "-999999";
                pRetorno.Msg = pErr.Message;
                sResult_Ret = pErr.ToString();
                }
            finally
                {
                //INTEG. COM RETORNO
                if (pRetorno.Status != "*") RespostaAC(bResult_Ret, sFileR, pRetorno);
                }
            }
            //Não foi Possível ler Arquivo, ou Conteúdo Inválido !
        else
            sResult_Ret = "Não foi Possível ler Arquivo, ou Conteúdo Inválido !";

        // Empty unless an exception occurred or the file had no lines.
        return sResult_Ret;

        }
        #endregion

    #region "Retorno"

    /// <summary>
    /// Overwrites sFile with the response records for the current action. sAcao decides the leading
    /// records, and an ERR block always closes the file.
    /// </summary>
    private void RespostaAC(bool bResult, string sFile, ClassPublicas.strResposta oStrResposta)
        {

        List<string> sFileRetWriteLine = new List<string>();


        string sNfeStatus = "";
        string sNfeProcessamento = "";
        // Status and processing codes are computed once from bResult and sAcao, before the layout
        // switch.
        VerificarStatusGNe(oStrResposta, bResult, ref sNfeStatus, ref sNfeProcessamento);



        // sAcao "4" writes the ID and EVE records, and every other action writes the ID, NFE and
        // XMLINVOICY records.
        switch (sAcao)
            {

            case "4":

                // Fields are zero-padded: the company code to 4, the number to 9 and the series to
                // 3. For example, "12", "345" and "1" give "0012", "000000345" and "001". PadLeft
                // never shortens longer values.
                sFileRetWriteLine.Add("ID|" + sEmpCodigo.PadLeft(4, '0') + "|" + (oStrResposta.sNumeroInicial ?? "").PadLeft(9, '0') + "|" + (oStrResposta.sSerie ?? "").PadLeft(3, '0') + "|");
                // The third event field joins sEveCodigo, the access key and sEvenSeq converted by
                // IXROVELStrToInt, with no separator between them.
                sFileRetWriteLine.Add("EVE|" + sEvenSeq + "|" + sNfeProcessamento + "|" + sEveCodigo + oStrResposta.sChave + Publicas.objAUX.IXROVELStrToInt(sEvenSeq) + "|" + oStrResposta.sProtocolo + "|" + oStrResposta.SitCodigoSefaz + "|" + oStrResposta.SitDescricaoSefaz + "|");
                break;

            default:
                // Concat leaves an empty field after the action, so for action "S" the line reads
                // "ID|S||code|description|".
                sFileRetWriteLine.Add(string.Concat(("ID|" + sAcao + "|") , "|", oStrResposta.CodigoInvoicy, "|", oStrResposta.DescricaoInvoicy, "|"));

                // The extra "|" argument makes the NFE line end in "||".
                sFileRetWriteLine.Add(string.Concat("NFE|" + oStrResposta.sChave + 
                                                 "|" + sEmpCodigo.PadLeft(4, '0') + 
                                                 "|" + (oStrResposta.sNumeroInicial ?? "").PadLeft(9, '0') + 
                                                 "|" + (oStrResposta.sSerie ?? "").PadLeft(3, '0') + 
                                                 "|" + sNfeStatus + "|" + sNfeProcessamento + 
                                                 "|" + oStrResposta.SitCodigoSefaz + 
                                                 "|" + oStrResposta.SitDescricaoSefaz + 
                                                 "|" + oStrResposta.sProtocolo + "|", "|"));

                sFileRetWriteLine.Add("XMLINVOICY|" + oStrResposta.sXMLInvoicy + "|");
                break;
            }

        // A failed result lists the Invoicy description and the message, each on its own ERR line
        // when non-empty. A success writes a single empty "ERR||" record.
        if (bResult == false)
            {
            if (!string.IsNullOrEmpty(oStrResposta.DescricaoInvoicy)) sFileRetWriteLine.Add("ERR|" + oStrResposta.DescricaoInvoicy + "|");

            if (!string.IsNullOrEmpty(oStrResposta.Msg)) sFileRetWriteLine.Add("ERR|" + oStrResposta.Msg + "|");
            }
        else
            sFileRetWriteLine.Add("ERR||");

        // WriteAllLines replaces any existing file and writes UTF-8, not the EncodingFile encoding
        // used to read the request.
        System.IO.File.WriteAllLines(sFile, sFileRetWriteLine.ToArray());

        }
        #endregion


    #region "Conversores"

    /// <summary>
    /// Parses number text into a decimal and returns 0 on any parse failure.
    /// </summary>
    private decimal RetornaNumero(string sNumero, int iDecimal = 2)
        {

        // A null input becomes the zero text that FormatDec builds with iDecimal places; iDecimal
        // has no other use.
        sNumero = (sNumero ?? Publicas.objAUX.FormatDec("0", iDecimal, true)).Trim();
        // Dots become commas before Convert.ToDecimal, which parses with the current culture.
        // "12.50" therefore reads as 12.50 only where the culture's decimal separator is a comma.
        sNumero = sNumero.Replace(".", ",");

        try
            {
            return System.Convert.ToDecimal(sNumero);
            }
        catch (Exception)
            {
            return 0.00m;
            }

        }

    /// <summary>
    /// Produces the status and processing codes written in the response file.
    /// </summary>
    private void VerificarStatusGNe(ClassPublicas.strResposta oStrResposta, bool bResult, ref string sNfeStatus, ref string sNfeProcessamento)
        {

        // The defaults are "3"/"P" on success and "6"/"N" on failure.
        if (bResult)
            {
            sNfeStatus = "3";
            sNfeProcessamento = "P";
            }
        else
            {
            sNfeStatus = "6";
            sNfeProcessamento = "N";
            }


        // Action overrides apply only on success: "4" and "X" give "2"/"P", and "C" gives "1"/"C".
        // A failure keeps "6"/"N" for every action, and other actions such as "S" keep "3"/"P" on
        // success.
        switch (sAcao)
            {
            case "4":
            case "X":
                sNfeStatus = (bResult) ? "2" : sNfeStatus;
                sNfeProcessamento = (bResult) ? "P" : sNfeProcessamento;
                break;

            case "C"://cancelar
                sNfeStatus = (bResult) ? "1" : sNfeStatus;
                sNfeProcessamento = (bResult) ? "C" : sNfeProcessamento;
                break;
            }
        }

    #endregion

    }
