' Modal wait dialog that shows a status message while it runs one request against a PBM provider,
' then closes itself. The caller sets the provider code (_sPBM), the function name (_sFuncoes),
' the request object (_strEnvio) and a response object (_strResposta) on the form, then shows it.
' On the first Shown event, Executar routes the call to the matching provider class, passing the
' form itself, and the outcome comes back in the response object. Separately, tmrMsg redraws or
' blinks the label according to sTpMsg, and raises _bTimeOut when a countdown set by Start runs
' out. KeyDown records Ctrl+Alt+F9 and Esc in public flags; subStop resets the timer, flags,
' timeout and default text, and the constructor relies on it.
Option Explicit On

Partial Class FormAguarde
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds the message-mode codes as string constants, which Load and tmrMsg_Tick compare with
    ''' sTpMsg. A value with no branch of its own in the tick, such as strSemControle, falls to the
    ''' default branch, which only keeps the label visible and repaints it.
    ''' </summary>
    Public Structure strTipoMensagem
        Public Const strFixo As String = "0"
        Public Const strHoras As String = "1"
        Public Const strRegressivo As String = "2"
        Public Const strPisca As String = "3"
        Public Const strPiscaSemMsgDefault As String = "4"
        Public Const strSemControle As String = "999"
    End Structure

    Private _bShow As Boolean
    ''' <summary>
    ''' Timer interval in milliseconds, applied by subStop. Load raises it to 500 for blink mode,
    ''' but the constructor's subStop has already applied 100, so the timer sees the new value only
    ''' on the next subStop call.
    ''' </summary>
    Private _iTimerInterval As Integer = 100
    Private _sTpMsg As String = strTipoMensagem.strFixo

    ''' <summary>
    ''' Countdown deadline. Start sets it to now plus the timeout seconds, and tmrMsg_Tick measures
    ''' the seconds left as this value minus now.
    ''' </summary>
    Public _dtInicio As Date
    ''' <summary>
    ''' Timeout in seconds, with two sentinels read by Start and tmrMsg_Tick. -1 means the tick does
    ''' nothing at all. -999 means the message modes run but no countdown is measured and _bTimeOut
    ''' is never raised.
    ''' </summary>
    Public _iTimeOut As Integer = -1
    Public _sMsgPadrao As String = String.Empty
    ''' <summary>
    ''' Set by KeyDown and cleared by Start and subStop; public so that code holding a reference to
    ''' the form can read them.
    ''' </summary>
    Public _bCTRL_ALT_F9 As Boolean
    Public _bESC As Boolean
    Public _bTimeOut As Boolean

    ''' <summary>
    ''' Shared by every instance of the form, not kept per dialog.
    ''' </summary>
    Public Shared _wMe As Windows.Forms.IWin32Window

    Public _sPBM As String
    ''' <summary>
    ''' Declared without a type, so these are Object and member access on them (sMsg, bTrnOk) is
    ''' resolved at run time. Executar casts _strEnvio to Recebimento or Solicitacao per function,
    ''' and an object of another type makes that cast throw into the Catch.
    ''' </summary>
    Public _strEnvio
    Public _strResposta
    Public _sFuncoes As String
    ''' <summary>
    ''' Passed as the first argument to every ADM function; stays "Y" unless the caller sets it.
    ''' </summary>
    Public _sQuemChama As String = "Y"

    ''' <summary>
    ''' Setting the mode also forces the label visible, so switching away from a blink mode while
    ''' the label is hidden still shows it.
    ''' </summary>
    Public Property sTpMsg() As String
        Get
            Return _sTpMsg
        End Get

        Set(ByVal value As String)
            lblMsg.Visible = True

            _sTpMsg = value
        End Set
    End Property

    ''' <summary>
    ''' Writes the text and forces an immediate repaint. DoEvents lets the window paint and handle
    ''' pending input, KeyDown included, while the caller keeps the UI thread busy; it can also
    ''' re-enter other event handlers of this form.
    ''' </summary>
    Public Sub Display(ByVal sTxt As String)
        lblMsg.Text = sTxt
        lblMsg.Refresh()

        Me.Refresh()
        Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Routes one request first by provider code, then by function name. Standard names
    ''' (enumFuncoesPadroes) are tried before the provider's own ADM names, so a name found in both
    ''' resolves to the standard case. _strResposta must already hold an object exposing sMsg and
    ''' bTrnOk, because the fallback branches and the Catch write those members directly.
    ''' </summary>
    Private Sub Executar()
        Try

            Select Case _sPBM
                Case "B"

                    ' A negative result from GetEnumValueFromString counts as no match and moves
                    ' on to the ADM lookup, then to the unknown-function message.
                    If ClassPBM.GetEnumValueFromString(Of ClassPBM.enumFuncoesPadroes)(_sFuncoes) >= 0 Then
                        Select Case ClassPBM.GetEnumValueFromString(Of ClassPBM.enumFuncoesPadroes)(_sFuncoes)
                            Case ClassPBM.enumFuncoesPadroes.ConfirmarTransacao

                                clsWSConvenio.WS_ConfirmarTransacao(_strEnvio, _strResposta, Me)

                            Case ClassPBM.enumFuncoesPadroes.FecharVenda

                                clsWSConvenio.FecharVenda(Me, CType(_strEnvio, ClassPBM.Recebimento), _strResposta, Me)

                            Case ClassPBM.enumFuncoesPadroes.IniciarPagamento

                                clsWSConvenio.IniciarPagamento(Me, _strResposta, Me)

                            Case ClassPBM.enumFuncoesPadroes.PreAutorizacao

                                clsWSConvenio.PreAutorizacao(Me, CType(_strEnvio, ClassPBM.Solicitacao), _strResposta, Me)

                            Case Else
                                ' Messages for unmatched functions are written into the response
                                ' and then go through the same display check below as a provider
                                ' result.
                                _strResposta.sMsg = "Funcao-Padrao Nao Desenvolvida [" & _sFuncoes.ToString & "]"
                        End Select

                    ElseIf ClassPBM.GetEnumValueFromString(Of clsWSConvenio.enumWSConvenio_ADM)(_sFuncoes) >= 0 Then
                        Select Case ClassPBM.GetEnumValueFromString(Of clsWSConvenio.enumWSConvenio_ADM)(_sFuncoes)
                            Case clsWSConvenio.enumWSConvenio_ADM.CancelamentoTOTAL
                                clsWSConvenio.ADM_CancelamentoTOTAL(_sQuemChama, CType(_strEnvio, ClassPBM.Solicitacao), _strResposta, Me)

                            Case clsWSConvenio.enumWSConvenio_ADM.ObterTransacoesPendentes
                                clsWSConvenio.ADM_ObterTransacoesPendentes(_sQuemChama, CType(_strEnvio, ClassPBM.Solicitacao), _strResposta, Me)

                            Case clsWSConvenio.enumWSConvenio_ADM.ConsultarTransacao
                                clsWSConvenio.ADM_ConsultarTransacao(_sQuemChama, CType(_strEnvio, ClassPBM.Solicitacao), _strResposta, Me)

                            Case clsWSConvenio.enumWSConvenio_ADM.ObterPagamentos
                                clsWSConvenio.ADM_ObterPagamentos(_sQuemChama, CType(_strEnvio, ClassPBM.Solicitacao), _strResposta, Me)

                            Case clsWSConvenio.enumWSConvenio_ADM.CancelamentoPARCIAL
                                clsWSConvenio.ADM_CancelamentoPARCIAL(_sQuemChama, CType(_strEnvio, ClassPBM.Solicitacao), _strResposta, Me)

                            Case clsWSConvenio.enumWSConvenio_ADM.ObterGruposProd
                                clsWSConvenio.ADM_ObterGruposProd(_sQuemChama, CType(_strEnvio, ClassPBM.Solicitacao), _strResposta, Me)

                            Case Else
                                _strResposta.sMsg = "Funcao-ADM Nao Desenvolvida [" & _sFuncoes.ToString & "]"
                        End Select

                    Else
                        _strResposta.sMsg = "Funcao-PBM Desconhecida [" & _sFuncoes.ToString & "]"
                    End If

                    ' Shows the response through the provider's own DisplayMsgPBM, only for the
                    ' three confirmation types and only when the transaction failed or carries a
                    ' message. For example, bTrnOk True with an empty sMsg shows nothing, while
                    ' bTrnOk False with an empty sMsg still calls DisplayMsgPBM with empty text.
                    ' Other response types are not displayed here.
                    If TypeOf _strResposta Is ClassPBM.ConfirmacaoRecebimento Then
                        If Not CType(_strResposta, ClassPBM.ConfirmacaoRecebimento).bTrnOk OrElse Not String.IsNullOrEmpty(CType(_strResposta, ClassPBM.ConfirmacaoRecebimento).sMsg) Then
                            clsWSConvenio.DisplayMsgPBM(Me, CType(_strResposta, ClassPBM.ConfirmacaoRecebimento).sMsg, "")
                        End If
                    ElseIf TypeOf _strResposta Is ClassPBM.ConfirmacaoAutorizacao Then
                        If Not CType(_strResposta, ClassPBM.ConfirmacaoAutorizacao).bTrnOk OrElse Not String.IsNullOrEmpty(CType(_strResposta, ClassPBM.ConfirmacaoAutorizacao).sMsg) Then
                            clsWSConvenio.DisplayMsgPBM(Me, CType(_strResposta, ClassPBM.ConfirmacaoAutorizacao).sMsg, "")
                        End If
                    ElseIf TypeOf _strResposta Is ClassPBM.ConfirmacaoEstorno Then
                        If Not CType(_strResposta, ClassPBM.ConfirmacaoEstorno).bTrnOk OrElse Not String.IsNullOrEmpty(CType(_strResposta, ClassPBM.ConfirmacaoEstorno).sMsg) Then
                            clsWSConvenio.DisplayMsgPBM(Me, CType(_strResposta, ClassPBM.ConfirmacaoEstorno).sMsg, "")
                        End If
                    End If

                ' Same routing as "B", but clsElloMais handles fewer standard functions and has
                ' its own ADM list.
                Case "M"

                    If ClassPBM.GetEnumValueFromString(Of ClassPBM.enumFuncoesPadroes)(_sFuncoes) >= 0 Then
                        Select Case ClassPBM.GetEnumValueFromString(Of ClassPBM.enumFuncoesPadroes)(_sFuncoes)
                            Case ClassPBM.enumFuncoesPadroes.FecharVenda

                                clsElloMais.FecharVenda(Me, CType(_strEnvio, ClassPBM.Recebimento), _strResposta, Me)

                            Case ClassPBM.enumFuncoesPadroes.PreAutorizacao

                                clsElloMais.PreAutorizacao(Me, CType(_strEnvio, ClassPBM.Solicitacao), _strResposta, Me)

                            Case Else
                                _strResposta.sMsg = "Funcao-Padrao Nao Desenvolvida [" & _sFuncoes.ToString & "]"
                        End Select

                    ElseIf ClassPBM.GetEnumValueFromString(Of clsElloMais.enumElloMais_ADM)(_sFuncoes) >= 0 Then
                        Select Case ClassPBM.GetEnumValueFromString(Of clsElloMais.enumElloMais_ADM)(_sFuncoes)
                            Case clsElloMais.enumElloMais_ADM.CancelamentoTOTAL
                                clsElloMais.ADM_CancelamentoTOTAL(_sQuemChama, CType(_strEnvio, ClassPBM.Solicitacao), _strResposta, Me)

                            Case clsElloMais.enumElloMais_ADM.CancelamentoPARCIAL
                                clsElloMais.ADM_CancelamentoPARCIAL(_sQuemChama, CType(_strEnvio, ClassPBM.Solicitacao), _strResposta, Me)

                            Case clsElloMais.enumElloMais_ADM.HistoricoCliente
                                clsElloMais.ADM_HistoricoCliente(_sQuemChama, CType(_strEnvio, ClassPBM.Solicitacao), _strResposta, Me)

                            Case Else
                                _strResposta.sMsg = "Funcao-ADM Nao Desenvolvida [" & _sFuncoes.ToString & "]"
                        End Select

                    Else
                        _strResposta.sMsg = "Funcao-PBM Desconhecida [" & _sFuncoes.ToString & "]"
                    End If

                    If TypeOf _strResposta Is ClassPBM.ConfirmacaoRecebimento Then
                        If Not CType(_strResposta, ClassPBM.ConfirmacaoRecebimento).bTrnOk OrElse Not String.IsNullOrEmpty(CType(_strResposta, ClassPBM.ConfirmacaoRecebimento).sMsg) Then
                            clsElloMais.DisplayMsgPBM(Me, CType(_strResposta, ClassPBM.ConfirmacaoRecebimento).sMsg, "")
                        End If
                    ElseIf TypeOf _strResposta Is ClassPBM.ConfirmacaoAutorizacao Then
                        If Not CType(_strResposta, ClassPBM.ConfirmacaoAutorizacao).bTrnOk OrElse Not String.IsNullOrEmpty(CType(_strResposta, ClassPBM.ConfirmacaoAutorizacao).sMsg) Then
                            clsElloMais.DisplayMsgPBM(Me, CType(_strResposta, ClassPBM.ConfirmacaoAutorizacao).sMsg, "")
                        End If
                    ElseIf TypeOf _strResposta Is ClassPBM.ConfirmacaoEstorno Then
                        If Not CType(_strResposta, ClassPBM.ConfirmacaoEstorno).bTrnOk OrElse Not String.IsNullOrEmpty(CType(_strResposta, ClassPBM.ConfirmacaoEstorno).sMsg) Then
                            clsElloMais.DisplayMsgPBM(Me, CType(_strResposta, ClassPBM.ConfirmacaoEstorno).sMsg, "")
                        End If
                    End If

                ' This provider has no ADM lookup, so any name outside the standard enum ends in
                ' the unknown-function message. Its calls also take no trailing form argument.
                Case "C" '_____________________________________________________________________________________________________________ FUNCIONALCARD.

                    If ClassPBM.GetEnumValueFromString(Of ClassPBM.enumFuncoesPadroes)(_sFuncoes) >= 0 Then
                        Select Case ClassPBM.GetEnumValueFromString(Of ClassPBM.enumFuncoesPadroes)(_sFuncoes)
                            Case ClassPBM.enumFuncoesPadroes.FecharVenda

                                clsFuncionalCardWS.FecharVenda(Me, CType(_strEnvio, ClassPBM.Recebimento), _strResposta)

                            Case ClassPBM.enumFuncoesPadroes.PreAutorizacao

                                clsFuncionalCardWS.PreAutorizacao(Me, CType(_strEnvio, ClassPBM.Solicitacao), _strResposta)

                            Case Else
                                _strResposta.sMsg = "Funcao-Metodos Nao Desenvolvida [" & _sFuncoes.ToString & "]"
                        End Select

                    Else
                        _strResposta.sMsg = "Funcao-PBM Desconhecida [" & _sFuncoes.ToString & "]"
                    End If

                    If TypeOf _strResposta Is ClassPBM.ConfirmacaoRecebimento Then
                        If Not CType(_strResposta, ClassPBM.ConfirmacaoRecebimento).bTrnOk OrElse Not String.IsNullOrEmpty(CType(_strResposta, ClassPBM.ConfirmacaoRecebimento).sMsg) Then
                            clsFuncionalCardWS.DisplayMsgPBM(Me, CType(_strResposta, ClassPBM.ConfirmacaoRecebimento).sMsg, "")
                        End If
                    ElseIf TypeOf _strResposta Is ClassPBM.ConfirmacaoAutorizacao Then
                        If Not CType(_strResposta, ClassPBM.ConfirmacaoAutorizacao).bTrnOk OrElse Not String.IsNullOrEmpty(CType(_strResposta, ClassPBM.ConfirmacaoAutorizacao).sMsg) Then
                            clsFuncionalCardWS.DisplayMsgPBM(Me, CType(_strResposta, ClassPBM.ConfirmacaoAutorizacao).sMsg, "")
                        End If
                    ElseIf TypeOf _strResposta Is ClassPBM.ConfirmacaoEstorno Then
                        If Not CType(_strResposta, ClassPBM.ConfirmacaoEstorno).bTrnOk OrElse Not String.IsNullOrEmpty(CType(_strResposta, ClassPBM.ConfirmacaoEstorno).sMsg) Then
                            clsFuncionalCardWS.DisplayMsgPBM(Me, CType(_strResposta, ClassPBM.ConfirmacaoEstorno).sMsg, "")
                        End If
                    End If

                Case "D"

                    If ClassPBM.GetEnumValueFromString(Of ClassPBM.enumFuncoesPadroes)(_sFuncoes) >= 0 Then
                        Select Case ClassPBM.GetEnumValueFromString(Of ClassPBM.enumFuncoesPadroes)(_sFuncoes)
                            Case ClassPBM.enumFuncoesPadroes.ConfirmarTransacao

                            Case ClassPBM.enumFuncoesPadroes.FecharVenda

                                clsPrevSaudeWS.FecharVenda(Me, CType(_strEnvio, ClassPBM.Recebimento), _strResposta, Me)

                            Case ClassPBM.enumFuncoesPadroes.IniciarPagamento

                            Case ClassPBM.enumFuncoesPadroes.PreAutorizacao

                                clsPrevSaudeWS.PreAutorizacao(Me, CType(_strEnvio, ClassPBM.Solicitacao), _strResposta, Me)

                            Case Else
                                _strResposta.sMsg = "Funcao-Padrao Nao Desenvolvida [" & _sFuncoes.ToString & "]"
                        End Select

                    ElseIf ClassPBM.GetEnumValueFromString(Of clsPrevSaudeWS.enumPrevSaudeWS_ADM)(_sFuncoes) >= 0 Then
                        Select Case ClassPBM.GetEnumValueFromString(Of clsPrevSaudeWS.enumPrevSaudeWS_ADM)(_sFuncoes)
                            Case clsPrevSaudeWS.enumPrevSaudeWS_ADM.Devolucao_Itens_Venda
                                clsPrevSaudeWS.ADM_Devolucao_Itens_Venda(_sQuemChama, CType(_strEnvio, ClassPBM.Solicitacao), _strResposta, Me)

                            Case clsPrevSaudeWS.enumPrevSaudeWS_ADM.ConsultarAutorizacao
                                clsPrevSaudeWS.ADM_ConsultarAutorizacao(_sQuemChama, CType(_strEnvio, ClassPBM.Solicitacao), _strResposta, Me)

                            Case Else
                                _strResposta.sMsg = "Funcao-ADM Nao Desenvolvida [" & _sFuncoes.ToString & "]"
                        End Select

                    Else
                        _strResposta.sMsg = "Funcao-PBM Desconhecida [" & _sFuncoes.ToString & "]"
                    End If

                    If TypeOf _strResposta Is ClassPBM.ConfirmacaoRecebimento Then
                        If Not CType(_strResposta, ClassPBM.ConfirmacaoRecebimento).bTrnOk OrElse Not String.IsNullOrEmpty(CType(_strResposta, ClassPBM.ConfirmacaoRecebimento).sMsg) Then
                            clsPrevSaudeWS.DisplayMsgPBM(Me, CType(_strResposta, ClassPBM.ConfirmacaoRecebimento).sMsg, "")
                        End If
                    ElseIf TypeOf _strResposta Is ClassPBM.ConfirmacaoAutorizacao Then
                        If Not CType(_strResposta, ClassPBM.ConfirmacaoAutorizacao).bTrnOk OrElse Not String.IsNullOrEmpty(CType(_strResposta, ClassPBM.ConfirmacaoAutorizacao).sMsg) Then
                            clsPrevSaudeWS.DisplayMsgPBM(Me, CType(_strResposta, ClassPBM.ConfirmacaoAutorizacao).sMsg, "")
                        End If
                    ElseIf TypeOf _strResposta Is ClassPBM.ConfirmacaoEstorno Then
                        If Not CType(_strResposta, ClassPBM.ConfirmacaoEstorno).bTrnOk OrElse Not String.IsNullOrEmpty(CType(_strResposta, ClassPBM.ConfirmacaoEstorno).sMsg) Then
                            clsPrevSaudeWS.DisplayMsgPBM(Me, CType(_strResposta, ClassPBM.ConfirmacaoEstorno).sMsg, "")
                        End If
                    End If

                ' Both codes use clsUltraCard. Its shared _sSecaoCfg is set to "Omega" for "O" and
                ' "UltraCard" for "U" before any call. Because the field is shared, it has to be
                ' reassigned on every run, or the value from a previous call would carry over.
                Case "U", "O"

                    Select Case _sPBM
                        Case "O"
                            clsUltraCard._sSecaoCfg = "Omega"
                        Case Else
                            clsUltraCard._sSecaoCfg = "UltraCard"
                    End Select

                    If ClassPBM.GetEnumValueFromString(Of ClassPBM.enumFuncoesPadroes)(_sFuncoes) >= 0 Then
                        Select Case ClassPBM.GetEnumValueFromString(Of ClassPBM.enumFuncoesPadroes)(_sFuncoes)
                            Case ClassPBM.enumFuncoesPadroes.ConfirmarTransacao

                                clsUltraCard.WS_ConfirmarTransacao(_strEnvio, _strResposta, Me)

                            Case ClassPBM.enumFuncoesPadroes.FecharVenda

                                clsUltraCard.FecharVenda(Me, CType(_strEnvio, ClassPBM.Recebimento), _strResposta, Me)

                            Case ClassPBM.enumFuncoesPadroes.IniciarPagamento

                                clsUltraCard.IniciarPagamento(Me, _strResposta, Me)

                            Case ClassPBM.enumFuncoesPadroes.PreAutorizacao

                                clsUltraCard.PreAutorizacao(Me, CType(_strEnvio, ClassPBM.Solicitacao), _strResposta, Me)

                            Case Else
                                _strResposta.sMsg = "Funcao-Padrao Nao Desenvolvida [" & _sFuncoes.ToString & "]"
                        End Select

                    ElseIf ClassPBM.GetEnumValueFromString(Of clsUltraCard.enumUltraCard_ADM)(_sFuncoes) >= 0 Then
                        Select Case ClassPBM.GetEnumValueFromString(Of clsUltraCard.enumUltraCard_ADM)(_sFuncoes)
                            Case clsUltraCard.enumUltraCard_ADM.CancelamentoTOTAL
                                clsUltraCard.ADM_CancelamentoTOTAL(_sQuemChama, CType(_strEnvio, ClassPBM.Solicitacao), _strResposta, Me)

                            Case clsUltraCard.enumUltraCard_ADM.ConsultarTransacao
                                clsUltraCard.ADM_ConsultarTransacao(_sQuemChama, CType(_strEnvio, ClassPBM.Solicitacao), _strResposta, Me)

                            Case clsUltraCard.enumUltraCard_ADM.ObterGruposProd
                                clsUltraCard.ADM_ObterGruposProd(_sQuemChama, CType(_strEnvio, ClassPBM.Solicitacao), _strResposta, Me)

                            Case Else
                                _strResposta.sMsg = "Funcao-ADM Nao Desenvolvida [" & _sFuncoes.ToString & "]"
                        End Select

                    Else
                        _strResposta.sMsg = "Funcao-PBM Desconhecida [" & _sFuncoes.ToString & "]"
                    End If

                    If TypeOf _strResposta Is ClassPBM.ConfirmacaoRecebimento Then
                        If Not CType(_strResposta, ClassPBM.ConfirmacaoRecebimento).bTrnOk OrElse Not String.IsNullOrEmpty(CType(_strResposta, ClassPBM.ConfirmacaoRecebimento).sMsg) Then
                            clsUltraCard.DisplayMsgPBM(Me, CType(_strResposta, ClassPBM.ConfirmacaoRecebimento).sMsg, "")
                        End If
                    ElseIf TypeOf _strResposta Is ClassPBM.ConfirmacaoAutorizacao Then
                        If Not CType(_strResposta, ClassPBM.ConfirmacaoAutorizacao).bTrnOk OrElse Not String.IsNullOrEmpty(CType(_strResposta, ClassPBM.ConfirmacaoAutorizacao).sMsg) Then
                            clsUltraCard.DisplayMsgPBM(Me, CType(_strResposta, ClassPBM.ConfirmacaoAutorizacao).sMsg, "")
                        End If
                    ElseIf TypeOf _strResposta Is ClassPBM.ConfirmacaoEstorno Then
                        If Not CType(_strResposta, ClassPBM.ConfirmacaoEstorno).bTrnOk OrElse Not String.IsNullOrEmpty(CType(_strResposta, ClassPBM.ConfirmacaoEstorno).sMsg) Then
                            clsUltraCard.DisplayMsgPBM(Me, CType(_strResposta, ClassPBM.ConfirmacaoEstorno).sMsg, "")
                        End If
                    End If

                ' An unknown provider code only sets the message and skips the display step, so
                ' the text reaches the user only if the caller shows it.
                Case Else
                    _strResposta.sMsg = "PBM Não Homologado (" & _sPBM & ")"

            End Select


        Catch ex As Exception
            ' Any exception, including a failed cast of _strEnvio, ends as a failed response
            ' carrying the exception text. No DisplayMsgPBM call is made for it.
            _strResposta.bTrnOk = False
            _strResposta.sMsg = ex.Message

        End Try
    End Sub

    ''' <summary>
    ''' KeyPreview, set in Load, lets the form see these keys before its child controls do. The
    ''' handler only sets flags and does not stop or close the dialog.
    ''' </summary>
    Private Sub FormAguarde_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.Control AndAlso e.Alt AndAlso (e.KeyCode = Keys.F9) Then
            _bCTRL_ALT_F9 = True
        End If

        ' KeyValue 27 is the Escape key.
        If e.KeyValue = 27 Then
            _bESC = True
        End If
    End Sub

    ''' <summary>
    ''' Resets _bShow so the work in Shown runs for this showing, and puts the default message on
    ''' screen before the timer's first tick.
    ''' </summary>
    Private Sub FormAguarde_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        Me.KeyPreview = True

        _bShow = False

        If _sTpMsg = strTipoMensagem.strPisca Then
            _iTimerInterval = 500
        End If

        Call Display(_sMsgPadrao)
    End Sub

    Private Sub FormAguarde_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown
        ' Keeps Executar to a single run per load if Shown is raised again.
        If Not _bShow Then
            _bShow = True
            ' Executar runs synchronously on the UI thread, so the dialog stays open until the
            ' provider call returns. During that time it updates only when something calls
            ' DoEvents, as Display does.
            Call Executar()
            ' Through DialogResult: Mono refuses a Close while another modal screen is the active one.
            DialogResult = DialogResult.Cancel
        End If
    End Sub

    ''' <summary>
    ''' subStop puts a fresh form into its idle state: timer off, _iTimeOut -1 and message
    ''' "Aguarde". Because it overwrites _iTimeOut and _sMsgPadrao, callers have to set those after
    ''' construction.
    ''' </summary>
    Public Sub New()

        Me.InitializeComponent()
        Call subStop()

    End Sub

    ''' <summary>
    ''' Example with _iTimeOut 10: Start stores 11 and a deadline 11 s ahead. Each tick computes the
    ''' seconds left, and once they drop to 1 or less, about 10 s after Start, the timer stops and
    ''' _bTimeOut is set. The label is not updated on that tick.
    ''' </summary>
    Private Sub tmrMsg_Tick(sender As System.Object, e As System.EventArgs) Handles tmrMsg.Tick
        Dim dblSS As Double

        If _iTimeOut <> -1 Then
            If _iTimeOut <> -999 Then
                ' Stays at 0 when the timeout is -999, so strHoras then shows "(0)".
                dblSS = (_dtInicio - Date.Now).TotalSeconds
            End If
            If _iTimeOut <> -999 AndAlso dblSS <= 1 Then
                Me.tmrMsg.Enabled = False
                _bTimeOut = True

                Exit Sub
            End If

            Select Case _sTpMsg
                Case strTipoMensagem.strFixo
                    lblMsg.Visible = True

                    Display(_sMsgPadrao)
                Case strTipoMensagem.strHoras
                    lblMsg.Visible = True

                    ' Int floors the remaining seconds, so 7.8 s left shows as "(7) Aguarde".
                    Display("(" & Int(dblSS).ToString & ") " & _sMsgPadrao)
                Case strTipoMensagem.strRegressivo
                    lblMsg.Visible = True

                    ' Formats the time left as a TimeSpan, so 75 s remaining shows "00:01:15" on
                    ' the line above the message.
                    Display((_dtInicio - Date.Now).ToString("hh\:mm\:ss") & Environment.NewLine & _sMsgPadrao)
                Case strTipoMensagem.strPisca
                    Display(_sMsgPadrao)

                    ' Blink modes toggle visibility on each tick and force the interval to 500 ms,
                    ' giving one visible/hidden switch per half second whatever _iTimerInterval
                    ' holds.
                    lblMsg.Visible = Not lblMsg.Visible
                    Me.tmrMsg.Interval = 500
                ' Blinks whatever text the label already holds, without rewriting it.
                Case strTipoMensagem.strPiscaSemMsgDefault
                    lblMsg.Visible = Not lblMsg.Visible
                    Me.tmrMsg.Interval = 500
                Case Else
                    lblMsg.Visible = True
                    lblMsg.Refresh()

                    Me.Refresh()
                    Windows.Forms.Application.DoEvents()
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Clears the key and timeout flags and starts the timer. Nothing in this form calls Start, so
    ''' the caller begins the countdown.
    ''' </summary>
    Public Sub Start()
        _bCTRL_ALT_F9 = False
        _bESC = False
        _bTimeOut = False

        Me.tmrMsg.Enabled = True

        ' A timeout of -999 leaves _dtInicio untouched.
        If _iTimeOut <> -999 Then
            If _iTimeOut <> -1 Then
                ' The extra second is added to the field itself and is used up by the tick's "<=
                ' 1" check, so the timeout fires after the requested duration. Calling Start again
                ' without resetting _iTimeOut adds another second each time.
                _iTimeOut += 1
                _dtInicio = Date.Now.AddSeconds(_iTimeOut)
            Else
                ' With no timeout the deadline is simply now, and the tick ignores it while
                ' _iTimeOut is -1.
                _dtInicio = Date.Now
            End If
        End If
    End Sub

    ''' <summary>
    ''' Stops the timer and reapplies _iTimerInterval, which undoes the 500 ms that blink modes set
    ''' on the timer. It also clears the flags and restores _iTimeOut -1 and the "Aguarde" message,
    ''' so the form can be reused for the next wait.
    ''' </summary>
    Public Sub subStop()
        Me.tmrMsg.Enabled = False
        Me.tmrMsg.Interval = _iTimerInterval

        _bCTRL_ALT_F9 = False
        _bESC = False
        _bTimeOut = False

        _iTimeOut = -1
        _sMsgPadrao = "Aguarde"

        ' Processes pending window messages so repaints finish before the caller continues.
        Windows.Forms.Application.DoEvents()
    End Sub
End Class
