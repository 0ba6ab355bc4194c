' Handles the F3 to F7 function keys of the caixa position form: closing the caixa, opening the
' terminal parameters, fiscal administration, caixa adjustment and cancelling a pending fiscal
' coupon. Each handler first checks its own button's Enabled flag and clears it, so a repeated
' click while the handler runs is ignored. The handlers share the form's caixa row _drCaixa, the
' terminal row _drTerminal, the command _oComando and its connection. Handlers that can change
' balances reload _drCaixa through PegaDadosCaixa and redraw the screen with PreencheDadosCaixa.
' Actions are logged through Registra_Ocor with occurrence type "K".
Imports Auxiliares
Imports Auxiliares.Publicas
Imports Almevik.ProPublicas
Imports Conexao.Util
Imports Conexao.ADOSeven
Imports System.Text

Partial Public Class FormPosicaoPix
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Closes the caixa in a fixed order. It confirms with the user, checks eight currencies
    ''' (Cartao, CartaoOn, Cheque, Dinheiro, Outros, Pix, Conta Corrente, Convenio) and runs an
    ''' automatic sangria for each positive one. It refuses to close if any balance is negative,
    ''' then runs the fiscal readings, the partial close and Sair. A per-currency summary in sMsg
    ''' and any sangria failures in oMsg are logged in Finally.
    ''' </summary>
    Private Sub F3Button_Click(sender As Object, e As EventArgs) Handles F3Button.Click
        Dim sCodImpressoraFiscal As String = New String(String.Empty)
        Dim sMsg As String = New String(String.Empty)
        Dim sErroMsg As String = New String(String.Empty)
        Dim oDt As DataTable = New DataTable
        ' bHouveSangria means at least one sangria was attempted, so the caixa row must be
        ' reloaded. bRegistrou means a negative balance was found and blocks the close.
        ' bFaltouDinheiro is filled by Sangria but not read in this handler.
        Dim bHouveSangria, bFaltouDinheiro, bRegistrou As Boolean
        Dim dTotValor As Decimal
        Dim oMsg As StringBuilder = New StringBuilder
        Try
            ' Works with the Finally block, which re-enables the button, to ignore clicks that
            ' arrive while the close is still running.
            If F3Button.Enabled Then
                F3Button.Enabled = False
                ' Button2 is the default, so pressing Enter answers No and nothing is closed or
                ' logged.
                If MessageBox.Show(Me, "Confirma Fechamento de Caixa ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                    ' In view mode (_bVisualiza) dTotValor stays 0 and only the label balance
                    ' decides. Otherwise VerificaValor supplies a second amount for the same
                    ' currency, and either amount being positive triggers the sangria.
                    dTotValor = 0
                    If Not _bVisualiza Then
                        dTotValor = VerificaValor("SaldoCartaoLabel")
                    End If
                    ' Registra a Ocorrencia de Fechamento
                    Registra_Ocor("Usuário " & _drCaixa("COD_USUARIO_SISTEMA").ToString.Trim & " Fechou CaiXA ! Autorizacao: " & _bVisualiza, _oData.DToST(PegaData(), False), sCodLoja, "K", _drCaixa("COD_USUARIO_SISTEMA").ToString.Trim, _sUsuarioAutoriza, _oComando.Connection)
                    ' Verifica Se Tem Entrega Pendente Caso Parametrizado
                    VerificaEntrega()
                    ' Adds one summary line per currency with the label text and the auxiliary
                    ' amount, for example "Cartao <label> Aux 0" in view mode.
                    sMsg = "Cartao " & SaldoCartaoLabel.Text & " Aux " & dTotValor.ToString & vbNewLine
                    ' Convert.ToDecimal throws on label text that is not numeric, which jumps to
                    ' Catch and stops the close. This first currency does not test bRegistrou
                    ' because the flag is still False here.
                    If Convert.ToDecimal(SaldoCartaoLabel.Text) > 0 OrElse (Not _bVisualiza AndAlso dTotValor > 0) Then
                        oDt = New DataTable
                        ' Reads the sangria setup rows for this currency's code ("CA"). If the
                        ' read fails or returns no rows, no sangria runs and bHouveSangria is left
                        ' unchanged.
                        _oComando.CommandText = ComandoClass.SelectDadosSangria(sCodLoja, "S", String.Empty, "CA", True)
                        If _oAdo.GenericReadSql(oDt, _oComando, "TB_DADOS_SANGRIA", Nothing, True) Then
                            If oDt.Rows.Count > 0 Then
                                If _bVisualiza Then
                                    ' In view mode the amount passed to Sangria is the balance
                                    ' shown on the label.
                                    dTotValor = Convert.ToDecimal(SaldoCartaoLabel.Text)
                                End If
                                ' Each currency passes its own numeric argument (3 here). A failed
                                ' sangria does not stop the close; the message and sErroMsg are
                                ' collected for the log written in Finally.
                                If Not Sangria(oDt, 3, True, dTotValor, String.Empty, bFaltouDinheiro, sErroMsg) Then
                                    oMsg.AppendLine("Não Foi Possível fazer Sangria Automatica de Cartão!")
                                    oMsg.AppendLine(sErroMsg)
                                End If
                                ' Set whether or not Sangria succeeded, because a partial sangria
                                ' may still have changed the caixa row.
                                bHouveSangria = True
                            End If
                        End If
                    Else
                        ' Reached when there is no positive amount to bleed. A negative label
                        ' balance marks the caixa as not closable.
                        If Convert.ToDecimal(SaldoCartaoLabel.Text) < 0 Then
                            bRegistrou = True
                        End If
                    End If
                    dTotValor = 0
                    If Not _bVisualiza Then
                        dTotValor = VerificaValor("SaldoCartaoOnLabel")
                    End If
                    sMsg &= "CartaoOn " & SaldoCartaoOnLabel.Text & " Aux " & dTotValor.ToString & vbNewLine
                    ' And binds tighter than OrElse, so both alternatives require Not bRegistrou.
                    ' Once an earlier currency was negative, this and every later currency skip
                    ' their sangria and fall to the Else branch. Example: with Cartao 50, CartaoOn
                    ' -10 and Cheque 20, Cartao is bled, CartaoOn sets bRegistrou, and Cheque is
                    ' neither bled nor flagged.
                    If (Convert.ToDecimal(SaldoCartaoOnLabel.Text) > 0 AndAlso Not bRegistrou) OrElse (Not _bVisualiza AndAlso dTotValor > 0) And Not bRegistrou Then
                        oDt = New DataTable
                        ' Same pattern as the first currency, using code "CR" and numeric argument
                        ' 6.
                        _oComando.CommandText = ComandoClass.SelectDadosSangria(sCodLoja, "S", String.Empty, "CR", True)
                        If _oAdo.GenericReadSql(oDt, _oComando, "TB_DADOS_SANGRIA", Nothing, True) Then
                            If oDt.Rows.Count > 0 Then
                                If _bVisualiza Then
                                    dTotValor = Convert.ToDecimal(SaldoCartaoOnLabel.Text)
                                End If
                                If Not Sangria(oDt, 6, True, dTotValor, String.Empty, bFaltouDinheiro, sErroMsg) Then
                                    oMsg.AppendLine("Não Foi Possível fazer Sangria Automatica de Cartão Online!")
                                    oMsg.AppendLine(sErroMsg)
                                End If
                                bHouveSangria = True
                            End If
                        End If
                    Else
                        ' A negative balance here blocks the close even if an earlier currency was
                        ' already bled.
                        If Convert.ToDecimal(SaldoCartaoOnLabel.Text) < 0 Then
                            bRegistrou = True
                        End If
                    End If
                    dTotValor = 0
                    If Not _bVisualiza Then
                        dTotValor = VerificaValor("SaldoChequeLabel")
                    End If
                    sMsg &= "Cheque " & SaldoChequeLabel.Text & " Aux " & dTotValor.ToString & vbNewLine
                    If (Convert.ToDecimal(SaldoChequeLabel.Text) > 0 AndAlso Not bRegistrou) OrElse (Not _bVisualiza AndAlso dTotValor > 0) And Not bRegistrou Then
                        oDt = New DataTable
                        ' Cheque uses code "CH" and numeric argument 2.
                        _oComando.CommandText = ComandoClass.SelectDadosSangria(sCodLoja, "S", String.Empty, "CH", True)
                        If _oAdo.GenericReadSql(oDt, _oComando, "TB_DADOS_SANGRIA", Nothing, True) Then
                            If oDt.Rows.Count > 0 Then
                                If _bVisualiza Then
                                    dTotValor = Convert.ToDecimal(SaldoChequeLabel.Text)
                                End If
                                If Not Sangria(oDt, 2, True, dTotValor, String.Empty, bFaltouDinheiro, sErroMsg) Then
                                    oMsg.AppendLine("Não Foi Possível fazer Sangria Automatica de Cheque!")
                                    oMsg.AppendLine(sErroMsg)
                                End If
                                bHouveSangria = True
                            End If
                        End If
                    Else
                        If Convert.ToDecimal(SaldoChequeLabel.Text) < 0 Then
                            bRegistrou = True
                        End If
                    End If
                    dTotValor = 0
                    If Not _bVisualiza Then
                        dTotValor = VerificaValor("SaldoDinheiroLabel")
                    End If
                    sMsg &= "Dinheiro " & SaldoDinheiroLabel.Text & " Aux " & dTotValor.ToString & vbNewLine
                    If (Convert.ToDecimal(SaldoDinheiroLabel.Text) > 0 AndAlso Not bRegistrou) OrElse (Not _bVisualiza AndAlso dTotValor > 0) And Not bRegistrou Then
                        oDt = New DataTable
                        ' Dinheiro uses code "DN" and numeric argument 1.
                        _oComando.CommandText = ComandoClass.SelectDadosSangria(sCodLoja, "S", String.Empty, "DN", True)
                        If _oAdo.GenericReadSql(oDt, _oComando, "TB_DADOS_SANGRIA", Nothing, True) Then
                            If oDt.Rows.Count > 0 Then
                                If _bVisualiza Then
                                    dTotValor = Convert.ToDecimal(SaldoDinheiroLabel.Text)
                                End If
                                If Not Sangria(oDt, 1, True, dTotValor, String.Empty, bFaltouDinheiro, sErroMsg) Then
                                    oMsg.AppendLine("Não Foi Possível fazer Sangria Automatica de Dinheiro!")
                                    oMsg.AppendLine(sErroMsg)
                                End If
                                bHouveSangria = True
                            End If
                        End If
                    Else
                        If Convert.ToDecimal(SaldoDinheiroLabel.Text) < 0 Then
                            bRegistrou = True
                        End If
                    End If
                    dTotValor = 0
                    If Not _bVisualiza Then
                        dTotValor = VerificaValor("SaldoOutrosLabel")
                    End If
                    sMsg &= "Outros " & SaldoOutrosLabel.Text & " Aux " & dTotValor.ToString & vbNewLine
                    If (Convert.ToDecimal(SaldoOutrosLabel.Text) > 0 AndAlso Not bRegistrou) OrElse (Not _bVisualiza AndAlso dTotValor > 0) And Not bRegistrou Then
                        oDt = New DataTable
                        ' Outros uses code "TK" and numeric argument 5.
                        _oComando.CommandText = ComandoClass.SelectDadosSangria(sCodLoja, "S", String.Empty, "TK", True)
                        If _oAdo.GenericReadSql(oDt, _oComando, "TB_DADOS_SANGRIA", Nothing, True) Then
                            If oDt.Rows.Count > 0 Then
                                If _bVisualiza Then
                                    dTotValor = Convert.ToDecimal(SaldoOutrosLabel.Text)
                                End If
                                If Not Sangria(oDt, 5, True, dTotValor, String.Empty, bFaltouDinheiro, sErroMsg) Then
                                    oMsg.AppendLine("Não Foi Possível fazer Sangria Automatica de Outros!")
                                    oMsg.AppendLine(sErroMsg)
                                End If
                                bHouveSangria = True
                            End If
                        End If
                    Else
                        If Convert.ToDecimal(SaldoOutrosLabel.Text) < 0 Then
                            bRegistrou = True
                        End If
                    End If
                    dTotValor = 0
                    If Not _bVisualiza Then
                        dTotValor = VerificaValor("SaldoPixLabel")
                    End If
                    sMsg &= "Pix " & SaldoPixLabel.Text & " Aux " & dTotValor.ToString & vbNewLine
                    If (Convert.ToDecimal(SaldoPixLabel.Text) > 0 AndAlso Not bRegistrou) OrElse (Not _bVisualiza AndAlso dTotValor > 0) And Not bRegistrou Then
                        oDt = New DataTable
                        ' Pix uses code "PX" and numeric argument 12.
                        _oComando.CommandText = ComandoClass.SelectDadosSangria(sCodLoja, "S", String.Empty, "PX", True)
                        If _oAdo.GenericReadSql(oDt, _oComando, "TB_DADOS_SANGRIA", Nothing, True) Then
                            If oDt.Rows.Count > 0 Then
                                If _bVisualiza Then
                                    dTotValor = Convert.ToDecimal(SaldoPixLabel.Text)
                                End If
                                If Not Sangria(oDt, 12, True, dTotValor, String.Empty, bFaltouDinheiro, sErroMsg) Then
                                    oMsg.AppendLine("Não Foi Possível fazer Sangria Automatica de Pix!")
                                    oMsg.AppendLine(sErroMsg)
                                End If
                                bHouveSangria = True
                            End If
                        End If
                    Else
                        If Convert.ToDecimal(SaldoPixLabel.Text) < 0 Then
                            bRegistrou = True
                        End If
                    End If
                    dTotValor = 0
                    If Not _bVisualiza Then
                        dTotValor = VerificaValor("SaldoContaLabel")
                    End If
                    sMsg &= "Conta Corrente " & SaldoContaLabel.Text & " Aux " & dTotValor.ToString & vbNewLine
                    If (Convert.ToDecimal(SaldoContaLabel.Text) > 0 AndAlso Not bRegistrou) OrElse (Not _bVisualiza AndAlso dTotValor > 0) And Not bRegistrou Then
                        oDt = New DataTable
                        ' Conta Corrente uses code "CC" and numeric argument 9.
                        _oComando.CommandText = ComandoClass.SelectDadosSangria(sCodLoja, "S", String.Empty, "CC", True)
                        If _oAdo.GenericReadSql(oDt, _oComando, "TB_DADOS_SANGRIA", Nothing, True) Then
                            If oDt.Rows.Count > 0 Then
                                If _bVisualiza Then
                                    dTotValor = Convert.ToDecimal(SaldoContaLabel.Text)
                                End If
                                If Not Sangria(oDt, 9, True, dTotValor, String.Empty, bFaltouDinheiro, sErroMsg) Then
                                    oMsg.AppendLine("Não Foi Possível fazer Sangria Automatica de Conta Corrente!")
                                    oMsg.AppendLine(sErroMsg)
                                End If
                                bHouveSangria = True
                            End If
                        End If
                    Else
                        If Convert.ToDecimal(SaldoContaLabel.Text) < 0 Then
                            bRegistrou = True
                        End If
                    End If
                    dTotValor = 0
                    If Not _bVisualiza Then
                        dTotValor = VerificaValor("SaldoConvenioLabel")
                    End If
                    sMsg &= "Convenio " & SaldoConvenioLabel.Text & " Aux " & dTotValor.ToString & vbNewLine
                    If (Convert.ToDecimal(SaldoConvenioLabel.Text) > 0 AndAlso Not bRegistrou) OrElse (Not _bVisualiza AndAlso dTotValor > 0) And Not bRegistrou Then
                        oDt = New DataTable
                        ' Convenio, the last currency, uses code "CN" and numeric argument 10.
                        _oComando.CommandText = ComandoClass.SelectDadosSangria(sCodLoja, "S", String.Empty, "CN", True)
                        If _oAdo.GenericReadSql(oDt, _oComando, "TB_DADOS_SANGRIA", Nothing, True) Then
                            If oDt.Rows.Count > 0 Then
                                If _bVisualiza Then
                                    dTotValor = Convert.ToDecimal(SaldoConvenioLabel.Text)
                                End If
                                If Not Sangria(oDt, 10, True, dTotValor, String.Empty, bFaltouDinheiro, sErroMsg) Then
                                    oMsg.AppendLine("Não Foi Possível fazer Sangria Automatica de Convenio!")
                                    oMsg.AppendLine(sErroMsg)
                                End If
                                bHouveSangria = True
                            End If
                        End If
                    Else
                        If Convert.ToDecimal(SaldoConvenioLabel.Text) < 0 Then
                            bRegistrou = True
                        End If
                    End If
                    ' Reloads before the negative check, so the screen shows post-sangria balances
                    ' even when the close is then refused.
                    If bHouveSangria Then
                        _drCaixa = Nothing
                        _drCaixa = PegaDadosCaixa()
                        PreencheDadosCaixa(_bVisualiza)
                    End If
                    ' Exit Sub inside Try still runs Finally, which re-enables F3 and writes the
                    ' log. It skips the reload at the end of the handler, and sangrias already
                    ' made for earlier currencies remain in place.
                    If bRegistrou Then
                        MessageBox.Show(Me, "Saldo de Moeda Negativo Não é Possível Fechar o Caixa !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    End If
                    ' Confirma o Movimento Fiscal
                    sCodImpressoraFiscal = Trim(_drTerminal("COD_IMPRESSORA_FISCAL").ToString)
                    ' On ECF terminals Reducao Z is attempted only after Leitura X succeeds.
                    ' Either failure is shown to the user, but the partial close still goes ahead.
                    If _bEcf Then
                        If ImprimeLeituraX(sCodImpressoraFiscal, _drTerminal("COD_TERMINAL").ToString) Then
                            If Not ImprimeReducaoZ(sCodImpressoraFiscal, _drTerminal("COD_TERMINAL").ToString) Then
                                ' The message names the company's billing date DTA_FATURAMENTO,
                                ' which is the day the Z reading belongs to.
                                MessageBox.Show(Me, "Redução 'Z' de " & _oData.DToC(drEmpresa("DTA_FATURAMENTO")) & " Não Realizada !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            End If
                        Else
                            ImpressoraFiscal.Fiscal.ExibirMensagemErro("Leitura X Não Realizada !")
                        End If
                    End If

                    ' Fecha o Caixa Parcialmente
                    _oComando.CommandText = ComandoClass.FechaParcial(_oComando, sCodLoja, _drCaixa("COD_USUARIO_SISTEMA"))
                    ' If the partial close fails, the form stays open. If it succeeds, the NFC-e
                    ' step below may run, and then Sair is called.
                    If Not _oAdo.GenericExecSqlNonQuery(_oComando, False, False, True, True) Then
                        MessageBox.Show(Me, "Não Foi Possível Efetuar Fechamento Parcial.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Else
                        ' Runs only for printer code "0" on a terminal whose type is not "S", the
                        ' same combination the F5 handler maps to Nfce. The static Nfce fields are
                        ' assigned before CtgValidade is called.
                        If Trim(_drTerminal("COD_IMPRESSORA_FISCAL").ToString) = "0" AndAlso _drCaixa("FLG_TIPO_TERMINAL").ToString.ToUpper.Trim <> "S" Then
                            ImpressoraFiscal.Nfce.oTela = Me
                            ImpressoraFiscal.Nfce._sTerminal = _drCaixa("COD_TERMINAL")
                            ImpressoraFiscal.Nfce._sNumSerie = _drCaixa("NRO_SERIE").ToString
                            ImpressoraFiscal.Nfce.CtgValidade(Me, False, _drCaixa("COD_TERMINAL").ToString.Trim)
                        End If
                        Sair()
                    End If
                End If
                ' Reached whether the user confirmed or declined. It refreshes _drCaixa, which
                ' Finally then reads for the log.
                _drCaixa = Nothing
                _drCaixa = PegaDadosCaixa()
            End If
        Catch ex As Exception
            ' Any exception, including a failed conversion of label text, is shown with the
            ' handler's name. Finally still runs afterwards.
            MessageBox.Show(Me, ex.Message, "Erro F3Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Re-enables F3 on every exit path, including the early Exit Sub for a negative
            ' balance.
            If Not F3Button.Enabled Then
                F3Button.Enabled = True
            End If
            ' When any sangria failed, the log holds the failures plus the summary. Otherwise it
            ' holds only the summary, and nothing is logged if the user declined, because sMsg is
            ' then empty.
            If oMsg.ToString.Trim <> String.Empty Then
                Registra_Ocor("Usuário " & _drCaixa("COD_USUARIO_SISTEMA").ToString.Trim & " Fechou CaiXA  com problema de sangria: " & vbNewLine & oMsg.ToString.Trim & vbNewLine & sMsg, _oData.DToST(PegaData(), False), sCodLoja, "K", _drCaixa("COD_USUARIO_SISTEMA").ToString.Trim, _sUsuarioAutoriza, _oComando.Connection)
            Else
                If sMsg <> String.Empty Then
                    Registra_Ocor("Usuário " & _drCaixa("COD_USUARIO_SISTEMA").ToString.Trim & " Fechou CaiXA: " & vbNewLine & sMsg, _oData.DToST(PegaData(), False), sCodLoja, "K", _drCaixa("COD_USUARIO_SISTEMA").ToString.Trim, _sUsuarioAutoriza, _oComando.Connection)
                End If
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Opens the caixa parameters. Access is granted when the logged-in user's MODULO is "S", or
    ''' else by a login through FormLogSql.
    ''' </summary>
    Private Sub F4Button_Click(sender As Object, e As EventArgs) Handles F4Button.Click
        Dim oFormLogSql As New Conexao.FormLogSql
        Dim sUsuario As String = New String(String.Empty)
        Dim bCorreto As Boolean
        Try
            If F4Button.Enabled Then
                F4Button.Enabled = False
                ' When MODULO is "S", the login dialog is skipped and the caixa's own user is
                ' recorded as the authorizer.
                bCorreto = _drUsuario("MODULO").ToString.ToUpper = "S"
                If Not bCorreto Then
                    oFormLogSql._sCodLoja = sCodLoja
                    oFormLogSql._bCaixa = True
                    oFormLogSql._oConexao = _oComando.Connection
                    ' The login dialog checks permission for module 340 against this store and
                    ' connection.
                    oFormLogSql._iModulo = 340
                    oFormLogSql.ShowDialog(Me)
                    ' If the dialog reports _bF9, access is denied. Otherwise the user must be
                    ' master or total, and that user's code is logged.
                    If oFormLogSql._bF9 Then
                        bCorreto = False
                        sUsuario = String.Empty
                    Else
                        bCorreto = oFormLogSql._bMaster OrElse oFormLogSql._bTotal
                        sUsuario = oFormLogSql._drUsuario("COD_USUARIO_SISTEMA").ToString
                    End If
                Else
                    sUsuario = _drCaixa("COD_USUARIO_SISTEMA").ToString.Trim
                End If
                ' On success the parameters open with TerminalTextBox focused and its text
                ' selected. F4 is left disabled on this path and re-enabled only on denial or
                ' error.
                If bCorreto Then
                    ' Registro de Ocorrencia 
                    Registra_Ocor("Usuário " & sUsuario & " Autorizou Acesso ao Parametro do Caixa - " & _drCaixa("COD_USUARIO_SISTEMA").ToString.Trim, _oData.DToST(PegaData(), False), sCodLoja, "K", _drCaixa("COD_USUARIO_SISTEMA").ToString.Trim, _sUsuarioAutoriza, _oComando.Connection)
                    Parametros(True)
                    TerminalTextBox.Select()
                    TerminalTextBox.SelectAll()
                Else
                    F4Button.Enabled = True
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F4Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F4Button.Enabled = True
        End Try
    End Sub
    ''' <summary>
    ''' Opens the fiscal administration form after a permission check for module 324, choosing the
    ''' admin mode from the caixa's printer code.
    ''' </summary>
    Private Sub F5Button_Click(sender As Object, e As EventArgs) Handles F5Button.Click
        Dim oFormAdm As Administracao.FormAdm
        Dim sImpressoraFiscal As String
        Dim bAutorizado As Boolean = False
        Try
            If F5Button.Enabled Then
                F5Button.Enabled = False
                ' Checks module 324 for the caixa's user. If refused, the user is asked whether to
                ' authorize, and Autoriza runs for the same module; here Yes is the default.
                bAutorizado = Conexao.Permissao.Autoriza_Modulo_Funcao(324, _drCaixa("COD_USUARIO_SISTEMA"), sCodLoja, _oComando.Connection, False, String.Empty, False)
                If Not bAutorizado Then
                    If MessageBox.Show(Me, "Usuário Não Autorizado. Autoriza ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.Yes Then
                        bAutorizado = Autoriza(324, False)
                    End If
                End If
                If bAutorizado Then
                    oFormAdm = New Administracao.FormAdm
                    oFormAdm._sTerminal = _drCaixa("COD_TERMINAL").ToString.Trim
                    sImpressoraFiscal = _drCaixa("COD_IMPRESSORA_FISCAL").ToString.Trim

                    ' The admin mode follows COD_IMPRESSORA_FISCAL. "N" is Unifacil2. "0" is SAT
                    ' when FLG_TIPO_TERMINAL is "S" and NFC-e otherwise. Any other code is
                    ' treated as an ECF printer.
                    Select Case sImpressoraFiscal
                        Case "N"
                            oFormAdm._iTipo = Administracao.FormAdm.Adm.Unifacil2
                        Case "0"
                            If _drCaixa("FLG_TIPO_TERMINAL").ToString.ToUpper.Trim = "S" Then
                                oFormAdm._iTipo = Administracao.FormAdm.Adm.SAT
                            Else
                                oFormAdm._iTipo = Administracao.FormAdm.Adm.Nfce
                            End If
                        Case Else
                            oFormAdm._iTipo = Administracao.FormAdm.Adm.Ecf
                    End Select
                    ' The form is disabled while the admin dialog is open. Finally re-enables it
                    ' even after an error, but F5 itself is re-enabled only on the normal path.
                    Enabled = False
                    oFormAdm.ShowDialog(Me)
                End If
                F5Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F5Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If Not Enabled Then
                Enabled = True
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Opens the caixa adjustment form after a permission check for module 353, then reloads and
    ''' redraws the caixa.
    ''' </summary>
    Private Sub F6Button_Click(sender As Object, e As EventArgs) Handles F6Button.Click
        Dim oFormAcerto As New FormAcerto
        Dim bAutorizado As Boolean = False
        Try
            If F6Button.Enabled Then
                F6Button.Enabled = False
                bAutorizado = Conexao.Permissao.Autoriza_Modulo_Funcao(353, _drCaixa("COD_USUARIO_SISTEMA"), sCodLoja, _oComando.Connection, False, String.Empty, False)
                ' Cleared before Autoriza, so any value found afterwards came from that
                ' authorization. If it is still empty, the caixa's own user is used instead.
                _sUsuarioAutoriza = String.Empty
                If Not bAutorizado AndAlso MessageBox.Show(Me, "Usuário Não Autorizado ao Acerto de Caixa !" & vbCrLf & "Autoriza ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    bAutorizado = Autoriza(353, False)
                End If
                If bAutorizado Then
                    If _sUsuarioAutoriza = String.Empty Then
                        _sUsuarioAutoriza = _drCaixa("COD_USUARIO_SISTEMA")
                    End If
                    oFormAcerto._sUsuario = _sUsuarioAutoriza
                    oFormAcerto._sCaixa = CaixaLabel.Text.Trim
                    ' Passes the company billing date, converted with DToS, as the adjustment
                    ' date.
                    oFormAcerto._sData = _oData.DToS(CType(drEmpresa("DTA_FATURAMENTO").ToString, Date))
                    oFormAcerto.ShowDialog(Me)
                    ' Reloads and redraws after the dialog closes, whatever was done in it, so the
                    ' screen shows balances changed by the adjustment.
                    _drCaixa = Nothing
                    _drCaixa = PegaDadosCaixa()
                    PreencheDadosCaixa(_bVisualiza)
                End If
                F6Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F6Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Cancels a fiscal coupon left open on an ECF printer. Other terminals get a warning and
    ''' nothing happens.
    ''' </summary>
    Private Sub F7Button_Click(sender As Object, e As EventArgs) Handles F7Button.Click
        Dim dt As DataTable = New DataTable
        Try
            If F7Button.Enabled Then
                F7Button.Enabled = False
                If _bEcf Then
                    ' CupomFechado returning False means a coupon is pending, so CancelaCupom is
                    ' called. If the coupon is already closed, the user is told there is nothing
                    ' to cancel.
                    If Not ImpressoraFiscal.Fiscal.CupomFechado(Trim(_drTerminal("COD_IMPRESSORA_FISCAL").ToString)) Then
                        If Not CancelaCupom(Trim(_drTerminal("COD_IMPRESSORA_FISCAL").ToString)) Then
                            MessageBox.Show(Me, "Comando Não Realizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        End If
                    Else
                        MessageBox.Show(Me, "Não Há Cupom Pendente .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                Else
                    MessageBox.Show(Me, "Operação Não Permitida Para Este Terminal !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F7Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Re-enables F7 on every path, including after an error.
            If Not F7Button.Enabled Then
                F7Button.Enabled = True
            End If
        End Try
    End Sub
End Class
