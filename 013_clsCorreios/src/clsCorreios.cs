/*
 * Gives callers one Correios facade whose async methods switch on Integracao and, for SIGEP, await
 * the matching static clsSIGEP method; for any other value they return their starting default.
 * Failures are rethrown as a new Exception that prefixes the method name to the original message.
 * The constructor writes the caller's form into the static clsPublicas.wTela, so that state is
 * shared process-wide. Label check digits are computed locally with weights and modulo 11. FazAlgo
 * shows a timed wait message while ColetarDesabilitados and the Enable extension disable and then
 * restore the form's controls.
 */
using clsCorreios.Classes;
using static clsCorreios.Classes.clsRetornoConsulta;
using clsCorreios.wsCorreios;
using System;
using System.Linq;
using System.Threading.Tasks;
namespace clsCorreios
{
    public class clsCorreios
    {
        /// <summary>
        /// Chooses the backend for every async wrapper below; only SIGEP is routed, so any other
        /// value makes them return their initial value without calling a service.
        /// </summary>
        public clsPublicas.enumIntegracoes Integracao = clsPublicas.enumIntegracoes.SIGEP;
        public clsPublicas.enumFuncoes Funcao = clsPublicas.enumFuncoes.CEP;

       /// <summary>
       /// Assigns a static field, so every instance shares it and the most recently constructed
       /// instance's form replaces any earlier one.
       /// </summary>
       public clsCorreios(System.Windows.Forms.Form pwTela)
       {
            clsPublicas.wTela = pwTela;
       }

        /// <summary>
        /// Common wrapper pattern: the caught exception is replaced by a new Exception whose
        /// message is the prefix, a newline and the original message; the original is not attached
        /// as InnerException, so its type and stack trace are lost to callers.
        /// </summary>
        public async Task<string> BloquearObjeto(DadosCorreios oDadosCorreios, long iIdPLPCliente, string sEtiqueta)
        {
            string sResult = "";

            try
            {
                switch (Integracao)
                {
                    case clsPublicas.enumIntegracoes.SIGEP:
                        sResult = await clsSIGEP.BloquearObjeto(oDadosCorreios, iIdPLPCliente, sEtiqueta);
                        break;
                    default:
                        break;
                }
            }
            catch (Exception ex)
            {
                sResult = "";
                throw new Exception("Correios.BloquearObjeto: \n" + ex.Message);
            }
            return sResult;
        }

        public async Task<clsCEP> ConsultarCEP(string sCEP)
        {
            clsCEP oCEP = null;
            try
            {
                switch (Integracao)
                {
                    case clsPublicas.enumIntegracoes.SIGEP:
                        oCEP = await clsSIGEP.ConsultarCEP(sCEP);
                        break;
                    default:
                        break;
                }
            }
            catch (Exception ex)
            {
                throw new Exception("Correios.ConsultarCEP: \n" + ex.Message);
            }

            return oCEP;
        }
        /// <summary>
        /// Rebuilds a label with a recomputed check digit: two leading characters, eight digits,
        /// the new digit, then the trimmed tail from index 10. Example: "AB12345678 BR" gives
        /// prefix "AB", digits "12345678" and tail "BR"; the sum 1*8+2*6+3*4+4*2+5*3+6*5+7*9+8*7 =
        /// 204, 204 % 11 = 6, digit 11-6 = 5, result "AB123456785BR".
        /// </summary>
        public string geraEtiquetaComDigitoVerificador(string numeroEtiqueta)
        {
            string iniciaEtiqueta = numeroEtiqueta.Substring(0, 2);
            // Takes ten characters from index 2, so input shorter than 12 characters throws
            // ArgumentOutOfRangeException here; only the first eight of them are weighted.
            string numIdentificaoEtiqueta = numeroEtiqueta.Substring(2, 10);
            // The tail starts right after the eight digits, and Trim drops the separating space,
            // turning " BR" into "BR".
            string finalizaEtiqueta = numeroEtiqueta.Substring(10).Trim();

            string digitoVerificador;
            string numeroIdentificaoSemDigito = numIdentificaoEtiqueta;
            int soma = 0;
            int digito = 0;
            // Weights are applied by position, the first digit times 8 through the eighth times 7.
            int[] multiplicadores = new int[] { 8, 6, 4, 2, 3, 5, 9, 7 };

            if (numeroEtiqueta.Length < 12)
                numeroIdentificaoSemDigito = "";
            else
            {
                // ajusta a etiqueta caso tenha eta passado sem os zeros necessarios a esquerda        
                if (numIdentificaoEtiqueta.Length < 8 && numeroEtiqueta.Length == 12)
                {
                    string strNumeroZeros = "";
                    int numeroZeros = 8 - numIdentificaoEtiqueta.Length;
                    for (int z = 0; z < numeroZeros; z++)
                        strNumeroZeros = strNumeroZeros + "0";

                    numeroIdentificaoSemDigito = strNumeroZeros + numIdentificaoEtiqueta;
                }
                else
                    numeroIdentificaoSemDigito = numIdentificaoEtiqueta.Substring(0, 8); // remove o digito verificador atual para recalcular  
            }

            // realiza a multiplicação em serie dos digitos do numero identificador da EBCT 
            for (int index = 0; index < 8; index++)
            {
                // A non-digit makes TryParse set digito to 0, so that position adds nothing
                // instead of throwing.
                int.TryParse(numeroIdentificaoSemDigito.Substring(index, 1), out digito);
                soma = soma + (digito * multiplicadores[index]);
            }

            // calcula o valor resto da divisão da soma por 11
            digito = soma % 11;

            // atribui à regras do algoritmo para o dígito
            if (digito == 0)
            {
                // Remainder 0 maps to 5 and remainder 1 to 0; remainders 2 to 10 give 11 minus the
                // remainder, 9 down to 1, so the digit is always one character.
                digitoVerificador = "5";
            }
            else
            {
                if (digito == 1)
                {
                    digitoVerificador = "0";
                }
                else
                {
                    digitoVerificador = (11 - digito).ToString();
                }
            }

            // compoem o número da etiquta completa com o digito calculado  .
            numeroIdentificaoSemDigito = numeroIdentificaoSemDigito + digitoVerificador;

            // compoem o número da etiquta completa com o digito calculado            
            numeroIdentificaoSemDigito = iniciaEtiqueta + numeroIdentificaoSemDigito + finalizaEtiqueta;

            return numeroIdentificaoSemDigito;
        }

        public async Task<long> FecharPLP(DadosCorreios oDadosCorreios, long iIdPLPCliente, string[] asEtiqueta, string sXML)
        {
            // Callers get -1 when Integracao is not SIGEP.
            long lResult = -1;

            try
            {
                switch (Integracao)
                {
                    case clsPublicas.enumIntegracoes.SIGEP:
                        lResult = await clsSIGEP.FecharPLP(oDadosCorreios, iIdPLPCliente, asEtiqueta, sXML);
                        break;
                    default:
                        break;
                }
            }
            catch (Exception ex)
            {
                throw new Exception("Correios.FecharPLP: \n" + ex.Message);
            }
            return lResult;   
        }

        public async Task<string> GetEtiquetas(DadosCorreios oDadosCorreios, int iqtdEtiquetas)
        {
            string sResult = "";

            try
            {
                switch (Integracao)
                {
                    case clsPublicas.enumIntegracoes.SIGEP:
                        sResult = await clsSIGEP.GetEtiquetas(oDadosCorreios, iqtdEtiquetas);
                        break;
                    default:
                        break;
                }
            }
            catch (Exception ex)
            {
                sResult = "";
                throw new Exception("Correios.GetEtiquetas: \n" + ex.Message);
            }

            return sResult;
        }

        public async Task<string> GetXMLPLP(DadosCorreios oDadosCorreios, long lidPlpMaster)
        {
            string sResult = "";

            try
            {
                switch (Integracao)
                {
                    case clsPublicas.enumIntegracoes.SIGEP:
                        sResult = await clsSIGEP.GetXMLPLP(oDadosCorreios, lidPlpMaster);
                        break;
                    default:
                        break;
                }
            }
            catch (Exception ex)
            {
                sResult = "";
                throw new Exception("Correios.GetXMLPLP: \n" + ex.Message);
            }
            return sResult;
        }



        public async Task<int[]> GerarDigitoVerificador(string sEtiqueta, DadosCorreios oDadosCorreios)
        {
            // Stays null when Integracao is not SIGEP.
            int[] aiResult = null;

            try
            {
                switch (Integracao)
                {
                    case clsPublicas.enumIntegracoes.SIGEP:
                        aiResult = await clsSIGEP.GerarDigitoVerificador(sEtiqueta, oDadosCorreios);
                        break;
                    default:
                        break;
                }
            }
            catch (Exception ex)
            {
                throw new Exception("Correios.GerarDigitoVerificador: \n" + ex.Message);
            }
            return aiResult;
        }

        public async Task<clienteERP> GetServicosCartao(DadosCorreios oDadosCorreios)
        {
            clienteERP oResult = null;

            try
            {
                switch (Integracao)
                {
                    case clsPublicas.enumIntegracoes.SIGEP:
                        oResult = await clsSIGEP.GetServicosCartao(oDadosCorreios);
                        break;
                    default:
                        break;
                }
            }
            catch (Exception ex)
            {
                throw new Exception("Correios.GetServicosCartao: \n" + ex.Message);
            }
            return oResult;
        }

        public async Task<statusCartao> GetStatusCartao(DadosCorreios oDadosCorreios)
        {
            // Desconhecido is returned when Integracao is not SIGEP.
            statusCartao stsCartao = statusCartao.Desconhecido;

            try
            {
                switch (Integracao)
                {
                    case clsPublicas.enumIntegracoes.SIGEP:
                        stsCartao = await clsSIGEP.GetStatusCartao(oDadosCorreios);
                        break;
                    default:
                        break;
                }

            }
            catch (Exception ex)
            {
                stsCartao = statusCartao.Desconhecido;
                throw new Exception("Correios.GetStatusCartao: \n" + ex.Message);
        }

            return stsCartao;
        }


        /// <summary>
        /// Blocks the calling UI thread for about ten seconds while a red wait message covers the
        /// last form in Application.OpenForms, then restores the controls' enabled states and
        /// returns true.
        /// </summary>
        public bool FazAlgo()
        {
            // Enumerable.Last throws InvalidOperationException if no form is open.
            var parenteApp = System.Windows.Forms.Application.OpenForms.Cast<System.Windows.Forms.Form>().Last();
            var desabilitados = new System.Collections.Generic.List<System.Windows.Forms.Control>();
            // Must run before Enable(false); afterwards every control would read as disabled and
            // all of them would be disabled again at the end.
            ColetarDesabilitados(parenteApp, desabilitados);
            // Enable(false) disables the form itself along with every descendant, so the next line
            // turns only the form's own flag back on while its existing children stay disabled.
            parenteApp.Enable(false);
            parenteApp.Enabled = true;
            System.Windows.Forms.Panel pl = new System.Windows.Forms.Panel();

            System.Windows.Forms.Label LabelMensagem = new System.Windows.Forms.Label();

            LabelMensagem.Dock = System.Windows.Forms.DockStyle.Fill;
            LabelMensagem.Font = new System.Drawing.Font("Microsoft Sans Serif", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            LabelMensagem.ForeColor = System.Drawing.Color.Red;
            LabelMensagem.Location = new System.Drawing.Point(0, 0);
            LabelMensagem.Name = "LabelMensagem";
            LabelMensagem.Size = new System.Drawing.Size(444, 50);
            LabelMensagem.TabIndex = 0;
            LabelMensagem.Text = "Aguarde ! Consultando CEP";
            LabelMensagem.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            pl.Controls.Add(LabelMensagem);

            // Added after the disabling pass, so the panel and its label stay enabled;
            // BringToFront places it above the form's other controls.
            parenteApp.Controls.Add(pl);
            pl.Show();
            pl.BringToFront();
            // Processes pending messages so the panel paints before the wait begins.
            System.Windows.Forms.Application.DoEvents();

            try
            {
                // Ten one-second sleeps, each followed by DoEvents, so the window only handles
                // input and painting between sleeps.
                for (int i = 0; i < 10; i++)
                {
                    System.Threading.Thread.Sleep(1000);
                    System.Windows.Forms.Application.DoEvents();
                }
            }
            catch (Exception)
            {
                throw;
            }
            finally
            {
                // Runs even if the wait is interrupted, so the panel is always removed and the
                // controls get back their previous enabled state.
                pl.Dispose();
                parenteApp.Enable(true);
                // Enable(true) just turned every control on, so the ones that were disabled before
                // the call are switched off again.
                foreach (System.Windows.Forms.Control c in desabilitados)
                    c.Enabled = false;
            }
            return true;
        }

        /// <summary>
        /// Walks the tree depth-first and records the topmost disabled control in each branch
        /// without descending into it. A WinForms control reports disabled while its parent is
        /// disabled, so re-disabling the recorded control covers its whole subtree.
        /// </summary>
        private static void ColetarDesabilitados(System.Windows.Forms.Control con, System.Collections.Generic.List<System.Windows.Forms.Control> lista)
        {
            if (!con.Enabled)
            {
                lista.Add(con);
                return;
            }
            foreach (System.Windows.Forms.Control child in con.Controls)
                ColetarDesabilitados(child, lista);
        }
    }

    /// <summary>
    /// Carries account and connection values handed to each clsSIGEP call; the parameterless
    /// constructor leaves the strings null and IdServico 0.
    /// </summary>
    public class DadosCorreios
    {
        public string CartaoPostagem;
        public string CNPJEmitente;
        public string CodigoAdministrativo;
        public string IdContrato;
        public long   IdServico;
        public string NumeroDiretoria;
        public string Senha;
        public string URL;
        public string Usuario;
        public DadosCorreios()
        {
        }

        public DadosCorreios(string pCartaoPostagem, string pCNPJEmitente, string pCodigoAdministrativo, string pIdContrato, long pIdServico, string pNumeroDiretoria, string pSenha, string pURL, string pUsuario)
        {
            CartaoPostagem = pCartaoPostagem;
            CNPJEmitente = pCNPJEmitente;
            CodigoAdministrativo = pCodigoAdministrativo;
            IdContrato = pIdContrato;
            IdServico = pIdServico;
            NumeroDiretoria = pNumeroDiretoria;
            Senha = pSenha;
            URL = pURL;
            Usuario = pUsuario;
        }
    }
    public class ServicosEtiquetasPLP
    {
        public long lidServico { get; set; }
        public int iQtdEtiquetas { get; set; }
        public string sEtiquetasGeradas { get; set; }

        /// <summary>
        /// Both constructors set sEtiquetasGeradas to an empty string, so it starts non-null; this
        /// one leaves lidServico and iQtdEtiquetas at 0.
        /// </summary>
        public ServicosEtiquetasPLP()
        {
            this.sEtiquetasGeradas = "";
        }

        public ServicosEtiquetasPLP(long plidServico, int piQtdEtiquetas)
        {
            this.iQtdEtiquetas = piQtdEtiquetas;
            this.lidServico = plidServico;
            this.sEtiquetasGeradas = "";
        }
    }

    public static class GuiExtensionMethods
    {
        /// <summary>
        /// Sets Enabled on the control and all its descendants recursively, children before the
        /// parent; a null control does nothing.
        /// </summary>
        public static void Enable(this System.Windows.Forms.Control con, bool enable)
        {
            if (con != null)
            {
                foreach (System.Windows.Forms.Control child in con.Controls)
                    child.Enable(enable);
                try
                {
                    var action = new System.Windows.Forms.MethodInvoker(() => con.Enabled = enable);
                    // Invoke runs the setter on the control's UI thread. If it throws, for example
                    // when the control has no window handle yet, the empty catch swallows it. That
                    // control's Enabled then stays unchanged, although its children were already
                    // updated.
                    con.Invoke(action);
                }
                catch { }
            }
        }
    }
}
