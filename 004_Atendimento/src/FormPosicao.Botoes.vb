' Handles the function-key buttons of the cash-register position form: closing the till (F3),
' opening terminal parameters (F4), the admin screen (F5), till adjustment (F6), cancelling a
' pending fiscal coupon (F7), a withdrawal (F8) and leaving (F9). Every handler shares the form
' state `_drCaixa`, `_drTerminal`, `_oComando`, `_oAdo`, `sCodLoja` and `_bVisualiza`. Handlers
' that change money reload `_drCaixa` through `PegaDadosCaixa` and redraw it with
' `PreencheDadosCaixa` afterwards, so the balance labels match the database. Most handlers disable
' their own button on entry and test `Enabled` first, so a second click or key press during the
' work does nothing.
Imports Conexao.ADOSeven
Imports Conexao
Imports Auxiliares
Imports Almevik
Imports Identificacao
Imports PBM
Imports TorneRia
Imports Integracao
Imports System.Data.SqlClient
Imports ImpressoraFiscal
Imports ClassNota
Imports clsTEF
Imports Quitacao
Imports Entregas
Imports Boleto
Imports ZenreRa
Imports clsBarrasQrCode
Imports Administracao
Imports GeraPaf
Imports PDVVUF
Imports ClassPrint
Imports clsBalanca

Partial Public Class FormPosicao
    Inherits System.Windows.Forms.Form

#Region "Declara Variaveis"
    'DataAdapter
    'DataCommand 
    'Data da Empresa
#End Region

    ''' <summary>
    ''' Closes the till in a fixed order. It logs the request and calls `VerificaEntrega`, then
    ''' checks each payment type's balance in turn: card, card online, cheque, cash, ticket, account
    ''' and agreement. It runs a closing withdrawal for any positive balance and stops on any
    ''' negative one. If no balance is negative, it then prints the fiscal X and Z reports on ECF
    ''' terminals, runs `FechaParcial`, may call `Nfce.CtgValidade`, and leaves the form.
    ''' </summary>
    Private Sub F3Button_Click(sender As Object, e As EventArgs) Handles F3Button.Click
        Dim sIdDevice As String = New String(String.Empty)
        Dim dtTotaliza As New DataTable
        ' `sFechamento` records that at least one withdrawal ran, so the till data must be
        ' reloaded. `bSaida3` records that some balance was negative, which blocks the closing.
        ' `bSaida1` is only handed to `Sangria` and is never read here.
        Dim sFechamento, bSaida1, bSaida3 As Boolean
        Dim vlrSaldo As Decimal

        Try 'fechar

            ' The button is disabled at once and re-enabled in `Finally`, so repeated clicks
            ' cannot start two closings even if an error occurs.
            If F3Button.Enabled = True Then
                F3Button.Enabled = False

                ' Button2 is the default, so pressing Enter answers No and nothing is closed.
                If System.Windows.Forms.MessageBox.Show(Me, "Confirma Fechamento de Caixa ?", "Atenção",
                                                   MessageBoxButtons.YesNo, MessageBoxIcon.Question,
                                                   MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                    ' The log entry is written as soon as the user confirms, before any balance is
                    ' checked, so it is recorded even if the closing later stops on a negative
                    ' balance.
                    Conexao.Util.Registra_Ocor("Usuário " & _drCaixa("COD_USUARIO_SISTEMA").ToString.Trim &
                    " Fechou CaiXA ! Autorizacao: " & _bVisualiza, _oData.DToST(Util.PegaData), sCodLoja, "K",
                    _drCaixa("COD_USUARIO_SISTEMA").ToString.Trim, _sUsuarioAutoriza, _oComando.Connection)

                    Call VerificaEntrega()

                    ' Each payment-type block follows the same pattern. When `_bVisualiza` is
                    ' False, the amount comes from `VerificaValor` using the label's name. When it
                    ' is True, the amount is the label text itself. The label text is always
                    ' tested, and text that does not parse as a decimal throws and ends in the
                    ' `Catch`.
                    vlrSaldo = 0
                    'Cartao 
                    If _bVisualiza = False Then
                        vlrSaldo = VerificaValor("SaldoCartaoLabel")
                    End If
                    ' This first block has no `bSaida3` guard because nothing has been found
                    ' negative yet. Example: with `_bVisualiza` False, a label showing "0,00" and
                    ' `VerificaValor` returning 25, the withdrawal still runs for 25.
                    If Convert.ToDecimal(SaldoCartaoLabel.Text) > 0 OrElse (_bVisualiza = False AndAlso vlrSaldo > 0) Then 'cartao

                        dtTotaliza = New DataTable
                        ' The last argument picks the withdrawal data for this payment type. A
                        ' withdrawal is made only if the query succeeds and returns at least one
                        ' row.
                        _oComando.CommandText = ComandoClass.SelectDadosSangria(sCodLoja, "S", String.Empty, "CA")
                        If _oAdo.GenericReadSql(dtTotaliza, _oComando, "TB_DADOS_SANGRIA") Then

                            If dtTotaliza.Rows.Count > 0 Then

                                If _bVisualiza = True Then
                                    vlrSaldo = Convert.ToDecimal(SaldoCartaoLabel.Text)
                                End If
                                ' The numeric second argument differs in each of the seven blocks
                                ' (3, 6, 2, 1, 5, 9, 10) and is paired with the type code used in
                                ' that block's query.
                                Call Sangria(dtTotaliza, 3, True, vlrSaldo, String.Empty, bSaida1)
                                sFechamento = True

                            End If

                        End If
                    ElseIf Convert.ToDecimal(SaldoCartaoLabel.Text) < 0 Then
                        ' Once set, this flag makes every later block skip its withdrawal, because
                        ' each later condition needs `bSaida3 = False`. Each later block still
                        ' sets the flag again if its own label is negative.
                        bSaida3 = True
                    End If

                    'Cartao ON
                    vlrSaldo = 0
                    If _bVisualiza = False Then
                        vlrSaldo = VerificaValor("SaldoCartaoOnLabel")
                    End If
                    ' In this block and the later ones, the second half of the condition uses the
                    ' non-short-circuit `And`. `vlrSaldo > 0` and `bSaida3 = False` are both plain
                    ' comparisons, so the result is the same as `AndAlso`.
                    If (Convert.ToDecimal(SaldoCartaoOnLabel.Text) > 0 AndAlso bSaida3 = False) OrElse (_bVisualiza = False AndAlso vlrSaldo > 0 And bSaida3 = False) Then 'cartao

                        dtTotaliza = New DataTable
                        _oComando.CommandText = ComandoClass.SelectDadosSangria(sCodLoja, "S", String.Empty, "CR")
                        If _oAdo.GenericReadSql(dtTotaliza, _oComando, "TB_DADOS_SANGRIA") Then

                            If dtTotaliza.Rows.Count > 0 Then

                                If _bVisualiza = True Then
                                    vlrSaldo = Convert.ToDecimal(SaldoCartaoOnLabel.Text)
                                End If
                                Call Sangria(dtTotaliza, 6, True, vlrSaldo, String.Empty, bSaida1)
                                sFechamento = True

                            End If

                        End If
                    ElseIf Convert.ToDecimal(SaldoCartaoOnLabel.Text) < 0 Then
                        bSaida3 = True
                    End If


                    'Cheque
                    vlrSaldo = 0
                    If _bVisualiza = False Then
                        vlrSaldo = VerificaValor("SaldoChequeLabel")
                    End If
                    ' Example: with `_bVisualiza` True, a card label of "-10,00" sets `bSaida3`. A
                    ' cheque label of "50,00" then fails both halves of this test and is not
                    ' negative, so no cheque withdrawal happens. The method later shows the
                    ' negative-balance warning and exits.
                    If (Convert.ToDecimal(SaldoChequeLabel.Text) > 0 AndAlso bSaida3 = False) OrElse (_bVisualiza = False AndAlso vlrSaldo > 0 And bSaida3 = False) Then 'cheque

                        dtTotaliza = New DataTable
                        _oComando.CommandText = ComandoClass.SelectDadosSangria(sCodLoja, "S", String.Empty, "CH")
                        If _oAdo.GenericReadSql(dtTotaliza, _oComando, "TB_DADOS_SANGRIA") Then

                            If dtTotaliza.Rows.Count > 0 Then

                                If _bVisualiza = True Then
                                    vlrSaldo = Convert.ToDecimal(SaldoChequeLabel.Text)
                                End If
                                Call Sangria(dtTotaliza, 2, True, vlrSaldo, String.Empty, bSaida1)
                                sFechamento = True

                            End If

                        End If
                    ElseIf Convert.ToDecimal(SaldoChequeLabel.Text) < 0 Then
                        bSaida3 = True
                    End If


                    'DINHEIRO
                    vlrSaldo = 0
                    'Dinheiro caixa
                    If _bVisualiza = False Then
                        vlrSaldo = VerificaValor("SaldoDinheiroLabel")
                    End If
                    ' Cash, the fourth block, uses type code "DN" and Sangria code 1.
                    If (Convert.ToDecimal(SaldoDinheiroLabel.Text) > 0 AndAlso bSaida3 = False) OrElse (_bVisualiza = False AndAlso vlrSaldo > 0 And bSaida3 = False) Then

                        dtTotaliza = New DataTable
                        _oComando.CommandText = ComandoClass.SelectDadosSangria(sCodLoja, "S", String.Empty, "DN")
                        If _oAdo.GenericReadSql(dtTotaliza, _oComando, "TB_DADOS_SANGRIA") Then

                            If dtTotaliza.Rows.Count > 0 Then

                                If _bVisualiza = True Then
                                    vlrSaldo = Convert.ToDecimal(SaldoDinheiroLabel.Text)
                                End If
                                Call Sangria(dtTotaliza, 1, True, vlrSaldo, String.Empty, bSaida1)
                                sFechamento = True

                            End If

                        End If


                    ElseIf Convert.ToDecimal(SaldoDinheiroLabel.Text) < 0 Then
                        bSaida3 = True
                    End If


                    'TICKET
                    vlrSaldo = 0
                    If _bVisualiza = False Then
                        vlrSaldo = VerificaValor("SaldoOutrosLabel")
                    End If
                    ' Ticket uses the `SaldoOutrosLabel` balance with type code "TK".
                    If (Convert.ToDecimal(SaldoOutrosLabel.Text) > 0 AndAlso bSaida3 = False) OrElse (_bVisualiza = False AndAlso vlrSaldo > 0 And bSaida3 = False) Then 'ticket

                        dtTotaliza = New DataTable
                        _oComando.CommandText = ComandoClass.SelectDadosSangria(sCodLoja, "S", String.Empty, "TK")
                        If _oAdo.GenericReadSql(dtTotaliza, _oComando, "TB_DADOS_SANGRIA") Then

                            If dtTotaliza.Rows.Count > 0 Then

                                If _bVisualiza = True Then
                                    vlrSaldo = Convert.ToDecimal(SaldoOutrosLabel.Text)
                                End If
                                Call Sangria(dtTotaliza, 5, True, vlrSaldo, String.Empty, bSaida1)
                                sFechamento = True

                            End If

                        End If

                    ElseIf Convert.ToDecimal(SaldoOutrosLabel.Text) < 0 Then
                        bSaida3 = True
                    End If


                    'Conta
                    vlrSaldo = 0
                    If _bVisualiza = False Then
                        vlrSaldo = VerificaValor("SaldoContaLabel")
                    End If
                    ' Account uses type code "CC" and Sangria code 9.
                    If (Convert.ToDecimal(SaldoContaLabel.Text) > 0 AndAlso bSaida3 = False) OrElse (_bVisualiza = False AndAlso vlrSaldo > 0 And bSaida3 = False) Then 'Conta

                        dtTotaliza = New DataTable
                        _oComando.CommandText = ComandoClass.SelectDadosSangria(sCodLoja, "S", String.Empty, "CC")
                        If _oAdo.GenericReadSql(dtTotaliza, _oComando, "TB_DADOS_SANGRIA") Then

                            If dtTotaliza.Rows.Count > 0 Then

                                If _bVisualiza = True Then
                                    vlrSaldo = Convert.ToDecimal(SaldoContaLabel.Text)
                                End If
                                Call Sangria(dtTotaliza, 9, True, vlrSaldo, String.Empty, bSaida1)
                                sFechamento = True

                            End If

                        End If

                    ElseIf Convert.ToDecimal(SaldoContaLabel.Text) < 0 Then
                        bSaida3 = True
                    End If

                    'Convenio
                    vlrSaldo = 0
                    If _bVisualiza = False Then
                        vlrSaldo = VerificaValor("SaldoConvenioLabel")
                    End If
                    ' Agreement, the last block, uses type code "CN" and Sangria code 10.
                    If (Convert.ToDecimal(SaldoConvenioLabel.Text) > 0 AndAlso bSaida3 = False) OrElse (_bVisualiza = False AndAlso vlrSaldo > 0 And bSaida3 = False) Then 'Convenio

                        dtTotaliza = New DataTable
                        _oComando.CommandText = ComandoClass.SelectDadosSangria(sCodLoja, "S", String.Empty, "CN")
                        If _oAdo.GenericReadSql(dtTotaliza, _oComando, "TB_DADOS_SANGRIA") Then

                            If dtTotaliza.Rows.Count > 0 Then

                                If _bVisualiza = True Then
                                    vlrSaldo = Convert.ToDecimal(SaldoConvenioLabel.Text)
                                End If
                                Call Sangria(dtTotaliza, 10, True, vlrSaldo, String.Empty, bSaida1)
                                sFechamento = True

                            End If

                        End If

                    ElseIf Convert.ToDecimal(SaldoConvenioLabel.Text) < 0 Then
                        bSaida3 = True
                    End If

                    ' The till row is reloaded before the negative check, so the screen reflects
                    ' any withdrawals made even when closing is then refused.
                    If sFechamento = True Then
                        _drCaixa = Nothing
                        _drCaixa = PegaDadosCaixa()
                        PreencheDadosCaixa(_bVisualiza)
                    End If

                    ' Leaving here skips the fiscal reports, `FechaParcial` and the reload at the
                    ' end of the block, but `Finally` still re-enables the button.
                    If bSaida3 = True Then
                        MessageBox.Show(Me, "Saldo de Moeda Negativo Não é Possível Fechar o Caixa !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    End If

                    ' The fiscal device code comes from the terminal row, while the later NFC-e
                    ' test reads the same column name from `_drTerminal`.
                    sIdDevice = Trim(_drTerminal("COD_IMPRESSORA_FISCAL").ToString)

                    ' On ECF terminals the Z report is attempted only after a successful X report.
                    ' Either failure just shows a message, and the closing still continues to
                    ' `FechaParcial`.
                    If _bEcf = True Then 'Terminal ECF

                        If ImprimeLeituraX(sIdDevice, _drTerminal("COD_TERMINAL").ToString) = True Then

                            If ImprimeReducaoZ(sIdDevice, _drTerminal("COD_TERMINAL").ToString) = False Then
                                MessageBox.Show(Me, "Redução 'Z' de " & _oData.DToC(CDate(drEmpresa("DTA_FATURAMENTO"))) & " Não Realizada !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            End If

                        Else

                            Fiscal.ExibirMensagemErro("Leitura X Não Realizada !")
                        End If

                    End If

                    'testa se o caixa realmente fechou
                    _oComando.CommandText = ComandoClass.FechaParcial(_oComando, sCodLoja, _drCaixa("COD_USUARIO_SISTEMA"))
                    ' The closing is written with the command built just above, and its result
                    ' decides what happens next. On failure the form stays open. On success the
                    ' terminal may run the NFC-e step and then leaves through `Sair`.
                    If _oAdo.GenericExecSqlNonQuery(_oComando, , , True) = False Then
                        MessageBox.Show(Me, "Não Foi Possível Efetuar Fechamento Parcial.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Else

                        ' The NFC-e step applies only when the fiscal device code is "0" and
                        ' `FLG_TIPO_TERMINAL` is not "S". This is the same pair of values that
                        ' `F5Button_Click` maps to type 0.
                        If Trim(_drTerminal("COD_IMPRESSORA_FISCAL").ToString) = "0" AndAlso _drCaixa("FLG_TIPO_TERMINAL").ToString.ToUpper.Trim <> "S" Then

                            Nfce.oTela = Me
                            Nfce._sTerminal = _drCaixa("COD_TERMINAL")
                            Nfce._sNumSerie = _drCaixa("NRO_SERIE").ToString
                            Nfce.CtgValidade(Me, False, _drCaixa("COD_TERMINAL"))

                        End If

                        Sair()

                    End If
                End If
                ' This reload also runs when the user answers No, so the till data is refreshed on
                ' every click that passes the `Enabled` test.
                _drCaixa = Nothing
                _drCaixa = PegaDadosCaixa()
            End If


        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F3Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' The error log reads `_drCaixa` again. If `_drCaixa` is Nothing at this point, this
            ' line raises a new exception from inside the `Catch`.
            Conexao.Util.Registra_Ocor("Usuário " & _drCaixa("COD_USUARIO_SISTEMA").ToString.Trim &
            " Erro Fechando Caixx Autorizacao: " & _bVisualiza & vbCrLf & ex.Message, _oData.DToST(Util.PegaData), sCodLoja, "K",
            _drCaixa("COD_USUARIO_SISTEMA").ToString.Trim, _sUsuarioAutoriza, _oComando.Connection)
        Finally
            ' `Finally` runs after a normal end, the early `Exit Sub` and the `Catch`, so the
            ' button is always re-enabled.
            If F3Button.Enabled = False Then F3Button.Enabled = True
        End Try

    End Sub

    ''' <summary>
    ''' Opens the terminal parameter editing after authorization, and records in the log who
    ''' authorized it.
    ''' </summary>
    Private Sub F4Button_Click(sender As Object, e As EventArgs) Handles F4Button.Click

        Dim oLog As New FormLogSql

        Dim sResposta As Boolean
        Dim sCoduser As String = New String(String.Empty)

        Try
            If F4Button.Enabled = True Then
                F4Button.Enabled = False

                ' A user whose `MODULO` column is "S" is accepted directly, and the till's own
                ' user is recorded as the authorizer. Anyone else must log in through `FormLogSql`
                ' for module 340.
                If _drUsuario("MODULO").ToString.ToUpper = "S" Then
                    sCoduser = _drCaixa("COD_USUARIO_SISTEMA").ToString.Trim
                    sResposta = True
                Else

                    oLog._sCodLoja = sCodLoja
                    oLog._bCaixa = True
                    oLog._oConexao = _oComando.Connection
                    oLog._iModulo = 340
                    oLog.ShowDialog(Me)

                    ' Leaving the login dialog with F9 counts as a cancel. Otherwise, access needs
                    ' the logged-in user to have the `_bMaster` or the `_bTotal` flag.
                    If oLog._bF9 = True Then
                        sResposta = False
                        sCoduser = String.Empty
                    Else
                        sResposta = oLog._bMaster = True OrElse oLog._bTotal = True
                        sCoduser = oLog._drUsuario("COD_USUARIO_SISTEMA").ToString
                    End If


                End If

                If sResposta = True Then

                    Conexao.Util.Registra_Ocor("Usuário " & sCoduser &
                                  " Autorizou Acesso ao Parametro do Caixa - " &
                                  _drCaixa("COD_USUARIO_SISTEMA").ToString.Trim,
                                   _oData.DToST(Util.PegaData), sCodLoja, "K",
                                  _drCaixa("COD_USUARIO_SISTEMA").ToString.Trim, _sUsuarioAutoriza, _oComando.Connection)

                    ' `Parametros(True)` is followed by putting the focus on the terminal field
                    ' with its text selected. On this path the button is not re-enabled here.
                    Parametros(True)
                    TerminalTextBox.Select()
                    TerminalTextBox.SelectAll()
                Else
                    ' On refusal the button is re-enabled at once, so the user can try again.
                    F4Button.Enabled = True
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F4Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F4Button.Enabled = True
        End Try

    End Sub

    ''' <summary>
    ''' Opens `FormAdm` for users who have permission for function 324 or who get an authorization.
    ''' The screen type is chosen from the till's fiscal device code.
    ''' </summary>
    Private Sub F5Button_Click(sender As Object, e As EventArgs) Handles F5Button.Click
        Dim frm As FormAdm
        Dim bResp As Boolean = False

        Try
            If F5Button.Enabled = True Then
                F5Button.Enabled = False


                ' The permission check runs for the till's user first. Only after a refusal, and
                ' only if the user answers Yes, is `Autoriza(324)` asked for a second
                ' authorization.
                bResp = Conexao.Permissao.Autoriza_Modulo_Funcao(324, _drCaixa("COD_USUARIO_SISTEMA"), sCodLoja, _oComando.Connection)
                If bResp = False Then
                    If MessageBox.Show(Me, "Usuário Não Autorizado. Autoriza ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.Yes Then
                        bResp = Autoriza(324)
                    End If
                End If


                If bResp = True Then

                    frm = New FormAdm
                    frm._sTerminal = _drCaixa("COD_TERMINAL").ToString.Trim
                    ' Mapping: "N" gives type 1. "0" gives type 2 when `FLG_TIPO_TERMINAL` is "S",
                    ' and type 0 otherwise. Any other code, including an empty one, gives type 4.
                    Select Case _drCaixa("COD_IMPRESSORA_FISCAL").ToString.Trim
                        Case "N"
                            frm._iTipo = 1
                        Case "0"
                            If _drCaixa("FLG_TIPO_TERMINAL").ToString.ToUpper.Trim = "S" Then
                                frm._iTipo = 2
                            Else
                                frm._iTipo = 0
                            End If
                        Case Else
                            frm._iTipo = 4
                    End Select

                    ' The position form is disabled while the admin dialog is open. `Finally`
                    ' turns it back on in every case, including an exception raised by the dialog.
                    Me.Enabled = False

                    frm.ShowDialog(Me)

                End If

                F5Button.Enabled = True
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F5Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If Me.Enabled = False Then Me.Enabled = True
        End Try

    End Sub

    ''' <summary>
    ''' Opens the till adjustment dialog (function 353) for the authorizing user, then reloads and
    ''' redraws the till data.
    ''' </summary>
    Private Sub F6Button_Click(sender As Object, e As EventArgs) Handles F6Button.Click

        Dim frmAcerto As New FormAcerto()
        Dim bResp As Boolean = False

        Try
            If F6Button.Enabled = True Then
                F6Button.Enabled = False
                bResp = Conexao.Permissao.Autoriza_Modulo_Funcao(353, _drCaixa("COD_USUARIO_SISTEMA"), sCodLoja, _oComando.Connection)

                ' The authorizer is cleared before the permission check, so a name left over from
                ' an earlier operation is not reused here.
                _sUsuarioAutoriza = String.Empty
                If bResp = False Then
                    If MessageBox.Show(Me, "Usuário Não Autorizado ao Acerto de Caixa !" & vbCrLf &
                                       "Autoriza ?", "Atenção",
                                       MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                        bResp = Autoriza(353)
                    End If
                End If

                If bResp = True Then

                    ' If no separate authorizer was recorded, for example because the till's user
                    ' already had permission, the adjustment is attributed to the till's user.
                    If _sUsuarioAutoriza = String.Empty Then
                        _sUsuarioAutoriza = _drCaixa("COD_USUARIO_SISTEMA")
                    End If

                    frmAcerto._sUsuario = _sUsuarioAutoriza
                    frmAcerto._sCaixa = CaixaLabel.Text.Trim
                    ' The adjustment date is the company's billing date from `drEmpresa`,
                    ' converted with `DToS`, not the current date.
                    frmAcerto._sData = _oData.DToS(CDate(drEmpresa("DTA_FATURAMENTO").ToString))
                    frmAcerto.ShowDialog(Me)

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
    ''' Cancels a fiscal coupon that is still open on the ECF printer. Non-ECF terminals only get a
    ''' warning.
    ''' </summary>
    Private Sub F7Button_Click(sender As Object, e As EventArgs) Handles F7Button.Click
        Dim dtCupom As New DataTable

        Try
            If F7Button.Enabled = True Then
                F7Button.Enabled = False

                If _bEcf = True Then

                    ' A coupon is treated as pending when `CupomFechado` returns False. Only then
                    ' is `CancelaCupom` attempted. A True result just reports that there is
                    ' nothing to cancel.
                    If Fiscal.CupomFechado(Trim(_drTerminal("COD_IMPRESSORA_FISCAL").ToString)) = False Then ''Verificar sstatus

                        If CancelaCupom(Trim(_drTerminal("COD_IMPRESSORA_FISCAL").ToString)) = False Then
                            MessageBox.Show(Me, "Comando Não Realizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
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
            If F7Button.Enabled = False Then F7Button.Enabled = True
        End Try


    End Sub

    ''' <summary>
    ''' Records a manual withdrawal. The user fills in `FormSangriaFornecedor`, and its first result
    ''' row is passed to `Sangria`. On success the till is reloaded; on failure the result is logged
    ''' as a write error or a print error.
    ''' </summary>
    Private Sub F8Button_Click(sender As Object, e As EventArgs) Handles F8Button.Click
        Dim oSangria As New FormSangriaFornecedor
        Dim dt As New DataTable
        Dim bResp As Boolean
        Dim bTemVale As Boolean

        Try
            If F8Button.Enabled = True Then

                F8Button.Enabled = False

                ' This uses the same pattern as the other handlers: permission for function 343
                ' first, then `Autoriza` only after a Yes answer.
                bResp = Conexao.Permissao.Autoriza_Modulo_Funcao(343, _drCaixa("COD_USUARIO_SISTEMA"), sCodLoja, _oComando.Connection)
                If bResp = False Then
                    If MessageBox.Show(Me, "Usuário Não Autorizado a Efetuar Sangria !" & vbCrLf & "Autoriza ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                        bResp = Autoriza(343)
                    End If
                End If

                If bResp = True Then


                    oSangria._drCaixa = _drCaixa
                    oSangria.ShowDialog(Me)

                    ' An empty `_dtExtrato`, for example when the dialog is closed without
                    ' entering anything, skips the withdrawal completely.
                    dt = oSangria._dtExtrato

                    If dt.Rows.Count > 0 Then

                        ' Only row 0 is used. Its `COD_MEIO_PAGTO` gives the payment-type code,
                        ' its `VLR_OPERACAO` gives the amount, and the SQL prepared by the dialog
                        ' is passed along with them.
                        If Sangria(dt, dt.Rows(0)("COD_MEIO_PAGTO").ToString, False, dt.Rows(0)("VLR_OPERACAO"), oSangria._sSql, bTemVale) = False Then
                            ' `bTemVale` is never assigned in this method, so its value comes only
                            ' from `Sangria`. A False value is logged as a write error and a True
                            ' value as a print error.
                            If bTemVale = False Then
                                MessageBox.Show(Me, "Erro na Tentativa de Gravar Informações !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                Conexao.Util.Registra_Ocor("Erro na Tentativa de Gravar Informações de sangria Tipo " & dt.Rows(0)("COD_MEIO_PAGTO").ToString &
                                    " Valor " & dt.Rows(0)("VLR_OPERACAO") & " !", _oData.DToS(CDate(drEmpresa("DTA_FATURAMENTO"))), sCodLoja, "K", sCodLoja, sUser, _oComando.Connection)
                            Else
                                MessageBox.Show(Me, "Impressão Não Realizada !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                Conexao.Util.Registra_Ocor("Erro na Tentativa de Imprimir sangria Tipo " & dt.Rows(0)("COD_MEIO_PAGTO").ToString &
                                    " Valor " & dt.Rows(0)("VLR_OPERACAO") & " !", _oData.DToS(CDate(drEmpresa("DTA_FATURAMENTO"))), sCodLoja, "K", sCodLoja, sUser, _oComando.Connection)
                            End If
                        Else

                            ' The reload happens only after a successful withdrawal, so the
                            ' balance labels show the reduced amount.
                            _drCaixa = Nothing
                            _drCaixa = PegaDadosCaixa()
                            PreencheDadosCaixa(_bVisualiza)

                        End If

                    End If

                End If

                F8Button.Enabled = True
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F8Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' The error log here is dated with the company billing date, while `F3Button_Click`
            ' uses `Util.PegaData`.
            Conexao.Util.Registra_Ocor("Erro F8Button_Click" & vbCrLf & ex.Message, _oData.DToS(CDate(drEmpresa("DTA_FATURAMENTO"))), sCodLoja, "K", sCodLoja, sUser, _oComando.Connection)
            F8Button.Enabled = True
        End Try

    End Sub

    ''' <summary>
    ''' Leaves the position: the till status is set to `_sStsInicial` before `Sair` is called, so a
    ''' failure while changing the status means the form does not exit.
    ''' </summary>
    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click

        Try

            FuncoesClass.AlteraStsCaixa(_sStsInicial, _drCaixa, _oComando)
            Sair()

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
