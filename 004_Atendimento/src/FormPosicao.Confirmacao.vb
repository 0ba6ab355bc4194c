' Runs the confirmation step of the cash-register position form, the payment-method report links
' and the supervisor authorization they rely on. F12 checks that the terminal is not held by
' another user and that the billing date matches the server date. It then writes the register
' parameters or terminal to the register row, stamps an opening when the register is closed, and
' reloads the register data. Each link may first call Autoriza, then opens a report filtered by a
' payment-method code. Autoriza sets the shared _sUsuarioAutoriza and _drAcesso, and F12 uses
' _sUsuarioAutoriza when it logs a parameter change.
Imports System.Text
Imports Conexao.ADOSeven
Imports Conexao
Imports Auxiliares
Imports System.Data.SqlClient

Imports Auxiliares.Data
Imports Auxiliares.FrmShowAlert
Imports Auxiliares.Constantes
Imports Auxiliares.Publicas
Imports Auxiliares.Auxiliar

Imports Almevik.ProPublicas

Partial Public Class FormPosicao
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Confirms the form: validates terminal and dates, persists the chosen parameters, then leaves
    ''' the form's edit state through Sair and reloads _drCaixa through PegaDadosCaixa.
    ''' </summary>
    Private Sub F12Button_Click(ByVal sender As System.Object, _
                                ByVal e As System.EventArgs) Handles F12Button.Click

        Dim sTerminal As String = New [String]("")

        Dim sMsg As String = New [String]("")
        Dim sSucesso As String = New [String]("")

        Dim oSaldo As New StringBuilder

        Dim dt As New DataTable

        Try

            ' Checking Enabled and then disabling the button keeps a second press from running
            ' this body while it is still working. The Finally block turns the button back on on
            ' every path, including each Exit Sub.
            If F12Button.Enabled Then

                sTerminal = Trim(TerminalTextBox.Text)

                F12Button.Enabled = False
                F12Button.Select()

                ' Verifica Uso Caixa por Outro Usuário
                If Not _drCaixa Is Nothing Then

                    ' The terminal-use query gets the register's user code, or an empty string
                    ' when that column is NULL. Any returned row means the terminal is taken, and
                    ' that row's user code is shown in the warning.
                    If Not _drCaixa("COD_USUARIO_SISTEMA") Is DBNull.Value Then

                        _oComando.CommandText = ComandoClass.VerificaTerminalUso(sCodLoja, sTerminal, CStr(_drCaixa("COD_USUARIO_SISTEMA")))

                        _oAdo.GenericReadSql(dt, _oComando, "TB_DADOS_CAIXA")

                        If dt.Rows.Count > 0 Then
                            MessageBox.Show(Me, "Utilização do Terminal é Exclusiva Para um Único Usuário." & Chr(13) & _
                                            "Terminal " & sTerminal & ", Já Utilizado Pelo Usuário " & dt.Rows(0)("COD_USUARIO_SISTEMA") & " !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                            TerminalTextBox.Select()
                            Exit Sub

                        End If

                    Else

                        ' Same check as above, made with an empty user code because the register
                        ' row has no user.
                        _oComando.CommandText = ComandoClass.VerificaTerminalUso(sCodLoja, sTerminal, "")

                        _oAdo.GenericReadSql(dt, _oComando, "TB_DADOS_CAIXA")

                        If dt.Rows.Count > 0 Then
                            MessageBox.Show(Me, "Utilização do Terminal é Exclusiva Para um Único Usuário." & Chr(13) & _
                                            "Terminal " & sTerminal & ", Já Utilizado Pelo Usuário " & dt.Rows(0)("COD_USUARIO_SISTEMA") & " !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                            TerminalTextBox.Select()
                            Exit Sub

                        End If

                    End If
                End If

                ' Verifica Se Existe Fechamento a Realizar
                If _oData.DToC(CDate(drEmpresa("DTA_FATURAMENTO"))) <> _oData.DToC(CDate(drEmpresa("DTA_ATUAL"))) Then

                    ' The two dates are compared as the text DToC produces, so they count as equal
                    ' when their formatted text matches. On a mismatch _bFaturamento is cleared
                    ' and the F9 handler runs before this confirmation ends.
                    MessageBox.Show(Me, "Data de Faturamento " & _oData.DToC(CDate(drEmpresa("DTA_FATURAMENTO"))) & _
                                    ", Diferente do Servidor " & _oData.DToC(CDate(drEmpresa("DTA_ATUAL"))) & _
                                    " !" & vbCrLf & "Utilização do Check-Out Bloqueada, Verifique Fechamento !", _
                                    "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)

                    _bFaturamento = False

                    F9Button_Click(sender, New System.EventArgs)
                    Exit Sub

                End If

                ' OrElse means VerificaTerminal is not called for an empty terminal, so sSucesso
                ' stays empty and the generic message appears. When VerificaTerminal fails it can
                ' put its own reason in sSucesso, and that reason is shown instead.
                If (sTerminal = String.Empty OrElse Not VerificaTerminal(sSucesso)) Then

                    If sSucesso = String.Empty Then
                        sSucesso = "Informe Um Terminal Válido !"
                        MessageBox.Show(Me, sSucesso, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Else
                        MessageBox.Show(Me, sSucesso, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End If

                    TerminalTextBox.Select()
                    Exit Sub

                Else
                    ' With F4 disabled the full parameter set is written after a Yes answer.
                    ' Otherwise only the terminal code is updated, and only while the terminal box
                    ' is editable.
                    If Not F4Button.Enabled Then

                        If MessageBox.Show(Me, "Confirma Parâmetros ?", "Atenção", _
                                           MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then

                            ' Parameters are cleared first because _oComando is shared by every
                            ' query on this form, and names left over from an earlier command
                            ' would otherwise remain.
                            _oComando.CommandText = ComandoClass.UpdateDadosCaixa("P")

                            With _oComando.Parameters
                                .Clear()
                                .AddWithValue("@CODTERMINAL", sTerminal)
                                .AddWithValue("@FLGDESCONTO", IIf(DescontoCheckBox.Checked, "S", "N"))
                                .AddWithValue("@FLGDINHEIRO", IIf(DinheiroCheckBox.Checked, "S", "N"))
                                .AddWithValue("@FLGCHEQUE", IIf(ChequeCheckBox.Checked, "S", "N"))
                                .AddWithValue("@FLGCARTAO", IIf(CartaoCheckBox.Checked, "S", "N"))
                                .AddWithValue("@FLGCARTAOON", IIf(CartaoOnCheckBox.Checked, "S", "N"))
                                .AddWithValue("@FLGCONTACORRENTE", IIf(ContaCorrenteCheckBox.Checked, "S", "N"))
                                .AddWithValue("@FLGOUTROS", IIf(OutrosCheckBox.Checked, "S", "N"))
                                .AddWithValue("@FLGALTERAVENDEDOR", IIf(VendedorCheckBox.Checked, "S", "N"))
                                ' Convert.ToDecimal throws on text that is not a number. The outer
                                ' Catch then shows the message and no update is sent.
                                .AddWithValue("@PERDESCONTOMAXIMO", Convert.ToDecimal(DescontoMaxTextBox.Text))
                                .AddWithValue("@FLGDIGITAQUANTIDADE", IIf(SimQtdRadioButton.Checked, "S", "N"))

                                .AddWithValue("@CODLOJA", sCodLoja)
                                .AddWithValue("@CODUSUARIOSISTEMA", _drCaixa("COD_USUARIO_SISTEMA"))

                                ' When the print option is hidden, FLGIMPRIME is sent as NULL
                                ' rather than "N".
                                If ImpressaoLabel.Visible Then
                                    .AddWithValue("@FLGIMPRIME", IIf(SimImpRadioButton.Checked, "S", "N"))
                                Else
                                    .AddWithValue("@FLGIMPRIME", DBNull.Value)
                                End If

                            End With

                            ' A failed update here only shows a message. Unlike the two later
                            ' updates it does not exit, so Parametros(False) and the closing steps
                            ' still run.
                            If Not _oAdo.GenericExecSqlNonQuery(_oComando) Then

                                MessageBox.Show(Me, "Não Foi Possível Gravar Parâmetros do Caixa .", "Atenção", _
                                                MessageBoxButtons.OK, MessageBoxIcon.Asterisk)

                            Else

                                ' The occurrence names _sUsuarioAutoriza, which Autoriza last set.
                                ' Each flag is written as Sim/Não, with the same checkbox values
                                ' that were sent to the database.
                                Conexao.Util.Registra_Ocor("Usuário" + _sUsuarioAutoriza + " Gravou Parâmetros do Caixa " & _
                                              CStr(_drCaixa("COD_USUARIO_SISTEMA")) + " -> " + _
                                              " | Terminal:" + sTerminal + _
                                              " | Desconto:" + IIf(DescontoCheckBox.Checked, "Sim", "Não") + _
                                              " | Max. Desconto:" + Convert.ToDecimal(DescontoMaxTextBox.Text).ToString + _
                                              " | Dinheiro:" + IIf(DinheiroCheckBox.Checked, "Sim", "Não") + _
                                              " | Cheque:" + IIf(ChequeCheckBox.Checked, "Sim", "Não") + _
                                              " | Cartão:" + IIf(CartaoCheckBox.Checked, "Sim", "Não") + _
                                              " | TEF:" + IIf(CartaoOnCheckBox.Checked, "Sim", "Não") + _
                                              " | Conta Corrente:" + IIf(ContaCorrenteCheckBox.Checked, "Sim", "Não") + _
                                              " | Outros:" + IIf(OutrosCheckBox.Checked, "Sim", "Não") + _
                                              " | Alt. Vendedor:" + IIf(VendedorCheckBox.Checked, "Sim", "Não") + _
                                              " | Digita Qtd.:" + IIf(SimQtdRadioButton.Checked, "Sim", "Não") + _
                                              " | Imprime:" + IIf(SimImpRadioButton.Checked, "Sim", "Não"),
                                              _oData.DToST(Util.PegaData), sCodLoja, "K", CStr(_drCaixa("COD_USUARIO_SISTEMA")), _
                                              _sUsuarioAutoriza, _oComando.Connection)

                            End If

                            ' Parametros(False) runs after a Yes answer whether or not the update
                            ' succeeded.
                            Call Parametros(False)

                        End If

                    Else
                        ' When the terminal box is locked, nothing is written on this branch.
                        If TerminalTextBox.Enabled Then
                            _oComando.CommandText = ComandoClass.UpdateDadosCaixa("")

                            With _oComando.Parameters
                                .Clear()
                                .AddWithValue("@CODTERMINAL", sTerminal)
                                .AddWithValue("@CODLOJA", sCodLoja)
                                .AddWithValue("@CODUSUARIOSISTEMA", _drCaixa("COD_USUARIO_SISTEMA"))
                            End With

                            If Not _oAdo.GenericExecSqlNonQuery(_oComando) Then
                                MessageBox.Show(Me, "Não Foi Possível Gravar Parâmetros do Caixa .", "Atenção", _
                                                MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                                Exit Sub
                            End If
                        End If

                    End If

                    ' A closed register is reopened: the opening date and time are built from the
                    ' two labels, date converted by CToS, then a space, then the time text. The
                    ' status is set to "U".
                    If _bFechado Then

                        _oComando.CommandText = ComandoClass.UpdateDadosCaixa("A")

                        With _oComando.Parameters
                            .Clear()
                            .AddWithValue("@CODTERMINAL", sTerminal)
                            .AddWithValue("@DTAABERTURA", _oData.CToS(DataAberturaLabel.Text) + " " & HoraAberturaLabel.Text)
                            .AddWithValue("@STSCAIXA", "U")
                            .AddWithValue("@CODLOJA", sCodLoja)
                            .AddWithValue("@CODUSUARIOSISTEMA", _drCaixa("COD_USUARIO_SISTEMA"))
                        End With

                        If Not _oAdo.GenericExecSqlNonQuery(_oComando) Then
                            MessageBox.Show(Me, "Não Foi Possível Gravar Parâmetros do Caixa .", "Atenção", _
                                            MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                            Exit Sub

                        End If
                    End If

                End If

                ' In ECF mode with no terminal in _strTerminal, the handler stops without leaving
                ' the edit state. Otherwise the closed flag is cleared, Sair runs, and _drCaixa is
                ' refreshed from the database so later handlers see the updated row.
                If _bEcf AndAlso Convert.ToString(_strTerminal.sTerminal) = String.Empty Then
                    Exit Sub
                Else

                    _bFechado = False
                    Sair()

                    _drCaixa = Nothing
                    _drCaixa = PegaDadosCaixa()

                    ' VerificaVenda only runs when _bPaf is set.
                    If _bPaf Then VerificaVenda()
                End If

            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", _
                            MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally

            If Not F12Button.Enabled Then F12Button.Enabled = True

        End Try

    End Sub


    ''' <summary>
    ''' All nine payment links share this handler. The clicked control's name decides which payment
    ''' method the report is filtered by.
    ''' </summary>
    Private Sub Link_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles _
                        TotalLink.LinkClicked _
                      , ClienteLink.LinkClicked _
                      , ContaCorrenteLink.LinkClicked _
                      , ConvenioLink.LinkClicked _
                      , CartaoTEFLink.LinkClicked _
                      , CartaoLink.LinkClicked _
                      , DinheiroLink.LinkClicked _
                      , OutrosLink.LinkClicked _
                      , ChequeLink.LinkClicked


        Dim oForm As New FormReport

        Try

            ' Without view permission the user may ask for a supervisor login under module 340. A
            ' granted result is kept in _bVisualiza, so later link clicks in this form do not ask
            ' again.
            If Not _bVisualiza Then
                If MessageBox.Show(Me, "Usuário Não Autorizado !" & vbCrLf & "Autoriza ?", "Atenção", _
                                   MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    _bVisualiza = Autoriza(340)

                End If
            End If

            If _bVisualiza Then

                ' The wait alert is shown modeless. The explicit Refresh calls paint it before the
                ' report dialog loads on the same UI thread.
                _oMsg = New FrmShowAlert

                With _oMsg
                    .lblMSG.Text = "Aguarde..."
                    Call .Show(Me)
                End With

                _oMsg.Refresh()
                _oMsg.lblMSG.Refresh()

                ' Change defaults to 0, and only the cash and "other" links replace it with their
                ' balance labels.
                oForm._dTroco = 0

                ' The sender's Name is read late-bound and upper-cased. For example, DinheiroLink
                ' gives "DINHEIROLINK", so method code "1" is used and the cash balance label is
                ' passed as change. A name matching no case leaves _sMeioPgt at the report's
                ' default.
                Select Case CType(sender, Object).name.ToString.ToUpper
                    Case "CARTAOLINK"
                        oForm._sMeioPgt = CStr(3)
                    Case "CARTAOTEFLINK"
                        oForm._sMeioPgt = CStr(6)
                    Case "CHEQUELINK"
                        oForm._sMeioPgt = CStr(2)
                    Case "CLIENTELINK"
                        oForm._sMeioPgt = CStr(11)
                    Case "CONTACORRENTELINK"
                        oForm._sMeioPgt = CStr(9)
                    Case "CONVENIOLINK"
                        oForm._sMeioPgt = CStr(10)
                    Case "DINHEIROLINK"
                        oForm._sMeioPgt = CStr(1)
                        oForm._dTroco = Convert.ToDecimal(SaldoDinheiroLabel.Text)
                    Case "OUTROSLINK"
                        oForm._sMeioPgt = CStr(5)
                        oForm._dTroco = Convert.ToDecimal(SaldoOutrosLabel.Text)
                    ' An empty method code is passed for the total link.
                    Case "TOTALLINK" : oForm._sMeioPgt = String.Empty
                End Select

                ' The report receives the register shown in CaixaLabel, trimmed.
                oForm._sCaixa = CaixaLabel.Text.Trim

                Call oForm.ShowDialog(Me)

            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Link_LinkClicked", _
                            MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally
            ' This runs even when authorization was refused, so _oMsg may still hold an alert from
            ' an earlier click, or Nothing.
            Call FechaShow(_oMsg)
            oForm.Dispose()

        End Try

    End Sub


    ''' <summary>
    ''' Shows the login dialog for module iMod and returns True when a user it returns is accepted.
    ''' With bFecha set, any returned user counts as confirmation of the early Z reduction, and the
    ''' access flag is not checked.
    ''' </summary>
    Private Function Autoriza(ByVal iMod As Integer, Optional ByVal bFecha As Boolean = False) As Boolean

        Dim oFormGenericLog As New FormLogSql

        Dim bRegistro As Boolean = False

        Try
            ' Before the dialog the authorizer defaults to the register's user and _drAcesso to
            ' _drUsuario. These values stay in place if the dialog ends through F9 or returns no
            ' user.
            Autoriza = False

            _sUsuarioAutoriza = _drCaixa("COD_USUARIO_SISTEMA")
            _drAcesso = _drUsuario

            oFormGenericLog._sCodLoja = sCodLoja

            oFormGenericLog._iModulo = iMod
            oFormGenericLog._bCaixa = True

            ' The dialog reuses this form's open connection rather than opening its own.
            oFormGenericLog._oConexao = _oComando.Connection

            Call oFormGenericLog.ShowDialog(Me)

            ' Only a dialog that was not ended through its F9 flag and that returned a user row
            ' changes the authorizer.
            If Not oFormGenericLog._bF9 AndAlso Not oFormGenericLog._drUsuario Is Nothing Then

                _sUsuarioAutoriza = oFormGenericLog._drUsuario("COD_USUARIO_SISTEMA")

                If Not bFecha Then

                    If oFormGenericLog._bAcesso Then
                        Autoriza = True
                        _drAcesso = oFormGenericLog._drUsuario

                        ' Only modules 353, 340, 324 and 343 write an occurrence. For any other
                        ' module bRegistro stays False, so the warning below appears even though
                        ' Autoriza returns True.
                        Select Case iMod

                            Case 353
                                bRegistro = Util.Registra_Ocor("Usuário " + _sUsuarioAutoriza + " Autorizou Acesso ao Acerto Caixa-F6 (Caixa - " + _
                                                          _drCaixa("COD_USUARIO_SISTEMA").ToString.Trim + ") ao Usuário" & _
                                                          _drCaixa("COD_USUARIO_SISTEMA") & " .", _oData.DToST(Util.PegaData), _
                                                          sCodLoja, "K", _drCaixa("COD_USUARIO_SISTEMA").ToString.Trim, _sUsuarioAutoriza, _oComando.Connection)

                            Case 340
                                bRegistro = Util.Registra_Ocor("Usuário " + _sUsuarioAutoriza + " Autorizou Acesso à Posição de Caixa - " + _
                                _drCaixa("COD_USUARIO_SISTEMA").ToString.Trim, _oData.DToST(Util.PegaData), sCodLoja, _
                                "K", _drCaixa("COD_USUARIO_SISTEMA").ToString.Trim, _sUsuarioAutoriza, _oComando.Connection)

                            Case 324
                                bRegistro = Util.Registra_Ocor("Usuário " + _sUsuarioAutoriza + " Autorizou Acesso a Administração (Caixa - " + _
                                _drCaixa("COD_USUARIO_SISTEMA").ToString.Trim + ").", _oData.DToST(Util.PegaData), sCodLoja, _
                                "K", _drCaixa("COD_USUARIO_SISTEMA").ToString.Trim, _sUsuarioAutoriza, _oComando.Connection)

                            Case 343
                                bRegistro = Util.Registra_Ocor("Usuário " + _sUsuarioAutoriza + " Autorizou Sangria (Caixa - " + _
                                _drCaixa("COD_USUARIO_SISTEMA").ToString.Trim + ").", _oData.DToST(Util.PegaData), sCodLoja, _
                                "K", _drCaixa("COD_USUARIO_SISTEMA").ToString.Trim, _sUsuarioAutoriza, _oComando.Connection)

                        End Select

                    Else
                        ' A refused user leaves through Exit Function, so the occurrence warning
                        ' is skipped and False is returned. _sUsuarioAutoriza keeps the refused
                        ' user's code.
                        MessageBox.Show(Me, "Usuário Não Autorizado", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                        Exit Function

                    End If

                Else
                    Autoriza = True

                    bRegistro = Util.Registra_Ocor("Usuário " + _sUsuarioAutoriza + " Confirmou Redução Z Antes do Horário Configurado (Caixa - " + _
                    _drCaixa("COD_USUARIO_SISTEMA").ToString.Trim + ") .", _oData.DToST(Util.PegaData), sCodLoja, _
                    "K", _drCaixa("COD_USUARIO_SISTEMA").ToString.Trim, _sUsuarioAutoriza, _oComando.Connection)

                End If

                ' A failed occurrence write does not withdraw the authorization already granted.
                If Not bRegistro Then
                    MessageBox.Show(Me, "Não Foi Possível Gravar Ocorrência .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If

            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Autoriza", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' Any exception, including one from reading _drCaixa, ends in False.
            Autoriza = False

        End Try

    End Function

End Class
