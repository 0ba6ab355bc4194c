using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using System.Xml.Serialization;
using Auxiliares;
using ClassNota;
using IoFile = System.IO.File;

partial class clsInvoicyIntegrador
{
    /// <summary>
    /// Turns the file at sFile into one send request, submits it, and reports through RespostaAC
    /// using sFileR. Returns an empty string when nothing throws. Returns the full exception text
    /// when parsing or sending throws inside the try. Returns a fixed message when the file has no
    /// lines. A file whose ID line leaves the number empty is parsed but never sent, and the
    /// finally block still reports it with bOkExecute false.
    /// </summary>
    private string ProcessNFe_E(string sFile, string sFileR)
    {
        // Only the catch block and the empty-file branch assign sRet, so an empty return means no
        // exception was caught.
        string sRet = "";
        SMessages msg;
        string[] arRetorno;
        // Both are replaced with fresh instances once the file is known to have lines. They are
        // declared here so the catch and finally blocks can reach strReturn.
        ClassNota.ClassPublicas.strEnvio strEnv = default(ClassPublicas.strEnvio);
        ClassNota.ClassPublicas.strResposta strReturn = default(ClassPublicas.strResposta);
        string sRefLinha = "";
        // Holds the trimmed text of the line being parsed. It lives outside the loop so the catch
        // block can append the exact line that was being processed when an exception occurred.
        string sAux2 = "";
        // The finally block reads this flag. It stays false unless the preview was accepted, the
        // send ran and the return was judged correct, so any exception before that point reports a
        // failure.
        bool bOkExecute = false;
        // Only controls whether the user is offered to open the PDF; it does not affect what
        // RespostaAC receives.
        bool bPDFFound = false;

        // Progress text goes through onDisplayLogTarefa, which is also used below to announce the
        // send with the note number.
        onDisplayLogTarefa("      Verificando Arquivo");
        // The read sits outside the try, so an unreadable file or an unknown encoding name throws
        // straight to the caller, and RespostaAC is not reached for that file.
        arRetorno = IoFile.ReadAllLines(sFile, Encoding.GetEncoding(EncodingFile));
        // ReadAllLines gives an empty array for an empty file rather than null, so an empty file
        // takes the else branch and returns the fixed message.
        if (arRetorno != null && arRetorno.Count() > 0)
        {

            // From here on, every line of the file is mapped onto the request object before
            // anything is sent.
            onDisplayLogTarefa("      Alimentando Dados da NFe para Envio");
            strEnv = new ClassNota.ClassPublicas.strEnvio();
            strReturn = new ClassNota.ClassPublicas.strResposta();
            // The root request and its ide, emit, dest and total.ICMStot parts are created up
            // front, so the cases that fill them can assign without null checks. The transp, cobr,
            // pag, infAdic, exporta and infIntermed parts are created only when their own records
            // appear.
            strEnv.oEnvio = new ClassNota.Invoicy.Envio();
            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).ide = new ClassNota.Invoicy.EnvioIde();
            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).emit = new ClassNota.Invoicy.EnvioEmit();
            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).dest = new ClassNota.Invoicy.EnvioDest();
            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).total = new ClassNota.Invoicy.EnvioTotal();
            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).total.ICMStot = new ClassNota.Invoicy.EnvioTotalICMStot();
            // The try covers both parsing and sending. A line with fewer fields than its case
            // indexes throws IndexOutOfRangeException, and the catch reports it together with that
            // line.
            try
            {
                // **** dados internos 
                strEnv.sCodInt = "I";
                // These two fixed values identify the integration on the envelope that
                // Executar_FuncoesPadrao receives.
                strEnv.sDscInt = "Invoicy WS";
                // *********** VARIAVEIS ESPECIFICAS E GLOBAIS ********** 

                ClassNota.Invoicy.EnvioAutXMLItem[] _objAutXML = null;
                // B13 and B20J records both append to this array, so references of both kinds keep
                // their order from the file. The array is only attached to ide.NFRef after the
                // loop.
                ClassNota.Invoicy.EnvioIdeNFRefItem[] _objNFRef = null;
                ClassNota.Invoicy.EnvioDetItem[] _objDet = null;
                ClassNota.Invoicy.EnvioDetItemProdRastroRastroItem[] _objRastroRastro = null;
                ClassNota.Invoicy.EnvioDetItemProdMed[] _objMed = null;
                ClassNota.Invoicy.EnvioDetItemProdMedMedItem[] _objMedMed = null;
                // Volumes, installments and payments are attached to the request again after every
                // append. Array.Resize allocates a new array, so the object graph must be pointed
                // at the newest one each time.
                ClassNota.Invoicy.EnvioTranspVolItem[] _objVol = null;
                ClassNota.Invoicy.EnvioCobrDupDupItem[] _objDupDup = null;
                ClassNota.Invoicy.EnvioPagItem[] _objDetPag = null;
                // dVlrTotalNF comes from the W02 total and dVlrTotalPagto is the sum of every Y03
                // payment. After the loop, if ID gave no change, the NF total is positive and
                // payments exceed it, the difference becomes vTroco. For example, a total of 95.50
                // and payments of 100.00 give a change of 4.50.
                decimal dVlrTotalNF = 0;
                decimal dVlrTotalPagto = 0;

                string sInfAdProd = "";

                // *********** for que esta lendo as inforamçoes e jogando para o prop da classe
                foreach (string sLinha in arRetorno)
                {
                    // Only trailing spaces are removed. A line made only of spaces becomes empty
                    // and is skipped, while fields inside a line keep their inner spacing.
                    sAux2 = sLinha.TrimEnd(' '); if (sAux2 == string.Empty) continue;
                    // The tag is the first field, trimmed. Case labels match exactly and are case
                    // sensitive, so tags such as "C02a" and "N10D" must use that casing. A tag
                    // with no matching case is ignored because the switch has no default branch.
                    sRefLinha = (sAux2.Split('|')[0] ?? "").Trim();
                    switch (sRefLinha)
                    {

                        #region ID SERIE ... GERAR VARIAVEIS DE TROCA E GORJETA
                        // The ID record gives the number (column 3) and series (column 4). Start
                        // and end numbers are the same because one file yields one note. The
                        // number also decides later whether the note is sent at all.
                        case "ID":
                            //** Identificacao
                            strEnv.sSerie = (sAux2.Split('|')[4] ?? "").Trim();
                            // An empty column 3 leaves sNumeroInicial empty, and the send block
                            // after the loop is then skipped.
                            strEnv.sNumeroInicial = (sAux2.Split('|')[3] ?? "").Trim();
                            strEnv.sNumeroFinal = strEnv.sNumeroInicial;
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).vTroco = RetornaNumero((sAux2.Split('|')[18] ?? "").Trim().Replace(".", ","), 2);
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).vTrocoSpecified = ((ClassNota.Invoicy.Envio)strEnv.oEnvio).vTroco > 0;
                            // With the XmlSerializer Specified pattern, a false flag leaves the
                            // element out of the XML. A change of zero is therefore omitted, which
                            // the post-loop calculation can later replace.
                            break;
                        #endregion

                        #region B IDE
                        // The B record fills identification. It reuses the series and number taken
                        // from ID, so ID must come first or ide.serie and ide.nNF receive empty
                        // strings. B must also precede B10A.
                        case "B":
                            //** Identificacao
                            strEnv.sModelo = (sAux2.Split('|')[5] ?? "").Trim();
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).ide.cUF = clsEnum.ToEnumFromXmlAttrName<ClassNota.Invoicy.EnvioIdeCUF>(sAux2.Split('|')[1]);
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).ide.cNF = (sAux2.Split('|')[2] ?? "").Trim();
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).ide.natOp = (sAux2.Split('|')[3] ?? "").Trim();
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).ide.mod = clsEnum.ToEnumFromXmlAttrName<ClassNota.Invoicy.EnvioIdeMod>(strEnv.sModelo);
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).ide.modSpecified = true;
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).ide.serie = strEnv.sSerie;
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).ide.nNF = strEnv.sNumeroInicial;
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).ide.dhEmi = Publicas.objDATA.SToDT((sAux2.Split('|')[8] ?? "").Trim().Replace("-", ""));
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).ide.dhSaiEnt = Publicas.objDATA.SToDT((sAux2.Split('|')[9] ?? "").Trim().Replace("-", "") + " 00:00:00");
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).ide.dhSaiEntSpecified = true;
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).ide.tpNf = clsEnum.ToEnumFromXmlAttrName<ClassNota.Invoicy.EnvioIdeTpNf>(sAux2.Split('|')[10]);
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).ide.cMunFg = (sAux2.Split('|')[11] ?? "").Trim();
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).ide.tpImp = clsEnum.ToEnumFromXmlAttrName<ClassNota.Invoicy.EnvioIdeTpImp>(sAux2.Split('|')[12]);
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).ide.tpEmis = clsEnum.ToEnumFromXmlAttrName<ClassNota.Invoicy.EnvioIdeTpEmis>(sAux2.Split('|')[13]);
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).ide.tpAmb = clsEnum.ToEnumFromXmlAttrName<ClassNota.Invoicy.EnvioIdeTpAmb>(sAux2.Split('|')[15]);
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).ide.finNFe = clsEnum.ToEnumFromXmlAttrName<ClassNota.Invoicy.EnvioIdeFinNFe>(sAux2.Split('|')[16]);
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).ide.fusoHorario = (sAux2.Split('|')[19] ?? "").Trim();
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).ide.idDest = clsEnum.ToEnumFromXmlAttrName<ClassNota.Invoicy.EnvioIdeIdDest>(sAux2.Split('|')[20]);
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).ide.indFinal = clsEnum.ToEnumFromXmlAttrName<ClassNota.Invoicy.EnvioIdeIndFinal>(sAux2.Split('|')[21]);
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).ide.indPres = clsEnum.ToEnumFromXmlAttrName<ClassNota.Invoicy.EnvioIdeIndPres>(sAux2.Split('|')[22]);
                            // The intermediary indicator is optional. Its Specified flag is only
                            // set when column 23 has text. The test uses the untrimmed text, so a
                            // field holding only spaces still counts as present.
                            if ((sAux2.Split('|')[23] ?? "") != string.Empty)
                            {
                                ((ClassNota.Invoicy.Envio)strEnv.oEnvio).ide.indIntermed = clsEnum.ToEnumFromXmlAttrName<ClassNota.Invoicy.EnvioIdeIndIntermed>(sAux2.Split('|')[23]);
                                ((ClassNota.Invoicy.Envio)strEnv.oEnvio).ide.indIntermedSpecified = true;
                            }

                            break;
                        #endregion

                        #region B10A
                        // B10A adds the exit time. It formats the date that B stored back to text
                        // with DToS, appends a space and the time from column 1, then parses the
                        // result again, so it only works after a B line.
                        case "B10A":
                            //** Identificacao
                            string sAux1 = Publicas.objDATA.DToS(((ClassNota.Invoicy.Envio)strEnv.oEnvio).ide.dhSaiEnt);
                            // For example, if column 1 holds 14:30:00, the string becomes the DToS
                            // text of the stored date, a space, then 14:30:00, and the midnight
                            // time from B is replaced.
                            sAux1 += " " + (sAux2.Split('|')[1] ?? "").Trim();
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).ide.dhSaiEnt = Publicas.objDATA.SToDT(sAux1);
                            break;
                        #endregion

                        #region B13
                        // The B13 record references another electronic note by its access key.
                        // Each line adds one reference.
                        case "B13":
                            // Array.Resize on a null reference creates a new array of the
                            // requested length. That is how the first reference is added; later
                            // lines grow the array by one.
                            Array.Resize(ref _objNFRef, _objNFRef == null ? 1 : (_objNFRef.Count() + 1));
                            _objNFRef[_objNFRef.Count() - 1] = new ClassNota.Invoicy.EnvioIdeNFRefItem();
                            _objNFRef[_objNFRef.Count() - 1].refNFe = (sAux2.Split('|')[1] ?? "").Trim();

                            break;
                        #endregion

                        #region B20J
                        // The B20J record references a fiscal printer coupon. The model, printer
                        // number and counter come from columns 1 to 3 of the same line.
                        case "B20J":
                            Array.Resize(ref _objNFRef, _objNFRef == null ? 1 : (_objNFRef.Count() + 1));
                            _objNFRef[_objNFRef.Count() - 1] = new ClassNota.Invoicy.EnvioIdeNFRefItem();
                            _objNFRef[_objNFRef.Count() - 1].mod_refECF = clsEnum.ToEnumFromXmlAttrName<ClassNota.Invoicy.EnvioIdeNFRefItemMod_refECF>(sAux2.Split('|')[1]);
                            // The model would be dropped from the XML without this flag, since it
                            // is a value type governed by Specified.
                            _objNFRef[_objNFRef.Count() - 1].mod_refECFSpecified = true;
                            _objNFRef[_objNFRef.Count() - 1].nECF_refECF = (sAux2.Split('|')[2] ?? "").Trim();
                            _objNFRef[_objNFRef.Count() - 1].nCOO_refECF = (sAux2.Split('|')[3] ?? "").Trim();

                            break;
                        #endregion

                        #region C EMITENTE
                        // The C record holds the issuer's name, trade name, state registration and
                        // tax regime (column 7). Columns 4 to 6 are not read.
                        case "C":
                            //** Identificacao
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).emit.xNome = (sAux2.Split('|')[1] ?? "").Trim();
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).emit.xFant = (sAux2.Split('|')[2] ?? "").Trim();
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).emit.IE = (sAux2.Split('|')[3] ?? "").Trim();
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).emit.CRT = clsEnum.ToEnumFromXmlAttrName<ClassNota.Invoicy.EnvioEmitCRT>(sAux2.Split('|')[7]);
                            break;
                        #endregion

                        #region C02 / C02A
                        // Both tag spellings take the same path. The document number in column 1
                        // decides whether it is written as CPF or CNPJ.
                        case "C02": case "C02a":
                            sAux1 = (sAux2.Split('|')[1] ?? "").Trim();
                            // The choice is made by length alone: 11 characters or fewer means
                            // CPF, otherwise CNPJ. An 11-digit value becomes CPF_emit and a
                            // 14-digit value becomes CNPJ_emit. Punctuation is not stripped here,
                            // so it counts toward the length.
                            if (sAux1.Count() <= 11)
                                ((ClassNota.Invoicy.Envio)strEnv.oEnvio).emit.ItemElementName = ClassNota.Invoicy.ItemChoiceType.CPF_emit;
                            else
                                ((ClassNota.Invoicy.Envio)strEnv.oEnvio).emit.ItemElementName = ClassNota.Invoicy.ItemChoiceType.CNPJ_emit;

                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).emit.Item = sAux1;
                            break;
                        #endregion

                        #region C05 ENDERECO EMITENTE
                        // Each C05 line replaces the whole issuer address. The state goes through
                        // ToEnumFromString rather than the XML-attribute lookup used for most
                        // enums.
                        case "C05":
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).emit.enderEmit = new ClassNota.Invoicy.EnvioEmitEnderEmit();
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).emit.enderEmit.xLgr = (sAux2.Split('|')[1] ?? "").Trim();
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).emit.enderEmit.nro = (sAux2.Split('|')[2] ?? "").Trim();
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).emit.enderEmit.xCpl = (sAux2.Split('|')[3] ?? "").Trim();
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).emit.enderEmit.xBairro = (sAux2.Split('|')[4] ?? "").Trim();
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).emit.enderEmit.cMun = (sAux2.Split('|')[5] ?? "").Trim();
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).emit.enderEmit.xMun = (sAux2.Split('|')[6] ?? "").Trim();
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).emit.enderEmit.UF = clsEnum.ToEnumFromString<ClassNota.Invoicy.EnvioEmitEnderEmitUF>(sAux2.Split('|')[7]);
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).emit.enderEmit.CEP = (sAux2.Split('|')[8] ?? "").Trim();
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).emit.enderEmit.cPais = (sAux2.Split('|')[9] ?? "").Trim();
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).emit.enderEmit.xPais = (sAux2.Split('|')[10] ?? "").Trim();
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).emit.enderEmit.fone = (sAux2.Split('|')[11] ?? "").Trim();
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).emit.enderEmit.fax = (sAux2.Split('|')[12] ?? "").Trim();
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).emit.enderEmit.Email = (sAux2.Split('|')[13] ?? "").Trim();
                            break;
                        #endregion

                        #region E DESTINATARIO/REMETENTE
                        // The E record covers the recipient. It creates the address part if needed
                        // because it stores the e-mail there, which lets E and E05 appear in
                        // either order.
                        case "E":
                            //** Identificacao
                            if (((ClassNota.Invoicy.Envio)strEnv.oEnvio).dest.enderDest == null)
                                ((ClassNota.Invoicy.Envio)strEnv.oEnvio).dest.enderDest = new ClassNota.Invoicy.EnvioDestEnderDest();

                            // An IE of "isento" in any letter case is sent as an empty string. Any
                            // other value passes through unchanged.
                            sAux1 = (sAux2.Split('|')[2] ?? "").Trim();
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).dest.xNome_dest = (sAux2.Split('|')[1] ?? "").Trim();
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).dest.IE_dest = sAux1.ToLower() == "isento" ? "" : sAux1;
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).dest.enderDest.xEmail_dest = (sAux2.Split('|')[4] ?? "").Trim();
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).dest.indIEDest = clsEnum.ToEnumFromXmlAttrName<ClassNota.Invoicy.EnvioDestIndIEDest>(sAux2.Split('|')[5]);
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).dest.IM_dest = (sAux2.Split('|')[6] ?? "").Trim();
                            break;
                        #endregion

                        #region E02 / E03
                        // E02 and E03 both carry the recipient's document number. The same length
                        // rule as the issuer applies: 11 characters or fewer is CPF, otherwise
                        // CNPJ.
                        case "E02":
                        case "E03":
                            sAux1 = (sAux2.Split('|')[1] ?? "").Trim();
                            if (sAux1.Count() <= 11)
                                ((ClassNota.Invoicy.Envio)strEnv.oEnvio).dest.ItemElementName = ClassNota.Invoicy.ItemChoiceType1.CPF_dest;
                            else
                                ((ClassNota.Invoicy.Envio)strEnv.oEnvio).dest.ItemElementName = ClassNota.Invoicy.ItemChoiceType1.CNPJ_dest;

                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).dest.Item = sAux1;

                            break;
                        // E04 marks a foreign recipient. It replaces any CPF or CNPJ set by E02 or
                        // E03, because all three share the one Item field and its choice name.
                        case "E04":
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).dest.ItemElementName = ClassNota.Invoicy.ItemChoiceType1.idEstrangeiro;
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).dest.Item = (sAux2.Split('|')[1] ?? "").Trim();
                            break;
                        #endregion

                        #region E05
                        // The E05 record fills the recipient address. It reuses the address object
                        // E may already have created, so the e-mail E stored survives only if E05
                        // leaves column 12 empty.
                        case "E05":
                            if (((ClassNota.Invoicy.Envio)strEnv.oEnvio).dest.enderDest == null)
                                ((ClassNota.Invoicy.Envio)strEnv.oEnvio).dest.enderDest = new ClassNota.Invoicy.EnvioDestEnderDest();

                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).dest.enderDest.xLgr_dest = (sAux2.Split('|')[1] ?? "").Trim();
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).dest.enderDest.nro_dest = (sAux2.Split('|')[2] ?? "").Trim();
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).dest.enderDest.xCpl_dest = (sAux2.Split('|')[3] ?? "").Trim();
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).dest.enderDest.xBairro_dest = (sAux2.Split('|')[4] ?? "").Trim();
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).dest.enderDest.cMun_dest = (sAux2.Split('|')[5] ?? "").Trim();
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).dest.enderDest.xMun_dest = (sAux2.Split('|')[6] ?? "").Trim();
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).dest.enderDest.UF_dest = clsEnum.ToEnumFromString<ClassNota.Invoicy.EnvioDestEnderDestUF_dest>(sAux2.Split('|')[7]);
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).dest.enderDest.CEP_dest = (sAux2.Split('|')[8] ?? "").Trim();
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).dest.enderDest.cPais_dest = (sAux2.Split('|')[9] ?? "").Trim();
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).dest.enderDest.xPais_dest = (sAux2.Split('|')[10] ?? "").Trim();
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).dest.enderDest.fone_dest = (sAux2.Split('|')[11] ?? "").Trim();
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).dest.enderDest.xEmail_dest = (sAux2.Split('|')[12] ?? "").Trim();
                            break;
                        #endregion

                        #region H DET - DET - ICMS - PROLIT - INFORMACOES ADIC DO PROD
                        case "H":
                            sInfAdProd = (sAux2.Split('|')[1] ?? "").Trim();
                            break;
                        #endregion

                        #region I
                        case "I":
                            Array.Resize(ref _objDet, _objDet == null ? 1 : (_objDet.Count() + 1));
                            // Clearing these makes the next I26 and K lines start new lists for
                            // this product instead of extending the previous product's lists.
                            _objRastroRastro = null;
                            _objMed = null;
                            _objMedMed = null;
                            _objDet[_objDet.Count() - 1] = new ClassNota.Invoicy.EnvioDetItem();
                            _objDet[_objDet.Count() - 1].prod = new ClassNota.Invoicy.EnvioDetItemProd();
                            _objDet[_objDet.Count() - 1].imposto = new ClassNota.Invoicy.EnvioDetItemImposto();
                            _objDet[_objDet.Count() - 1].imposto.ICMS = new ClassNota.Invoicy.EnvioDetItemImpostoICMS();
                            _objDet[_objDet.Count() - 1].imposto.ICMSUFDest = new ClassNota.Invoicy.EnvioDetItemImpostoICMSUFDest();

                            // Comes from the most recent H line, which may belong to an earlier
                            // item when no new H line came before this one.
                            _objDet[_objDet.Count() - 1].infADProd = sInfAdProd;
                            _objDet[_objDet.Count() - 1].prod.cProd = (sAux2.Split('|')[1] ?? "").Trim();
                            _objDet[_objDet.Count() - 1].prod.cEAN = (sAux2.Split('|')[2] ?? "").Trim();
                            _objDet[_objDet.Count() - 1].prod.xProd = (sAux2.Split('|')[3] ?? "").Trim();
                            _objDet[_objDet.Count() - 1].prod.NCM = (sAux2.Split('|')[4] ?? "").Trim();
                            _objDet[_objDet.Count() - 1].prod.EXTIPI = (sAux2.Split('|')[5] ?? "").Trim();
                            // Column 6 is not read; CFOP comes from column 7.
                            _objDet[_objDet.Count() - 1].prod.CFOP = (sAux2.Split('|')[7] ?? "").Trim();
                            _objDet[_objDet.Count() - 1].prod.uCOM = (sAux2.Split('|')[8] ?? "").Trim();
                            // Quantities use 4 as the second argument, unit prices 10 and the
                            // product value 2, matching the precision of each field.
                            _objDet[_objDet.Count() - 1].prod.qCOM = RetornaNumero((sAux2.Split('|')[9] ?? "").Trim().Replace(".", ","), 4);
                            _objDet[_objDet.Count() - 1].prod.vUnCom = RetornaNumero((sAux2.Split('|')[10] ?? "").Trim().Replace(".", ","), 10);
                            _objDet[_objDet.Count() - 1].prod.vProd = RetornaNumero((sAux2.Split('|')[11] ?? "").Trim().Replace(".", ","), 2);
                            _objDet[_objDet.Count() - 1].prod.cEANTrib = (sAux2.Split('|')[12] ?? "").Trim();
                            _objDet[_objDet.Count() - 1].prod.uTrib = (sAux2.Split('|')[13] ?? "").Trim();
                            _objDet[_objDet.Count() - 1].prod.qTrib = RetornaNumero((sAux2.Split('|')[14] ?? "").Trim().Replace(".", ","), 4);
                            _objDet[_objDet.Count() - 1].prod.vUnTrib = RetornaNumero((sAux2.Split('|')[15] ?? "").Trim().Replace(".", ","), 10);
                            // Each optional amount is flagged as present only when positive, so a
                            // zero freight, insurance or discount leaves its element out of the
                            // XML.
                            _objDet[_objDet.Count() - 1].prod.vUnTribSpecified = _objDet[_objDet.Count() - 1].prod.vUnTrib > 0;
                            _objDet[_objDet.Count() - 1].prod.vFrete = RetornaNumero((sAux2.Split('|')[16] ?? "").Trim().Replace(".", ","), 2);
                            _objDet[_objDet.Count() - 1].prod.vFreteSpecified = _objDet[_objDet.Count() - 1].prod.vFrete > 0;
                            _objDet[_objDet.Count() - 1].prod.vSeg = RetornaNumero((sAux2.Split('|')[17] ?? "").Trim().Replace(".", ","), 2);
                            _objDet[_objDet.Count() - 1].prod.vSegSpecified = _objDet[_objDet.Count() - 1].prod.vSeg > 0;
                            _objDet[_objDet.Count() - 1].prod.vDesc = RetornaNumero((sAux2.Split('|')[18] ?? "").Trim().Replace(".", ","), 2);
                            _objDet[_objDet.Count() - 1].prod.vDescSpecified = _objDet[_objDet.Count() - 1].prod.vDesc > 0;
                            _objDet[_objDet.Count() - 1].prod.nTipoItem = clsEnum.ToEnumFromXmlAttrName<ClassNota.Invoicy.EnvioDetItemProdNTipoItem>(sAux2.Split('|')[19]);
                            _objDet[_objDet.Count() - 1].prod.dProd = clsEnum.ToEnumFromXmlAttrName<ClassNota.Invoicy.EnvioDetItemProdDProd>(sAux2.Split('|')[20]);
                            _objDet[_objDet.Count() - 1].prod.xPed_item = (sAux2.Split('|')[21] ?? "").Trim();
                            _objDet[_objDet.Count() - 1].prod.nItemPed = (sAux2.Split('|')[22] ?? "").Trim();
                            // vTotTrib is a string field. The number is parsed with 5 as the
                            // second argument, turned back into text, and any comma in that text
                            // becomes a dot.
                            if ((sAux2.Split('|')[23] ?? "") != string.Empty)
                                _objDet[_objDet.Count() - 1].imposto.vTotTrib = RetornaNumero((sAux2.Split('|')[23] ?? "").Trim().Replace(".", ","), 5).ToString().Replace(",", ".");

                            _objDet[_objDet.Count() - 1].prod.nFCI = (sAux2.Split('|')[24] ?? "").Trim();
                            // Column 25 is skipped between nFCI and CEST.
                            _objDet[_objDet.Count() - 1].prod.CEST = (sAux2.Split('|')[26] ?? "").Trim();
                            // Columns 27 to 34 fill the destination-state ICMS values, using 2 for
                            // amounts and 4 for percentages. None of them has its own Specified
                            // flag set here.
                            _objDet[_objDet.Count() - 1].imposto.ICMSUFDest.vBCUFDest = RetornaNumero((sAux2.Split('|')[27] ?? "").Trim().Replace(".", ","), 2);
                            _objDet[_objDet.Count() - 1].imposto.ICMSUFDest.pICMSUFDest = RetornaNumero((sAux2.Split('|')[28] ?? "").Trim().Replace(".", ","), 4);
                            _objDet[_objDet.Count() - 1].imposto.ICMSUFDest.pICMSInter = RetornaNumero((sAux2.Split('|')[29] ?? "").Trim().Replace(".", ","), 4);
                            _objDet[_objDet.Count() - 1].imposto.ICMSUFDest.pICMSInterPart = RetornaNumero((sAux2.Split('|')[30] ?? "").Trim().Replace(".", ","), 4);
                            _objDet[_objDet.Count() - 1].imposto.ICMSUFDest.vICMSUFDest = RetornaNumero((sAux2.Split('|')[31] ?? "").Trim().Replace(".", ","), 2);
                            _objDet[_objDet.Count() - 1].imposto.ICMSUFDest.vICMSUFRemet = RetornaNumero((sAux2.Split('|')[32] ?? "").Trim().Replace(".", ","), 2);
                            _objDet[_objDet.Count() - 1].imposto.ICMSUFDest.pFCPUFDest = RetornaNumero((sAux2.Split('|')[33] ?? "").Trim().Replace(".", ","), 4);
                            _objDet[_objDet.Count() - 1].imposto.ICMSUFDest.vFCPUFDest = RetornaNumero((sAux2.Split('|')[34] ?? "").Trim().Replace(".", ","), 2);
                            // The scale indicator is written only when column 35 has text.
                            // Otherwise its Specified flag stays false and the element is omitted.
                            if ((sAux2.Split('|')[35] ?? "") != string.Empty)
                            {
                                _objDet[_objDet.Count() - 1].prod.indEscala = clsEnum.ToEnumFromXmlAttrName<ClassNota.Invoicy.EnvioDetItemProdIndEscala>(sAux2.Split('|')[35]);
                                _objDet[_objDet.Count() - 1].prod.indEscalaSpecified = true;
                            }
                            _objDet[_objDet.Count() - 1].prod.CNPJFab = (sAux2.Split('|')[36] ?? "").Trim();
                            _objDet[_objDet.Count() - 1].prod.cBenef = (sAux2.Split('|')[37] ?? "").Trim();
                            // Only this field of the destination-state block is made optional by
                            // value; the others are always written.
                            _objDet[_objDet.Count() - 1].imposto.ICMSUFDest.vBCFCPUFDest = RetornaNumero((sAux2.Split('|')[38] ?? "").Trim().Replace(".", ","), 2);
                            _objDet[_objDet.Count() - 1].imposto.ICMSUFDest.vBCFCPUFDestSpecified = _objDet[_objDet.Count() - 1].imposto.ICMSUFDest.vBCFCPUFDest > 0;
                            // Every item is sent with GerarICMSST set to the fixed value _0 and
                            // flagged as present, whatever the file says.
                            _objDet[_objDet.Count() - 1].imposto.ICMS.GerarICMSST = ClassNota.Invoicy.EnvioDetItemImpostoICMSGerarICMSST._0;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.GerarICMSSTSpecified = true;
                            break;
                        #endregion

                        #region I17A
                        // I17A adds the item's other-expenses amount, omitted when not positive.
                        case "I17A":
                            _objDet[_objDet.Count() - 1].prod.vOutro_item = RetornaNumero((sAux2.Split('|')[1] ?? "").Trim().Replace(".", ","), 2);
                            _objDet[_objDet.Count() - 1].prod.vOutro_itemSpecified = _objDet[_objDet.Count() - 1].prod.vOutro_item > 0;


                            break;
                        #endregion

                        #region I17B
                        // I17B sets whether the item counts toward the note total, from column 1.
                        case "I17B":
                            _objDet[_objDet.Count() - 1].prod.indTot = clsEnum.ToEnumFromXmlAttrName<ClassNota.Invoicy.EnvioDetItemProdIndTot>(sAux2.Split('|')[1]);

                            break;
                        #endregion

                        #region I26
                        // Each I26 line adds one batch for the current item. Dates are read with
                        // SToD after dashes are removed.
                        case "I26":
                            Array.Resize(ref _objRastroRastro, _objRastroRastro == null ? 1 : (_objRastroRastro.Count() + 1));
                            _objRastroRastro[_objRastroRastro.Count() - 1] = new ClassNota.Invoicy.EnvioDetItemProdRastroRastroItem();
                            _objRastroRastro[_objRastroRastro.Count() - 1].nLote = (sAux2.Split('|')[1] ?? "").Trim();
                            _objRastroRastro[_objRastroRastro.Count() - 1].qLote = RetornaNumero((sAux2.Split('|')[2] ?? "").Trim().Replace(".", ","), 2);
                            _objRastroRastro[_objRastroRastro.Count() - 1].dFab = Publicas.objDATA.SToD((sAux2.Split('|')[3] ?? "").Trim().Replace("-", ""));
                            _objRastroRastro[_objRastroRastro.Count() - 1].dVal = Publicas.objDATA.SToD((sAux2.Split('|')[4] ?? "").Trim().Replace("-", ""));
                            _objRastroRastro[_objRastroRastro.Count() - 1].cAgreg = (sAux2.Split('|')[5] ?? "").Trim();
                            // The product is pointed at the array again after every append,
                            // because Array.Resize has just replaced it with a new array.
                            _objDet[_objDet.Count() - 1].prod.Rastro = _objRastroRastro;
                            break;
                        #endregion

                        #region K
                        case "K":
                            // Resizing to 1 keeps the wrapper at one element. The next line
                            // creates a new wrapper, but it receives the full accumulated medItem
                            // array, so earlier entries of this product are kept.
                            Array.Resize(ref _objMed, 1);
                            Array.Resize(ref _objMedMed, _objMedMed == null ? 1 : (_objMedMed.Count() + 1));
                            _objMed[0] = new ClassNota.Invoicy.EnvioDetItemProdMed();
                            _objMedMed[_objMedMed.Count() - 1] = new ClassNota.Invoicy.EnvioDetItemProdMedMedItem();
                            _objMedMed[_objMedMed.Count() - 1].vPMC = RetornaNumero((sAux2.Split('|')[5] ?? "").Trim().Replace(".", ","), 2);
                            _objMedMed[_objMedMed.Count() - 1].cProdANVISA = (sAux2.Split('|')[6] ?? "").Trim();
                            _objMedMed[_objMedMed.Count() - 1].xMotivoIsencao = (sAux2.Split('|')[7] ?? "").Trim();
                            _objMed[0].medItem = _objMedMed;
                            // The wrapper is attached to prod.Items, and it replaces whatever an
                            // earlier K line of the same item set there.
                            _objDet[_objDet.Count() - 1].prod.Items = _objMed;
                            break;
                        #endregion

                        #region MA01
                        // The MA01 record holds the returned IPI value and the return percentage.
                        // Each MA01 line replaces the item's whole impostoDevol.
                        case "MA01":
                            _objDet[_objDet.Count() - 1].impostoDevol = new ClassNota.Invoicy.EnvioDetItemImpostoDevol();
                            _objDet[_objDet.Count() - 1].impostoDevol.IPIDevol = new ClassNota.Invoicy.EnvioDetItemImpostoDevolIPIDevol();
                            _objDet[_objDet.Count() - 1].impostoDevol.IPIDevol.vIPIDevol = RetornaNumero((sAux2.Split('|')[1] ?? "").Trim().Replace(".", ","), 2);
                            _objDet[_objDet.Count() - 1].impostoDevol.pDevol = RetornaNumero((sAux2.Split('|')[2] ?? "").Trim().Replace(".", ","), 2);
                            break;
                        #endregion

                        #region N02 non
                        case "N02":
                            // Origin is kept as trimmed text, while CST and modBC are looked up as
                            // enums from the raw column.
                            _objDet[_objDet.Count() - 1].imposto.ICMS.orig = (sAux2.Split('|')[1] ?? "").Trim();
                            _objDet[_objDet.Count() - 1].imposto.ICMS.CST = clsEnum.ToEnumFromXmlAttrName<ClassNota.Invoicy.EnvioDetItemImpostoICMSCST>(sAux2.Split('|')[2]);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.modBC = clsEnum.ToEnumFromXmlAttrName<ClassNota.Invoicy.EnvioDetItemImpostoICMSModBC>(sAux2.Split('|')[3]);
                            // modBCSpecified is forced true, so the base mode is always written
                            // for this layout.
                            _objDet[_objDet.Count() - 1].imposto.ICMS.modBCSpecified = true;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vBC = RetornaNumero((sAux2.Split('|')[4] ?? "").Trim().Replace(".", ","), 2);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vBCSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.vBC > 0;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pICMS = RetornaNumero((sAux2.Split('|')[5] ?? "").Trim().Replace(".", ","), 4);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pICMSSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.pICMS > 0;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vICMS_icms = RetornaNumero((sAux2.Split('|')[6] ?? "").Trim().Replace(".", ","), 2);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vICMS_icmsSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.vICMS_icms > 0;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pFCP = RetornaNumero((sAux2.Split('|')[7] ?? "").Trim().Replace(".", ","), 4);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pFCPSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.pFCP > 0;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vFCP = RetornaNumero((sAux2.Split('|')[8] ?? "").Trim().Replace(".", ","), 2);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vFCPSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.vFCP > 0;
                            break;
                        #endregion

                        #region N03 st
                        // N03 has the same first six columns as N02, followed by the substitution
                        // block: mode, margin, reduction, base, rate and value. Then come the
                        // normal and substitution poverty-fund fields in columns 13 to 18.
                        case "N03":
                            _objDet[_objDet.Count() - 1].imposto.ICMS.orig = (sAux2.Split('|')[1] ?? "").Trim();
                            _objDet[_objDet.Count() - 1].imposto.ICMS.CST = clsEnum.ToEnumFromXmlAttrName<ClassNota.Invoicy.EnvioDetItemImpostoICMSCST>(sAux2.Split('|')[2]);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.modBC = clsEnum.ToEnumFromXmlAttrName<ClassNota.Invoicy.EnvioDetItemImpostoICMSModBC>(sAux2.Split('|')[3]);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.modBCSpecified = true;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vBC = RetornaNumero((sAux2.Split('|')[4] ?? "").Trim().Replace(".", ","), 2);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vBCSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.vBC > 0;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pICMS = RetornaNumero((sAux2.Split('|')[5] ?? "").Trim().Replace(".", ","), 4);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pICMSSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.pICMS > 0;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vICMS_icms = RetornaNumero((sAux2.Split('|')[6] ?? "").Trim().Replace(".", ","), 2);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vICMS_icmsSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.vICMS_icms > 0;
                            // The substitution base mode is always flagged present here. N05
                            // instead makes it optional.
                            _objDet[_objDet.Count() - 1].imposto.ICMS.modBCST = clsEnum.ToEnumFromXmlAttrName<ClassNota.Invoicy.EnvioDetItemImpostoICMSModBCST>(sAux2.Split('|')[7]);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.modBCSTSpecified = true;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pMVAST = RetornaNumero((sAux2.Split('|')[8] ?? "").Trim().Replace(".", ","), 4);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pMVASTSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.pMVAST > 0;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pRedBCST = RetornaNumero((sAux2.Split('|')[9] ?? "").Trim().Replace(".", ","), 4);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pRedBCSTSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.pRedBCST > 0;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vBCST = RetornaNumero((sAux2.Split('|')[10] ?? "").Trim().Replace(".", ","), 2);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vBCSTSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.vBCST > 0;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pICMSST = RetornaNumero((sAux2.Split('|')[11] ?? "").Trim().Replace(".", ","), 4);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pICMSSTSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.pICMSST > 0;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vICMSST_icms = RetornaNumero((sAux2.Split('|')[12] ?? "").Trim().Replace(".", ","), 2);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vICMSST_icmsSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.vICMSST_icms > 0;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vBCFCP = RetornaNumero((sAux2.Split('|')[13] ?? "").Trim().Replace(".", ","), 2);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vBCFCPSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.vBCFCP > 0;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pFCP = RetornaNumero((sAux2.Split('|')[14] ?? "").Trim().Replace(".", ","), 4);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pFCPSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.pFCP > 0;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vFCP = RetornaNumero((sAux2.Split('|')[15] ?? "").Trim().Replace(".", ","), 2);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vFCPSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.vFCP > 0;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vBCFCPST = RetornaNumero((sAux2.Split('|')[16] ?? "").Trim().Replace(".", ","), 2);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vBCFCPSTSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.vBCFCPST > 0;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pFCPST = RetornaNumero((sAux2.Split('|')[17] ?? "").Trim().Replace(".", ","), 4);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pFCPSTSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.pFCPST > 0;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vFCPST = RetornaNumero((sAux2.Split('|')[18] ?? "").Trim().Replace(".", ","), 2);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vFCPSTSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.vFCPST > 0;
                            break;
                        #endregion

                        #region N04 non
                        // N04 adds a base reduction in column 4, so base, rate and value shift to
                        // columns 5 to 7 compared with N02.
                        case "N04":
                            _objDet[_objDet.Count() - 1].imposto.ICMS.orig = (sAux2.Split('|')[1] ?? "").Trim();
                            _objDet[_objDet.Count() - 1].imposto.ICMS.CST = clsEnum.ToEnumFromXmlAttrName<ClassNota.Invoicy.EnvioDetItemImpostoICMSCST>(sAux2.Split('|')[2]);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.modBC = clsEnum.ToEnumFromXmlAttrName<ClassNota.Invoicy.EnvioDetItemImpostoICMSModBC>(sAux2.Split('|')[3]);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.modBCSpecified = true;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pRedBC = RetornaNumero((sAux2.Split('|')[4] ?? "").Trim().Replace(".", ","), 4);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pRedBCSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.pRedBC > 0;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vBC = RetornaNumero((sAux2.Split('|')[5] ?? "").Trim().Replace(".", ","), 2);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vBCSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.vBC > 0;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pICMS = RetornaNumero((sAux2.Split('|')[6] ?? "").Trim().Replace(".", ","), 4);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pICMSSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.pICMS > 0;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vICMS_icms = RetornaNumero((sAux2.Split('|')[7] ?? "").Trim().Replace(".", ","), 2);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vICMS_icmsSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.vICMS_icms > 0;
                            // The exempted ICMS amount and its reason are written only when the
                            // reason in column 9 has text. For example, a value in column 8 with
                            // an empty column 9 is ignored entirely.
                            if ((sAux2.Split('|')[9] ?? "") != string.Empty)
                            {
                                _objDet[_objDet.Count() - 1].imposto.ICMS.vICMSDeson = RetornaNumero((sAux2.Split('|')[8] ?? "").Trim().Replace(".", ","), 2);
                                _objDet[_objDet.Count() - 1].imposto.ICMS.vICMSDesonSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.vICMSDeson > 0;
                                _objDet[_objDet.Count() - 1].imposto.ICMS.motDesICMS = clsEnum.ToEnumFromXmlAttrName<ClassNota.Invoicy.EnvioDetItemImpostoICMSMotDesICMS>(sAux2.Split('|')[9]);
                                // Inside the block the reason flag also requires text after
                                // trimming. A reason made only of spaces enters the block but is
                                // still omitted.
                                _objDet[_objDet.Count() - 1].imposto.ICMS.motDesICMSSpecified = (sAux2.Split('|')[9] ?? "").Trim() != string.Empty;
                            }
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vBCFCP = RetornaNumero((sAux2.Split('|')[10] ?? "").Trim().Replace(".", ","), 2);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vBCFCPSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.vBCFCP > 0;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pFCP = RetornaNumero((sAux2.Split('|')[11] ?? "").Trim().Replace(".", ","), 4);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pFCPSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.pFCP > 0;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vFCP = RetornaNumero((sAux2.Split('|')[12] ?? "").Trim().Replace(".", ","), 2);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vFCPSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.vFCP > 0;
                            break;
                        #endregion

                        #region N05 scg
                        // N05 has no own base or rate, only substitution fields. Its substitution
                        // mode is optional and taken from column 3.
                        case "N05":
                            _objDet[_objDet.Count() - 1].imposto.ICMS.orig = (sAux2.Split('|')[1] ?? "").Trim();
                            _objDet[_objDet.Count() - 1].imposto.ICMS.CST = clsEnum.ToEnumFromXmlAttrName<ClassNota.Invoicy.EnvioDetItemImpostoICMSCST>(sAux2.Split('|')[2]);
                            if ((sAux2.Split('|')[3] ?? "") != string.Empty)
                            {
                                _objDet[_objDet.Count() - 1].imposto.ICMS.modBCST = clsEnum.ToEnumFromXmlAttrName<ClassNota.Invoicy.EnvioDetItemImpostoICMSModBCST>(sAux2.Split('|')[3]);
                                // Inside this block the test repeats the condition above, so the
                                // flag is always true here.
                                _objDet[_objDet.Count() - 1].imposto.ICMS.modBCSTSpecified = (sAux2.Split('|')[3] ?? "") != string.Empty;
                            }
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pMVAST = RetornaNumero((sAux2.Split('|')[4] ?? "").Trim().Replace(".", ","), 4);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pMVASTSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.pMVAST > 0;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pRedBCST = RetornaNumero((sAux2.Split('|')[5] ?? "").Trim().Replace(".", ","), 4);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pRedBCSTSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.pRedBCST > 0;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vBCST = RetornaNumero((sAux2.Split('|')[6] ?? "").Trim().Replace(".", ","), 2);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vBCSTSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.vBCST > 0;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pICMSST = RetornaNumero((sAux2.Split('|')[7] ?? "").Trim().Replace(".", ","), 4);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pICMSSTSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.pICMSST > 0;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vICMSST_icms = RetornaNumero((sAux2.Split('|')[8] ?? "").Trim().Replace(".", ","), 2);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vICMSST_icmsSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.vICMSST_icms > 0;
                            // Same gating as N04: the exempted amount in column 9 is kept only
                            // when the reason in column 10 is present.
                            if ((sAux2.Split('|')[10] ?? "") != string.Empty)
                            {
                                _objDet[_objDet.Count() - 1].imposto.ICMS.vICMSDeson = RetornaNumero((sAux2.Split('|')[9] ?? "").Trim().Replace(".", ","), 2);
                                _objDet[_objDet.Count() - 1].imposto.ICMS.vICMSDesonSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.vICMSDeson > 0;
                                _objDet[_objDet.Count() - 1].imposto.ICMS.motDesICMS = clsEnum.ToEnumFromXmlAttrName<ClassNota.Invoicy.EnvioDetItemImpostoICMSMotDesICMS>(sAux2.Split('|')[10]);
                                _objDet[_objDet.Count() - 1].imposto.ICMS.motDesICMSSpecified = (sAux2.Split('|')[10] ?? "").Trim() != string.Empty;
                            }
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vBCFCPST = RetornaNumero((sAux2.Split('|')[11] ?? "").Trim().Replace(".", ","), 2);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vBCFCPSTSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.vBCFCPST > 0;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pFCPST = RetornaNumero((sAux2.Split('|')[12] ?? "").Trim().Replace(".", ","), 4);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pFCPSTSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.pFCPST > 0;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vFCPST = RetornaNumero((sAux2.Split('|')[13] ?? "").Trim().Replace(".", ","), 2);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vFCPSTSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.vFCPST > 0;
                            break;
                        #endregion

                        #region N06 incd
                        // N06 carries only origin, CST and an optional exemption. Amount and
                        // reason are read from columns 3 and 4 only when column 4 has text.
                        case "N06":
                            _objDet[_objDet.Count() - 1].imposto.ICMS.orig = (sAux2.Split('|')[1] ?? "").Trim();
                            _objDet[_objDet.Count() - 1].imposto.ICMS.CST = clsEnum.ToEnumFromXmlAttrName<ClassNota.Invoicy.EnvioDetItemImpostoICMSCST>(sAux2.Split('|')[2]);
                            if ((sAux2.Split('|')[4] ?? "") != string.Empty)
                            {

                                _objDet[_objDet.Count() - 1].imposto.ICMS.vICMSDeson = RetornaNumero((sAux2.Split('|')[3] ?? "").Trim().Replace(".", ","), 2);
                                _objDet[_objDet.Count() - 1].imposto.ICMS.vICMSDesonSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.vICMSDeson > 0;
                                _objDet[_objDet.Count() - 1].imposto.ICMS.motDesICMS = clsEnum.ToEnumFromXmlAttrName<ClassNota.Invoicy.EnvioDetItemImpostoICMSMotDesICMS>(sAux2.Split('|')[4]);
                                _objDet[_objDet.Count() - 1].imposto.ICMS.motDesICMSSpecified = (sAux2.Split('|')[4] ?? "").Trim() != string.Empty;

                            }
                            break;
                        #endregion

                        #region N07
                        // N07 is laid out like N04 in columns 1 to 7 and then reads the operation
                        // value, the deferral percentage and the deferred amount. It also reads
                        // poverty-fund base, rate and value from columns 11 to 13.
                        case "N07":
                            _objDet[_objDet.Count() - 1].imposto.ICMS.orig = (sAux2.Split('|')[1] ?? "").Trim();
                            _objDet[_objDet.Count() - 1].imposto.ICMS.CST = clsEnum.ToEnumFromXmlAttrName<ClassNota.Invoicy.EnvioDetItemImpostoICMSCST>(sAux2.Split('|')[2]);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.modBC = clsEnum.ToEnumFromXmlAttrName<ClassNota.Invoicy.EnvioDetItemImpostoICMSModBC>(sAux2.Split('|')[3]);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.modBCSpecified = true;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pRedBC = RetornaNumero((sAux2.Split('|')[4] ?? "").Trim().Replace(".", ","), 4);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pRedBCSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.pRedBC > 0;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vBC = RetornaNumero((sAux2.Split('|')[5] ?? "").Trim().Replace(".", ","), 2);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vBCSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.vBC > 0;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pICMS = RetornaNumero((sAux2.Split('|')[6] ?? "").Trim().Replace(".", ","), 4);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pICMSSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.pICMS > 0;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vICMS_icms = RetornaNumero((sAux2.Split('|')[7] ?? "").Trim().Replace(".", ","), 2);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vICMS_icmsSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.vICMS_icms > 0;
                            // Each derived field keeps the positive-means-present rule, so a
                            // deferral of zero leaves its elements out.
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vICMSOp = RetornaNumero((sAux2.Split('|')[8] ?? "").Trim().Replace(".", ","), 2);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vICMSOpSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.vICMSOp > 0;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pDif = RetornaNumero((sAux2.Split('|')[9] ?? "").Trim().Replace(".", ","), 4);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pDifSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.pDif > 0;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vICMSDif = RetornaNumero((sAux2.Split('|')[10] ?? "").Trim().Replace(".", ","), 2);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vICMSDifSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.vICMSDif > 0;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vBCFCP = RetornaNumero((sAux2.Split('|')[11] ?? "").Trim().Replace(".", ","), 2);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vBCFCPSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.vBCFCP > 0;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pFCP = RetornaNumero((sAux2.Split('|')[12] ?? "").Trim().Replace(".", ","), 4);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pFCPSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.pFCP > 0;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vFCP = RetornaNumero((sAux2.Split('|')[13] ?? "").Trim().Replace(".", ","), 2);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vFCPSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.vFCP > 0;
                            // Columns 9 to 13 are parsed again here into the effective-base,
                            // effective-rate and substitute fields, with the same positive-value
                            // test for their flags.
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pRedBCEfet = RetornaNumero((sAux2.Split('|')[9] ?? "").Trim().Replace(".", ","), 4);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pRedBCEfetSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.pRedBCEfet > 0;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vBCEfet = RetornaNumero((sAux2.Split('|')[10] ?? "").Trim().Replace(".", ","), 2);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vBCEfetSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.vBCEfet > 0;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pICMSEfet = RetornaNumero((sAux2.Split('|')[11] ?? "").Trim().Replace(".", ","), 4);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pICMSEfetSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.pICMSEfet > 0;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vICMSEfet = RetornaNumero((sAux2.Split('|')[12] ?? "").Trim().Replace(".", ","), 2);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vICMSEfetSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.vICMSEfet > 0;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vICMSSubstituto = RetornaNumero((sAux2.Split('|')[13] ?? "").Trim().Replace(".", ","), 2);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vICMSSubstitutoSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.vICMSSubstituto > 0;
                            break;
                        #endregion

                        #region N08
                        // N08 stores values withheld earlier under substitution: base, amount,
                        // final-consumer rate and the withheld poverty-fund trio. The
                        // effective-value block after it is optional.
                        case "N08":
                            _objDet[_objDet.Count() - 1].imposto.ICMS.orig = (sAux2.Split('|')[1] ?? "").Trim();
                            _objDet[_objDet.Count() - 1].imposto.ICMS.CST = clsEnum.ToEnumFromXmlAttrName<ClassNota.Invoicy.EnvioDetItemImpostoICMSCST>(sAux2.Split('|')[2]);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vBCST = RetornaNumero((sAux2.Split('|')[3] ?? "").Trim().Replace(".", ","), 2);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vBCSTSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.vBCST > 0;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vICMSST_icms = RetornaNumero((sAux2.Split('|')[4] ?? "").Trim().Replace(".", ","), 2);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vICMSST_icmsSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.vICMSST_icms > 0;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pST = RetornaNumero((sAux2.Split('|')[5] ?? "").Trim().Replace(".", ","), 4);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pSTSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.pST > 0;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vBCFCPSTRet = RetornaNumero((sAux2.Split('|')[6] ?? "").Trim().Replace(".", ","), 2);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vBCFCPSTRetSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.vBCFCPSTRet > 0;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pFCPSTRet = RetornaNumero((sAux2.Split('|')[7] ?? "").Trim().Replace(".", ","), 4);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pFCPSTRetSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.pFCPSTRet > 0;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vFCPSTRet = RetornaNumero((sAux2.Split('|')[8] ?? "").Trim().Replace(".", ","), 2);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vFCPSTRetSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.vFCPSTRet > 0;
                            // The effective-value block is read only when the line splits into at
                            // least 11 fields, that is when more than ten separators follow the
                            // tag. Shorter lines leave those fields untouched.
                            if (sAux2.Split('|').Count() - 1 > 9)
                            {
                                _objDet[_objDet.Count() - 1].imposto.ICMS.pRedBCEfet = RetornaNumero((sAux2.Split('|')[9] ?? "").Trim().Replace(".", ","), 4);
                                _objDet[_objDet.Count() - 1].imposto.ICMS.pRedBCEfetSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.pRedBCEfet > 0;
                                _objDet[_objDet.Count() - 1].imposto.ICMS.vBCEfet = RetornaNumero((sAux2.Split('|')[10] ?? "").Trim().Replace(".", ","), 2);
                                _objDet[_objDet.Count() - 1].imposto.ICMS.vBCEfetSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.vBCEfet > 0;
                                _objDet[_objDet.Count() - 1].imposto.ICMS.pICMSEfet = RetornaNumero((sAux2.Split('|')[11] ?? "").Trim().Replace(".", ","), 4);
                                _objDet[_objDet.Count() - 1].imposto.ICMS.pICMSEfetSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.pICMSEfet > 0;
                                _objDet[_objDet.Count() - 1].imposto.ICMS.vICMSEfet = RetornaNumero((sAux2.Split('|')[12] ?? "").Trim().Replace(".", ","), 2);
                                _objDet[_objDet.Count() - 1].imposto.ICMS.vICMSEfetSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.vICMSEfet > 0;
                                _objDet[_objDet.Count() - 1].imposto.ICMS.vICMSSubstituto = RetornaNumero((sAux2.Split('|')[13] ?? "").Trim().Replace(".", ","), 2);
                                _objDet[_objDet.Count() - 1].imposto.ICMS.vICMSSubstitutoSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.vICMSSubstituto > 0;
                            }
                            break;
                        #endregion

                        #region N09
                        // N09 combines a reduced normal base with the substitution block. Columns
                        // 3 to 7 are the normal part and 8 to 13 the substitution part.
                        case "N09":
                            _objDet[_objDet.Count() - 1].imposto.ICMS.orig = (sAux2.Split('|')[1] ?? "").Trim();
                            _objDet[_objDet.Count() - 1].imposto.ICMS.CST = clsEnum.ToEnumFromXmlAttrName<ClassNota.Invoicy.EnvioDetItemImpostoICMSCST>(sAux2.Split('|')[2]);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.modBC = clsEnum.ToEnumFromXmlAttrName<ClassNota.Invoicy.EnvioDetItemImpostoICMSModBC>(sAux2.Split('|')[3]);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.modBCSpecified = true;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pRedBC = RetornaNumero((sAux2.Split('|')[4] ?? "").Trim().Replace(".", ","), 4);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pRedBCSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.pRedBC > 0;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vBC = RetornaNumero((sAux2.Split('|')[5] ?? "").Trim().Replace(".", ","), 2);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vBCSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.vBC > 0;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pICMS = RetornaNumero((sAux2.Split('|')[6] ?? "").Trim().Replace(".", ","), 4);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pICMSSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.pICMS > 0;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vICMS_icms = RetornaNumero((sAux2.Split('|')[7] ?? "").Trim().Replace(".", ","), 2);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vICMS_icmsSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.vICMS_icms > 0;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.modBCST = clsEnum.ToEnumFromXmlAttrName<ClassNota.Invoicy.EnvioDetItemImpostoICMSModBCST>(sAux2.Split('|')[8]);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.modBCSTSpecified = true;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pMVAST = RetornaNumero((sAux2.Split('|')[9] ?? "").Trim().Replace(".", ","), 4);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pMVASTSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.pMVAST > 0;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pRedBCST = RetornaNumero((sAux2.Split('|')[10] ?? "").Trim().Replace(".", ","), 4);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pRedBCSTSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.pRedBCST > 0;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vBCST = RetornaNumero((sAux2.Split('|')[11] ?? "").Trim().Replace(".", ","), 2);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vBCSTSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.vBCST > 0;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pICMSST = RetornaNumero((sAux2.Split('|')[12] ?? "").Trim().Replace(".", ","), 4);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pICMSSTSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.pICMSST > 0;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vICMSST_icms = RetornaNumero((sAux2.Split('|')[13] ?? "").Trim().Replace(".", ","), 2);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vICMSST_icmsSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.vICMSST_icms > 0;
                            // Exempted amount (column 14) and reason (column 15) are again only
                            // kept when the reason is present. The poverty-fund fields after the
                            // block are read regardless.
                            if ((sAux2.Split('|')[15] ?? "") != string.Empty)
                            {
                                _objDet[_objDet.Count() - 1].imposto.ICMS.vICMSDeson = RetornaNumero((sAux2.Split('|')[14] ?? "").Trim().Replace(".", ","), 2);
                                _objDet[_objDet.Count() - 1].imposto.ICMS.vICMSDesonSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.vICMSDeson > 0;
                                _objDet[_objDet.Count() - 1].imposto.ICMS.motDesICMS = clsEnum.ToEnumFromXmlAttrName<ClassNota.Invoicy.EnvioDetItemImpostoICMSMotDesICMS>(sAux2.Split('|')[15]);
                                _objDet[_objDet.Count() - 1].imposto.ICMS.motDesICMSSpecified = (sAux2.Split('|')[15] ?? "").Trim() != string.Empty;
                            }
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vBCFCP = RetornaNumero((sAux2.Split('|')[16] ?? "").Trim().Replace(".", ","), 2);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vBCFCPSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.vBCFCP > 0;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pFCP = RetornaNumero((sAux2.Split('|')[17] ?? "").Trim().Replace(".", ","), 4);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pFCPSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.pFCP > 0;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vFCP = RetornaNumero((sAux2.Split('|')[18] ?? "").Trim().Replace(".", ","), 2);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vFCPSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.vFCP > 0;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vBCFCPST = RetornaNumero((sAux2.Split('|')[19] ?? "").Trim().Replace(".", ","), 2);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vBCFCPSTSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.vBCFCPST > 0;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pFCPST = RetornaNumero((sAux2.Split('|')[20] ?? "").Trim().Replace(".", ","), 4);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pFCPSTSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.pFCPST > 0;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vFCPST = RetornaNumero((sAux2.Split('|')[21] ?? "").Trim().Replace(".", ","), 2);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vFCPSTSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.vFCPST > 0;
                            break;
                        #endregion

                        #region N10
                        // N10 reads the same 21 columns as N09, in the same positions, so both
                        // cases fill the same fields.
                        case "N10":
                            _objDet[_objDet.Count() - 1].imposto.ICMS.orig = (sAux2.Split('|')[1] ?? "").Trim();
                            _objDet[_objDet.Count() - 1].imposto.ICMS.CST = clsEnum.ToEnumFromXmlAttrName<ClassNota.Invoicy.EnvioDetItemImpostoICMSCST>(sAux2.Split('|')[2]);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.modBC = clsEnum.ToEnumFromXmlAttrName<ClassNota.Invoicy.EnvioDetItemImpostoICMSModBC>(sAux2.Split('|')[3]);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.modBCSpecified = true;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pRedBC = RetornaNumero((sAux2.Split('|')[4] ?? "").Trim().Replace(".", ","), 4);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pRedBCSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.pRedBC > 0;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vBC = RetornaNumero((sAux2.Split('|')[5] ?? "").Trim().Replace(".", ","), 2);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vBCSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.vBC > 0;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pICMS = RetornaNumero((sAux2.Split('|')[6] ?? "").Trim().Replace(".", ","), 4);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pICMSSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.pICMS > 0;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vICMS_icms = RetornaNumero((sAux2.Split('|')[7] ?? "").Trim().Replace(".", ","), 2);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vICMS_icmsSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.vICMS_icms > 0;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.modBCST = clsEnum.ToEnumFromXmlAttrName<ClassNota.Invoicy.EnvioDetItemImpostoICMSModBCST>(sAux2.Split('|')[8]);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.modBCSTSpecified = true;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pMVAST = RetornaNumero((sAux2.Split('|')[9] ?? "").Trim().Replace(".", ","), 4);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pMVASTSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.pMVAST > 0;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pRedBCST = RetornaNumero((sAux2.Split('|')[10] ?? "").Trim().Replace(".", ","), 4);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pRedBCSTSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.pRedBCST > 0;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vBCST = RetornaNumero((sAux2.Split('|')[11] ?? "").Trim().Replace(".", ","), 2);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vBCSTSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.vBCST > 0;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pICMSST = RetornaNumero((sAux2.Split('|')[12] ?? "").Trim().Replace(".", ","), 4);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pICMSSTSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.pICMSST > 0;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vICMSST_icms = RetornaNumero((sAux2.Split('|')[13] ?? "").Trim().Replace(".", ","), 2);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vICMSST_icmsSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.vICMSST_icms > 0;
                            if ((sAux2.Split('|')[15] ?? "") != string.Empty)
                            {
                                _objDet[_objDet.Count() - 1].imposto.ICMS.vICMSDeson = RetornaNumero((sAux2.Split('|')[14] ?? "").Trim().Replace(".", ","), 2);
                                _objDet[_objDet.Count() - 1].imposto.ICMS.vICMSDesonSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.vICMSDeson > 0;
                                _objDet[_objDet.Count() - 1].imposto.ICMS.motDesICMS = clsEnum.ToEnumFromXmlAttrName<ClassNota.Invoicy.EnvioDetItemImpostoICMSMotDesICMS>(sAux2.Split('|')[15]);
                                _objDet[_objDet.Count() - 1].imposto.ICMS.motDesICMSSpecified = (sAux2.Split('|')[15] ?? "").Trim() != string.Empty;
                            }
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vBCFCP = RetornaNumero((sAux2.Split('|')[16] ?? "").Trim().Replace(".", ","), 2);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vBCFCPSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.vBCFCP > 0;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pFCP = RetornaNumero((sAux2.Split('|')[17] ?? "").Trim().Replace(".", ","), 4);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pFCPSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.pFCP > 0;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vFCP = RetornaNumero((sAux2.Split('|')[18] ?? "").Trim().Replace(".", ","), 2);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vFCPSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.vFCP > 0;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vBCFCPST = RetornaNumero((sAux2.Split('|')[19] ?? "").Trim().Replace(".", ","), 2);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vBCFCPSTSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.vBCFCPST > 0;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pFCPST = RetornaNumero((sAux2.Split('|')[20] ?? "").Trim().Replace(".", ","), 4);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pFCPSTSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.pFCPST > 0;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vFCPST = RetornaNumero((sAux2.Split('|')[21] ?? "").Trim().Replace(".", ","), 2);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vFCPSTSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.vFCPST > 0;

                            break;
                        #endregion

                        #region N10C
                        // N10C holds the simplified-regime credit: a percentage in column 3 and an
                        // amount in column 4.
                        case "N10C":
                            _objDet[_objDet.Count() - 1].imposto.ICMS.orig = (sAux2.Split('|')[1] ?? "").Trim();
                            _objDet[_objDet.Count() - 1].imposto.ICMS.CST = clsEnum.ToEnumFromXmlAttrName<ClassNota.Invoicy.EnvioDetItemImpostoICMSCST>(sAux2.Split('|')[2]);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pCredSN = RetornaNumero((sAux2.Split('|')[3] ?? "").Trim().Replace(".", ","), 4);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pCredSNSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.pCredSN > 0;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vCredICMSSN = RetornaNumero((sAux2.Split('|')[4] ?? "").Trim().Replace(".", ","), 2);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vCredICMSSNSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.vCredICMSSN > 0;
                            break;
                        #endregion

                        #region N10d
                        // N10D only sets origin and CST; no amounts are written for this layout.
                        case "N10D":
                            _objDet[_objDet.Count() - 1].imposto.ICMS.orig = (sAux2.Split('|')[1] ?? "").Trim();
                            _objDet[_objDet.Count() - 1].imposto.ICMS.CST = clsEnum.ToEnumFromXmlAttrName<ClassNota.Invoicy.EnvioDetItemImpostoICMSCST>(sAux2.Split('|')[2]);
                            break;
                        #endregion

                        #region N10E
                        // N10E is the simplified-regime layout with substitution. Columns 3 to 8
                        // hold the substitution block and 9 to 10 the credit, followed by the
                        // substitution poverty-fund trio.
                        case "N10E":
                            _objDet[_objDet.Count() - 1].imposto.ICMS.orig = (sAux2.Split('|')[1] ?? "").Trim();
                            _objDet[_objDet.Count() - 1].imposto.ICMS.CST = clsEnum.ToEnumFromXmlAttrName<ClassNota.Invoicy.EnvioDetItemImpostoICMSCST>(sAux2.Split('|')[2]);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.modBCST = clsEnum.ToEnumFromXmlAttrName<ClassNota.Invoicy.EnvioDetItemImpostoICMSModBCST>(sAux2.Split('|')[3]);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.modBCSTSpecified = true;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pMVAST = RetornaNumero((sAux2.Split('|')[4] ?? "").Trim().Replace(".", ","), 4);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pMVASTSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.pMVAST > 0;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pRedBCST = RetornaNumero((sAux2.Split('|')[5] ?? "").Trim().Replace(".", ","), 4);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pRedBCSTSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.pRedBCST > 0;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vBCST = RetornaNumero((sAux2.Split('|')[6] ?? "").Trim().Replace(".", ","), 2);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vBCSTSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.vBCST > 0;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pICMSST = RetornaNumero((sAux2.Split('|')[7] ?? "").Trim().Replace(".", ","), 4);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pICMSSTSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.pICMSST > 0;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vICMSST_icms = RetornaNumero((sAux2.Split('|')[8] ?? "").Trim().Replace(".", ","), 2);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vICMSST_icmsSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.vICMSST_icms > 0;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pCredSN = RetornaNumero((sAux2.Split('|')[9] ?? "").Trim().Replace(".", ","), 4);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pCredSNSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.pCredSN > 0;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vCredICMSSN = RetornaNumero((sAux2.Split('|')[10] ?? "").Trim().Replace(".", ","), 2);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vCredICMSSNSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.vCredICMSSN > 0;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vBCFCPST = RetornaNumero((sAux2.Split('|')[11] ?? "").Trim().Replace(".", ","), 2);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vBCFCPSTSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.vBCFCPST > 0;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pFCPST = RetornaNumero((sAux2.Split('|')[12] ?? "").Trim().Replace(".", ","), 4);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pFCPSTSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.pFCPST > 0;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vFCPST = RetornaNumero((sAux2.Split('|')[13] ?? "").Trim().Replace(".", ","), 2);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vFCPSTSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.vFCPST > 0;
                            break;
                        #endregion

                        #region N10H
                        // N10H is the broadest simplified-regime layout, with normal base,
                        // substitution, own-operation base percentage, credit and substitution
                        // poverty fund in columns 3 to 19.
                        case "N10H":
                            _objDet[_objDet.Count() - 1].imposto.ICMS.orig = (sAux2.Split('|')[1] ?? "").Trim();
                            _objDet[_objDet.Count() - 1].imposto.ICMS.CST = clsEnum.ToEnumFromXmlAttrName<ClassNota.Invoicy.EnvioDetItemImpostoICMSCST>(sAux2.Split('|')[2]);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.modBC = clsEnum.ToEnumFromXmlAttrName<ClassNota.Invoicy.EnvioDetItemImpostoICMSModBC>(sAux2.Split('|')[3]);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.modBCSpecified = true;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vBC = RetornaNumero((sAux2.Split('|')[4] ?? "").Trim().Replace(".", ","), 2);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vBCSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.vBC > 0;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pRedBC = RetornaNumero((sAux2.Split('|')[5] ?? "").Trim().Replace(".", ","), 4);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pRedBCSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.pRedBC > 0;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pICMS = RetornaNumero((sAux2.Split('|')[6] ?? "").Trim().Replace(".", ","), 4);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pICMSSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.pICMS > 0;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vICMS_icms = RetornaNumero((sAux2.Split('|')[7] ?? "").Trim().Replace(".", ","), 2);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vICMS_icmsSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.vICMS_icms > 0;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.modBCST = clsEnum.ToEnumFromXmlAttrName<ClassNota.Invoicy.EnvioDetItemImpostoICMSModBCST>(sAux2.Split('|')[8]);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.modBCSTSpecified = true;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pMVAST = RetornaNumero((sAux2.Split('|')[9] ?? "").Trim().Replace(".", ","), 4);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pMVASTSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.pMVAST > 0;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pRedBCST = RetornaNumero((sAux2.Split('|')[10] ?? "").Trim().Replace(".", ","), 4);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pRedBCSTSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.pRedBCST > 0;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vBCST = RetornaNumero((sAux2.Split('|')[11] ?? "").Trim().Replace(".", ","), 2);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vBCSTSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.vBCST > 0;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pICMSST = RetornaNumero((sAux2.Split('|')[12] ?? "").Trim().Replace(".", ","), 4);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pICMSSTSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.pICMSST > 0;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vICMSST_icms = RetornaNumero((sAux2.Split('|')[13] ?? "").Trim().Replace(".", ","), 2);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vICMSST_icmsSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.vICMSST_icms > 0;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pBCOp = RetornaNumero((sAux2.Split('|')[14] ?? "").Trim().Replace(".", ","), 4);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pBCOpSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.pBCOp > 0;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pCredSN = RetornaNumero((sAux2.Split('|')[15] ?? "").Trim().Replace(".", ","), 4);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pCredSNSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.pCredSN > 0;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vCredICMSSN = RetornaNumero((sAux2.Split('|')[16] ?? "").Trim().Replace(".", ","), 2);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vCredICMSSNSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.vCredICMSSN > 0;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vBCFCPST = RetornaNumero((sAux2.Split('|')[17] ?? "").Trim().Replace(".", ","), 2);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vBCFCPSTSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.vBCFCPST > 0;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pFCPST = RetornaNumero((sAux2.Split('|')[18] ?? "").Trim().Replace(".", ","), 4);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.pFCPSTSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.pFCPST > 0;
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vFCPST = RetornaNumero((sAux2.Split('|')[19] ?? "").Trim().Replace(".", ","), 2);
                            _objDet[_objDet.Count() - 1].imposto.ICMS.vFCPSTSpecified = _objDet[_objDet.Count() - 1].imposto.ICMS.vFCPST > 0;
                            break;
                        #endregion

                        #region O07
                        // O07 creates the item's IPI with CST and value. It must precede O10,
                        // which writes into the CSTIPI object created here.
                        case "O07":
                            _objDet[_objDet.Count() - 1].imposto.IPI = new ClassNota.Invoicy.EnvioDetItemImpostoIPI();
                            _objDet[_objDet.Count() - 1].imposto.IPI.CSTIPI = new ClassNota.Invoicy.EnvioDetItemImpostoIPICSTIPI();
                            _objDet[_objDet.Count() - 1].imposto.IPI.CSTIPI.CST_IPI = clsEnum.ToEnumFromXmlAttrName<ClassNota.Invoicy.EnvioDetItemImpostoIPICSTIPICST_IPI>(sAux2.Split('|')[1]);
                            _objDet[_objDet.Count() - 1].imposto.IPI.CSTIPI.vIPI = RetornaNumero((sAux2.Split('|')[2] ?? "").Trim().Replace(".", ","), 2);
                            _objDet[_objDet.Count() - 1].imposto.IPI.CSTIPI.vIPISpecified = _objDet[_objDet.Count() - 1].imposto.IPI.CSTIPI.vIPI > 0;

                            break;
                        #endregion

                        #region o10
                        // O10 fills the IPI base and, when column 2 has text, the rate. It throws
                        // if no O07 line has created IPI for the current item.
                        case "O10":
                            _objDet[_objDet.Count() - 1].imposto.IPI.CSTIPI.vBC_IPI = RetornaNumero((sAux2.Split('|')[1] ?? "").Trim().Replace(".", ","), 2);
                            _objDet[_objDet.Count() - 1].imposto.IPI.CSTIPI.vBC_IPISpecified = _objDet[_objDet.Count() - 1].imposto.IPI.CSTIPI.vBC_IPI > 0;

                            // The rate is flagged present whenever the column has text, even if it
                            // parses to zero, unlike most optional amounts here.
                            if ((sAux2.Split('|')[2] ?? "") != string.Empty)
                            {
                                _objDet[_objDet.Count() - 1].imposto.IPI.CSTIPI.pIPI = RetornaNumero((sAux2.Split('|')[2] ?? "").Trim().Replace(".", ","), 4);
                                _objDet[_objDet.Count() - 1].imposto.IPI.CSTIPI.pIPISpecified = true;
                            }
                            break;
                        #endregion

                        #region Q02
                        // Every Q case creates a fresh PIS object, so a later Q line for the same
                        // item replaces the earlier PIS entirely. Q02 is the value-based form:
                        // base, rate and amount.
                        case "Q02":
                            _objDet[_objDet.Count() - 1].imposto.PIS = new ClassNota.Invoicy.EnvioDetItemImpostoPIS();
                            _objDet[_objDet.Count() - 1].imposto.PIS.CST_pis = clsEnum.ToEnumFromXmlAttrName<ClassNota.Invoicy.EnvioDetItemImpostoPISCST_pis>(sAux2.Split('|')[1]);
                            _objDet[_objDet.Count() - 1].imposto.PIS.vBC_pis = RetornaNumero((sAux2.Split('|')[2] ?? "").Trim().Replace(".", ","), 2);
                            _objDet[_objDet.Count() - 1].imposto.PIS.vBC_pisSpecified = _objDet[_objDet.Count() - 1].imposto.PIS.vBC_pis > 0;
                            _objDet[_objDet.Count() - 1].imposto.PIS.pPIS = RetornaNumero((sAux2.Split('|')[3] ?? "").Trim().Replace(".", ","), 4);
                            _objDet[_objDet.Count() - 1].imposto.PIS.pPISSpecified = _objDet[_objDet.Count() - 1].imposto.PIS.pPIS > 0;
                            _objDet[_objDet.Count() - 1].imposto.PIS.vPIS = RetornaNumero((sAux2.Split('|')[4] ?? "").Trim().Replace(".", ","), 2);
                            _objDet[_objDet.Count() - 1].imposto.PIS.vPISSpecified = _objDet[_objDet.Count() - 1].imposto.PIS.vPIS > 0;

                            break;
                        #endregion

                        #region Q03
                        // Q03 is the quantity-based form: a quantity base with 4 as the second
                        // argument, a per-unit rate and the amount.
                        case "Q03":
                            _objDet[_objDet.Count() - 1].imposto.PIS = new ClassNota.Invoicy.EnvioDetItemImpostoPIS();
                            _objDet[_objDet.Count() - 1].imposto.PIS.CST_pis = clsEnum.ToEnumFromXmlAttrName<ClassNota.Invoicy.EnvioDetItemImpostoPISCST_pis>(sAux2.Split('|')[1]);
                            _objDet[_objDet.Count() - 1].imposto.PIS.qBCprod_pis = RetornaNumero((sAux2.Split('|')[2] ?? "").Trim().Replace(".", ","), 4);
                            _objDet[_objDet.Count() - 1].imposto.PIS.qBCprod_pisSpecified = _objDet[_objDet.Count() - 1].imposto.PIS.qBCprod_pis > 0;
                            _objDet[_objDet.Count() - 1].imposto.PIS.vAliqProd_pis = RetornaNumero((sAux2.Split('|')[3] ?? "").Trim().Replace(".", ","), 4);
                            _objDet[_objDet.Count() - 1].imposto.PIS.vAliqProd_pisSpecified = _objDet[_objDet.Count() - 1].imposto.PIS.vAliqProd_pis > 0;
                            _objDet[_objDet.Count() - 1].imposto.PIS.vPIS = RetornaNumero((sAux2.Split('|')[4] ?? "").Trim().Replace(".", ","), 2);
                            _objDet[_objDet.Count() - 1].imposto.PIS.vPISSpecified = _objDet[_objDet.Count() - 1].imposto.PIS.vPIS > 0;
                            break;
                        #endregion

                        #region Q04
                        // Q04 sends only the CST, with no amounts.
                        case "Q04":
                            _objDet[_objDet.Count() - 1].imposto.PIS = new ClassNota.Invoicy.EnvioDetItemImpostoPIS();
                            _objDet[_objDet.Count() - 1].imposto.PIS.CST_pis = clsEnum.ToEnumFromXmlAttrName<ClassNota.Invoicy.EnvioDetItemImpostoPISCST_pis>(sAux2.Split('|')[1]);

                            break;
                        #endregion

                        #region Q05
                        // Q05 carries CST and amount only. The amount is omitted when zero.
                        case "Q05":
                            _objDet[_objDet.Count() - 1].imposto.PIS = new ClassNota.Invoicy.EnvioDetItemImpostoPIS();
                            _objDet[_objDet.Count() - 1].imposto.PIS.CST_pis = clsEnum.ToEnumFromXmlAttrName<ClassNota.Invoicy.EnvioDetItemImpostoPISCST_pis>(sAux2.Split('|')[1]);
                            _objDet[_objDet.Count() - 1].imposto.PIS.vPIS = RetornaNumero((sAux2.Split('|')[2] ?? "").Trim().Replace(".", ","), 2);
                            _objDet[_objDet.Count() - 1].imposto.PIS.vPISSpecified = _objDet[_objDet.Count() - 1].imposto.PIS.vPIS > 0;

                            break;
                        #endregion

                        #region S02
                        // S02 mirrors Q02 for COFINS. Each S case replaces the item's COFINS
                        // object, so only the last S line per item takes effect.
                        case "S02":
                            _objDet[_objDet.Count() - 1].imposto.COFINS = new ClassNota.Invoicy.EnvioDetItemImpostoCOFINS();
                            _objDet[_objDet.Count() - 1].imposto.COFINS.CST_cofins = clsEnum.ToEnumFromXmlAttrName<ClassNota.Invoicy.EnvioDetItemImpostoCOFINSCST_cofins>(sAux2.Split('|')[1]);
                            _objDet[_objDet.Count() - 1].imposto.COFINS.vBC_cofins = RetornaNumero((sAux2.Split('|')[2] ?? "").Trim().Replace(".", ","), 2);
                            _objDet[_objDet.Count() - 1].imposto.COFINS.vBC_cofinsSpecified = _objDet[_objDet.Count() - 1].imposto.COFINS.vBC_cofins > 0;
                            _objDet[_objDet.Count() - 1].imposto.COFINS.pCOFINS = RetornaNumero((sAux2.Split('|')[3] ?? "").Trim().Replace(".", ","), 4);
                            _objDet[_objDet.Count() - 1].imposto.COFINS.pCOFINSSpecified = _objDet[_objDet.Count() - 1].imposto.COFINS.pCOFINS > 0;
                            _objDet[_objDet.Count() - 1].imposto.COFINS.vCOFINS = RetornaNumero((sAux2.Split('|')[4] ?? "").Trim().Replace(".", ","), 2);
                            _objDet[_objDet.Count() - 1].imposto.COFINS.vCOFINSSpecified = _objDet[_objDet.Count() - 1].imposto.COFINS.vCOFINS > 0;
                            break;
                        #endregion

                        #region S03
                        // S03 is the quantity-based COFINS form, laid out like Q03.
                        case "S03":
                            _objDet[_objDet.Count() - 1].imposto.COFINS = new ClassNota.Invoicy.EnvioDetItemImpostoCOFINS();
                            _objDet[_objDet.Count() - 1].imposto.COFINS.CST_cofins = clsEnum.ToEnumFromXmlAttrName<ClassNota.Invoicy.EnvioDetItemImpostoCOFINSCST_cofins>(sAux2.Split('|')[1]);
                            _objDet[_objDet.Count() - 1].imposto.COFINS.qBCProd_cofins = RetornaNumero((sAux2.Split('|')[2] ?? "").Trim().Replace(".", ","), 4);
                            _objDet[_objDet.Count() - 1].imposto.COFINS.qBCProd_cofinsSpecified = _objDet[_objDet.Count() - 1].imposto.COFINS.qBCProd_cofins > 0;
                            _objDet[_objDet.Count() - 1].imposto.COFINS.vAliqProd_cofins = RetornaNumero((sAux2.Split('|')[3] ?? "").Trim().Replace(".", ","), 4);
                            _objDet[_objDet.Count() - 1].imposto.COFINS.vAliqProd_cofinsSpecified = _objDet[_objDet.Count() - 1].imposto.COFINS.vAliqProd_cofins > 0;
                            _objDet[_objDet.Count() - 1].imposto.COFINS.vCOFINS = RetornaNumero((sAux2.Split('|')[4] ?? "").Trim().Replace(".", ","), 2);
                            _objDet[_objDet.Count() - 1].imposto.COFINS.vCOFINSSpecified = _objDet[_objDet.Count() - 1].imposto.COFINS.vCOFINS > 0;
                            break;
                        #endregion

                        #region S04
                        // S04 sends only the COFINS CST.
                        case "S04":
                            _objDet[_objDet.Count() - 1].imposto.COFINS = new ClassNota.Invoicy.EnvioDetItemImpostoCOFINS();
                            _objDet[_objDet.Count() - 1].imposto.COFINS.CST_cofins = clsEnum.ToEnumFromXmlAttrName<ClassNota.Invoicy.EnvioDetItemImpostoCOFINSCST_cofins>(sAux2.Split('|')[1]);

                            break;
                        #endregion

                        #region S05
                        // S05 carries the COFINS CST and amount, with the amount omitted when
                        // zero.
                        case "S05":
                            _objDet[_objDet.Count() - 1].imposto.COFINS = new ClassNota.Invoicy.EnvioDetItemImpostoCOFINS();
                            _objDet[_objDet.Count() - 1].imposto.COFINS.CST_cofins = clsEnum.ToEnumFromXmlAttrName<ClassNota.Invoicy.EnvioDetItemImpostoCOFINSCST_cofins>(sAux2.Split('|')[1]);
                            _objDet[_objDet.Count() - 1].imposto.COFINS.vCOFINS = RetornaNumero((sAux2.Split('|')[2] ?? "").Trim().Replace(".", ","), 2);
                            _objDet[_objDet.Count() - 1].imposto.COFINS.vCOFINSSpecified = _objDet[_objDet.Count() - 1].imposto.COFINS.vCOFINS > 0;
                            break;
                        #endregion

                        #region W02
                        // W02 fills the note totals in one line. Column 17 is skipped between the
                        // exempted total and the destination-state totals. The values are taken as
                        // given and are not recomputed from the items.
                        case "W02":
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).total.ICMStot.vBC_ttlnfe = RetornaNumero((sAux2.Split('|')[1] ?? "").Trim().Replace(".", ","), 2);
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).total.ICMStot.vICMS_ttlnfe = RetornaNumero((sAux2.Split('|')[2] ?? "").Trim().Replace(".", ","), 2);
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).total.ICMStot.vBCST_ttlnfe = RetornaNumero((sAux2.Split('|')[3] ?? "").Trim().Replace(".", ","), 2);
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).total.ICMStot.vST_ttlnfe = RetornaNumero((sAux2.Split('|')[4] ?? "").Trim().Replace(".", ","), 2);
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).total.ICMStot.vProd_ttlnfe = RetornaNumero((sAux2.Split('|')[5] ?? "").Trim().Replace(".", ","), 2);
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).total.ICMStot.vFrete_ttlnfe = RetornaNumero((sAux2.Split('|')[6] ?? "").Trim().Replace(".", ","), 2);
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).total.ICMStot.vSeg_ttlnfe = RetornaNumero((sAux2.Split('|')[7] ?? "").Trim().Replace(".", ","), 2);
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).total.ICMStot.vDesc_ttlnfe = RetornaNumero((sAux2.Split('|')[8] ?? "").Trim().Replace(".", ","), 2);
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).total.ICMStot.vII_ttlnfe = RetornaNumero((sAux2.Split('|')[9] ?? "").Trim().Replace(".", ","), 2);
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).total.ICMStot.vIPI_ttlnfe = RetornaNumero((sAux2.Split('|')[10] ?? "").Trim().Replace(".", ","), 2);
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).total.ICMStot.vPIS_ttlnfe = RetornaNumero((sAux2.Split('|')[11] ?? "").Trim().Replace(".", ","), 2);
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).total.ICMStot.vCOFINS_ttlnfe = RetornaNumero((sAux2.Split('|')[12] ?? "").Trim().Replace(".", ","), 2);
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).total.ICMStot.vOutro = RetornaNumero((sAux2.Split('|')[13] ?? "").Trim().Replace(".", ","), 2);
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).total.ICMStot.vNF = RetornaNumero((sAux2.Split('|')[14] ?? "").Trim().Replace(".", ","), 2);
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).total.ICMStot.vTotTrib_ttlnfe = RetornaNumero((sAux2.Split('|')[15] ?? "").Trim().Replace(".", ","), 2);
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).total.ICMStot.vTotTrib_ttlnfeSpecified = ((ClassNota.Invoicy.Envio)strEnv.oEnvio).total.ICMStot.vTotTrib_ttlnfe > 0;
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).total.ICMStot.vICMSDeson_ttlnfe = RetornaNumero((sAux2.Split('|')[16] ?? "").Trim().Replace(".", ","), 2);
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).total.ICMStot.vICMSUFDest_ttlnfe = RetornaNumero((sAux2.Split('|')[18] ?? "").Trim().Replace(".", ","), 2);
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).total.ICMStot.vICMSUFDest_ttlnfeSpecified = ((ClassNota.Invoicy.Envio)strEnv.oEnvio).total.ICMStot.vICMSUFDest_ttlnfe > 0;
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).total.ICMStot.vICMSUFRemet_ttlnfe = RetornaNumero((sAux2.Split('|')[19] ?? "").Trim().Replace(".", ","), 2);
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).total.ICMStot.vICMSUFRemet_ttlnfeSpecified = ((ClassNota.Invoicy.Envio)strEnv.oEnvio).total.ICMStot.vICMSUFRemet_ttlnfe > 0;
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).total.ICMStot.vFCPUFDest_ttlnfe = RetornaNumero((sAux2.Split('|')[20] ?? "").Trim().Replace(".", ","), 2);
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).total.ICMStot.vFCPUFDest_ttlnfeSpecified = ((ClassNota.Invoicy.Envio)strEnv.oEnvio).total.ICMStot.vFCPUFDest_ttlnfe > 0;
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).total.ICMStot.vFCP_ttlnfe = RetornaNumero((sAux2.Split('|')[21] ?? "").Trim().Replace(".", ","), 2);
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).total.ICMStot.vFCP_ttlnfeSpecified = ((ClassNota.Invoicy.Envio)strEnv.oEnvio).total.ICMStot.vFCP_ttlnfe > 0;
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).total.ICMStot.vFCPST_ttlnfe = RetornaNumero((sAux2.Split('|')[22] ?? "").Trim().Replace(".", ","), 2);
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).total.ICMStot.vFCPST_ttlnfeSpecified = ((ClassNota.Invoicy.Envio)strEnv.oEnvio).total.ICMStot.vFCPST_ttlnfe > 0;
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).total.ICMStot.vFCPSTRet_ttlnfe = RetornaNumero((sAux2.Split('|')[23] ?? "").Trim().Replace(".", ","), 2);
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).total.ICMStot.vFCPSTRet_ttlnfeSpecified = ((ClassNota.Invoicy.Envio)strEnv.oEnvio).total.ICMStot.vFCPSTRet_ttlnfe > 0;
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).total.ICMStot.vIPIDevol_ttlnfe = RetornaNumero((sAux2.Split('|')[24] ?? "").Trim().Replace(".", ","), 2);
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).total.ICMStot.vIPIDevol_ttlnfeSpecified = ((ClassNota.Invoicy.Envio)strEnv.oEnvio).total.ICMStot.vIPIDevol_ttlnfe > 0;
                            // Kept for the change calculation after the loop. If W02 is missing
                            // the total stays 0, and no change is derived.
                            dVlrTotalNF = ((ClassNota.Invoicy.Envio)strEnv.oEnvio).total.ICMStot.vNF;
                            break;
                        #endregion

                        #region X
                        // X sets the freight mode. This and every other transport case create
                        // transp on demand, so transport records can come in any order.
                        case "X":
                            if (((ClassNota.Invoicy.Envio)strEnv.oEnvio).transp == null)
                                ((ClassNota.Invoicy.Envio)strEnv.oEnvio).transp = new ClassNota.Invoicy.EnvioTransp();

                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).transp.modFrete = clsEnum.ToEnumFromXmlAttrName<ClassNota.Invoicy.EnvioTranspModFrete>(sAux2.Split('|')[1]);
                            break;
                        #endregion

                        #region X03
                        // X03 fills the carrier's name, state registration, address and city,
                        // creating transp and transporta if an earlier X04 or X05 has not.
                        case "X03":

                            if (((ClassNota.Invoicy.Envio)strEnv.oEnvio).transp == null)
                                ((ClassNota.Invoicy.Envio)strEnv.oEnvio).transp = new ClassNota.Invoicy.EnvioTransp();

                            if (((ClassNota.Invoicy.Envio)strEnv.oEnvio).transp.transporta == null)
                                ((ClassNota.Invoicy.Envio)strEnv.oEnvio).transp.transporta = new ClassNota.Invoicy.EnvioTranspTransporta();

                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).transp.transporta.xNome_transp = (sAux2.Split('|')[1] ?? "").Trim();
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).transp.transporta.IE_transp = (sAux2.Split('|')[2] ?? "").Trim();
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).transp.transporta.xEnder = (sAux2.Split('|')[3] ?? "").Trim();
                            // An empty state column sets the flag false explicitly, so a later X03
                            // line with no state also clears a state set by an earlier one.
                            if ((sAux2.Split('|')[4] ?? "") != string.Empty)
                            {
                                ((ClassNota.Invoicy.Envio)strEnv.oEnvio).transp.transporta.UF_transp = clsEnum.ToEnumFromString<ClassNota.Invoicy.EnvioTranspTransportaUF_transp>(sAux2.Split('|')[4]);
                                ((ClassNota.Invoicy.Envio)strEnv.oEnvio).transp.transporta.UF_transpSpecified = true;
                            }
                            else
                            {
                                ((ClassNota.Invoicy.Envio)strEnv.oEnvio).transp.transporta.UF_transpSpecified = false;
                            }

                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).transp.transporta.xMun_transp = (sAux2.Split('|')[5] ?? "").Trim();
                            break;
                        #endregion

                        #region X04 E X05
                        // X04 and X05 both carry the carrier's document number. Unlike the issuer
                        // and recipient cases, dots, dashes and slashes are removed before the
                        // length test.
                        case "X04":
                        case "X05":

                            if (((ClassNota.Invoicy.Envio)strEnv.oEnvio).transp == null)
                                ((ClassNota.Invoicy.Envio)strEnv.oEnvio).transp = new ClassNota.Invoicy.EnvioTransp();

                            if (((ClassNota.Invoicy.Envio)strEnv.oEnvio).transp.transporta == null)
                                ((ClassNota.Invoicy.Envio)strEnv.oEnvio).transp.transporta = new ClassNota.Invoicy.EnvioTranspTransporta();

                            sAux1 = (sAux2.Split('|')[1] ?? "").Replace(".", "").Replace("-", "").Replace("/", "").Trim();
                            // For example, a 14-digit number written with dots, a slash and a dash
                            // shrinks to its 14 digits and is sent as CNPJ_transp. An 11-digit
                            // number written with dots and a dash becomes CPF_transp.
                            if (sAux1.Count() <= 11)
                                ((ClassNota.Invoicy.Envio)strEnv.oEnvio).transp.transporta.ItemElementName = ClassNota.Invoicy.ItemChoiceType6.CPF_transp;
                            else
                                ((ClassNota.Invoicy.Envio)strEnv.oEnvio).transp.transporta.ItemElementName = ClassNota.Invoicy.ItemChoiceType6.CNPJ_transp;

                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).transp.transporta.Item = sAux1;

                            break;
                        #endregion

                        #region X18 VEICULO
                        // X18 sets the vehicle plate, optional state and RNTC. The state flag is
                        // only set when column 2 has text.
                        case "X18":
                            if (((ClassNota.Invoicy.Envio)strEnv.oEnvio).transp == null)
                                ((ClassNota.Invoicy.Envio)strEnv.oEnvio).transp = new ClassNota.Invoicy.EnvioTransp();

                            if (((ClassNota.Invoicy.Envio)strEnv.oEnvio).transp.veicTransp == null)
                                ((ClassNota.Invoicy.Envio)strEnv.oEnvio).transp.veicTransp = new ClassNota.Invoicy.EnvioTranspVeicTransp();

                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).transp.veicTransp.placa = (sAux2.Split('|')[1] ?? "").Trim();
                            if ((sAux2.Split('|')[2] ?? "") != string.Empty)
                            {
                                ((ClassNota.Invoicy.Envio)strEnv.oEnvio).transp.veicTransp.UF_veictransp = clsEnum.ToEnumFromXmlAttrName<ClassNota.Invoicy.EnvioTranspVeicTranspUF_veictransp>(sAux2.Split('|')[2]);
                                ((ClassNota.Invoicy.Envio)strEnv.oEnvio).transp.veicTransp.UF_veictranspSpecified = true;
                            }

                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).transp.veicTransp.RNTC = (sAux2.Split('|')[3] ?? "").Trim();
                            break;
                        #endregion

                        #region X26 X26
                        // Each X26 line adds one volume. The array is reassigned to transp.vol
                        // every time because Array.Resize replaces it.
                        case "X26":
                            if (((ClassNota.Invoicy.Envio)strEnv.oEnvio).transp == null)
                                ((ClassNota.Invoicy.Envio)strEnv.oEnvio).transp = new ClassNota.Invoicy.EnvioTransp();

                            Array.Resize(ref _objVol, _objVol == null ? 1 : (_objVol.Count() + 1));
                            _objVol[_objVol.Count() - 1] = new ClassNota.Invoicy.EnvioTranspVolItem();
                            // The volume count is parsed with 0 as the second argument and then
                            // turned back into text, since qVol is a string field.
                            _objVol[_objVol.Count() - 1].qVol = RetornaNumero((sAux2.Split('|')[1] ?? "").Trim().Replace(".", ","), 0).ToString();
                            _objVol[_objVol.Count() - 1].esp = (sAux2.Split('|')[2] ?? "").Trim();
                            _objVol[_objVol.Count() - 1].marca = (sAux2.Split('|')[3] ?? "").Trim();
                            _objVol[_objVol.Count() - 1].nVol = (sAux2.Split('|')[4] ?? "").Trim();
                            // Net and gross weights use 3 as the second argument and are omitted
                            // when not positive.
                            _objVol[_objVol.Count() - 1].pesoL_transp = RetornaNumero((sAux2.Split('|')[5] ?? "").Trim().Replace(".", ","), 3);
                            _objVol[_objVol.Count() - 1].pesoL_transpSpecified = _objVol[_objVol.Count() - 1].pesoL_transp > 0;
                            _objVol[_objVol.Count() - 1].pesoB_transp = RetornaNumero((sAux2.Split('|')[6] ?? "").Trim().Replace(".", ","), 3);
                            _objVol[_objVol.Count() - 1].pesoB_transpSpecified = _objVol[_objVol.Count() - 1].pesoB_transp > 0;
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).transp.vol = _objVol;
                            break;
                        #endregion

                        #region Y02
                        // Y02 creates cobr if needed and always replaces the invoice part. It must
                        // come before any Y07 line, because Y07 writes cobr.dup without creating
                        // cobr.
                        case "Y02":
                            if (((ClassNota.Invoicy.Envio)strEnv.oEnvio).cobr == null)
                                ((ClassNota.Invoicy.Envio)strEnv.oEnvio).cobr = new ClassNota.Invoicy.EnvioCobr();
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).cobr.fat = new ClassNota.Invoicy.EnvioCobrFat();
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).cobr.fat.nFat = (sAux2.Split('|')[1] ?? "").Trim();
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).cobr.fat.vOrig = RetornaNumero(sAux2.Split('|')[2], 2);
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).cobr.fat.vOrigSpecified = ((ClassNota.Invoicy.Envio)strEnv.oEnvio).cobr.fat.vOrig > 0;
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).cobr.fat.vDesc_cob = RetornaNumero(sAux2.Split('|')[3], 2);
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).cobr.fat.vDesc_cobSpecified = ((ClassNota.Invoicy.Envio)strEnv.oEnvio).cobr.fat.vDesc_cob > 0;
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).cobr.fat.vLiq = RetornaNumero(sAux2.Split('|')[4], 2);
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).cobr.fat.vLiqSpecified = ((ClassNota.Invoicy.Envio)strEnv.oEnvio).cobr.fat.vLiq > 0;
                            break;
                        #endregion

                        #region Y03
                        // Each Y03 line adds one payment and adds its amount to dVlrTotalPagto,
                        // which the change calculation after the loop uses.
                        case "Y03":
                            Array.Resize(ref _objDetPag, _objDetPag == null ? 1 : (_objDetPag.Count() + 1));
                            _objDetPag[_objDetPag.Count() - 1] = new ClassNota.Invoicy.EnvioPagItem();
                            dVlrTotalPagto += RetornaNumero((sAux2.Split('|')[2] ?? "").Trim().Replace(".", ","), 2);
                            _objDetPag[_objDetPag.Count() - 1].tPag = clsEnum.ToEnumFromXmlAttrName<ClassNota.Invoicy.EnvioPagItemTPag>(sAux2.Split('|')[1]);
                            _objDetPag[_objDetPag.Count() - 1].vPag = RetornaNumero((sAux2.Split('|')[2] ?? "").Trim().Replace(".", ","), 2);

                            sAux1 = (sAux2.Split('|')[3] ?? "").Trim();
                            // Card data is attached only when the integration-type column has text
                            // other than "0". Otherwise the payment carries no card section.
                            if (sAux1 != string.Empty && sAux1 != "0")
                            {
                                _objDetPag[_objDetPag.Count() - 1].card = new ClassNota.Invoicy.EnvioPagItemCard();
                                _objDetPag[_objDetPag.Count() - 1].card.tipoIntegracao = sAux1;
                                _objDetPag[_objDetPag.Count() - 1].card.CNPJ_card = (sAux2.Split('|')[4] ?? "").Trim();
                                sAux1 = (sAux2.Split('|')[5] ?? "").Trim();
                                // An empty or unrecognized card brand is replaced by "99" before
                                // the enum lookup, so an unknown brand does not stop the parse.
                                if (sAux1 == string.Empty || !clsEnum.ContainsFromXmlAttrName<ClassNota.Invoicy.EnvioPagItemCardTBand>(sAux1))
                                    sAux1 = "99";
                                _objDetPag[_objDetPag.Count() - 1].card.tBand = clsEnum.ToEnumFromXmlAttrName<ClassNota.Invoicy.EnvioPagItemCardTBand>(sAux1);
                                _objDetPag[_objDetPag.Count() - 1].card.cAut = (sAux2.Split('|')[6] ?? "").Trim();
                            }

                            sAux1 = (sAux2.Split('|')[7] ?? "").Trim();
                            // An empty payment indicator defaults to "0", and the indicator is
                            // always flagged present.
                            if (sAux1 == string.Empty)
                                sAux1 = "0";
                            _objDetPag[_objDetPag.Count() - 1].indPag_pag = clsEnum.ToEnumFromXmlAttrName<ClassNota.Invoicy.EnvioPagItemIndPag_pag>(sAux1);
                            _objDetPag[_objDetPag.Count() - 1].indPag_pagSpecified = true;
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).pag = _objDetPag;
                            break;
                        #endregion

                        #region YB01
                        // YB01 replaces the intermediary block with its CNPJ and registration
                        // identifier.
                        case "YB01":
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).infIntermed = new ClassNota.Invoicy.EnvioInfIntermed();
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).infIntermed.CNPJ_int = (sAux2.Split('|')[1] ?? "").Trim();
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).infIntermed.idCadIntTran = (sAux2.Split('|')[2] ?? "").Trim();
                            break;
                        #endregion

                        #region Y07
                        // Each Y07 line adds one installment with its number, due date and value.
                        // It relies on cobr having been created by an earlier Y02 line.
                        case "Y07":
                            Array.Resize(ref _objDupDup, _objDupDup == null ? 1 : (_objDupDup.Count() + 1));
                            _objDupDup[_objDupDup.Count() - 1] = new ClassNota.Invoicy.EnvioCobrDupDupItem();
                            _objDupDup[_objDupDup.Count() - 1].nDup = (sAux2.Split('|')[1] ?? "").Trim();
                            // Due dates go through SToDT after dashes are removed, like the issue
                            // date, and are always flagged present.
                            _objDupDup[_objDupDup.Count() - 1].dVenc = Publicas.objDATA.SToDT((sAux2.Split('|')[2] ?? "").Trim().Replace("-", ""));
                            _objDupDup[_objDupDup.Count() - 1].dVencSpecified = true;
                            _objDupDup[_objDupDup.Count() - 1].vDup = RetornaNumero((sAux2.Split('|')[3] ?? "").Trim().Replace(".", ","), 2);
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).cobr.dup = _objDupDup;
                            break;
                        #endregion

                        #region Z
                        // Z replaces the additional-information block with the tax-authority text
                        // (column 1) and the complementary text (column 2).
                        case "Z":
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).infAdic = new ClassNota.Invoicy.EnvioInfAdic();
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).infAdic.infAdFisco = (sAux2.Split('|')[1] ?? "").Trim();
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).infAdic.infCpl = (sAux2.Split('|')[2] ?? "").Trim();
                            break;
                        #endregion

                        #region ZA
                        // ZA replaces the export block. The boarding state uses ToEnumFromString,
                        // like the address states.
                        case "ZA":
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).exporta = new ClassNota.Invoicy.EnvioExporta();
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).exporta.UFEmbarq = clsEnum.ToEnumFromString<ClassNota.Invoicy.EnvioExportaUFEmbarq>(sAux2.Split('|')[1]);
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).exporta.xLocEmbarq = (sAux2.Split('|')[2] ?? "").Trim();
                            ((ClassNota.Invoicy.Envio)strEnv.oEnvio).exporta.xLocDespacho = (sAux2.Split('|')[3] ?? "").Trim();
                            break;
                        #endregion

                        #region ZD

                        // Each ZD line adds one party allowed to download the XML. The array is
                        // attached only after the loop, together with the items and references.
                        case "ZD":
                            Array.Resize(ref _objAutXML, _objAutXML == null ? 1 : (_objAutXML.Count() + 1));
                            _objAutXML[_objAutXML.Count() - 1] = new ClassNota.Invoicy.EnvioAutXMLItem();
                            sAux1 = (sAux2.Split('|')[1] ?? "").Trim();
                            // A non-empty column 1 is taken as a CNPJ. Otherwise column 2 is used
                            // as a CPF, even when it too is empty.
                            if (sAux1 != string.Empty)
                                _objAutXML[_objAutXML.Count() - 1].ItemElementName = ClassNota.Invoicy.ItemChoiceType4.CNPJ_aut;
                            else
                            {
                                sAux1 = (sAux2.Split('|')[2] ?? "").Trim();
                                _objAutXML[_objAutXML.Count() - 1].ItemElementName = ClassNota.Invoicy.ItemChoiceType4.CPF_aut;
                            }

                            _objAutXML[_objAutXML.Count() - 1].Item = sAux1;
                            break;
                        #endregion


                    }
                }

                // calcuar o troco
                if (((ClassNota.Invoicy.Envio)strEnv.oEnvio).vTroco == 0 &&
                       dVlrTotalNF > 0 && dVlrTotalPagto > dVlrTotalNF)
                {
                    ((ClassNota.Invoicy.Envio)strEnv.oEnvio).vTroco = dVlrTotalPagto - dVlrTotalNF;
                    ((ClassNota.Invoicy.Envio)strEnv.oEnvio).vTrocoSpecified = true;
                }
                // COntinuaçao Retorno            
                if (strEnv.sNumeroInicial != string.Empty)
                {
                    // Sending only happens when ID supplied a number. Before the send, the arrays
                    // that were built but not yet attached (references, items and authorized
                    // parties) are placed on the request.
                    onDisplayLogTarefa("      Enviando NFe nnF " + ((ClassNota.Invoicy.Envio)strEnv.oEnvio).ide.nNF);
                    ((ClassNota.Invoicy.Envio)strEnv.oEnvio).ide.NFRef = _objNFRef;
                    ((ClassNota.Invoicy.Envio)strEnv.oEnvio).det = _objDet;
                    ((ClassNota.Invoicy.Envio)strEnv.oEnvio).autXML = _objAutXML;

                    // The message helper is used only for the print prompt after a successful
                    // send.
                    msg = new SMessages();

                    bPDFFound = false;
                    // In web-service mode the preview is forced on by writing "S" into ttDAD, a
                    // setting held outside this method, so it also stays "S" after this call.
                    if (enumTpIntegracao == ClassNota.clsInvoicy.enumIntegracao.InvoicyWS)
                        ttDAD.sExibirDadosNFedeEnvio = "S";

                    if (ttDAD.sExibirDadosNFedeEnvio == "S")
                    {
                        // The preview form receives the finished request. Confirming with OK is
                        // the only way the send continues when the preview is shown.
                        var x = new TelteVo.Forms.FormExibirDadosNFe();
                        x._oXMLEnvio = (ClassNota.Invoicy.Envio)strEnv.oEnvio;
                        // The F9 button is disabled whenever the integration is the web service.
                        x.F9Button.Enabled = !(enumTpIntegracao == ClassNota.clsInvoicy.enumIntegracao.InvoicyWS);
                        bOkExecute = (x.ShowDialog(formTela) == DialogResult.OK);
                        // Dispose runs right after ShowDialog, because a modal form is not
                        // disposed automatically when it closes.
                        x.Dispose();
                    }
                    else
                        bOkExecute = true;

                    // The && short-circuits, so the web service is not called when the preview was
                    // cancelled. strEnv and strReturn are passed by ref, and the reply is read
                    // back from strReturn.
                    bOkExecute = (bOkExecute && ClassNota.clsInvoicy.Executar_FuncoesPadrao(formTela, clsEnum.ToDescriptionFromEnum(ClassNota.clsInvoicy.enumFuncoesPadroes.EnviarNFe), "1", ref strEnv, ref strReturn));
                    // The outcome is accepted only when RetornoOk also judges the filled strReturn
                    // correct, and that verdict ends up in bOkExecute for the finally block.
                    bOkExecute = (bOkExecute && ClassNota.clsInvoicy.WS.RetornoOk(ref strReturn));

                    // Both returned paths must be non-empty and both files must exist on disk
                    // before the print prompt is offered.
                    bPDFFound = (bOkExecute &&
                        !string.IsNullOrEmpty(strReturn.sFileXML) && !string.IsNullOrEmpty(strReturn.sFilePDF) &&
                        IoFile.Exists(strReturn.sFileXML) && IoFile.Exists(strReturn.sFilePDF));

                    if (bOkExecute && bPDFFound)
                    {
                        // The prompt appears unless the integration is a connector that has its
                        // own print option set to "S".
                        if (!ClassNota.clsInvoicy.IsConector(ClassNota.clsInvoicy._enumTipoIntegracao) || ClassNota.clsInvoicy.WS.oCfgInvoicy.sConectorImprimir != "S")
                        {
                            // The authority's status text is shown as the message. Only the OK
                            // choice opens the file.
                            if (msg.SvMsgBox("Atenção",
                                          strReturn.SitDescricaoSefaz,
                                          MessageBoxIcon.Question, "OK;Cancel", "Imprimir;Cancelar", ref formTela) == DialogResult.OK)
                            {
                                // Process.Start on a file path opens it with the shell's default
                                // application for PDFs.
                                Process.Start(strReturn.sFilePDF);
                            }
                        }
                    }

                }
            }

            #region Try / Catch / Finaly
            catch (Exception ex)
            {
                // A failure is recorded in strReturn so RespostaAC in the finally block reports it
                // with bOkExecute still false.
                strReturn.Status = "-999999";
                // The message is the exception text followed by "@" and the line being parsed,
                // when one was read, which points straight at the record whose field count or
                // value caused it.
                strReturn.Msg = ex.Message + ((sAux2 ?? "") != string.Empty ? "@" + sAux2 : "");
                // The full exception, including the stack trace, is what the caller receives as
                // the return value.
                sRet = ex.ToString();
            }
            finally
            {
                // Runs after success and after a caught exception alike, so every parsed file gets
                // a reply unless the status holds the literal "*".
                if (strReturn.Status != "*")
                 RespostaAC(bOkExecute, sFileR, strReturn);
            }
            #endregion   
        }
        else
        {
            // This text is returned without calling RespostaAC, since the try and finally blocks
            // are never entered for an empty file.
            sRet = "Não foi Possível ler Arquivo, ou Conteúdo Inválido !";
        }

        // An empty string here means the file was read and no exception reached the catch, whether
        // or not the note was actually sent.
        return sRet;
    }

}
