' Handles the confirmation buttons of the register position form. F8 records a withdrawal entered
' in a dialog. F9 writes the starting status back and leaves. F12 checks and saves the terminal
' and payment parameters, opens the register if it was closed, and then leaves. The payment links
' open a ticket report for one payment type. Every handler works on the shared register row
' _drCaixa and the command object _oComando. F8 and F12 finish by reloading that row through
' PegaDadosCaixa so the screen matches what was just written.
Imports ImpressoraFiscal.Fiscal
Imports ImpressoraFiscal.Fiscal.ImpressoraFiscal
Imports Conexao
Imports Conexao.ADOSeven
Imports Conexao.Permissao
Imports Conexao.Util
Imports Auxiliares
Imports Auxiliares.Auxiliar
Imports Auxiliares.FuncoesDiversas
Imports Identificacao
Imports PDVVUF
Imports Almevik

Partial Public Class FormPosicaoPix
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs a withdrawal: checks the permission, gathers the entry in FormSangriaFornecedor, then
    ''' passes it to Sangria for saving and printing.
    ''' </summary>
    Private Sub F8Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F8Button.Click

        Dim oForm As New FormSangriaFornecedor
        Dim dt As New DataTable
        Dim bSangria As Boolean
        Dim bCancelar As Boolean
        Dim sMsgErro As String = New String(String.Empty)

        Try
            ' The button is disabled while this runs, so a second click or shortcut press during
            ' processing finds it disabled and does nothing.
            If F8Button.Enabled Then

                F8Button.Enabled = False

                ' The register's own user is checked first against permission 343. If that fails,
                ' the operator may ask for authorization with the same code, which Autoriza
                ' resolves for another user.
                bSangria = Autoriza_Modulo_Funcao(343, _drCaixa.Item("COD_USUARIO_SISTEMA"), ProPublicas.sCodLoja, _oComando.Connection, False, "", False)
                If Not bSangria Then
                    If MessageBox.Show(Me, "Usuário Não Autorizado a Efetuar Sangria !" & vbNewLine &
                                       "Autoriza ?", "Atenção",
                                       MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                        bSangria = Autoriza(343, False)
                    End If
                End If

                If bSangria Then

                    oForm._drCaixa = _drCaixa
                    oForm.ShowDialog(Me)

                    ' Only the first row of the dialog's table is used, for its payment type and
                    ' value, together with the SQL the dialog built. An empty table records
                    ' nothing and simply re-enables the button.
                    dt = oForm._dtExtrato

                    If dt.Rows.Count > 0 Then
                        If Not Sangria(dt, dt.Rows(0).Item("COD_MEIO_PAGTO").ToString, False, dt.Rows(0).Item("VLR_OPERACAO"), oForm._sSql, bCancelar, sMsgErro) Then
                            ' bCancelar tells the two failures of Sangria apart. When it is False,
                            ' saving failed. When it is True, only the printing was not done. Each
                            ' case gets its own message and its own log text.
                            If Not bCancelar Then
                                MessageBox.Show(Me, "Erro na Tentativa de Gravar Informações !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                Registra_Ocor("Erro na Tentativa de Gravar Informações de sangria Tipo " & dt.Rows(0).Item("COD_MEIO_PAGTO").ToString & " Valor " & dt.Rows(0).Item("VLR_OPERACAO") & " !", _oData.DToS(Publicas.drEmpresa.Item("DTA_FATURAMENTO")), ProPublicas.sCodLoja, "K", ProPublicas.sCodLoja, ProPublicas.sUser, _oComando.Connection)
                            Else
                                MessageBox.Show(Me, "Impressão Não Realizada !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                Registra_Ocor("Erro na Tentativa de Imprimir sangria Tipo " & dt.Rows(0).Item("COD_MEIO_PAGTO").ToString & " Valor " & dt.Rows(0).Item("VLR_OPERACAO") & " !", _oData.DToS(Publicas.drEmpresa.Item("DTA_FATURAMENTO")), ProPublicas.sCodLoja, "K", ProPublicas.sCodLoja, ProPublicas.sUser, _oComando.Connection)
                            End If
                        Else
                            ' After a successful withdrawal the register row is fetched again and
                            ' redrawn, so the balances on screen include the new movement.
                            _drCaixa = Nothing
                            _drCaixa = PegaDadosCaixa()
                            PreencheDadosCaixa(_bVisualiza)
                        End If
                    End If

                End If

                ' The Catch also re-enables the button, because an exception skips this line.
                F8Button.Enabled = True

            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F8Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Registra_Ocor("Erro F8Button_Click" & _
                          vbNewLine & ex.Message, _
                          _oData.DToS(Publicas.drEmpresa.Item("DTA_FATURAMENTO")), Almevik.ProPublicas.sCodLoja, _
                          "K", Almevik.ProPublicas.sCodLoja, Almevik.ProPublicas.sUser, _oComando.Connection)
            F8Button.Enabled = True
        End Try

    End Sub

    Private Sub F9Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F9Button.Click

        Try

            ' Writes _sStsInicial back as the register status before closing. F12 also calls this
            ' handler when the billing date does not match.
            FuncoesClass.AlteraStsCaixa(_sStsInicial, _drCaixa, _oComando)

            Sair()

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub F12Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F12Button.Click

        Dim dt As New DataTable
        Dim sMsgErro, sTerminal, sSQL As String
        sMsgErro = New String(String.Empty)
        sTerminal = New String(String.Empty)
        sSQL = New String(String.Empty)

        Try

            If F12Button.Enabled Then

                ' The trimmed terminal text is used in every check and update below.
                sTerminal = Trim(TerminalTextBox.Text)

                F12Button.Enabled = False
                F12Button.Select()

                ' The terminal-in-use check runs with the register's user code when there is a
                ' row, and with an empty user when there is none. If a row exists but its user is
                ' DBNull, no check runs. Any row returned means another user holds the terminal,
                ' so the handler stops and focus goes back to the terminal box.
                If Not _drCaixa Is Nothing Then
                    If Not _drCaixa.Item("COD_USUARIO_SISTEMA") Is DBNull.Value Then

                        _oComando.CommandText = ComandoClass.VerificaTerminalUso(ProPublicas.sCodLoja, sTerminal, _drCaixa.Item("COD_USUARIO_SISTEMA"))

                        _oAdo.GenericReadSql(dt, _oComando, "TB_DADOS_CAIXA", Nothing, True)

                        If dt.Rows.Count > 0 Then
                            MessageBox.Show(Me, "Utilização do Terminal é Exclusiva Para um Único Usuário." & vbNewLine & _
                                                "Terminal " & sTerminal & ", Já Utilizado Pelo Usuário " & dt.Rows(0).Item("COD_USUARIO_SISTEMA") & " !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            TerminalTextBox.Select()
                            Exit Sub
                        End If

                    End If
                Else

                    _oComando.CommandText = ComandoClass.VerificaTerminalUso(ProPublicas.sCodLoja, sTerminal, String.Empty)

                    _oAdo.GenericReadSql(dt, _oComando, "TB_DADOS_CAIXA", Nothing, True)

                    If dt.Rows.Count > 0 Then
                        MessageBox.Show(Me, "Utilização do Terminal é Exclusiva Para um Único Usuário." & vbNewLine & _
                                            "Terminal " & sTerminal & ", Já Utilizado Pelo Usuário " & dt.Rows(0).Item("COD_USUARIO_SISTEMA") & " !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        TerminalTextBox.Select()
                        Exit Sub
                    End If

                End If

                ' A billing date that differs from the server's current date blocks the checkout.
                ' _bFaturamento is cleared and the F9 handler is run, which restores the status
                ' and closes the form.
                If _oData.DToC(Publicas.drEmpresa.Item("DTA_FATURAMENTO")) <> _oData.DToC(Publicas.drEmpresa.Item("DTA_ATUAL")) Then
                    MessageBox.Show(Me, "Data de Faturamento " & _oData.DToC(Publicas.drEmpresa.Item("DTA_FATURAMENTO")) & ", Diferente do Servidor " & _oData.DToC(Publicas.drEmpresa.Item("DTA_ATUAL")) & " !" & _
                                        vbNewLine & "Utilização do Check-Out Bloqueada, Verifique Fechamento !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    _bFaturamento = False
                    F9Button_Click(sender, New System.EventArgs)
                    Exit Sub
                End If

                ' Or does not short-circuit, so VerificaTerminal runs even when the terminal is
                ' empty. It may fill sMsgErro itself; when it leaves it empty, a generic message
                ' is shown instead.
                If sTerminal = String.Empty _
                Or Not VerificaTerminal(sMsgErro) Then
                    If sMsgErro = String.Empty Then
                        sMsgErro = "Informe Um Terminal Válido !"
                        MessageBox.Show(Me, sMsgErro, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Else
                        MessageBox.Show(Me, sMsgErro, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End If
                    TerminalTextBox.Select()
                    Exit Sub
                End If

                ' When F4Button is disabled, the full parameter set is saved after a confirmation.
                ' Declining skips the save but still goes on to the opening and exit steps. When
                ' F4Button is enabled, only the terminal is written, and only while its box is
                ' editable.
                If Not F4Button.Enabled Then
                    If MessageBox.Show(Me, "Confirma Parâmetros ?", "Atenção",
                                        MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then

                        _oComando.CommandText = ComandoClass.UpdateDadosCaixa("P")

                        With _oComando.Parameters
                            .Clear()
                            .AddWithValue("@CODTERMINAL", sTerminal)
                            ' Each check box is stored as "S" when checked and "N" when not.
                            .AddWithValue("@FLGDESCONTO", IIf(DescontoCheckBox.Checked, "S", "N"))
                            .AddWithValue("@FLGDINHEIRO", IIf(DinheiroCheckBox.Checked, "S", "N"))
                            .AddWithValue("@FLGCHEQUE", IIf(ChequeCheckBox.Checked, "S", "N"))
                            .AddWithValue("@FLGCARTAO", IIf(CartaoCheckBox.Checked, "S", "N"))
                            .AddWithValue("@FLGCARTAOON", IIf(CartaoOnCheckBox.Checked, "S", "N"))
                            .AddWithValue("@FLGCONTACORRENTE", IIf(ContaCorrenteCheckBox.Checked, "S", "N"))
                            .AddWithValue("@FLGOUTROS", IIf(OutrosCheckBox.Checked, "S", "N"))
                            .AddWithValue("@FLGPIX", IIf(PixCheckBox.Checked, "S", "N"))
                            .AddWithValue("@FLGALTERAVENDEDOR", IIf(VendedorCheckBox.Checked, "S", "N"))
                            ' Convert.ToDecimal throws on non-numeric text in the current culture.
                            ' The outer Catch then shows the error, and nothing is saved.
                            .AddWithValue("@PERDESCONTOMAXIMO", Convert.ToDecimal(DescontoMaxTextBox.Text))
                            .AddWithValue("@FLGDIGITAQUANTIDADE", IIf(SimQtdRadioButton.Checked, "S", "N"))
                            .AddWithValue("@CODLOJA", ProPublicas.sCodLoja)
                            .AddWithValue("@CODUSUARIOSISTEMA", _drCaixa.Item("COD_USUARIO_SISTEMA"))
                            ' The print flag is sent as DBNull when the print option is hidden.
                            ' The log text below still reports the radio button's state.
                            If ImpressaoLabel.Visible Then
                                .AddWithValue("@FLGIMPRIME", IIf(SimImpRadioButton.Checked, "S", "N"))
                            Else
                                .AddWithValue("@FLGIMPRIME", DBNull.Value)
                            End If
                        End With

                        ' A failed save only shows a message. Parametros(False) and the opening
                        ' steps below still run.
                        If Not _oAdo.GenericExecSqlNonQuery(_oComando, False, False, True, True) Then
                            MessageBox.Show(Me, "Não Foi Possível Gravar Parâmetros do Caixa .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Else
                            ' The log records the authorizing user, the register's user and every
                            ' saved value, stamped with the date from PegaData.
                            Registra_Ocor("Usuário" & _sUsuarioAutoriza & " Gravou Parâmetros do Caixa " & _drCaixa.Item("COD_USUARIO_SISTEMA") & " -> " & _
                                          " | Terminal:" & sTerminal & _
                                          " | Desconto:" & IIf(DescontoCheckBox.Checked, "Sim", "Não") & _
                                          " | Max. Desconto:" & Convert.ToDecimal(DescontoMaxTextBox.Text) & _
                                          " | Dinheiro:" & IIf(DinheiroCheckBox.Checked, "Sim", "Não") & _
                                          " | Cheque:" & IIf(ChequeCheckBox.Checked, "Sim", "Não") & _
                                          " | Cartão:" & IIf(CartaoCheckBox.Checked, "Sim", "Não") & _
                                          " | TEF:" & IIf(CartaoOnCheckBox.Checked, "Sim", "Não") & _
                                          " | Conta Corrente:" & IIf(ContaCorrenteCheckBox.Checked, "Sim", "Não") & _
                                          " | Outros:" & IIf(OutrosCheckBox.Checked, "Sim", "Não") & _
                                          " | Pix:" & IIf(PixCheckBox.Checked, "Sim", "Não") & _
                                          " | Alt. Vendedor:" & IIf(VendedorCheckBox.Checked, "Sim", "Não") & _
                                          " | Digita Qtd.:" & IIf(SimQtdRadioButton.Checked, "Sim", "Não") & _
                                          " | Imprime:" & IIf(SimImpRadioButton.Checked, "Sim", "Não"), _
                                          _oData.DToST(PegaData(), False), ProPublicas.sCodLoja, "K", _
                                          _drCaixa.Item("COD_USUARIO_SISTEMA"), _sUsuarioAutoriza, _oComando.Connection)
                        End If
                        Parametros(False)
                    End If
                Else
                    If TerminalTextBox.Enabled Then

                        ' The terminal-only update stops the handler on failure, so the form stays
                        ' open with focus on the terminal.
                        _oComando.CommandText = ComandoClass.UpdateDadosCaixa(String.Empty)
                        With _oComando.Parameters
                            .Clear()
                            .AddWithValue("@CODTERMINAL", sTerminal)
                            .AddWithValue("@CODLOJA", ProPublicas.sCodLoja)
                            .AddWithValue("@CODUSUARIOSISTEMA", _drCaixa.Item("COD_USUARIO_SISTEMA"))
                        End With

                        If Not _oAdo.GenericExecSqlNonQuery(_oComando, False, False, True, True) Then
                            MessageBox.Show(Me, "Não Foi Possível Gravar Parâmetros do Caixa .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            TerminalTextBox.Select()
                            Exit Sub
                        End If

                    End If
                End If

                ' A register flagged as closed is opened here. The opening date is built from the
                ' date label converted by CToS plus the time label, with status "U". A failure
                ' here stops the handler before Sair.
                If _bFechado Then

                    _oComando.CommandText = ComandoClass.UpdateDadosCaixa("A")

                    With _oComando.Parameters
                        .Clear()
                        .AddWithValue("@CODTERMINAL", sTerminal)
                        .AddWithValue("@DTAABERTURA", _oData.CToS(DataAberturaLabel.Text) & " " & HoraAberturaLabel.Text)
                        .AddWithValue("@STSCAIXA", "U")
                        .AddWithValue("@CODLOJA", ProPublicas.sCodLoja)
                        .AddWithValue("@CODUSUARIOSISTEMA", _drCaixa.Item("COD_USUARIO_SISTEMA"))
                    End With

                    If Not _oAdo.GenericExecSqlNonQuery(_oComando, False, False, True, True) Then
                        MessageBox.Show(Me, "Não Foi Possível Gravar Parâmetros do Caixa .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                End If

                ' With _bEcf set and no terminal in _strTerminal, the handler ends here. The form
                ' stays open and _bFechado keeps its value.
                If _bEcf AndAlso Convert.ToString(_strTerminal.sTerminal) = String.Empty Then
                    Exit Sub
                End If

                ' _bFechado is cleared before Sair, so the form is no longer treated as closed.
                ' The register row is reloaded afterwards, and VerificaVenda runs only when _bPaf
                ' is set.
                _bFechado = False
                Sair()

                _drCaixa = Nothing
                _drCaixa = PegaDadosCaixa()

                If ProPublicas._bPaf Then
                    VerificaVenda()
                End If

            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Finally re-enables the button on every path, including each Exit Sub and any
            ' exception.
            If Not F12Button.Enabled Then
                F12Button.Enabled = True
            End If
        End Try

    End Sub

    ''' <summary>
    ''' One handler serves all ten links. The clicked control's name picks the payment code sent to
    ''' FormReport. For example, PixLink sends "12" with the change taken from SaldoPixLabel, and
    ''' TotalLink sends an empty code.
    ''' </summary>
    Private Sub Link_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles DinheiroLink.LinkClicked, _
                                                                                                                                        ChequeLink.LinkClicked, _
                                                                                                                                        CartaoLink.LinkClicked, _
                                                                                                                                        ConvenioLink.LinkClicked, _
                                                                                                                                        ContaCorrenteLink.LinkClicked, _
                                                                                                                                        CartaoTEFLink.LinkClicked, _
                                                                                                                                        ClienteLink.LinkClicked, _
                                                                                                                                        OutrosLink.LinkClicked, _
                                                                                                                                        TotalLink.LinkClicked, _
                                                                                                                                        PixLink.LinkClicked

        Try
            ' Permission 340 is asked for only while _bVisualiza is False. Once granted, the field
            ' stays True, so later clicks on this form skip the prompt.
            If Not _bVisualiza Then
                If MessageBox.Show(Me, "Usuário Não Autorizado !" & vbNewLine & _
                                   "Autoriza ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.Yes Then
                    _bVisualiza = Autoriza(340, False)
                End If
            End If

            If _bVisualiza Then

                ' The wait message is shown and repainted before the report loads. It is closed in
                ' Finally through FechaShow.
                _oMsg = New Auxiliares.FrmShowAlert
                _oMsg.lblMSG.Text = "Aguarde..."
                _oMsg.Show(Me)
                _oMsg.Refresh()
                _oMsg.lblMSG.Refresh()

                Dim oForm As New FormReport
                oForm._sTipo = "TICKET"
                oForm._dTroco = 0

                ' sender is typed as Object, so .name is resolved by late binding at run time. A
                ' name not listed leaves _sMeioPgt at its default.
                Select Case sender.name.ToString.ToUpper
                    Case "CARTAOLINK" : oForm._sMeioPgt = "3"
                    Case "CARTAOTEFLINK" : oForm._sMeioPgt = "6"
                    Case "CHEQUELINK" : oForm._sMeioPgt = "2"
                    Case "CLIENTELINK" : oForm._sMeioPgt = "11"
                    Case "CONTACORRENTELINK" : oForm._sMeioPgt = "9"
                    Case "CONVENIOLINK" : oForm._sMeioPgt = "10"
                    ' Only the cash, other and Pix links set _dTroco, each from its own balance
                    ' label. Every other link keeps the 0 set above.
                    Case "DINHEIROLINK" : oForm._sMeioPgt = "1" : oForm._dTroco = Convert.ToDecimal(SaldoDinheiroLabel.Text)
                    Case "OUTROSLINK" : oForm._sMeioPgt = "5" : oForm._dTroco = Convert.ToDecimal(SaldoOutrosLabel.Text)
                    Case "PIXLINK" : oForm._sMeioPgt = "12" : oForm._dTroco = Convert.ToDecimal(SaldoPixLabel.Text)
                    Case "TOTALLINK" : oForm._sMeioPgt = String.Empty
                End Select

                oForm._sCaixa = CaixaLabel.Text.Trim

                ' The report is shown modally and disposed afterwards, because ShowDialog does not
                ' dispose the form when it closes.
                oForm.ShowDialog(Me)
                oForm.Dispose()
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Link_LinkClicked", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            FechaShow(_oMsg)
        End Try

    End Sub

End Class
