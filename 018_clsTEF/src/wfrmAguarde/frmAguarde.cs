/*
 * A wait window that runs one TEF operation and hands its outcome back through public fields. The
 * caller sets _fncFuncoes and any input (_clsCRT, _clsDadosTrn) and then shows the form. Load
 * creates a fresh _clsResult, and Shown runs Executar once on the UI thread and then closes the
 * form, so once the form is gone _clsResult and _lstPendentes hold the answer. Executar picks the
 * TEF through the static selection in clsTEF.Class.clsPublicas (_CdTef, _DsTef, _DsRede) and
 * passes this form to the matching handler. Start and Stop arm and reset a timer that keeps the
 * window in front, redraws the countdown text and raises bTimeOut, while KeyDown raises bESC or
 * bCTRL_ALT_F9.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Windows.Forms;
using System.Threading;
using System.Runtime.InteropServices;

namespace wfrmAguarde
{
    public partial class frmAguarde : Form
    {
        /// <summary>
        /// Set on the first Shown so Executar runs only once per Load; Load clears it again.
        /// </summary>
        private bool _bShow;
        /// <summary>
        /// Owner window watched by the timer; when it is null the timer never pulls this window to
        /// the front.
        /// </summary>
        private Form _form;
        /// <summary>
        /// Screen position of this window, read just before the cursor is moved there.
        /// </summary>
        private int locx;
        private int locy;
        /// <summary>
        /// Offsets added to the window position; both are set to 0, so the simulated click lands on
        /// the window's top-left corner.
        /// </summary>
        private int curx;
        private int cury;

        /// <summary>
        /// Lista de Transacoes Pendentes existentes no TEF
        /// </summary>
        public List<clsTEF.clsRetornoComprovante> _lstPendentes;
        /// <summary>
        /// Resultado da Operacao
        /// </summary>
        public clsTEF.clsRetornoComprovante _clsResult;
        /// <summary>
        /// Dados conteudo dos parametros convertidos para a classe
        /// </summary>
        public clsTEF.clsVenderCartao _clsCRT = new clsTEF.clsVenderCartao();
        /// <summary>
        /// Dados conteudo dos parametros convertidos da classe
        /// </summary>
        public clsTEF.clsRetornoComprovante _clsDadosTrn = new clsTEF.clsRetornoComprovante();
        
        // TimeOut 
        /// <summary>
        /// Ultima hora registrada
        /// </summary>
        public DateTime dtInicio;
        /// <summary>
        /// Numero de Segundos do Timeout
        /// </summary>
        public int iTimeOut = -1;
        /// <summary>
        /// Tipo de Exibicao do Texto
        /// 0 = Texto Atual
        /// 1 = Texto com a Hora
        /// 2 = Texto com Numero de Segundos para o TimeOut
        /// </summary>
        public string sTpMsg = "0";
        /// <summary>
        /// Texto a ser exibido
        /// </summary>
        public string sMsgPadrao = string.Empty;
        /// <summary>
        /// Abortar Operação  CTRL+ALT+F9
        /// </summary>
        public bool bCTRL_ALT_F9;
        /// <summary>
        /// Abortar Operação  ESC
        /// </summary>
        public bool bESC;
        /// <summary>
        /// Abortar Operação  TIMEOUT
        /// </summary>
        public bool bTimeOut;

        /// <summary>
        /// Operation that Executar dispatches on; it must be set before the form is shown, because
        /// Shown reads it.
        /// </summary>
        public clsTEF.clsTEF.fncFuncoes _fncFuncoes;

        /// <summary>
        /// Stop runs after InitializeComponent because it touches tmrMsg, which exists only from
        /// then on. It leaves the timer off with a 100 ms interval, no timeout and "Aguarde" as the
        /// default text.
        /// </summary>
        public frmAguarde(Form form)
        {
            _form = form;
            InitializeComponent();
            Stop();
        }

        /// <summary>
        /// Runs before Shown, so Executar always writes into a new _clsResult and any result from
        /// an earlier showing of this instance is dropped. KeyPreview lets the form's KeyDown see
        /// keys before child controls do.
        /// </summary>
        private void frmMensagem_Load(object sender, EventArgs e)
        {
            _bShow = false;
            this.KeyPreview = true;
            lblMsg.Text = sMsgPadrao;
            _clsResult = new clsTEF.clsRetornoComprovante();
            Application.DoEvents();
        }

        /// <summary>
        /// Fires every tmrMsg.Interval (100 ms after Stop) while Start has the timer enabled.
        /// </summary>
        private void tmrMsg_Tick(object sender, EventArgs e)
        {
            // When the owner holds the focus but this window does not, the window is forced to the
            // top and a left click is simulated at its corner, so that it takes the activation
            // back.
            if (_form != null && _form.ContainsFocus && !this.ContainsFocus)
            {
                this.TopMost = true; this.BringToFront(); this.Focus();
                this.Activate();
                // Obtém as coordenadas da janela
                locx = this.Location.X;
                locy = this.Location.Y;
                curx = 0; cury = 0;
                // Move o mouse para a posição atual da janela
                SetCursorPos(locx + curx, locy + cury);
                //Do simulated click main button of mouse
                MouseAction("left");
            }
            // -1 means no countdown: the timer then only does the focus check above.
            if (iTimeOut != -1)
            {
                // dtInicio is the deadline, so this is the time still left. With iTimeOut 30,
                // Start sets the deadline 31 s ahead; 10 s later the value is 21.
                TimeSpan tsPassou = dtInicio - DateTime.Now;
                Double dSegundos = tsPassou.TotalSeconds;

                // Clearing tmrMsg.Enabled makes the flag fire only once. Nothing here closes the
                // form; whatever runs under Executar has to notice bTimeOut.
                if (dSegundos <= 1) // Baixo 1 segundo para evitar que surge a Info antes da Validacao que pode ter sucesso 
                {
                   tmrMsg.Enabled = false;
                   bTimeOut = true;
                }
                else
                {
                    // Any other sTpMsg value leaves the label as it is.
                    switch (sTpMsg)
                    {
                        case "0": Display(sMsgPadrao); break;
                        case "1":
                            TimeSpan ts = dtInicio - DateTime.Now;
                            // Prints the time left above the default text, for example "00:00:21"
                            // on one line and "Aguarde" on the next.
                            Display(ts.ToString(@"hh\:mm\:ss") + System.Environment.NewLine + sMsgPadrao);
                            break;
                        // The cast truncates, so 20.7 s left shows as "(20) Aguarde".
                        case "2": Display("(" + ((int)dSegundos).ToString() + ") " + sMsgPadrao); break;
                    }
                }
            }
        }


        /// <summary>
        /// Only records the request; Start and Stop clear these flags, and the running operation
        /// decides what to do with them.
        /// </summary>
        private void frmMensagem_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.Control && e.Alt && e.KeyCode == Keys.F9) { bCTRL_ALT_F9 = true; }
            // Key value 27 is the Escape key.
            if (e.KeyValue == 27) { bESC = true; }
        }

        /// <summary>
        /// Executar blocks until the operation ends. Meanwhile the window stays responsive only
        /// through the Application.DoEvents calls in Display, Load and Stop, and then the form
        /// closes itself.
        /// </summary>
        private void frmMensagem_Shown(object sender, EventArgs e)
        {
            if (!_bShow)
            {
                _bShow = true;
                Executar(_fncFuncoes);
                this.Close();
            }
        }

        /// <summary>
        /// Refresh repaints the label at once and DoEvents handles pending messages (timer ticks,
        /// keys), because the long operation holds the UI thread.
        /// </summary>
        public void Display(string sTxt)
        {
            lblMsg.Text = sTxt;
            lblMsg.Refresh();
            Application.DoEvents();
        }

        /// <summary>
        /// Every path leaves its answer in _clsResult. An exception from any step is caught at the
        /// end and turned into a "990002" message, so the caller gets a result instead of an
        /// exception.
        /// </summary>
        private void Executar(clsTEF.clsTEF.fncFuncoes _FNC)
        {
            try
            {
                string sRetorno = string.Empty;

                switch (_FNC)
                {
                    case(clsTEF.clsTEF.fncFuncoes.enumADM):
                        // The "Verificando" text appears only when no TEF is selected yet. VerTEF
                        // reports failure text through sRetorno.
                        if (string.IsNullOrEmpty(clsTEF.Class.clsPublicas._CdTef)){Display("Verificando TEF");}
                        if (clsTEF.Class.clsPublicas.VerTEF(ref sRetorno))
                        {
                            Display("Selecionado " + clsTEF.Class.clsPublicas._DsTef);
                            // "C" goes to the Sitef handler and "D" to the GerenciadorPadrao
                            // handler. Any other code is matched by description against enumTEF,
                            // and a code that finds no handler yields a "800020" result naming
                            // that code.
                            switch (clsTEF.Class.clsPublicas._CdTef)
                            {
                                case ("C"): clsTEF.Class.clsPublicas.exSitefTxtAdministrativo(ref _clsResult, this); break;
                                case ("D"): clsTEF.Class.clsPublicas.exGerenciadorPadraoTxtAdministrativo(ref _clsResult, this); break;
                                default:
                                    switch (Auxiliares.clsEnum.ToEnumFromDescription<Auxiliares.Publicas.enumTEF>(clsTEF.Class.clsPublicas._CdTef))
                                    {
                                        case Auxiliares.Publicas.enumTEF.ConvCard:clsTEF.Class.clsPublicas.exConvCardTxtAdministrativo(ref _clsResult, this); break;
                                        // VPOSPIX has a handler only in this administrative
                                        // branch; in the other branches it falls to "Tef Não
                                        // Desenvolvido".
                                        case Auxiliares.Publicas.enumTEF.VPOSPIX: clsTEF.Class.clsPublicas.exPIXAdministrativo(ref _clsResult, this); break;
                                        default: clsTEF.clsTEF.SetMensagem(ref _clsResult, "800020", "Tef Não Desenvolvido (%1)", clsTEF.Class.clsPublicas._CdTef); break;
                                    }
                                    break;
                            }
                            // Copies the selected TEF into the result after the handler runs, so
                            // these three fields always describe the TEF that was used, whatever
                            // the handler put there.
                            _clsResult._CdTef = clsTEF.Class.clsPublicas._CdTef;
                            _clsResult._DsTef = clsTEF.Class.clsPublicas._DsTef;
                            _clsResult._DsRede = clsTEF.Class.clsPublicas._DsRede;
                        }
                        else
                        {
                            // Unlike the other branches, this one sets the message even when
                            // sRetorno is empty.
                            clsTEF.clsTEF.SetMensagem(ref _clsResult, "800020", sRetorno, "");
                        }
                        break;
                    case (clsTEF.clsTEF.fncFuncoes.enumCNC):
                        if (string.IsNullOrEmpty(clsTEF.Class.clsPublicas._CdTef)) { Display("Verificando Dados/TEF"); }
                        if (clsTEF.Class.clsPublicas.VerTEF(ref sRetorno))
                        {
                            Display("Selecionado " + clsTEF.Class.clsPublicas._DsTef);
                            switch (clsTEF.Class.clsPublicas._CdTef)
                            {
                                case ("C"): clsTEF.Class.clsPublicas.exSitefTxtCancelamento(ref _clsResult, _clsDadosTrn, this); break;
                                case ("D"): clsTEF.Class.clsPublicas.exGerenciadorPadraoTxtCancelamento(ref _clsResult, _clsDadosTrn, this); break;
                                default:
                                    switch (Auxiliares.clsEnum.ToEnumFromDescription<Auxiliares.Publicas.enumTEF>(clsTEF.Class.clsPublicas._CdTef))
                                    {
                                        case Auxiliares.Publicas.enumTEF.ConvCard: clsTEF.Class.clsPublicas.exConvCardTxtCancelamento(ref _clsResult, _clsDadosTrn, this); break;
                                        default: clsTEF.clsTEF.SetMensagem(ref _clsResult, "800020", "Tef Não Desenvolvido (%1)", clsTEF.Class.clsPublicas._CdTef); break;
                                    }
                                    break;
                            }
                            _clsResult._CdTef = clsTEF.Class.clsPublicas._CdTef;
                            _clsResult._DsTef = clsTEF.Class.clsPublicas._DsTef;
                            _clsResult._DsRede = clsTEF.Class.clsPublicas._DsRede;
                        }
                        else
                        {
                            // With an empty sRetorno, _clsResult stays the empty object that Load
                            // created.
                            if (!string.IsNullOrEmpty(sRetorno)) { clsTEF.clsTEF.SetMensagem(ref _clsResult, "800020", sRetorno, ""); }
                        }
                        break;
                    // Confirmation and non-confirmation share one path; the handlers get true only
                    // for enumCNF.
                    case (clsTEF.clsTEF.fncFuncoes.enumCNF):
                    case (clsTEF.clsTEF.fncFuncoes.enumNCN):
                        if (string.IsNullOrEmpty(clsTEF.Class.clsPublicas._CdTef)) { Display("Verificando Dados/TEF"); }
                        if (clsTEF.Class.clsPublicas.VerTEF(ref sRetorno))
                        {
                            Display("Selecionado " + clsTEF.Class.clsPublicas._DsTef);
                            switch (clsTEF.Class.clsPublicas._CdTef)
                            {
                                case ("C"): clsTEF.Class.clsPublicas.exSitefTxtFimTransacao(ref _clsResult, _FNC == clsTEF.clsTEF.fncFuncoes.enumCNF, _clsDadosTrn, this); break;
                                case ("D"): clsTEF.Class.clsPublicas.exGerenciadorPadraoTxtFimTransacao(ref _clsResult, _FNC == clsTEF.clsTEF.fncFuncoes.enumCNF, _clsDadosTrn, this); break;
                                default:
                                    switch (Auxiliares.clsEnum.ToEnumFromDescription<Auxiliares.Publicas.enumTEF>(clsTEF.Class.clsPublicas._CdTef))
                                    {
                                        case Auxiliares.Publicas.enumTEF.ConvCard: clsTEF.Class.clsPublicas.exConvCardTxtFimTransacao(ref _clsResult, _FNC == clsTEF.clsTEF.fncFuncoes.enumCNF, _clsDadosTrn, this); break;
                                        default: clsTEF.clsTEF.SetMensagem(ref _clsResult, "800020", "Tef Não Desenvolvido (%1)", clsTEF.Class.clsPublicas._CdTef); break;
                                    }
                                    break;
                            }
                            _clsResult._CdTef = clsTEF.Class.clsPublicas._CdTef;
                            _clsResult._DsTef = clsTEF.Class.clsPublicas._DsTef;
                            _clsResult._DsRede = clsTEF.Class.clsPublicas._DsRede;
                        }
                        else
                        {
                            if (!string.IsNullOrEmpty(sRetorno)) { clsTEF.clsTEF.SetMensagem(ref _clsResult, "800020", sRetorno, ""); }
                        }
                        break;
                    case (clsTEF.clsTEF.fncFuncoes.enumCRT):
                        if (string.IsNullOrEmpty(clsTEF.Class.clsPublicas._CdTef)) { Display("Verificando Dados/TEF"); }
                        // The && short-circuits: if validation fails, VerTEF is not called and
                        // sRetorno stays empty, so the else branch sets no message.
                        if (clsTEF.Class.clsPublicas.ValidarDadosVenderCartao(_clsCRT) && clsTEF.Class.clsPublicas.VerTEF(ref sRetorno))
                        {
                            Display("Selecionado " + clsTEF.Class.clsPublicas._DsTef);
                            switch (clsTEF.Class.clsPublicas._CdTef)
                            {
                                // _clsCRT is passed by ref, so the handler may replace the object
                                // the caller reads back.
                                case ("C"): clsTEF.Class.clsPublicas.exSitefTxtVenderCartao(ref _clsCRT, ref _clsResult, this); break;
                                case ("D"): clsTEF.Class.clsPublicas.exGerenciadorPadraoTxtVenderCartao(ref _clsCRT, ref _clsResult, this); break;
                                default:
                                    switch (Auxiliares.clsEnum.ToEnumFromDescription<Auxiliares.Publicas.enumTEF>(clsTEF.Class.clsPublicas._CdTef))
                                    {
                                        case Auxiliares.Publicas.enumTEF.ConvCard: clsTEF.Class.clsPublicas.exConvCardTxtVenderCartao(ref _clsCRT, ref _clsResult, this); break;
                                        default: clsTEF.clsTEF.SetMensagem(ref _clsResult, "800020", "Tef Não Desenvolvido (%1)", clsTEF.Class.clsPublicas._CdTef); break;
                                    }
                                    break;
                            }
                            _clsResult._CdTef = clsTEF.Class.clsPublicas._CdTef;
                            _clsResult._DsTef = clsTEF.Class.clsPublicas._DsTef;
                            _clsResult._DsRede = clsTEF.Class.clsPublicas._DsRede;
                        }
                        else
                        {
                            if (!string.IsNullOrEmpty(sRetorno)) { clsTEF.clsTEF.SetMensagem(ref _clsResult, "800020", sRetorno, ""); }
                        }
                        break;
                    case (clsTEF.clsTEF.fncFuncoes.enumPendentes):
                        DataTable dtTefAtivos = null;
                        List<clsTEF.clsRetornoComprovante> _lstPend = null;
                        Display("Verificando TEFs (Pendentes)");

                        // Each active TEF in the returned table is queried in turn for its pending
                        // transactions.
                        if(clsTEF.Class.clsPublicas.TEFAtivos(ref sRetorno, ref dtTefAtivos))
                        {
                            foreach (DataRow drTef in dtTefAtivos.Rows)
                            {
                                _lstPend = null;
                                // Overwrites the shared static selection, so after the loop it
                                // names the TEF of the last row.
                                clsTEF.Class.clsPublicas._CdTef = drTef["cod_tef"].ToString();
                                clsTEF.Class.clsPublicas._DsTef = drTef["dsc_tef"].ToString();
                                clsTEF.Class.clsPublicas._DsRede = drTef["dsc_descricao"].ToString();
                                Display("Verificando " + clsTEF.Class.clsPublicas._DsTef);
                                switch (clsTEF.Class.clsPublicas._CdTef)
                                {
                                    // Each handler returns a new result that replaces _clsResult,
                                    // so after the loop it holds the last TEF's answer.
                                    case ("C"): _clsResult = clsTEF.Class.clsPublicas.exSitefTxtPendente(ref _lstPend, this); break;
                                    case ("D"): _clsResult = clsTEF.Class.clsPublicas.exGerenciadorPadraoTxtPendente(ref  _lstPend, this); break;
                                    default:
                                        switch (Auxiliares.clsEnum.ToEnumFromDescription<Auxiliares.Publicas.enumTEF>(clsTEF.Class.clsPublicas._CdTef))
                                        {
                                            case Auxiliares.Publicas.enumTEF.ConvCard: _clsResult = clsTEF.Class.clsPublicas.exConvCardTxtPendente(ref _lstPend, this); break;
                                            // A code with no pending handler leaves _lstPend null,
                                            // and that row adds nothing.
                                            default: break;
                                        }
                                        break;
                                }
                                if (_lstPend != null)
                                {
                                    _clsResult._CdTef = clsTEF.Class.clsPublicas._CdTef;
                                    _clsResult._DsTef = clsTEF.Class.clsPublicas._DsTef;
                                    _clsResult._DsRede = clsTEF.Class.clsPublicas._DsRede;
                                    // The first non-null list becomes _lstPendentes itself and
                                    // later ones are appended to it. The field is not cleared
                                    // here, so a second run on the same instance adds to the
                                    // earlier entries.
                                    if(_lstPendentes == null){_lstPendentes = _lstPend;}
                                    else {_lstPendentes.AddRange(_lstPend);}
                                }
                            }
                        }
                        else
                        {
                            // No active TEF was returned; the fresh result from Load gets "000001"
                            // and an empty message.
                            _clsResult._Resultado = "000001";
                            _clsResult._Mensagem = "";
                        }
                            break;
                }
            }
            catch (Exception e)
            {
                clsTEF.clsTEF.SetMensagem(ref _clsResult, "990002", "%1: " + e.Message, "frmAguarde-Executar");
            }
        }

        #region MovimentoMouse
        // Importa a função mouse_event do Windows
        [Flags]
        private enum MouseEventFlags : uint
        {
            MOUSEEVENTF_MOVE = 0x0001,
            MOUSEEVENTF_LEFTDOWN = 0x0002,
            MOUSEEVENTF_LEFTUP = 0x0004,
            MOUSEEVENTF_RIGHTDOWN = 0x0008,
            MOUSEEVENTF_RIGHTUP = 0x0010,
            MOUSEEVENTF_MIDDLEDOWN = 0x0020,
            MOUSEEVENTF_MIDDLEUP = 0x0040,
            MOUSEEVENTF_XDOWN = 0x0080,
            MOUSEEVENTF_XUP = 0x0100,
            MOUSEEVENTF_WHEEL = 0x0800,
            MOUSEEVENTF_VIRTUALDESK = 0x4000,
            MOUSEEVENTF_ABSOLUTE = 0x8000
        }

        /// <summary>
        /// Moves the cursor to screen coordinates, which here are the window's Location.
        /// </summary>
        [DllImport("user32", EntryPoint = "SetCursorPos")]
        public static extern int SetCursorPos(int x, int y);

        /// <summary>
        /// Called with dx, dy = 0 and without MOUSEEVENTF_MOVE, so each button event acts at
        /// wherever the cursor currently is.
        /// </summary>
        [DllImport("user32.dll", CharSet = CharSet.Auto, CallingConvention = CallingConvention.StdCall)]
        public static extern void mouse_event(uint dwFlags, int dx, int dy, uint dwData, int dwExtraInfo);

        /// <summary>
        /// Sends a button-down and then a button-up, giving one click. Any string other than
        /// "left", "right" or "middle" does nothing.
        /// </summary>
        private void MouseAction(String mouseAction)
        {
            switch (mouseAction)
            {
                case "left": 
                    mouse_event((uint)MouseEventFlags.MOUSEEVENTF_LEFTDOWN,0, 0, 0, 0);
                    mouse_event((uint)MouseEventFlags.MOUSEEVENTF_LEFTUP,0, 0, 0, 0);
                    break;
                case "right":
                    mouse_event((uint)MouseEventFlags.MOUSEEVENTF_RIGHTDOWN, 0, 0, 0, 0);
                    mouse_event((uint)MouseEventFlags.MOUSEEVENTF_RIGHTUP, 0, 0, 0, 0);
                    break;
                case "middle":
                    mouse_event((uint)MouseEventFlags.MOUSEEVENTF_MIDDLEDOWN, 0, 0, 0, 0);
                    mouse_event((uint)MouseEventFlags.MOUSEEVENTF_MIDDLEUP, 0, 0, 0, 0);
                    break;
                default: break;
            }
        }

        #endregion

        #region TempoDeExecucao
        /// <summary>
        /// Clears the abort flags before enabling the timer, so keys pressed earlier do not count.
        /// The extra second pairs with the "&lt;= 1" test in tmrMsg_Tick: with iTimeOut 30 the
        /// deadline is 31 s away, and the timeout fires after about 30 s.
        /// </summary>
        public void Start()
        {
            bCTRL_ALT_F9 = false; bESC = false; bTimeOut = false;
            tmrMsg.Enabled = true;
            if (iTimeOut != -1) 
            {
                // Start changes iTimeOut itself, so each call to Start without a Stop in between
                // adds another second.
                iTimeOut = iTimeOut + 1;
                dtInicio = DateTime.Now.AddSeconds(iTimeOut); 
            }
            else { dtInicio = DateTime.Now; }
        }

        /// <summary>
        /// Returns the form to its idle state: no flags, timer off, no countdown and the "Aguarde"
        /// text. The constructor relies on this for its defaults.
        /// </summary>
        public void Stop()
        {
            bCTRL_ALT_F9 = false; bESC = false; bTimeOut = false;
            tmrMsg.Enabled = false; tmrMsg.Interval = 100;
            iTimeOut = -1; sMsgPadrao = "Aguarde";
            Application.DoEvents();
        }
        #endregion
    }
}
