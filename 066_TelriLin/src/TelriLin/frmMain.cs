/*
 * Performs one price query driven by command-line arguments, showing progress in a small status
 * window. The constructor takes the PBM code and the key, and the Shown handler calls Executar
 * once and then exits the application. Executar maps the key through an ini table, dispatches on
 * the code to clsFuncionalCard, clsEPharma or clsVidaLink, and writes the result to telrilin.txt.
 * Static fields hold the connection, the billing date and the arguments so the lookup classes can
 * reach them through frmMain.
 */
using System;
using System.Windows.Forms;

using Conexao;
using Util = Conexao.Util;
using Auxiliares;
using Almevik;

namespace TelriLin
{
    public partial class frmMain : Form
    {
        public static Util.Server _strDados;
        public static object oConexao;
        public static DateTime dDtFatat;
        public static String sKey;
        public static String sCdPBM = "V4";

        private Boolean bShow = false;
        public static dgDisplay _Display;
        public static frmMain _iWin32;

        /// <summary>
        /// On success, the connection filled in by VerDadosInicial becomes
        /// GenericCommand.GenericConnection, which the lookup classes use. On failure a message is
        /// shown and false is returned. _iWin32 must already be set, because it is passed on.
        /// </summary>
        public static Boolean Conectar(Boolean bLoja, Boolean bMsg, Boolean bContinue = false)
        {
            String sRetorno = String.Empty;

            Object oConn = GenericCommand.GenericConnection;

            try
            {
                _strDados = new Util.Server();

                Boolean bOk = ProPublicas.VerDadosInicial(_iWin32, ref _strDados, ref oConn, false, true, ref ProPublicas.sCodLoja, ref bLoja, bContinue, true, Auxiliar.TipoConexao.ownDatabase);
                if (!bOk)
                {
                    _Display("Não Foi Possível Conectar ao Banco de Dados!");
                }
                else
                {
                    GenericCommand.GenericConnection = oConn;
                }

                return bOk;
            }
            catch (Exception) { throw; }
        }
        public static Boolean Desconectar()
        {
            try
            {
                _Display("Desconectando");
                
                return ProPublicas.DesconectarBase(ref oConexao);
            }
            catch (Exception) { return false; }
        }
        
        /// <summary>
        /// Refresh and DoEvents let the label repaint while Executar keeps the UI thread busy.
        /// </summary>
        public void Display(String sTxt)
        {
            lblStatus.Text = sTxt;
            lblStatus.Refresh();
            Application.DoEvents();
        }
        /// <summary>
        /// Writes the result file in the current folder as a "Status=" line followed by a
        /// "Retorno=" line, with newlines in the text turned into ". ". The file is deleted first
        /// so an earlier result is not left behind. sRetorno starts at "1", so invalid parameters
        /// report failure.
        /// </summary>
        private void Executar()
        {
            String pBuf = String.Empty;
            String sRetorno = "1";
            String sFilePath = ".\\telrilin.txt";

            System.IO.File.Delete(sFilePath);

            if (!String.IsNullOrEmpty(sCdPBM) && !String.IsNullOrEmpty(sKey))
            {
                _Display("Iniciando...");

                // The environment path depends on whether prgMain.cs is found two folders up from
                // the current one.
                if (System.IO.File.Exists("..\\..\\prgMain.cs"))
                {
                    Publicas.Ambiente("\\dsv\\ver40on\\");
                }
                else
                {
                    Publicas.Ambiente(String.Empty);
                }

                String sEAN = sKey;
                TabelaVirtualEAN(ref sEAN);

                // Matching ignores case, so "v4" also selects clsVidaLink, and any unknown code
                // falls through to it as well.
                switch (sCdPBM.ToUpper())
                {
                    case "N":
                        _Display("FuncionalCard...");
                        sRetorno = FuncionalCard.clsFuncionalCard.VlEANPrc(sEAN, ref pBuf).ToString();
                        break;
                    case "E":
                        _Display("EPharma...");
                        sRetorno = EPharma.clsEPharma.VlEANPrc(sEAN, ref pBuf).ToString();
                        break;
                    case "V4":
                        _Display("VidaLink...");
                        sRetorno = VidaLink.clsVidaLink.VlEANPrc(sEAN, ref pBuf).ToString();
                        break;
                    default:
                        _Display("VidaLink...");
                        if (string.IsNullOrEmpty(sCdPBM))
                            sCdPBM = "V4";
                        sRetorno = VidaLink.clsVidaLink.VlEANPrc(sEAN, ref pBuf).ToString();
                        break;
                }
            }
            else
            {
                pBuf = "Parametros Invalidos: {PBM} {EAN}";
            }

            if (sRetorno != "0")
            {
                _Display("Status = " + pBuf);
            }

            pBuf = (pBuf.Replace(Environment.NewLine, ". "));

            pBuf = "Status=" + sRetorno + Environment.NewLine + "Retorno=" + pBuf;

            System.IO.File.WriteAllText(sFilePath, pBuf);
        }

        /// <summary>
        /// Two or more arguments give the code and the key. A single argument is the key, with code
        /// "N". With none, both stay empty and Executar reports invalid parameters.
        /// </summary>
        public frmMain(String[] sParams)
        {
            InitializeComponent();

            _Display = new dgDisplay(this.Display);

            if (sParams.Length > 1)
            {
                sCdPBM = sParams[0].Trim();
                sKey = sParams[1].Trim();
            }
            else if (sParams.Length == 1)
            {
                sCdPBM = "N";
                sKey = sParams[0].Trim();
            }
            else
            {
                sCdPBM = String.Empty;
                sKey = String.Empty;
            }
        }
        /// <summary>
        /// bShow keeps Executar to a single run. _iWin32 is set before it because Conectar needs
        /// the form, and the application exits when Executar returns.
        /// </summary>
        private void frmMain_Shown(object sender, EventArgs e)
        {
            if (this.bShow == false)
            {
                this.bShow = true;

                _iWin32 = this;

                this.Executar();

                Application.Exit();
            }
        }

        /// <summary>
        /// Looks up the key in section TABELA_VIRTUAL_ plus the PBM code (for example
        /// TABELA_VIRTUAL_N) of sINIAPO, using the key itself as the default. It replaces the code
        /// only with a different, non-empty value, and any exception leaves the code unchanged.
        /// </summary>
        private static void TabelaVirtualEAN(ref String sCdEAN)
        {
            String pCodRemoto = String.Empty;
            try
            {
                pCodRemoto = sCdEAN.Trim();
                Publicas.objINI.VarIni("TABELA_VIRTUAL_" + sCdPBM.Trim(), sCdEAN.Trim(), ref pCodRemoto, Publicas.sINIAPO, "R");
                pCodRemoto = pCodRemoto.Trim();

                if (!String.IsNullOrEmpty(pCodRemoto) && pCodRemoto != sCdEAN.Trim())
                    sCdEAN = pCodRemoto;
            }
            catch (Exception) { }
        }
    }
}
