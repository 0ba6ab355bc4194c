' A modal waiting window that runs one operation chosen by name and shows a progress message while
' it runs. Before showing the form modally, the caller fills _sFuncoes, _sQuemChama, _strEnvio and
' _strResposta. Shown then runs Executar once, which passes those values and the form itself to
' the matching clsInvoicy routine and leaves the outcome in _strResposta, and the form closes by
' setting DialogResult. Display, Start and subStop are public, so any code holding the form can
' drive the message, and tmrMsg_Tick refreshes the label according to sTpMsg and the deadline set
' by Start. Key presses only raise the public flags _bESC and _bCTRL_ALT_F9.
Imports Auxiliares

Public Class FormAguarde

    Private _bShow As Boolean
    ''' <summary>
    ''' Milliseconds copied into tmrMsg.Interval by subStop; Load sets 500 for the blinking mode,
    ''' which takes effect from the next subStop on.
    ''' </summary>
    Private _iTimerInterval As Integer = 100
    Private _sTpMsg As String = strTipoMensagem.strFixo
    ''' <summary>
    ''' Holds a deadline computed by Start, not a start time; the tick subtracts the current time
    ''' from it to get the seconds remaining.
    ''' </summary>
    Public _dtInicio As Date
    ''' <summary>
    ''' -1 means no countdown, and the timer tick then does nothing; -999 means messages refresh
    ''' with no deadline; any other value is seconds, which Start turns into _dtInicio.
    ''' </summary>
    Public _iTimeOut As Integer = -1
    Public _sMsgPadrao As String = String.Empty
    Public _bCTRL_ALT_F9 As Boolean
    Public _bESC As Boolean
    Public _bTimeOut As Boolean
    Public Shared _wMe As IWin32Window
    ''' <summary>
    ''' Late-bound request and response objects; Executar and the routines it calls read and fill
    ''' them, and on failure the Status and Msg of _strResposta carry the error code and text.
    ''' </summary>
    Public _strEnvio As Object
    Public _strResposta As Object
    Public _sFuncoes As String
    Public _sQuemChama As String = "0"

    ''' <summary>
    ''' The values of sTpMsg, tested in Load and tmrMsg_Tick.
    ''' </summary>
    Public Structure strTipoMensagem
        Public Const strFixo As String = "0"
        Public Const strHoras As String = "1"
        Public Const strRegressivo As String = "2"
        Public Const strPisca As String = "3"
        Public Const strPiscaSemMsgDefault As String = "4"
        Public Const strSemControle As String = "999"
    End Structure

    Public Sub New()
        InitializeComponent()
        subStop()
    End Sub

    Public Property sTpMsg As String
        Get
            Return _sTpMsg
        End Get
        Set(value As String)
            ' Showing the label on every change means a blinking mode that left it hidden does not
            ' start invisible.
            lblMsg.Visible = True
            _sTpMsg = value
        End Set
    End Property

    ''' <summary>
    ''' Refresh plus DoEvents paint the new text at once, because the form's own thread is busy
    ''' running Executar and would otherwise not repaint until the work returns.
    ''' </summary>
    Public Sub Display(ByVal sTxt As String)
        lblMsg.Text = sTxt
        lblMsg.Refresh()
        Me.Refresh()
        Application.DoEvents()
    End Sub

    Private Sub Executar()
        Try
            ' The name in _sFuncoes is tried first against the standard functions and then against
            ' the administrative ones; a code below zero moves it to the next test, so a name
            ' found in neither ends with Status -5.
            If clsEnum.ToCodEnumFromString(Of clsInvoicy.enumFuncoesPadroes)(_sFuncoes) >= 0 Then
                Select Case clsEnum.ToCodEnumFromString(Of clsInvoicy.enumFuncoesPadroes)(_sFuncoes)
                    Case clsInvoicy.enumFuncoesPadroes.EnviarNFe
                        clsInvoicy.FP_Venda(_sQuemChama, _strEnvio, _strResposta, Me)
                    Case clsInvoicy.enumFuncoesPadroes.DownloadXML
                        clsInvoicy.FO_DownLoadXMLNFe(_sQuemChama, _strEnvio, _strResposta, Me)
                    Case Else
                        _strResposta.Status = "-5"
                        _strResposta.Msg = "Funcao-Padrao Nao Desenvolvida [" & _sFuncoes.ToString() & "]"
                End Select
            ElseIf clsEnum.ToCodEnumFromString(Of clsInvoicy.enum_ADM)(_sFuncoes) >= 0 Then
                Select Case clsEnum.ToCodEnumFromString(Of clsInvoicy.enum_ADM)(_sFuncoes)
                    Case clsInvoicy.enum_ADM.Cancelamento
                        clsInvoicy.ADM_Cancelamento(_sQuemChama, _strEnvio, _strResposta, Me)
                    Case clsInvoicy.enum_ADM.CCe
                        clsInvoicy.ADM_CCe(_sQuemChama, _strEnvio, _strResposta, Me)
                    Case clsInvoicy.enum_ADM.Inutilizacao
                        clsInvoicy.ADM_Inutilizacao(_sQuemChama, _strEnvio, _strResposta, Me)
                    Case clsInvoicy.enum_ADM.ReimprimirDanfe
                        clsInvoicy.ADM_ReimprimirDanfe(_sQuemChama, _strEnvio, _strResposta, Me)
                    Case Else
                        _strResposta.Status = "-5"
                        _strResposta.Msg = "Funcao-ADM Nao Desenvolvida [" & _sFuncoes.ToString() & "]"
                End Select
            Else
                _strResposta.Status = "-5"
                _strResposta.Msg = "Funcao-NFe Desconhecida !"
            End If
        Catch ex As Exception
            ' Any exception becomes Status -999999 with its message; with no response object, the
            ' error is not passed on and the caller gets no result.
            If _strResposta IsNot Nothing Then
                _strResposta.Status = "-999999"
                _strResposta.Msg = ex.Message
            End If
        End Try
    End Sub

    Private Sub FormAguarde_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.Control AndAlso e.Alt AndAlso e.KeyCode = Keys.F9 Then
            _bCTRL_ALT_F9 = True
        End If
        ' Key code 27 is Escape; these flags are only set here, and Start and subStop clear them.
        If e.KeyValue = 27 Then
            _bESC = True
        End If
    End Sub

    Private Sub FormAguarde_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' KeyPreview lets the form's KeyDown see keys even when a child control has focus.
        KeyPreview = True
        _bShow = False
        If _sTpMsg = strTipoMensagem.strPisca Then
            _iTimerInterval = 500
        End If
        Display(_sMsgPadrao)
    End Sub

    Private Sub FormAguarde_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Guards against running the work twice. The form closes itself as soon as the work
        ' returns: through DialogResult, since Mono refuses a Close while the modal screen that
        ' opened this one still holds the keyboard, as it does until this one is activated.
        If Not _bShow Then
            _bShow = True
            Executar()
            DialogResult = DialogResult.Cancel
        End If
    End Sub

    Private Sub tmrMsg_Tick(sender As Object, e As EventArgs) Handles tmrMsg.Tick
        Dim dSegundos As Double
        ' With _iTimeOut at -999, dSegundos stays 0, so no deadline is checked and the hours mode
        ' shows (0).
        If _iTimeOut <> -1 Then
            If _iTimeOut <> -999 Then
                Dim tsFalta As TimeSpan = _dtInicio - Date.Now
                dSegundos = tsFalta.TotalSeconds
            End If
            ' Stops once one second or less remains; because Start adds a second, a timeout of 10
            ' sets a deadline 11 s ahead and expires about 10 s after Start.
            If _iTimeOut <> -999 AndAlso dSegundos <= 1 Then
                tmrMsg.Enabled = False
                _bTimeOut = True
                Exit Sub
            End If
            Select Case _sTpMsg
                Case strTipoMensagem.strFixo
                    lblMsg.Visible = True
                    Display(_sMsgPadrao)
                Case strTipoMensagem.strHoras
                    lblMsg.Visible = True
                    ' Int truncates the seconds, so 9.7 s remaining shows as (9).
                    Display("(" & Int(dSegundos).ToString() & ") " & _sMsgPadrao)
                Case strTipoMensagem.strRegressivo
                    lblMsg.Visible = True
                    Dim tsRestante As TimeSpan = _dtInicio - Date.Now
                    ' Custom TimeSpan formats need the colons escaped; an unescaped colon is
                    ' rejected.
                    Display(tsRestante.ToString("hh\:mm\:ss") & Environment.NewLine & _sMsgPadrao)
                Case strTipoMensagem.strPisca
                    Display(_sMsgPadrao)
                    ' Toggling visibility on each 500 ms tick makes the label blink.
                    lblMsg.Visible = Not lblMsg.Visible
                    tmrMsg.Interval = 500
                Case strTipoMensagem.strPiscaSemMsgDefault
                    lblMsg.Visible = Not lblMsg.Visible
                    tmrMsg.Interval = 500
                ' Other modes, strSemControle among them, only keep the label visible and pump
                ' messages, leaving the text to Display calls.
                Case Else
                    lblMsg.Visible = True
                    lblMsg.Refresh()
                    Me.Refresh()
                    Application.DoEvents()
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Clears the key and timeout flags, enables the timer and fixes the deadline from _iTimeOut,
    ''' so _iTimeOut and sTpMsg must be set before this call.
    ''' </summary>
    Public Sub Start()
        _bCTRL_ALT_F9 = False
        _bESC = False
        _bTimeOut = False
        tmrMsg.Enabled = True
        If _iTimeOut <> -999 Then
            If _iTimeOut <> -1 Then
                ' The extra second offsets the tick's stop at one second remaining.
                _iTimeOut += 1
                _dtInicio = Date.Now.AddSeconds(_iTimeOut)
            Else
                _dtInicio = Date.Now
            End If
        End If
    End Sub

    ''' <summary>
    ''' Restores the idle state: timer off, interval reapplied, flags cleared, no timeout and the
    ''' default message; the constructor calls it, so every new form starts this way.
    ''' </summary>
    Public Sub subStop()
        tmrMsg.Enabled = False
        tmrMsg.Interval = _iTimerInterval
        _bCTRL_ALT_F9 = False
        _bESC = False
        _bTimeOut = False
        _iTimeOut = -1
        _sMsgPadrao = "Aguarde"
        Application.DoEvents()
    End Sub

End Class
