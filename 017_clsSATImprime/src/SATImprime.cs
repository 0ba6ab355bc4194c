/*
 * Checks the caller's print settings and hands them to one printer-specific class, picked by
 * Impressora, which does the printing through its Executar method. The caller sets the properties
 * first: Impressora, QualFuncao, and the text or XML that the chosen function needs. It then calls
 * ExecutarFuncaoImpressora. The StrToEnum helpers turn caller strings into the two enum values.
 * Status codes are stored through clsPublicas.AtualizarRetorno, while Codigo and Mensagem read the
 * static clsRetorno, so every instance sees the same values.
 */
using System;

using clsSATImprime.Classes;
using clsSATImprime.BEMATECH;
using clsSATImprime.CIS;
using clsSATImprime.DARUMA;
using clsSATImprime.ELGIN;
using clsSATImprime.EPSON;
using clsSATImprime.PrintiD;
using clsSATImprime.SWEDA;

namespace clsSATImprime
{
    /// <summary>
    /// A new printer object is built for each call, and only RetornoImpressora carries output back
    /// from it.
    /// </summary>
    public class SATImprime
    {
        /// <summary>
        /// Set by the first Dispose call, so any later call, including the finalizer's, returns at
        /// once.
        /// </summary>
        private bool disposed = false;
        
        #region Propriedades...
        public string assinaturaQRCODEVenda { get; set; }
        public string ChavedeAcesso { get; set; }
        /// <summary>
        /// Reads the static clsRetorno rather than instance state, so all instances share the same
        /// value; Mensagem works the same way.
        /// </summary>
        public string Codigo { get { return clsRetorno.Codigo; } }
        public string DadosAdicionaisCfg { get; set; }
        public string DLLName { get; set; }
        public clsPublicas.eTipoImpressora Impressora { get; set; }
        public string Mensagem { get { return clsRetorno.Mensagem; } }
        public string QrCode { get; set; }        
        public clsPublicas.eQualFuncao QualFuncao { get; set; }        
        public string RetornoImpressora { get; set; }        
        public clsPublicas.eTamanho Tamanho { get; set; }
        public int tpAcionarGuilhotina { get; set; }
        /// <summary>
        /// Always returns Nenhum, which is the Impressora value that ValidarDados rejects.
        /// </summary>
        public clsPublicas.eTipoImpressora TipoSemImpressora { get { return clsPublicas.eTipoImpressora.Nenhum; } }
        public string Porta { get; set; }        
        public string PortaCfg { get; set; }                
        public string TipoTextoLivre { get; set; }
        public string Xml { get; set; }
        public string XmlFile { get; set; }
        public char XmlTipo { get; set; }
        public string LogoMarca { get; set; }
        public string tpAmb { get; set; }
        public string tpExtrato { get; set; }
        /// <summary>
        /// A public field that the constructor leaves null. For TextoLivre it must be assigned, and
        /// an empty array still passes. The array reference is handed to the printer object, not
        /// copied.
        /// </summary>
        public string[] asTexto;
        #endregion

        /// <summary>
        /// Resets the shared status to code -1 and sets defaults. Porta, PortaCfg, tpAmb, tpExtrato
        /// and asTexto stay null and are forwarded to the printer object as they are.
        /// </summary>
        public SATImprime()
        {
            clsPublicas.AtualizarRetorno("-1", "Create SATImprime", "");
            assinaturaQRCODEVenda = string.Empty;
            ChavedeAcesso = string.Empty;
            DadosAdicionaisCfg = string.Empty;
            DLLName = string.Empty;
            Impressora = clsPublicas.eTipoImpressora.Nenhum;
            QrCode = string.Empty;
            QualFuncao = clsPublicas.eQualFuncao.Nenhum;
            RetornoImpressora = string.Empty;
            tpAcionarGuilhotina = 0;
            LogoMarca = "-1";
            Tamanho = clsPublicas.eTamanho.t8;
            TipoTextoLivre = "1";
            Xml = string.Empty;
            XmlFile = string.Empty;
            XmlTipo = 'V';
        }

        ~SATImprime()
        {
            // Runs only if Dispose() was never called, because Dispose() suppresses finalization.
            Dispose(false);
        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// Releases nothing; it only marks the instance so that repeated calls do nothing. Derived
        /// classes can override it.
        /// </summary>
        protected virtual void Dispose(bool disposing)
        {
            if (disposed) return;
            disposed = true;
        }

        /// <summary>
        /// Returns true only when three things hold: ValidarDados passes, Impressora matches a case
        /// below, and that printer object's Executar returns true. RetornoImpressora is overwritten
        /// only on success, so after a failure it still holds the previous call's value.
        /// </summary>
        public bool ExecutarFuncaoImpressora()
        {
            Boolean r = false;

            // Stored before any checks. If the printer object returns false without storing a
            // status, this one remains.
            clsPublicas.AtualizarRetorno("-1", "SATImprime.Imprimir (%1)", "INICIO");
            try
            {
                if (ValidarDados())
                {
                    // Each case copies settings into a new printer object, and the cases differ in
                    // what they forward. DadosAdicionaisCfg goes only to Bematech, PrintiD and
                    // Sweda, and tpAcionarGuilhotina to Bematech, Elgin, PrintiD and Sweda.
                    // LogoMarca goes to Bematech, Daruma and Epson, and CIS gets none of the
                    // three.
                    switch (Impressora)
                    {
                        case clsPublicas.eTipoImpressora.BemaMP2500TH:
                        case clsPublicas.eTipoImpressora.BemaMP4200TH:
                        case clsPublicas.eTipoImpressora.BemaMP100STH:
                            clsBemaESCPOS vBematech = new clsBemaESCPOS();
                            vBematech.Impressora = Impressora;
                            vBematech.DadosAdicionaisCfg = DadosAdicionaisCfg;
                            vBematech.QualFuncao = QualFuncao;
                            vBematech.Porta = Porta;
                            vBematech.PortaCfg = PortaCfg;
                            vBematech.QrCode = QrCode;
                            vBematech.tpAcionarGuilhotina = tpAcionarGuilhotina;
                            vBematech.tpAmb = tpAmb;
                            vBematech.tpExtrato = tpExtrato;
                            vBematech.TipoTextoLivre = TipoTextoLivre;
                            vBematech.LogoMarca = LogoMarca;
                            vBematech.Xml = Xml;
                            vBematech.XmlFile = XmlFile;
                            vBematech.XmlTipo = XmlTipo;
                            vBematech.asTexto = asTexto;
                            vBematech.assinaturaQRCODEVenda = assinaturaQRCODEVenda;
                            // DLLName is forwarded only when non-empty, so with the constructor's
                            // empty default the printer object keeps the DLLName it already had.
                            // The same rule holds in every case.
                            if (!string.IsNullOrEmpty(DLLName))
                            {
                                vBematech.DLLName = DLLName;
                            }
                            // If Executar throws, control goes to the catch below, the Dispose
                            // call for this object is not reached, and r stays false.
                            r = vBematech.Executar();
                            if(r)
                            {
                                RetornoImpressora = vBematech.RetornoImpressora;
                            }
                            vBematech.Dispose();
                            break;
                        case clsPublicas.eTipoImpressora.CISPR3000:
                            clsCIS vCIS = new clsCIS();
                            vCIS.Impressora = Impressora;
                            vCIS.QualFuncao = QualFuncao;
                            vCIS.Porta = Porta;
                            vCIS.PortaCfg = PortaCfg;
                            vCIS.QrCode = QrCode;
                            vCIS.tpAmb = tpAmb;
                            vCIS.tpExtrato = tpExtrato;
                            vCIS.TipoTextoLivre = TipoTextoLivre;
                            vCIS.Xml = Xml;
                            vCIS.XmlFile = XmlFile;
                            vCIS.XmlTipo = XmlTipo;
                            vCIS.asTexto = asTexto;
                            vCIS.assinaturaQRCODEVenda = assinaturaQRCODEVenda;
                            if (!string.IsNullOrEmpty(DLLName))
                            {
                                vCIS.DLLName = DLLName;
                            }
                            r = vCIS.Executar();
                            if(r)
                            {
                                RetornoImpressora = vCIS.RetornoImpressora;
                            }
                            vCIS.Dispose();
                            break;
                        case clsPublicas.eTipoImpressora.DarumaDR700:
                        case clsPublicas.eTipoImpressora.DarumaDT35:
                            clsDaruma vDaruma = new clsDaruma();
                            vDaruma.Impressora = Impressora;
                            vDaruma.QualFuncao = QualFuncao;
                            vDaruma.Porta = Porta;
                            vDaruma.PortaCfg = PortaCfg;
                            vDaruma.QrCode = QrCode;
                            vDaruma.tpAmb = tpAmb;
                            vDaruma.tpExtrato = tpExtrato;
                            vDaruma.TipoTextoLivre = TipoTextoLivre;
                            vDaruma.LogoMarca = LogoMarca;
                            vDaruma.Xml = Xml;
                            vDaruma.XmlFile = XmlFile;
                            vDaruma.XmlTipo = XmlTipo;
                            vDaruma.asTexto = asTexto;
                            vDaruma.assinaturaQRCODEVenda = assinaturaQRCODEVenda;
                            if (!string.IsNullOrEmpty(DLLName))
                            {
                                vDaruma.DLLName = DLLName;
                            }
                            r = vDaruma.Executar();
                            if(r)
                            {
                                RetornoImpressora = vDaruma.RetornoImpressora;
                            }                            
                            vDaruma.Dispose();
                            break;
                        case clsPublicas.eTipoImpressora.ElginI7:
                        case clsPublicas.eTipoImpressora.ElginI9:
                            clsElgin vElgin = new clsElgin();
                            vElgin.Impressora = Impressora;
                            vElgin.QualFuncao = QualFuncao;
                            vElgin.Porta = Porta;
                            vElgin.PortaCfg = PortaCfg;
                            vElgin.QrCode = QrCode;
                            vElgin.tpAcionarGuilhotina = tpAcionarGuilhotina;
                            vElgin.tpAmb = tpAmb;
                            vElgin.tpExtrato = tpExtrato;
                            vElgin.TipoTextoLivre = TipoTextoLivre;
                            vElgin.Xml = Xml;
                            vElgin.XmlFile = XmlFile;
                            vElgin.XmlTipo = XmlTipo;
                            vElgin.asTexto = asTexto;
                            vElgin.assinaturaQRCODEVenda = assinaturaQRCODEVenda;
                            if (!string.IsNullOrEmpty(DLLName))
                            {
                                vElgin.DLLName = DLLName;
                            }
                            r = vElgin.Executar();
                            if(r)
                            {
                                RetornoImpressora = vElgin.RetornoImpressora;
                            }
                            vElgin.Dispose();
                            break;
                        case clsPublicas.eTipoImpressora.EpsonTMT20:
                            clsEpson vEpson = new clsEpson();
                            vEpson.Impressora = Impressora;
                            vEpson.QualFuncao = QualFuncao;
                            vEpson.Porta = Porta;
                            vEpson.PortaCfg = PortaCfg;
                            vEpson.QrCode = QrCode;
                            vEpson.tpAmb = tpAmb;
                            vEpson.tpExtrato = tpExtrato;
                            vEpson.TipoTextoLivre = TipoTextoLivre;
                            vEpson.LogoMarca = LogoMarca;
                            vEpson.Xml = Xml;
                            vEpson.XmlFile = XmlFile;
                            vEpson.XmlTipo = XmlTipo;
                            vEpson.asTexto = asTexto;
                            vEpson.assinaturaQRCODEVenda = assinaturaQRCODEVenda;
                            if (!string.IsNullOrEmpty(DLLName))
                            {
                                vEpson.DLLName = DLLName;
                            }
                            r = vEpson.Executar();
                            if(r)
                            {
                                RetornoImpressora = vEpson.RetornoImpressora;
                            }
                            vEpson.Dispose();
                            break;
                        case clsPublicas.eTipoImpressora.PrintiD:
                            clsPrintiD vPrintiD = new clsPrintiD();
                            vPrintiD.Impressora = Impressora;
                            vPrintiD.DadosAdicionaisCfg = DadosAdicionaisCfg;
                            vPrintiD.QualFuncao = QualFuncao;
                            vPrintiD.Porta = Porta;
                            vPrintiD.PortaCfg = PortaCfg;
                            vPrintiD.QrCode = QrCode;
                            vPrintiD.tpAcionarGuilhotina = tpAcionarGuilhotina;
                            vPrintiD.tpAmb = tpAmb;
                            vPrintiD.tpExtrato = tpExtrato;
                            vPrintiD.TipoTextoLivre = TipoTextoLivre;
                            vPrintiD.Xml = Xml;
                            vPrintiD.XmlFile = XmlFile;
                            vPrintiD.XmlTipo = XmlTipo;
                            vPrintiD.asTexto = asTexto;
                            vPrintiD.assinaturaQRCODEVenda = assinaturaQRCODEVenda;
                            if (!string.IsNullOrEmpty(DLLName))
                            {
                                vPrintiD.DLLName = DLLName;
                            }
                            r = vPrintiD.Executar();
                            if(r)
                            {
                                RetornoImpressora = vPrintiD.RetornoImpressora;
                            }
                            vPrintiD.Dispose();
                            break;
                        case clsPublicas.eTipoImpressora.SwedaSI300:
                            clsSweda vSweda = new clsSweda();
                            vSweda.Impressora = Impressora;
                            vSweda.DadosAdicionaisCfg = DadosAdicionaisCfg;
                            vSweda.QualFuncao = QualFuncao;
                            vSweda.Porta = Porta;
                            vSweda.PortaCfg = PortaCfg;
                            vSweda.QrCode = QrCode;
                            vSweda.tpAcionarGuilhotina = tpAcionarGuilhotina;
                            vSweda.tpAmb = tpAmb;
                            vSweda.tpExtrato = tpExtrato;
                            vSweda.TipoTextoLivre = TipoTextoLivre;
                            vSweda.Xml = Xml;
                            vSweda.XmlFile = XmlFile;
                            vSweda.XmlTipo = XmlTipo;
                            vSweda.asTexto = asTexto;
                            vSweda.assinaturaQRCODEVenda = assinaturaQRCODEVenda;
                            if (!string.IsNullOrEmpty(DLLName))
                            {
                                vSweda.DLLName = DLLName;
                            }
                            r = vSweda.Executar();
                            if(r)
                            {
                                RetornoImpressora = vSweda.RetornoImpressora;
                            }
                            vSweda.Dispose();
                            break;
                        // Reached for any Impressora value with no case here, including an
                        // undefined number parsed by StrToEnumTipoImpressora; r stays false.
                        default:
                            clsPublicas.AtualizarRetorno("-500005", "Impressora: Em Desenvolvimento", "");
                            break;
                    }
                }
                else
                {
                    // One code covers both unset enums and missing print input, since ValidarDados
                    // does not report which check failed.
                    clsPublicas.AtualizarRetorno("888888", "Dados para Impressao Invalidos", "");
                }
            }
            catch (Exception ex)
            {
                // PadRight(200) keeps Substring(0, 200) inside the string. A 50-character message
                // is padded, cut and trimmed back to those 50 characters, while a 300-character
                // one keeps its first 200.
                clsPublicas.AtualizarRetorno("999999", "SATImprime.Imprimir: %1", ex.Message.PadRight(200).Substring(0, 200).Trim());
            }

            return r;
        }

        /// <summary>
        /// Parses case-insensitively, so "textolivre" yields TextoLivre. Null, empty or unknown
        /// names make Enum.Parse throw, which maps to Nenhum. A numeric string such as "99" parses
        /// without throwing even when no member has that value.
        /// </summary>
        public clsPublicas.eQualFuncao StrToEnumQualFuncao(string sCampo)
        {
            try
            {
                return (clsPublicas.eQualFuncao)Enum.Parse(typeof(clsPublicas.eQualFuncao), sCampo, true);
            }
            catch (Exception)
            {
                return clsPublicas.eQualFuncao.Nenhum;
            }
        }

        /// <summary>
        /// Follows the same rules. Nenhum makes ValidarDados fail, while an undefined number passes
        /// validation and then reaches the default case in ExecutarFuncaoImpressora.
        /// </summary>
        public clsPublicas.eTipoImpressora StrToEnumTipoImpressora(string sCampo)
        {
            try
            {
                return (clsPublicas.eTipoImpressora)Enum.Parse(typeof(clsPublicas.eTipoImpressora), sCampo, true);
            }
            catch (Exception)
            {
                return clsPublicas.eTipoImpressora.Nenhum;
            }
        }

        /// <summary>
        /// Checks only what the chosen function needs. Any function other than TextoLivre,
        /// DanfeNFCe or DanfeSAT passes once both enums are set, and Porta is never checked.
        /// </summary>
        private Boolean ValidarDados()
        {
            Boolean r = false;

            r = (Impressora != clsPublicas.eTipoImpressora.Nenhum && QualFuncao != clsPublicas.eQualFuncao.Nenhum);

            if (r)
            {
                if (QualFuncao == clsPublicas.eQualFuncao.TextoLivre)
                {
                    // Only null is rejected; an empty array passes.
                    r = (asTexto != null);
                }
                else if (QualFuncao == clsPublicas.eQualFuncao.DanfeNFCe || QualFuncao == clsPublicas.eQualFuncao.DanfeSAT)
                {
                    // XmlFile takes precedence: when it is non-empty, Xml is ignored, so a missing
                    // file fails even if Xml has content. With XmlFile empty, any non-empty Xml
                    // passes without being parsed.
                    if (!string.IsNullOrEmpty(XmlFile))
                    {
                        r = System.IO.File.Exists(XmlFile);
                    }
                    else
                    {
                        r = (!string.IsNullOrEmpty(Xml));
                    }
                }
            }

            return r;
        }
    }
}
