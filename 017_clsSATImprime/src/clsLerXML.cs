/*
 * Reads a SAT fiscal coupon XML from XmlStr or XmlFile and turns it into the lines of a printed
 * receipt held in asTexto. The XML is either a sale (root CFe) or a cancellation (root CFeCanc).
 * Ler loads the document and hands each child of infCFe to the recursive VerificarePreencherTags,
 * which fills the shared holders oIDE, oEMIT, oDEST, oPRD, oPGT, oTOT and oINF. For a
 * cancellation, LerXMLVenda then reads the matching sale file. GerarRelatorio calls ExtratoSAT,
 * which appends tagged lines through addImp and addInfFixas and writes them to two text files.
 * Holders and asTexto are only reset by the constructor, so a second Ler on one instance appends
 * to the first.
 */
using System;
using System.Linq;
using System.Xml;
using System.IO;
using System.Globalization;

namespace clsSATImprime
{
    class clsLerXML
    {
        /// <summary>
        /// Tipos de DFe
        /// </summary>
        public enum eTipoXML
        {
            /// <summary>
            /// Desconhecido, ou não informado
            /// </summary>
            Nenhum,
            /// <summary>
            /// NFe - Nota Fiscal Eletrônica
            /// </summary>
            NFe = 55,
            /// <summary>
            /// NFCe - Nota Fiscal do Consumidor eletrônica 
            /// </summary>
            NFCe = 65,
            /// <summary>
            /// SAT
            /// </summary>
            SAT = 59
        }

        /// <summary>
        /// Receipt lines in print order; each string is one printed line with the clsPublicas tag
        /// markers wrapped around its text. It is null until the first addImp, which grows it by
        /// one element per call; ExtratoSAT writes it once as is and once with the tags removed.
        /// </summary>
        public string[] asTexto;
        public clsDest oDEST;
        /// <summary>
        /// Holds values read from infCFe itself: its Id, chCanc and version attributes, plus any
        /// dEmi/hEmi placed directly under infCFe rather than inside ide.
        /// </summary>
        public clsDet oDET;
        public clsEmit oEMIT;
        /// <summary>
        /// Holds the ide values. It also holds nserieSATCanc and assinaturaQRCODECanc, which
        /// LerXMLVenda copies from the sale file behind a cancellation.
        /// </summary>
        public clsIde oIDE;
        public clsinfAdic oINF;
        /// <summary>
        /// Payment entries. Null until the first cMP tag; addPgt grows it and the MP branch of
        /// VerificarePreencherTags writes into its last element.
        /// </summary>
        public clsPgto[] oPGT;
        /// <summary>
        /// Product entries. Null until the first prod tag; addProd grows it and every product
        /// field, obsFiscoDet value and vItem12741 is written into its last element, so fields land
        /// on the item currently being read.
        /// </summary>
        public clsProd[] oPRD;
        public clsTotal oTOT;

        /// <summary>
        /// Colunas para compactar o Item
        /// </summary>
        public int ColunasComprimido { get; set; }
        /// <summary>
        /// Colunas para Normal o Item
        /// </summary>
        public int ColunasNormal { get; set; }

        public String tpExtrato { get; set; }

        /// <summary>
        /// Caminho do XML de NF-e, NFC-e ou SAT
        /// </summary>
        public string XmlFile { get; set; }
        /// <summary>
        /// XML de NF-e ou NFC-e na forma de String
        /// </summary>
        public string XmlStr { get; set; }

        /// <summary>
        /// Tipo de XML Venda (V), Cancelamento (C)
        /// </summary>
        public char XmlTipo { get; set; }

        /// <summary>
        /// Creates the single-value holders up front so the parsing code can assign their fields
        /// directly. oPGT and oPRD stay null because their size is only known while reading the
        /// XML.
        /// </summary>
        public clsLerXML()
        {
            oDEST = new clsDest();
            oDET = new clsDet();
            oEMIT = new clsEmit();
            oIDE = new clsIde();
            oINF = new clsinfAdic();
            oTOT = new clsTotal();

            // SAT is the default model, so GerarRelatorio builds the extrato unless an ide/mod tag
            // in the XML parses to another value.
            oIDE.mod = eTipoXML.SAT;
            ColunasComprimido = 0;
            ColunasNormal = 0;
            tpExtrato = "C";

            XmlFile = string.Empty;
            XmlStr = string.Empty;

            // Ler overwrites this from the root element name. ExtratoSAT uses it to choose between
            // the sale layout ('V') and the cancellation layout ('C').
            XmlTipo = 'V';
            // Null rather than an empty array, so the first addImp creates a one-element array.
            asTexto = null;
        }

        /// <summary>
        /// Returns true only when three things hold: the root is CFe or CFeCanc, the sale file
        /// loads for a cancellation, and ExtratoSAT builds the receipt. Any exception thrown along
        /// the way is reported through AtualizarRetorno with code 999999, and Ler returns false.
        /// </summary>
        public bool Ler()
        {
            bool bRetorno = false;
            XmlDocument doc = new XmlDocument();
            XmlNodeList lista = null;
            try
            {
                // XmlStr takes precedence and XmlFile is only loaded when XmlStr is empty.
                // LerXMLVenda still uses the folder of XmlFile to find the sale file of a
                // cancellation.
                if (string.IsNullOrEmpty(XmlStr))
                {
                    doc.Load(XmlFile);
                }
                else
                {
                    doc.LoadXml(XmlStr);
                }

                // The root name is compared ignoring case, so CFe, cfe and CFECANC are all
                // accepted.
                String nomeNo = doc.DocumentElement.Name;
                if (!string.IsNullOrEmpty(nomeNo))
                {
                    if (nomeNo.Equals("cfe", StringComparison.InvariantCultureIgnoreCase) ||
                        nomeNo.Equals("cfecanc", StringComparison.InvariantCultureIgnoreCase))
                    {
                        // This is the only place bRetorno becomes true here. Any other root leaves
                        // it false, and the && at the end then skips the report entirely.
                        bRetorno = true;
                        XmlTipo = nomeNo.Equals("cfecanc", StringComparison.InvariantCultureIgnoreCase) ? 'C' : 'V';
                        // The root name is used as an XPath relative to the document, which
                        // selects the root itself. A name test without a prefix only matches an
                        // element in no namespace; if this finds nothing, no holder is filled
                        // although bRetorno is already true.
                        if (doc.SelectSingleNode(nomeNo) != null)
                        {
                            // GetElementsByTagName returns an empty list rather than null. If
                            // there is no infCFe, Item(0) is null, the loop throws, and Ler ends
                            // in the catch with false.
                            lista = doc.GetElementsByTagName("infCFe");
                            if (lista != null)
                            {
                                foreach (XmlNode oNo in lista.Item(0).ChildNodes)
                                {
                                    // dEmi and hEmi found directly under infCFe go to oDET. The
                                    // same names inside ide are stored separately in oIDE by
                                    // VerificarePreencherTags. The cancellation section of
                                    // ExtratoSAT prints the oDET pair, and the footer prints the
                                    // oIDE pair.
                                    if (oNo.Name.Equals("demi", StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        oDET.dEmi = oNo.InnerText.Trim();
                                    }
                                    else if (oNo.Name.Equals("hemi", StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        oDET.hEmi = oNo.InnerText.Trim();
                                    }
                                    else
                                    {
                                        // Every other child (ide, emit, dest, det, total, pgto,
                                        // infAdic, ...) is dispatched by its own name inside
                                        // VerificarePreencherTags; unknown names fill nothing.
                                        VerificarePreencherTags(oNo);
                                    }
                                }
                                // Attribute names are matched ignoring case. Id becomes the access
                                // key printed in the footer and QR code, and chCanc, present on a
                                // cancellation, triggers the lookup of the sale file below.
                                foreach (XmlNode oNo in lista.Item(0).Attributes)
                                {
                                    if (oNo.Name.Equals("id", StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        oDET.Id = oNo.Value.Trim();
                                    }
                                    else if (oNo.Name.Equals("chcanc", StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        oDET.chCanc = oNo.Value.Trim();
                                    }
                                    else if (oNo.Name.Equals("versao", StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        oDET.versao = oNo.Value.Trim();
                                    }
                                    else if (oNo.Name.Equals("versaodadosent", StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        oDET.versaoDadosEnt = oNo.Value.Trim();
                                    }
                                    else if (oNo.Name.Equals("versaosb", StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        oDET.versaoSB = oNo.Value.Trim();
                                    }
                                }
                            }


                            // The first Signature element is required. Without one, Item(0) is
                            // null, the resulting exception is caught, and Ler returns false.
                            lista = doc.GetElementsByTagName("Signature");
                            if (lista != null)
                            {
                                foreach (XmlNode oNo in lista.Item(0).ChildNodes)
                                {
                                    if (oNo.Name.Equals("signedinfo", StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        // Only SignedInfo is walked;
                                        // VerificarePreencherTagsSignature descends from it until
                                        // it reaches Reference and its DigestValue.
                                        VerificarePreencherTagsSignature(oNo);
                                    }
                                }
                            }

                        }
                    }
                }

                // chCanc is only set from an infCFe attribute, so a sale document skips this
                // block.
                if (!string.IsNullOrEmpty(oDET.chCanc))
                {
                    if (oIDE.mod == eTipoXML.SAT)
                    {
                        // The sale file name comes from the cancelled key with every "CFE" removed
                        // after upper-casing. For example, chCanc "CFe1234" becomes "1234", and
                        // the file read is AD1234.xml. A failed read makes Ler return false
                        // without producing the receipt.
                        bRetorno = bRetorno && LerXMLVenda(oDET.chCanc.ToUpper().Replace("CFE", string.Empty));
                    }
                }

                // Because of the short-circuit, the report is only built when every earlier step
                // succeeded.
                bRetorno = bRetorno && GerarRelatorio();
            }
            catch (Exception ex)
            {
                // The message is padded to 200 characters, cut to 200 and trimmed, so at most 200
                // characters of it reach AtualizarRetorno.
                Classes.clsPublicas.AtualizarRetorno("999999", "CLSLERXML.Ler: %1", ex.Message.PadRight(200).Substring(0, 200).Trim());
                bRetorno = false;
            }

            return bRetorno;
        }

        /// <summary>
        /// Loads the sale coupon named AD&lt;key&gt;.xml from the folder of XmlFile. From its ide
        /// it copies only nserieSAT, tpAmb and assinaturaQRCODE. Any error, including a missing
        /// file or a name CaminhoNaPasta rejects, returns false without reporting it.
        /// </summary>
        private bool LerXMLVenda(string sChave)
        {
            bool bRetorno = false;

            XmlDocument doc = new XmlDocument();
            XmlNodeList lista = null;
            try
            {
                // Cleared first so that a failed or incomplete sale file leaves these empty
                // instead of keeping values from an earlier call.
                oIDE.nserieSATCanc = string.Empty;
                oIDE.assinaturaQRCODECanc = string.Empty;
                string sArq = "AD" + sChave + ".xml";
                // CaminhoNaPasta throws when the name resolves outside that folder; the catch
                // below turns this into false.
                sArq = CaminhoNaPasta(Path.GetDirectoryName(XmlFile), sArq);

                doc.Load(sArq);

                string sNome = doc.DocumentElement.Name;
                if (!string.IsNullOrEmpty(sNome))
                {
                    // Success only needs a root element; the fields stay empty if the sale file
                    // has no ide section.
                    bRetorno = true;
                    if (doc.SelectSingleNode(sNome) != null)
                    {
                        lista = doc.GetElementsByTagName("infCFe");
                        if (lista != null)
                        {
                            foreach (XmlNode oNo in lista.Item(0).ChildNodes)
                            {
                                // VerificarePreencherTagsVendas acts only on the ide child; all
                                // other sections of the sale are ignored.
                                VerificarePreencherTagsVendas(oNo);
                            }
                        }
                    }
                }
            }
            catch (Exception)
            {
                bRetorno = false;
            }

            return bRetorno;
        }

        /// <summary>
        /// Makes sure the last slot of oPGT is a fresh clsPgto. If the current last slot already
        /// has a cMP, the array grows by one; if its cMP is still empty, that slot is replaced in
        /// place. For example, null gives length 1, ["01"] gives length 2 with a new entry at index
        /// 1, and [""] stays at length 1.
        /// </summary>
        private void addPgt()
        {
            int iTamanho = 1;
            if (oPGT != null)
            {
                iTamanho = oPGT.Length;
                if (!string.IsNullOrEmpty(oPGT[oPGT.Length - 1].cMP))
                {
                    if (oPGT != null)
                    {
                        iTamanho = oPGT.Length + 1;
                    }
                }
            }
            // Array.Resize copies into a new array each time, so adding n payments costs O(n²)
            // copying; the counts involved are small.
            Array.Resize<clsPgto>(ref oPGT, iTamanho);
            oPGT[oPGT.Length - 1] = new clsPgto();
        }
        /// <summary>
        /// Same scheme as addPgt, keyed on xProd. A product slot whose xProd is still empty when
        /// the next prod arrives is replaced, not kept.
        /// </summary>
        private void addProd()
        {
            int iTamanho = 1;
            if (oPRD != null)
            {
                iTamanho = oPRD.Length;
                if (!string.IsNullOrEmpty(oPRD[oPRD.Length - 1].xProd))
                {
                    if (oPRD != null)
                    {
                        iTamanho = oPRD.Length + 1;
                    }
                }
            }
            Array.Resize<clsProd>(ref oPRD, iTamanho);
            oPRD[oPRD.Length - 1] = new clsProd();
        }


        /// <summary>
        /// Appends a fixed line. "P" gives a line with only the n and l tag pairs and no text. "R"
        /// puts sTexto inside the ce and replicate tags, and callers pass "-" or "&gt;" for
        /// separators. Any other sFuncao appends nothing.
        /// </summary>
        private void addInfFixas(string sFuncao, string sTexto = "")
        {
            switch (sFuncao)
            {
                case "P":
                    {
                        addImp(asTexto, Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_n) +
                    Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_n) +
                    Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_l) +
                    Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_l));
                        break;
                    }
                case "R":
                    {
                        addImp(asTexto, Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_n) +
                    Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_ce) +
                    Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_replicate) + sTexto +
                    Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_replicate) +
                    Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_ce) +
                    Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_n) +
                    Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_l) +
                    Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_l));

                        break;
                    }
            }
        }

        /// <summary>
        /// Grows asTexto by one element and stores sTexto at the end. The target is always the
        /// field asTexto, whatever is passed as oIMP.
        /// </summary>
        private void addImp(object oIMP, string sTexto)
        {
            int iTamanho = 1;
            if (asTexto != null)
            {
                iTamanho = asTexto.Length + 1;
            }
            Array.Resize<string>(ref asTexto, iTamanho);
            asTexto[asTexto.Length - 1] = sTexto;
        }

        /// <summary>
        /// Builds the receipt top to bottom. The order is: issuer header, extrato number and title,
        /// the cancellation and test banners, and the consumer. Then come either the cancelled-sale
        /// block or the items, totals, payments and notes. Last come the SAT number, date, grouped
        /// key, barcode and QR code. Any exception, such as a non-numeric CNPJ or a short date,
        /// goes to the outer catch and returns false; lines added before it stay in asTexto.
        /// </summary>
        private bool ExtratoSAT()
        {
            bool bRetorno = false;
            try
            {
                double dDescontos;
                String sTexto;
                String sTextoAux;
                String sTextoItem;

                // Each optional header line below is skipped when its source field is empty, so
                // the header has between one and four text lines.
                addInfFixas("P");
                if (!string.IsNullOrEmpty(oEMIT.xFant))
                {
                    addImp(asTexto, Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_c) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_ce) +
                        oEMIT.xFant +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_ce) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_c) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_l) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_l));
                }
                if (!string.IsNullOrEmpty(oEMIT.xNome))
                {
                    addImp(asTexto, Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_c) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_ce) +
                        oEMIT.xNome +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_ce) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_c) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_l) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_l));
                }
                if (!string.IsNullOrEmpty(oEMIT.xLgr))
                {
                    // Empty parts still keep their separators; for example, xLgr "Rua A", nro
                    // "10", an empty xCpl and xMun "X" with cUF "SP" print "Rua A, 10 -  - X/SP".
                    // cUF is the abbreviation RetUF produced from the IBGE code.
                    addImp(asTexto, Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_c) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_ce) +
                        oEMIT.xLgr + ", " + oEMIT.nro + " - " + oEMIT.xCpl + " - " + oEMIT.xMun + "/" + oIDE.cUF +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_ce) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_c) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_l) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_l));
                }
                // ToUInt64 drops the punctuation problem by requiring digits only, and the custom
                // format inserts the marks. "12345678000195" becomes "12.345.678/0001-95"; shorter
                // input is left-padded with zeros, so "1234" becomes "00.000.000/0012-34". Any
                // non-digit throws and fails the whole extrato.
                sTexto = "CNPJ " + Convert.ToUInt64(oEMIT.CNPJ).ToString(@"00\.000\.000\/0000-00");
                if (!string.IsNullOrEmpty(oEMIT.IE))
                {
                    sTexto += " IE " + Convert.ToUInt64(oEMIT.IE).ToString(@"000\.000\.000\.000");
                }
                addImp(asTexto, Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_c) +
                    Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_ce) +
                    sTexto +
                    Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_ce) +
                    Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_c) +
                    Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_l) +
                    Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_l));

                sTexto = string.Empty;
                // IM is printed only when it has more than 6 characters and is not made only of
                // dots and dashes. Dots and dashes are removed before ToUInt64, so a punctuated
                // IM prints in the same format.
                if (!string.IsNullOrEmpty(oEMIT.IM) && !string.IsNullOrEmpty(oEMIT.IM.Replace(".", "").Replace("-", "")) && oEMIT.IM.Count() > 6)
                {
                    // Thirteen digit placeholders, so "12345678" prints as "0000.012.345.678".
                    sTexto += " IM " + Convert.ToUInt64(oEMIT.IM.Replace(".", "").Replace("-", "")).ToString(@"0000\.000\.000\.000");
                }
                if (sTexto != string.Empty)
                {
                    addImp(asTexto, Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_c) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_ce) +
                        sTexto +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_ce) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_c) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_l) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_l));
                }
                addInfFixas("R", "-");
                addImp(asTexto,
                    Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_n) +
                    Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_b) +
                    Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_ce) +
                    "Extrato No." + (oIDE.tpAmb == "2" ? "000000" : oIDE.nCFe) +
                    Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_ce) +
                    Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_b) +
                    Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_n) +
                    Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_l) +
                    Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_l));
                addImp(asTexto,
                    Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_n) +
                    Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_b) +
                    Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_ce) +
                    "CUPOM FISCAL ELETRÔNICO - SAT" +
                    Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_ce) +
                    Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_b) +
                    Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_n) +
                    Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_l) +
                    Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_l));

                // On a cancellation, this extra bold line comes right after the title.
                if (XmlTipo == 'C')
                {
                    addImp(asTexto, Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_n) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_b) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_ce) +
                        "CANCELAMENTO" +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_ce) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_b) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_n) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_l) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_l));
                }

                // When tpAmb is "2", a bold test banner is printed, followed by three separator
                // lines of '>' (iLinha 0, 1 and 2).
                if (oIDE.tpAmb == "2")
                {
                    addImp(asTexto, Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_n) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_b) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_ce) +
                        " = T E S T E = " +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_ce) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_b) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_n) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_l) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_l));

                    for (int iLinha = 0; iLinha <= 2; iLinha++)
                    {
                        addInfFixas("R", ">");
                    }
                }
                addInfFixas("R", "-");

                // In the cancellation layout, a heading for the cancelled coupon's data appears
                // before the consumer block.
                if (XmlTipo == 'C')
                {
                    addImp(asTexto, Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_n) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_b) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_ae) +
                        "DADOS DO CUPOM FISCAL ELETRÔNICO CANCELADO" +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_ae) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_b) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_n) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_l) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_l));
                    addInfFixas("P");
                }

                // For this line, CNPJ wins over CPF when both exist, while the QR code further
                // down prefers CPF. A CPF such as "12345678901" prints as "123.456.789-01".
                sTexto = string.Empty;
                if (!string.IsNullOrEmpty(oDEST.CNPJ))
                {
                    sTexto = Convert.ToUInt64(oDEST.CNPJ).ToString(@"00\.000\.000\/0000-00");
                }
                else if (!string.IsNullOrEmpty(oDEST.CPF))
                {
                    sTexto = Convert.ToUInt64(oDEST.CPF).ToString(@"000\.000\.000-00");
                }
                // The whole consumer block, including its closing separator, appears only when a
                // CPF or CNPJ was read.
                if (!string.IsNullOrEmpty(sTexto))
                {
                    addImp(asTexto, Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_n) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_ae) +
                        "CPF/CNPJ do Consumidor: " + sTexto +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_ae) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_n) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_l) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_l));
                    if (!string.IsNullOrEmpty(oDEST.xNome))
                    {
                        addImp(asTexto, Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_n) +
                            Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_ae) +
                            "Razão Social/Nome: " + oDEST.xNome.PadRight(100).Substring(0, 40).Trim() +
                            Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_ae) +
                            Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_n) +
                            Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_l) +
                            Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_l));
                    }
                    addInfFixas("R", "-");
                }

                // The cancellation layout prints no items. It shows the cancelled sale's total,
                // the sale's SAT number from LerXMLVenda, the sale's date and time from oDET, and
                // the cancelled key as text, barcode and QR code.
                if (XmlTipo == 'C')
                {
                    addImp(asTexto, Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_n) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_b) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_ae) +
                        "TOTAL R$ " + FormatNumber('V', oTOT.vCFe) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_ae) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_b) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_n) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_l) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_l));
                    
                    addImp(asTexto, Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_n) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_b) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_ce) +
                        "SAT No. " + oIDE.nserieSATCanc +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_ce) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_b) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_n) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_l) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_l));
                    
                    // dEmi must be yyyyMMdd and hEmi HHmmss; they are reordered to dd/MM/yyyy -
                    // HH:mm:ss. A shorter value makes Substring throw and the extrato fails.
                    sTexto = string.Format("{0}/{1}/{2}", oDET.dEmi.Substring(6, 2), oDET.dEmi.Substring(4, 2), oDET.dEmi.Substring(0, 4)) + " - ";
                    sTexto += string.Format("{0}:{1}:{2}", oDET.hEmi.Substring(0, 2), oDET.hEmi.Substring(2, 2), oDET.hEmi.Substring(4, 2));
                    addImp(asTexto, Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_n) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_ce) +
                        sTexto +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_ce) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_n) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_l) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_l));
                    // The key, with "CFE" removed, must have at least 44 characters. It is printed
                    // as 11 groups of 4 separated by two spaces; anything beyond 44 characters is
                    // not shown, and fewer characters throw.
                    sTexto = oDET.chCanc.ToUpper().Replace("CFE", string.Empty);
                    sTexto = string.Format("{0}  {1}  {2}  {3}  {4}  {5}  {6}  {7}  {8}  {9}  {10}",
                       sTexto.Substring(0, 4),
                       sTexto.Substring(4, 4),
                       sTexto.Substring(8, 4),
                       sTexto.Substring(12, 4),
                       sTexto.Substring(16, 4),
                       sTexto.Substring(20, 4),
                       sTexto.Substring(24, 4),
                       sTexto.Substring(28, 4),
                       sTexto.Substring(32, 4),
                       sTexto.Substring(36, 4),
                       sTexto.Substring(40, 4));
                    addImp(asTexto, Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_n) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_c) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_ce) +
                        sTexto +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_ce) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_c) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_n) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_l) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_l));

                    // The barcode carries the key ungrouped and without the CFe prefix.
                    sTexto = Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_code128) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_ce) +
                        oDET.chCanc.ToUpper().Replace("CFE", "") +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_ce) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_code128);
                    addImp(asTexto, sTexto);

                    sTexto = string.Empty;
                    // The QR code uses the consumer's CPF first and falls back to the CNPJ;
                    // without either, the field is left empty between its separators.
                    if (!string.IsNullOrEmpty(oDEST.CPF))
                    {
                        sTexto = oDEST.CPF;
                    }
                    else if (!string.IsNullOrEmpty(oDEST.CNPJ))
                    {
                        sTexto = oDEST.CNPJ;
                    }
                    // The QR payload is five fields joined by "|": the raw chCanc with its prefix,
                    // the date and time run together, vCFe as read from the XML, the consumer
                    // document, and the sale's QR signature.
                    sTexto = Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_qrcode) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_ce) +
                        oDET.chCanc +
                        "|" + oDET.dEmi + oDET.hEmi +
                        "|" + oTOT.vCFe +
                        "|" + sTexto +
                        "|" + oIDE.assinaturaQRCODECanc +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_ce) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_qrcode);
                    addImp(asTexto, sTexto);
                }
                else
                {
                    // In the sale layout, the column header is followed by one block per product.
                    addImp(asTexto, Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_n) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_c) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_ae) +
                        "#  |COD | DESC | QTD | UN | VL UN R$ | (VL TR R$)* | VL ITEM R$" +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_ae) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_c) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_n) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_l) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_l));
                    addInfFixas("R", "-");
                    // If the XML has no det/prod, oPRD is still null and this throws, so the
                    // extrato fails.
                    for (int iCont = 0; iCont <= oPRD.Length - 1; iCont++)
                    {
                        // nItem is left-padded to three digits, so "7" becomes "007".
                        sTextoItem = oPRD[iCont].nItem.PadLeft(3, '0') + " " + oPRD[iCont].cProd + " " + oPRD[iCont].xProd.Trim() + " ";

                        // Builds quantity, unit, unit price, an optional tax amount in
                        // parentheses, then "|" and the item total. For example, qCom "2.0000",
                        // uCom "UN", vUnCom "1.5" and vProd "3.00" give "2 UN X 1.50|3.00"; the
                        // decimal mark follows the current culture.
                        sTextoAux = FormatNumber('Q', oPRD[iCont].qCom) + " " + oPRD[iCont].uCom + " X " + FormatNumber('V', oPRD[iCont].vUnCom) + (NotEmptyMaiorZero(oPRD[iCont].vItem12741) ? "(" + oPRD[iCont].vItem12741 + ")" : string.Empty) + "|" + FormatNumber('V', oPRD[iCont].vProd);

                        // Wrapping is applied only when ColunasComprimido is set and the combined
                        // text is too long. The description part is cut into pieces of exactly
                        // ColunasComprimido characters, and each piece becomes its own line; the
                        // value part is never split. For example, with 10 columns, a 23-character
                        // description and a 15-character value part, the result is two
                        // 10-character lines, then the 3-character rest alone (since 3 + 15 - 1 >
                        // 10), then the value part.
                        if ((ColunasComprimido != 0) && ((sTextoItem + sTextoAux).Length - 1 > ColunasComprimido))
                        {
                            sTexto = string.Empty;
                            for (int iContAux = 0; iContAux <= sTextoItem.Length - 1; iContAux++)
                            {
                                sTexto += sTextoItem[iContAux].ToString();
                                if (sTexto.Length == ColunasComprimido)
                                {
                                    addImp(asTexto, Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_n) +
                                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_c) +
                                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_ae) +
                                        sTexto +
                                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_ae) +
                                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_c) +
                                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_n) +
                                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_l) +
                                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_l));
                                    sTexto = string.Empty;
                                }
                            }
                            // If the leftover piece and the value part still do not fit together,
                            // the leftover is printed alone and the value part starts a new line.
                            if ((sTexto + sTextoAux).Length - 1 > ColunasComprimido)
                            {
                                addImp(asTexto, Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_n) +
                                    Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_c) +
                                    Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_ae) +
                                    sTexto +
                                    Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_ae) +
                                    Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_c) +
                                    Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_n) +
                                    Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_l) +
                                    Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_l));
                                sTexto = string.Empty;
                            }

                            sTexto += sTextoAux;
                        }
                        else
                        {
                            // Without wrapping, the whole item is sent as a single line.
                            sTexto = sTextoItem + sTextoAux;
                        }
                        if (sTexto != string.Empty)
                        {
                            // Only this item line and its adjustment lines get the ajustar tag
                            // around the text. Those adjustment lines close it with TAGf_ajustar,
                            // as the totals below do.
                            addImp(asTexto, Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_n) +
                                Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_c) +
                                Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_ae) +
                                Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_ajustar) +
                                sTexto +
                                Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_ajustar) +
                                Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_ae) +
                                Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_c) +
                                Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_n) +
                                Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_l) +
                                Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_l));
                        }

                        // Each adjustment line is printed only when its value parses to more than
                        // zero; the label and the signed amount are separated by "|".
                        if (NotEmptyMaiorZero(oPRD[iCont].vDesc))
                        {
                            addImp(asTexto, Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_n) +
                                Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_c) +
                                Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_ae) +
                                Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_ajustar) +
                                "desconto sobre item|-" + FormatNumber('V', oPRD[iCont].vDesc) +
                                Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_ajustar) +
                                Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_ae) +
                                Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_c) +
                                Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_n) +
                                Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_l) +
                                Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_l));
                        }
                        if (NotEmptyMaiorZero(oPRD[iCont].vRatDesc))
                        {
                            addImp(asTexto, Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_n) +
                                Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_c) +
                                Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_ae) +
                                Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_ajustar) +
                                "rateio de desconto sobre subtotal|-" + FormatNumber('V', oPRD[iCont].vRatDesc) +
                                Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_ajustar) +
                                Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_ae) +
                                Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_c) +
                                Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_n) +
                                Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_l) +
                                Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_l));
                        }
                        if (NotEmptyMaiorZero(oPRD[iCont].vOutro))
                        {
                            addImp(asTexto, Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_n) +
                                Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_c) +
                                Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_ae) +
                                Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_ajustar) +
                                "acréscimo sobre item|+" + FormatNumber('V', oPRD[iCont].vOutro) +
                                Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_ajustar) +
                                Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_ae) +
                                Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_c) +
                                Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_n) +
                                Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_l) +
                                Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_l));
                        }
                        if (NotEmptyMaiorZero(oPRD[iCont].vRatAcr))
                        {
                            addImp(asTexto, Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_n) +
                               Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_c) +
                               Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_ae) +
                               Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_ajustar) +
                               "rateio de acréscimo sobre subtotal|+" + FormatNumber('V', oPRD[iCont].vRatAcr) +
                               Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_ajustar) +
                               Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_ae) +
                               Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_c) +
                               Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_n) +
                               Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_l) +
                               Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_l));
                        }
                    }
                    // The totals block opens with an empty line and the gross total of items.
                    addInfFixas("P");
                    addImp(asTexto,
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_n) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_ae) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_ajustar) +
                        "Total bruto de itens |" + FormatNumber('V', oTOT.vProd) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_ajustar) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_ae) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_n) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_l) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_l));

                    // Somar returns vOutro minus vDesc. A positive result prints "+" and anything
                    // else prints "-". For example, vDesc "5.00" and vOutro "2.00" give -3 and
                    // print "-3.00"; equal values give 0 and still print "-".
                    if (NotEmptyMaiorZero(oTOT.vDesc) || NotEmptyMaiorZero(oTOT.vOutro))
                    {
                        dDescontos = Somar(oTOT.vDesc, oTOT.vOutro);
                        addImp(asTexto, Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_n) +
                            Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_ae) +
                            Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_ajustar) +
                            "Total de descontos/acréscimo sobre item |" + ((dDescontos > 0) ? "+" : "-") + FormatNumber('V', Math.Abs(dDescontos).ToString("0.00")) +
                            Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_ajustar) +
                            Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_ae) +
                            Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_n) +
                            Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_l) +
                            Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_l));
                    }
                    // The subtotal discount and subtotal surcharge come from DescAcrEntr and are
                    // each printed only when greater than zero.
                    if (NotEmptyMaiorZero(oTOT.vDescSubtot))
                    {
                        addImp(asTexto, Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_n) +
                            Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_ae) +
                            Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_ajustar) +
                            "Desconto sobre subtotal |-" + FormatNumber('V', oTOT.vDescSubtot) +
                            Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_ajustar) +
                            Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_ae) +
                            Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_n) +
                            Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_l) +
                            Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_l));
                    }
                    if (NotEmptyMaiorZero(oTOT.vAcresSubtot))
                    {
                        addImp(asTexto, Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_n) +
                            Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_ae) +
                            Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_ajustar) +
                            "Acréscimo sobre subtotal |+" + FormatNumber('V', oTOT.vAcresSubtot) +
                            Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_ajustar) +
                            Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_ae) +
                            Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_n) +
                            Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_l) +
                            Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_l));
                    }
                    // The total is the only bold line of the totals block.
                    addImp(asTexto, Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_n) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_b) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_ae) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_ajustar) +
                        "TOTAL R$|" + FormatNumber('V', oTOT.vCFe) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_ajustar) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_ae) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_b) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_n) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_l) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_l));
                    addInfFixas("P");

                    // If no MP element with a cMP was read, oPGT is null and this throws, so the
                    // extrato fails.
                    for (int iCont = 0; iCont <= oPGT.Length - 1; iCont++)
                    {
                        sTexto = oPGT[iCont].cMP;
                        // Codes are matched exactly, so "1" instead of "01" falls into Outros, and
                        // so does a null cMP.
                        switch (sTexto)
                        {
                            case "01":
                                sTexto = "Dinheiro";
                                break;
                            case "02":
                                sTexto = "Cheque";
                                break;
                            case "03":
                                sTexto = "Cartão de Crédito";
                                break;
                            case "04":
                                sTexto = "Cartão de Débito";
                                break;
                            case "05":
                                sTexto = "Crédito Loja";
                                break;
                            case "10":
                                sTexto = "Vale Alimentação";
                                break;
                            case "11":
                                sTexto = "Vale Refeição";
                                break;
                            case "12":
                                sTexto = "Vale Presente";
                                break;
                            case "13":
                                sTexto = "Vale Combustível";
                                break;
                            default:
                                sTexto = "Outros";
                                break;
                        }
                        addImp(asTexto, Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_n) +
                            Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_ae) +
                            Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_ajustar) +
                            sTexto + "|" + FormatNumber('V', oPGT[iCont].vMP) +
                            Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_ajustar) +
                            Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_ae) +
                            Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_n) +
                            Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_l) +
                            Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_l));
                    }

                    // The change line is printed only when vTroco is greater than zero.
                    if (NotEmptyMaiorZero(oTOT.vTroco))
                    {
                        addImp(asTexto, Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_n) +
                            Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_ae) +
                            Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_ajustar) +
                            "Troco R$|" + FormatNumber('V', oTOT.vTroco) +
                            Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_ajustar) +
                            Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_ae) +
                            Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_n) +
                            Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_l) +
                            Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_l));
                    }

                    addInfFixas("P");
                    // obsFisco and infCpl come from infAdic and are each printed only when not
                    // empty.
                    if (!string.IsNullOrEmpty(oINF.obsFisco))
                    {
                        addImp(asTexto, Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_n) +
                            Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_c) +
                            Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_ae) +
                            oINF.obsFisco +
                            Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_ae) +
                            Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_c) +
                            Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_n) +
                            Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_l) +
                            Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_l));
                    }

                    addInfFixas("R", "-");
                    if (!string.IsNullOrEmpty(oINF.infCpl))
                    {
                        addImp(asTexto, Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_n) +
                            Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_c) +
                            Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_ae) +
                            "OBSERVAÇÕES DO CONTRIBUINTE" +
                            Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_ae) +
                            Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_c) +
                            Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_n) +
                            Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_l) +
                            Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_l));
                        addImp(asTexto, Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_n) +
                            Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_c) +
                            Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_ae) +
                            oINF.infCpl +
                            Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_ae) +
                            Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_c) +
                            Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_n) +
                            Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_l) +
                            Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_l));
                    }

                    // The tax note, the tax total vCFeLei12741 and the law reference are always
                    // printed in the sale layout, even when the values are empty.
                    addImp(asTexto, Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_n) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_c) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_ae) +
                        "*Valor aproximado dos tributos do item" +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_ae) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_c) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_n) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_l) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_l));
                    addImp(asTexto, Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_n) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_c) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_ae) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_ajustar) +
                        "Valor aproximado dos tributos deste cupom R$ |" + FormatNumber('V', oTOT.vCFeLei12741) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_ajustar) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_ae) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_c) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_n) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_l) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_l));
                    addImp(asTexto, Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_n) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_c) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_ae) +
                        "(Conforme Lei Fed. 12.741/2012)" +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_ae) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_c) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_n) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_l) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_l));
                }
                // From here on both layouts share the footer.
                addInfFixas("R", "-");

                // A cancellation prints a heading here, because the SAT number, date, key and QR
                // code that follow belong to the cancellation document itself.
                if (XmlTipo == 'C')
                {
                    addImp(asTexto, Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_n) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_b) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_ce) +
                        "DADOS DO CUPOM FISCAL ELETRÔNICO DE CANCELAMENTO" +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_ce) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_b) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_n) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_l) +
                        Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_l));
                }

                // nserieSAT comes from the ide of the document that was read, not from the sale
                // file.
                addImp(asTexto, Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_n) +
                    Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_b) +
                    Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_ce) +
                    "SAT No. " + oIDE.nserieSAT +
                    Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_ce) +
                    Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_b) +
                    Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_n) +
                    Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_l) +
                    Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_l));
                
                // oIDE.dEmi and hEmi, from the ide section, are used here, with the same yyyyMMdd
                // and HHmmss requirements as above.
                sTexto = string.Format("{0}/{1}/{2}", oIDE.dEmi.Substring(6, 2), oIDE.dEmi.Substring(4, 2), oIDE.dEmi.Substring(0, 4)) + " - ";
                sTexto += string.Format("{0}:{1}:{2}", oIDE.hEmi.Substring(0, 2), oIDE.hEmi.Substring(2, 2), oIDE.hEmi.Substring(4, 2));
                addImp(asTexto, Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_n) +
                    Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_ce) +
                    sTexto +
                    Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_ce) +
                    Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_n) +
                    Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_l) +
                    Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_l));
                
                // The infCFe Id attribute provides the key, grouped the same way as the cancelled
                // key; it must have at least 44 characters after "CFE" is removed.
                sTexto = oDET.Id.ToUpper().Replace("CFE", string.Empty);
                sTexto = string.Format("{0}  {1}  {2}  {3}  {4}  {5}  {6}  {7}  {8}  {9}  {10}",
                   sTexto.Substring(0, 4),
                   sTexto.Substring(4, 4),
                   sTexto.Substring(8, 4),
                   sTexto.Substring(12, 4),
                   sTexto.Substring(16, 4),
                   sTexto.Substring(20, 4),
                   sTexto.Substring(24, 4),
                   sTexto.Substring(28, 4),
                   sTexto.Substring(32, 4),
                   sTexto.Substring(36, 4),
                   sTexto.Substring(40, 4));
                addImp(asTexto, Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_n) +
                    Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_c) +
                    Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_ce) +
                    sTexto +
                    Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_ce) +
                    Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_c) +
                    Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_n) +
                    Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_l) +
                    Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_l));

                sTexto = Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_code128) +
                    Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_ce) +
                    oDET.Id.ToUpper().Replace("CFE", "") +
                    Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_ce) +
                    Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_code128);
                addImp(asTexto, sTexto);

                sTexto = string.Empty;
                if (!string.IsNullOrEmpty(oDEST.CPF))
                {
                    sTexto = oDEST.CPF;
                }
                else if (!string.IsNullOrEmpty(oDEST.CNPJ))
                {
                    sTexto = oDEST.CNPJ;
                }
                // This QR code has the same five fields as the cancellation one, but uses the Id,
                // the ide date and time, and the document's own QR signature.
                sTexto = Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_qrcode) +
                    Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGi_ce) +
                    oDET.Id +
                    "|" + oIDE.dEmi + oIDE.hEmi +
                    "|" + oTOT.vCFe +
                    "|" + sTexto +
                    "|" + oIDE.assinaturaQRCODE +
                    Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_ce) +
                    Classes.clsPublicas.eTAGTXTToStr(Classes.clsPublicas.eTAGTXT.TAGf_qrcode);
                addImp(asTexto, sTexto);

                // The result is set before writing the files, so a failed write still returns
                // true.
                bRetorno = true;
                try
                {
                    // The copy is made before anything is written, so the tag-free lines are
                    // derived without changing asTexto.
                    string[] asTemp = (string[])asTexto.Clone();
                    // The file name includes numeroCaixa. CaminhoNaPasta rejects a name containing
                    // a directory separator, and File.WriteAllLines does not create the SAT
                    // folder; either failure skips the files silently.
                    File.WriteAllLines(CaminhoNaPasta(@".\SAT", "cfe_fmt_" + oIDE.numeroCaixa.ToString().Trim() + ".txt"), asTexto);
                    for (int iCont = 0; iCont < asTemp.Length; iCont++)
                    {
                        // The second file holds the same lines with every tag removed by
                        // RemoverTodasTags.
                        asTemp[iCont] = Classes.clsPublicas.RemoverTodasTags(asTemp[iCont]);
                    }
                    File.WriteAllLines(CaminhoNaPasta(@".\SAT", "cfe_sfmt_" + oIDE.numeroCaixa.ToString().Trim() + ".txt"), asTemp);
                }
                catch (Exception)
                {
                }
            }
            catch (Exception ex)
            {
                // The same 200-character limit as in Ler applies to the reported message.
                Classes.clsPublicas.AtualizarRetorno("999999", "CLSLERXML.ExtratoSAT: %1", ex.Message.PadRight(200).Substring(0, 200).Trim());
                bRetorno = false;
            }

            return bRetorno;
        }
        /// <summary>
        /// Formata o valor numérico para impressão
        /// </summary>
        /// <param name="cFuncao">Funcao V = valor, Q = quantidade</param>
        /// <param name="sValor">Valor a ser formatado</param>
        private string FormatNumber(char cFuncao, string sValor)
        {
            switch (cFuncao)
            {
                case 'Q':
                    {
                        try
                        {
                            // Commas become dots before an invariant parse, so "2,5" and "2.5"
                            // both parse as 2.5. A value that uses both marks, such as "1,234.50",
                            // fails to parse.
                            sValor = sValor.Replace(',', '.');
                            // ToString() uses the current culture, so "2.5000" becomes "2.5" or
                            // "2,5". A null or unparseable value falls back to "1".
                            sValor = double.Parse(sValor, System.Globalization.NumberStyles.Any, System.Globalization.CultureInfo.InvariantCulture).ToString();
                        }
                        catch (Exception)
                        {
                            sValor = "1";
                        }

                        break;
                    }
                case 'V':
                    {
                        try
                        {
                            sValor = sValor.Replace(',', '.');
                            // Formatted to three places and then one trailing zero is dropped:
                            // "5.5" gives "5.500" then "5.50", while "1.235" keeps all three
                            // places. The decimal mark follows the current culture.
                            sValor = double.Parse(sValor, System.Globalization.NumberStyles.Any, System.Globalization.CultureInfo.InvariantCulture).ToString("0.000");
                            if (sValor.Substring(sValor.Length - 1, 1) == "0")
                            {
                                sValor = sValor.Substring(0, sValor.Length - 1).Trim();
                            }
                        }
                        catch (Exception)
                        {
                            // Null or unparseable values print as "0,00".
                            sValor = "0,00";
                        }
                        break;
                    }
            }

            return sValor;
        }

        /// <summary>
        /// Gera relatório de acordo com o tipo passado no XML 
        /// </summary>
        private bool GerarRelatorio()
        {
            bool bRetorno = false;
            switch (oIDE.mod)
            {
                case eTipoXML.SAT:
                    {
                        bRetorno = ExtratoSAT();
                        break;
                    }
                case eTipoXML.Nenhum:
                    break;
                case eTipoXML.NFe:
                    break;
                case eTipoXML.NFCe:
                    break;
                default:
                    break;
            }

            return bRetorno;
        }
        /// <summary>
        /// Prenche os dados do XML
        /// </summary>
        private void VerificarePreencherTags(XmlNode oNo)
        {
            foreach (XmlNode oNoAux in oNo.ChildNodes)
            {
                // The parent check runs once per child; for a parent not listed below, every child
                // falls through and nothing is stored.
                if (oNo.Name.Equals("ide", StringComparison.InvariantCultureIgnoreCase))
                {
                    if (oNoAux.Name.Equals("cuf", StringComparison.InvariantCultureIgnoreCase))
                    {
                        // RetUF turns the numeric IBGE code into the state abbreviation printed in
                        // the address line; a non-numeric cUF throws and fails Ler.
                        oIDE.cUF = RetUF(oNoAux.InnerText.Trim());
                    }
                    else if (oNoAux.Name.Equals("cnf", StringComparison.InvariantCultureIgnoreCase))
                    {
                        oIDE.cNF = oNoAux.InnerText.Trim();
                    }
                    else if (oNoAux.Name.Equals("nseriesat", StringComparison.InvariantCultureIgnoreCase))
                    {
                        oIDE.nserieSAT = oNoAux.InnerText.Trim();
                    }
                    else if (oNoAux.Name.Equals("cdv", StringComparison.InvariantCultureIgnoreCase))
                    {
                        oIDE.cDV = oNoAux.InnerText.Trim();
                    }
                    else if (oNoAux.Name.Equals("cnpj", StringComparison.InvariantCultureIgnoreCase))
                    {
                        oIDE.CNPJ = oNoAux.InnerText.Trim();
                    }
                    else if (oNoAux.Name.Equals("signac", StringComparison.InvariantCultureIgnoreCase))
                    {
                        oIDE.signAC = oNoAux.InnerText.Trim();
                    }
                    else if (oNoAux.Name.Equals("numerocaixa", StringComparison.InvariantCultureIgnoreCase))
                    {
                        oIDE.numeroCaixa = oNoAux.InnerText.Trim();
                    }
                    else if (oNoAux.Name.Equals("mod", StringComparison.InvariantCultureIgnoreCase))
                    {
                        // An unparseable mod becomes Nenhum, which stops the report in
                        // GerarRelatorio.
                        oIDE.mod = StrEnumTipoXML(oNoAux.InnerText.Trim());
                    }
                    else if (oNoAux.Name.Equals("ncfe", StringComparison.InvariantCultureIgnoreCase))
                    {
                        oIDE.nCFe = oNoAux.InnerText.Trim();
                    }
                    else if (oNoAux.Name.Equals("demi", StringComparison.InvariantCultureIgnoreCase))
                    {
                        oIDE.dEmi = oNoAux.InnerText.Trim();
                    }
                    else if (oNoAux.Name.Equals("hemi", StringComparison.InvariantCultureIgnoreCase))
                    {
                        oIDE.hEmi = oNoAux.InnerText.Trim();
                    }
                    else if (oNoAux.Name.Equals("tpamb", StringComparison.InvariantCultureIgnoreCase))
                    {
                        oIDE.tpAmb = oNoAux.InnerText.Trim();
                    }
                    else if (oNoAux.Name.Equals("assinaturaqrcode", StringComparison.InvariantCultureIgnoreCase))
                    {
                        oIDE.assinaturaQRCODE = oNoAux.InnerText.Trim();
                    }

                }
                else if (oNo.Name.Equals("emit", StringComparison.InvariantCultureIgnoreCase))
                {
                    if (oNoAux.Name.Equals("cnpj", StringComparison.InvariantCultureIgnoreCase))
                    {
                        oEMIT.CNPJ = oNoAux.InnerText.Trim();
                    }
                    else if (oNoAux.Name.Equals("xnome", StringComparison.InvariantCultureIgnoreCase))
                    {
                        oEMIT.xNome = oNoAux.InnerText.Trim();
                    }
                    else if (oNoAux.Name.Equals("xfant", StringComparison.InvariantCultureIgnoreCase))
                    {
                        oEMIT.xFant = oNoAux.InnerText.Trim();
                    }
                    else if (oNoAux.Name.Equals("enderemit", StringComparison.InvariantCultureIgnoreCase))
                    {
                        // Address fields sit one level down, in enderEmit, and are handled by that
                        // branch below.
                        VerificarePreencherTags(oNoAux);
                    }
                    else if (oNoAux.Name.Equals("ie", StringComparison.InvariantCultureIgnoreCase))
                    {
                        oEMIT.IE = oNoAux.InnerText.Trim();
                    }
                    else if (oNoAux.Name.Equals("im", StringComparison.InvariantCultureIgnoreCase))
                    {
                        oEMIT.IM = oNoAux.InnerText.Trim();
                    }
                    else if (oNoAux.Name.Equals("cregtrib", StringComparison.InvariantCultureIgnoreCase))
                    {
                        oEMIT.cRegTrib = oNoAux.InnerText.Trim();
                    }
                    else if (oNoAux.Name.Equals("cregtribissqn", StringComparison.InvariantCultureIgnoreCase))
                    {
                        oEMIT.cRegTribISSQN = oNoAux.InnerText.Trim();
                    }
                    else if (oNoAux.Name.Equals("indratissqn", StringComparison.InvariantCultureIgnoreCase))
                    {
                        oEMIT.indRatISSQN = oNoAux.InnerText.Trim();
                    }
                }
                else if (oNo.Name.Equals("enderemit", StringComparison.InvariantCultureIgnoreCase))
                {
                    if (oNoAux.Name.Equals("xlgr", StringComparison.InvariantCultureIgnoreCase))
                    {
                        oEMIT.xLgr = oNoAux.InnerText.Trim();
                    }
                    else if (oNoAux.Name.Equals("nro", StringComparison.InvariantCultureIgnoreCase))
                    {
                        oEMIT.nro = oNoAux.InnerText.Trim();
                    }
                    else if (oNoAux.Name.Equals("xcpl", StringComparison.InvariantCultureIgnoreCase))
                    {
                        oEMIT.xCpl = oNoAux.InnerText.Trim();
                    }
                    else if (oNoAux.Name.Equals("xbairro", StringComparison.InvariantCultureIgnoreCase))
                    {
                        oEMIT.xBairro = oNoAux.InnerText.Trim();
                    }
                    else if (oNoAux.Name.Equals("xmun", StringComparison.InvariantCultureIgnoreCase))
                    {
                        oEMIT.xMun = oNoAux.InnerText.Trim();
                    }
                    else if (oNoAux.Name.Equals("cep", StringComparison.InvariantCultureIgnoreCase))
                    {
                        oEMIT.CEP = oNoAux.InnerText.Trim();
                    }
                }
                else if (oNo.Name.Equals("dest", StringComparison.InvariantCultureIgnoreCase))
                {
                    if (oNoAux.Name.Equals("cpf", StringComparison.InvariantCultureIgnoreCase))
                    {
                        oDEST.CPF = oNoAux.InnerText.Trim();
                    }
                    else if (oNoAux.Name.Equals("cnpj", StringComparison.InvariantCultureIgnoreCase))
                    {
                        oDEST.CNPJ = oNoAux.InnerText.Trim();
                    }
                    else if (oNoAux.Name.Equals("xnome", StringComparison.InvariantCultureIgnoreCase))
                    {
                        oDEST.xNome = oNoAux.InnerText.Trim();
                    }
                }
                else if (oNo.Name.Equals("det", StringComparison.InvariantCultureIgnoreCase))
                {
                    if (oNoAux.Name.Equals("prod", StringComparison.InvariantCultureIgnoreCase))
                    {
                        // A new product slot is opened before the prod fields are read, so they
                        // fill this item. oNo here is the det element, which is why nItem comes
                        // from det's attributes.
                        addProd();
                        foreach (XmlNode oNo2 in oNo.Attributes)
                        {
                            if (oNo2.Name.Equals("nitem", StringComparison.InvariantCultureIgnoreCase))
                            {
                                oPRD[oPRD.Length - 1].nItem = oNo2.Value.Trim();
                            }
                        }
                        VerificarePreencherTags(oNoAux);
                    }
                    else if (oNoAux.Name.Equals("obsfiscodet", StringComparison.InvariantCultureIgnoreCase))
                    {
                        // obsFiscoDet and imposto write into the last product. Within a det, prod
                        // must therefore come before them; otherwise the values attach to the
                        // previous item, or throw when no item exists yet.
                        VerificarePreencherTags(oNoAux);
                    }
                    else if (oNoAux.Name.Equals("imposto", StringComparison.InvariantCultureIgnoreCase))
                    {
                        VerificarePreencherTags(oNoAux);
                    }
                }
                else if (oNo.Name.Equals("prod", StringComparison.InvariantCultureIgnoreCase))
                {
                    if (oNoAux.Name.Equals("cprod", StringComparison.InvariantCultureIgnoreCase))
                    {
                        oPRD[oPRD.Length - 1].cProd = oNoAux.InnerText.Trim();
                    }
                    else if (oNoAux.Name.Equals("cean", StringComparison.InvariantCultureIgnoreCase))
                    {
                        oPRD[oPRD.Length - 1].cEAN = oNoAux.InnerText.Trim();
                    }
                    else if (oNoAux.Name.Equals("xprod", StringComparison.InvariantCultureIgnoreCase))
                    {
                        oPRD[oPRD.Length - 1].xProd = oNoAux.InnerText.Trim();
                    }
                    else if (oNoAux.Name.Equals("ncm", StringComparison.InvariantCultureIgnoreCase))
                    {
                        oPRD[oPRD.Length - 1].NCM = oNoAux.InnerText.Trim();
                    }
                    else if (oNoAux.Name.Equals("cfop", StringComparison.InvariantCultureIgnoreCase))
                    {
                        oPRD[oPRD.Length - 1].CFOP = oNoAux.InnerText.Trim();
                    }
                    else if (oNoAux.Name.Equals("ucom", StringComparison.InvariantCultureIgnoreCase))
                    {
                        oPRD[oPRD.Length - 1].uCom = oNoAux.InnerText.Trim();
                    }
                    else if (oNoAux.Name.Equals("qcom", StringComparison.InvariantCultureIgnoreCase))
                    {
                        oPRD[oPRD.Length - 1].qCom = oNoAux.InnerText.Trim();
                    }
                    else if (oNoAux.Name.Equals("vuncom", StringComparison.InvariantCultureIgnoreCase))
                    {
                        oPRD[oPRD.Length - 1].vUnCom = oNoAux.InnerText.Trim();
                    }
                    else if (oNoAux.Name.Equals("vprod", StringComparison.InvariantCultureIgnoreCase))
                    {
                        oPRD[oPRD.Length - 1].vProd = oNoAux.InnerText.Trim();
                    }
                    else if (oNoAux.Name.Equals("indregra", StringComparison.InvariantCultureIgnoreCase))
                    {
                        oPRD[oPRD.Length - 1].indRegra = oNoAux.InnerText.Trim();
                    }
                    else if (oNoAux.Name.Equals("vdesc", StringComparison.InvariantCultureIgnoreCase))
                    {
                        oPRD[oPRD.Length - 1].vDesc = oNoAux.InnerText.Trim();
                    }
                    else if (oNoAux.Name.Equals("voutro", StringComparison.InvariantCultureIgnoreCase))
                    {
                        oPRD[oPRD.Length - 1].vOutro = oNoAux.InnerText.Trim();
                    }
                    else if (oNoAux.Name.Equals("vitem", StringComparison.InvariantCultureIgnoreCase))
                    {
                        oPRD[oPRD.Length - 1].vItem = oNoAux.InnerText.Trim();
                    }
                    else if (oNoAux.Name.Equals("vratdesc", StringComparison.InvariantCultureIgnoreCase))
                    {
                        oPRD[oPRD.Length - 1].vRatDesc = oNoAux.InnerText.Trim();
                    }
                    else if (oNoAux.Name.Equals("vratacr", StringComparison.InvariantCultureIgnoreCase))
                    {
                        oPRD[oPRD.Length - 1].vRatAcr = oNoAux.InnerText.Trim();
                    }
                }
                else if (oNo.Name.Equals("obsfiscodet", StringComparison.InvariantCultureIgnoreCase))
                {
                    if (oNoAux.Name.Equals("xcampodet", StringComparison.InvariantCultureIgnoreCase))
                    {
                        oPRD[oPRD.Length - 1].xCampoDet = oNoAux.InnerText.Trim();
                    }
                    else if (oNoAux.Name.Equals("xtextodet", StringComparison.InvariantCultureIgnoreCase))
                    {
                        oPRD[oPRD.Length - 1].xTextoDet = oNoAux.InnerText.Trim();
                    }
                }
                else if (oNo.Name.Equals("imposto", StringComparison.InvariantCultureIgnoreCase))
                {
                    if (oNoAux.Name.Equals("vitem12741", StringComparison.InvariantCultureIgnoreCase))
                    {
                        oPRD[oPRD.Length - 1].vItem12741 = oNoAux.InnerText.Trim();
                    }
                }
                else if (oNo.Name.Equals("total", StringComparison.InvariantCultureIgnoreCase))
                {
                    // ICMSTot and vCFe are handled by this chain; the second chain just below
                    // handles DescAcrEntr and vCFeLei12741.
                    if (oNoAux.Name.Equals("icmstot", StringComparison.InvariantCultureIgnoreCase))
                    {
                        VerificarePreencherTags(oNoAux);
                    }
                    else if (oNoAux.Name.Equals("vcfe", StringComparison.InvariantCultureIgnoreCase))
                    {
                        oTOT.vCFe = oNoAux.InnerText.Trim();
                    }

                    if (oNoAux.Name.Equals("descacrentr", StringComparison.InvariantCultureIgnoreCase))
                    {
                        VerificarePreencherTags(oNoAux);
                    }
                    else if (oNoAux.Name.Equals("vcfelei12741", StringComparison.InvariantCultureIgnoreCase))
                    {
                        oTOT.vCFeLei12741 = oNoAux.InnerText.Trim();
                    }

                }
                else if (oNo.Name.Equals("icmstot", StringComparison.InvariantCultureIgnoreCase))
                {
                    if (oNoAux.Name.Equals("vprod", StringComparison.InvariantCultureIgnoreCase))
                    {
                        oTOT.vProd = oNoAux.InnerText.Trim();
                    }
                    else if (oNoAux.Name.Equals("vdesc", StringComparison.InvariantCultureIgnoreCase))
                    {
                        oTOT.vDesc = oNoAux.InnerText.Trim();
                    }
                    else if (oNoAux.Name.Equals("voutro", StringComparison.InvariantCultureIgnoreCase))
                    {
                        oTOT.vOutro = oNoAux.InnerText.Trim();
                    }
                }
                else if (oNo.Name.Equals("descacrentr", StringComparison.InvariantCultureIgnoreCase))
                {
                    if (oNoAux.Name.Equals("vdescsubtot", StringComparison.InvariantCultureIgnoreCase))
                    {
                        oTOT.vDescSubtot = oNoAux.InnerText.Trim();
                    }
                    else if (oNoAux.Name.Equals("vacressubtot", StringComparison.InvariantCultureIgnoreCase))
                    {
                        oTOT.vAcresSubtot = oNoAux.InnerText.Trim();
                    }
                }
                else if (oNo.Name.Equals("pgto", StringComparison.InvariantCultureIgnoreCase))
                {
                    if (oNoAux.Name.Equals("mp", StringComparison.InvariantCultureIgnoreCase))
                    {
                        // Each MP element is handled in the MP branch below. vTroco is stored on
                        // the totals holder, not on a payment.
                        VerificarePreencherTags(oNoAux);
                    }
                    else if (oNoAux.Name.Equals("vtroco", StringComparison.InvariantCultureIgnoreCase))
                    {
                        oTOT.vTroco = oNoAux.InnerText.Trim();
                    }
                }
                else if (oNo.Name.Equals("mp", StringComparison.InvariantCultureIgnoreCase))
                {
                    if (oNoAux.Name.Equals("cmp", StringComparison.InvariantCultureIgnoreCase))
                    {
                        // A new payment entry opens at each cMP. vMP and cAdmC go to the last
                        // entry, so within MP they must follow cMP, or they attach to the previous
                        // payment (or throw when none exists).
                        addPgt();
                        oPGT[oPGT.Length - 1].cMP = oNoAux.InnerText.Trim();
                    }
                    else if (oNoAux.Name.Equals("vmp", StringComparison.InvariantCultureIgnoreCase))
                    {
                        oPGT[oPGT.Length - 1].vMP = oNoAux.InnerText.Trim();
                    }
                    else if (oNoAux.Name.Equals("cadmc", StringComparison.InvariantCultureIgnoreCase))
                    {
                        oPGT[oPGT.Length - 1].cAdmC = oNoAux.InnerText.Trim();
                    }
                }
                else if (oNo.Name.Equals("infadic", StringComparison.InvariantCultureIgnoreCase))
                {
                    if (oNoAux.Name.Equals("infcpl", StringComparison.InvariantCultureIgnoreCase))
                    {
                        oINF.infCpl = oNoAux.InnerText.Trim();
                    }
                    else if (oNoAux.Name.Equals("obsfisco", StringComparison.InvariantCultureIgnoreCase))
                    {
                        oINF.obsFisco = oNoAux.InnerText.Trim();
                    }
                }
            }
        }

        /// <summary>
        /// Walks down from SignedInfo, recursing into every child that is not Reference. When it
        /// reaches Reference, it stores that element's DigestValue child in oINF.
        /// </summary>
        private void VerificarePreencherTagsSignature(XmlNode oNo)
        {
            foreach (XmlNode oNoAux in oNo.ChildNodes)
            {
                // The branch depends on the parent's name. Only the children of Reference are
                // checked for DigestValue, and Reference's other children are not descended into.
                if (oNo.Name.Equals("reference", StringComparison.InvariantCultureIgnoreCase))
                {
                    if (oNoAux.Name.Equals("digestvalue", StringComparison.InvariantCultureIgnoreCase))
                    {
                        oINF.DigestValue = oNoAux.InnerText.Trim();
                    }
                }
                else
                {
                    VerificarePreencherTagsSignature(oNoAux);
                }
            }
        }

        /// <summary>
        /// Seta os Valores no XML de Vendas
        /// </summary>
        private void VerificarePreencherTagsVendas(XmlNode oNo)
        {
            foreach (XmlNode oNoAux in oNo.ChildNodes)
            {
                if (oNo.Name.Equals("ide", StringComparison.InvariantCultureIgnoreCase))
                {
                    if (oNoAux.Name.Equals("nseriesat", StringComparison.InvariantCultureIgnoreCase))
                    {
                        oIDE.nserieSATCanc = oNoAux.InnerText.Trim();
                    }
                    else if (oNoAux.Name.Equals("tpamb", StringComparison.InvariantCultureIgnoreCase))
                    {
                        // tpAmb from the sale replaces the cancellation's value and decides the
                        // test banner and extrato number.
                        oIDE.tpAmb = oNoAux.InnerText.Trim();
                    }
                    else if (oNoAux.Name.Equals("assinaturaqrcode", StringComparison.InvariantCultureIgnoreCase))
                    {
                        oIDE.assinaturaQRCODECanc = oNoAux.InnerText.Trim();
                    }
                }
            }
        }

        /// <summary>
        /// Converte String para eTipoXML
        /// </summary>
        private eTipoXML StrEnumTipoXML(string sStr)
        {
            try
            {
                // Enum.Parse ignores case and accepts a member name ("SAT") or a number ("59"). A
                // number that matches no member parses without error to that raw value.
                return (eTipoXML)Enum.Parse(typeof(eTipoXML), sStr, true);
            }
            catch (Exception)
            {
                // Text that is neither a name nor a number gives Nenhum.
                return eTipoXML.Nenhum;
            }
        }

        /// <summary>
        /// Converte o código IBGE da UF na sigla da UF
        /// </summary>
        private string RetUF(string sUFIBGE)
        {
            string sRetorno = string.Empty;
            // The code is converted with Convert.ToInt16 and cast to the IBGE enum, and the member
            // name is returned. A number without a member yields its digits as text, and
            // non-numeric input throws to the caller.
            if (!string.IsNullOrEmpty(sUFIBGE))
            { sRetorno = ((Classes.clsPublicas.eUFIBGe)Convert.ToInt16(sUFIBGE)).ToString(); }
            return sRetorno;
        }

        /// <summary>
        /// Monta o caminho do arquivo dentro da pasta informada
        /// </summary>
        private static string CaminhoNaPasta(string sPasta, string sNome)
        {
            char[] acSeparadores = new char[] { Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar };
            // Trailing separators are removed so "C:\A\" and "C:\A" compare equal with the parent
            // directory below.
            string sBase = Path.GetFullPath(string.IsNullOrEmpty(sPasta) ? "." : sPasta).TrimEnd(acSeparadores);
            string sArq = Path.GetFullPath(Path.Combine(sBase, sNome));
            string sDir = Path.GetDirectoryName(sArq);
            // The comparison ignores case; a null parent (a root path) is rejected as well.
            if (sDir == null || !string.Equals(sDir.TrimEnd(acSeparadores), sBase, StringComparison.OrdinalIgnoreCase))
            {
                throw new IOException("Nome de arquivo inválido: " + sNome);
            }
            return sArq;
        }

        /// <summary>
        /// Returns true only when sValor parses, with invariant culture, to a number greater than
        /// zero. Null, empty, zero, negative or unparseable input returns false.
        /// </summary>
        private bool NotEmptyMaiorZero(string sValor)
        {
            bool bRetorno = false;
            decimal dValor = default(decimal);
            try
            {
                if (!string.IsNullOrEmpty(sValor))
                {
                    dValor = decimal.Parse(sValor, System.Globalization.NumberStyles.Any, System.Globalization.CultureInfo.InvariantCulture);
                }

                // An empty value leaves dValor at zero, so it returns false without parsing.
                bRetorno = dValor > decimal.Zero;
            }
            catch (Exception)
            {
            }
            return bRetorno;
        }

        /// <summary>
        /// Returns sValor2 minus sValor1, reading each with invariant culture. A null or
        /// unparseable value counts as zero. For example, "1.50" and "0.25" give -1.25.
        /// </summary>
        private double Somar(string sValor1, string sValor2)
        {
            double dValor1 = 0;
            double dValor2 = 0;
            try
            {
                dValor1 = double.Parse(sValor1, System.Globalization.NumberStyles.Any, System.Globalization.CultureInfo.InvariantCulture);
                // The first value is negated so that discounts (vDesc) subtract from surcharges
                // (vOutro) in the totals line.
                dValor1 *= -1;
            }
            catch (Exception )
            {
                dValor1 = 0;
            }
            try
            {
                dValor2 = double.Parse(sValor2, System.Globalization.NumberStyles.Any, System.Globalization.CultureInfo.InvariantCulture);
            }
            catch (Exception )
            {
                dValor2 = 0;
            }

            return dValor1 + dValor2;
        }
    }
}
