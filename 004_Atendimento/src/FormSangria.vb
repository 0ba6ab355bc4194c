' Records a manual cash movement (an entry or a withdrawal) for one till, by species of money, and
' leaves the result in a one-row table on the form. On load the local connection is opened and the
' chart-of-accounts combo is filled for the chosen species and direction. If no accounts come
' back, a free-text history box is shown instead. Withdrawals are checked against the till's
' running balance for that species from `_drCaixa`, and also against its withdrawal limit. For
' card and TEF withdrawals, a `FormSangriaCartao` dialog picks the sales first, and its value and
' SQL are copied back into this form.
Imports Auxiliares
Imports Conexao.ADOSeven
Imports System.Windows.Forms

Public Class FormSangria
    Inherits System.Windows.Forms.Form
    Dim _oAdo As New Conexao.ADOSeven.GenericSql
    ''' <summary>
    ''' Its connection is opened in Load and handed to `FormSangriaCartao`, so this form and the
    ''' dialog use the same connection.
    ''' </summary>
    Dim _oComando As New Conexao.GenericCommand
    ''' <summary>
    ''' Till row that must be set before the species combo or the value box validates. It supplies
    ''' the per-species `FLG_*` switches, the `VLR_*` balance columns, `VLR_LIMITE_SANGRIA` and
    ''' `COD_USUARIO_SISTEMA`.
    ''' </summary>
    Public _drCaixa As DataRow
    ''' <summary>
    ''' Built by `Confirma` just before `Close`. It holds at most one row, and stays empty when the
    ''' user declines or the account lookup finds nothing.
    ''' </summary>
    Public _dtExtrato As New DataTable
    ''' <summary>
    ''' SQL returned by the card sale dialog. It is cleared whenever the species changes away from
    ''' card or the previous card operation is cancelled.
    ''' </summary>
    Public _sSql As New String(String.Empty)
    Dim _oData As New Auxiliares.Data
    ''' <summary>
    ''' True once a card or TEF sale has been picked in the dialog. `SelVdaCartao` uses it so the
    ''' dialog is not reopened on every Enter or on confirm.
    ''' </summary>
    Dim _bVda As Boolean

    ''' <summary>
    ''' Values are compared with `EspecieComboBox.SelectedIndex`, so their order must match the
    ''' order of the items added in Load.
    ''' </summary>
    Enum SEl
        Dinheiro = 0
        Cheque = 1
        Cartao = 2
        Cartao_TEF = 3
        Outros = 4
        Conta_Corrente = 5
        Convenio = 6
    End Enum

    ''' <summary>
    ''' Numeric codes that `PegaTipoPgt` turns into text for the `COD_MEIO_PAGTO` column and for the
    ''' dialog's `_iTipo`.
    ''' </summary>
    Enum MeioPagamento
        Dinheiro = 1
        Cheque = 2
        Cartao = 3
        Prazo = 4
        Outros = 5
        TEF = 6
        Cheque_Consulta = 7
        Normal = 8
        Conta_Corrente = 9
        Convenio = 10
        Crediario = 11
    End Enum

    Private Sub EspecieComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles EspecieComboBox.SelectedIndexChanged

    End Sub

    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try
            ' The button is disabled while `Sair` runs, so a second click or key press during
            ' closing is ignored.
            If F9Button.Enabled Then
                F9Button.Enabled = False
                Sair()
                F9Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub rbEntrada_Click(sender As Object, e As EventArgs) Handles rbEntrada.Click, rbSaida.Click
        Try
            ' Both radios are enabled in Load. After that, a click reloads the accounts for the
            ' new direction and unlocks a value box that a card sale had locked.
            If rbEntrada.Enabled AndAlso rbSaida.Enabled Then
                CarregaCombo()
                If Not ValorTextBox.Enabled Then
                    ValorTextBox.Enabled = True
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro rb_CheckedChanged", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the account combo for the current store, direction and species. Rebinding on every
    ''' species or direction change keeps the list in step with those choices.
    ''' </summary>
    Private Sub CarregaCombo()
        Dim sCodMeio As String = String.Empty
        Dim sTemp As String = String.Empty
        Dim dt As New DataTable
        Try
            ' The binding has to be removed before `Items.Clear`, because WinForms rejects changes
            ' to `Items` while `DataSource` is set.
            PlanoContaComboBox.DataSource = Nothing
            PlanoContaComboBox.Items.Clear()
            ' Only the second output, the two-letter species code such as `DN` or `CH`, is used by
            ' the query. Any direction other than entry, including none checked, queries with `S`.
            PegaTipoPgt(sTemp, sCodMeio)
            If rbEntrada.Checked Then
                _oComando.CommandText = ComandoClass.SelectPlanoContas(Almevik.ProPublicas.sCodLoja, "E", sCodMeio)
            Else
                _oComando.CommandText = ComandoClass.SelectPlanoContas(Almevik.ProPublicas.sCodLoja, "S", sCodMeio)
            End If

            ' With no matching accounts, the combo is hidden and disabled and the history box is
            ' shown. `Confirma` and the Enter handler then take the free-text path, because they
            ' test `PlanoContaComboBox.Enabled`.
            If _oAdo.GenericReadSql(dt, _oComando, "TB_PLANO_CONTAS", Nothing, True) AndAlso dt.Rows.Count > 0 Then
                With PlanoContaComboBox
                    .DataSource = dt
                    .DisplayMember = "DSC_PLANO_CONTAS"
                    .ValueMember = "COD_PLANO_CONTAS"
                End With
                PlanoContaComboBox.Enabled = True
                PlanoContaComboBox.Visible = True
                HistoricoTextBox.Visible = False
            Else
                PlanoContaComboBox.Visible = False
                PlanoContaComboBox.Enabled = False
                HistoricoTextBox.Visible = True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro CarregaCombo", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Validates the value, runs the card sale step and the balance check for withdrawals, then
    ''' builds `_dtExtrato` and closes after the user confirms. Every early exit leaves the form
    ''' open.
    ''' </summary>
    Private Sub Confirma()
        Dim sCodMeio As String = String.Empty
        Dim sTemp As String = String.Empty
        Dim sEntSaida As String = String.Empty
        Dim dValorOper As Decimal = 0
        Dim dt As New DataTable

        Try
            ' Text that is not a number makes `Convert.ToDecimal` throw. The catch below turns
            ' that into an error box instead of the invalid value warning.
            If ValorTextBox.Text.Trim = "" OrElse Convert.ToDecimal(ValorTextBox.Text) <= 0 Then
                MessageBox.Show(Me, "Valor Inválido !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ValorTextBox.Select()
                ValorTextBox.SelectAll()
            ElseIf SelVdaCartao() Then
                'Verifica se o valor de sangria informado é maior que a soma dos dinheiros nas formas de pagamento 
                If rbSaida.Checked Then
                    ' Balance is re-checked here even though the value box already checks it,
                    ' because a card sale can set the value while the box is disabled.
                    If VerificaValor(Convert.ToDecimal(ValorTextBox.Text)) = False Then
                        MessageBox.Show(Me, "Valor de Retirada Inválido, Saldo Insuficiente!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        EspecieComboBox.Select()
                        Return
                    End If
                End If
                _dtExtrato = New DataTable
                With _dtExtrato
                    .Columns.Add("DSC_MOVCAIXA")
                    .Columns.Add("COD_PLANO_CONTAS")
                    .Columns.Add("COD_RELACIONADO")
                    .Columns.Add("FLG_RELACIONADO")
                    .Columns.Add("COD_MEIO_PAGTO")
                    .Columns.Add("FLG_OPERACAO")
                    .Columns.Add("VLR_OPERACAO")
                    dValorOper = Convert.ToDecimal(ValorTextBox.Text)

                    If rbEntrada.Checked Then
                        sEntSaida = "E"
                    Else
                        sEntSaida = "S"
                    End If
                    ' Example for Cheque (index 1): `sTemp` becomes "2" and `sCodMeio` becomes
                    ' "CH". They go to `COD_MEIO_PAGTO` and `FLG_RELACIONADO` respectively in the
                    ' row below.
                    PegaTipoPgt(sTemp, sCodMeio)
                    If PlanoContaComboBox.Enabled Then
                        If MessageBox.Show(Me, "Confirma Movimento Para :" & vbNewLine & PlanoContaComboBox.SelectedValue.Trim & " - " & PlanoContaComboBox.Text.Trim & " ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = System.Windows.Forms.DialogResult.Yes Then
                            ' The account's `COD_RELACIONADO` is looked up for this store,
                            ' direction, account and species. If the lookup returns no rows, the
                            ' form still closes, but `_dtExtrato` has no row.
                            _oComando.CommandText = ComandoClass.SelectDadosSangria(Almevik.ProPublicas.sCodLoja, sEntSaida, PlanoContaComboBox.SelectedValue.Trim, sCodMeio, False)
                            If _oAdo.GenericReadSql(dt, _oComando, "TB_DADOS_SANGRIA", Nothing, True) Then
                                If dt.Rows.Count > 0 Then
                                    .Rows.Add(PlanoContaComboBox.Text.Trim, PlanoContaComboBox.SelectedValue.Trim, dt.Rows(0)("COD_RELACIONADO"), sCodMeio, sTemp, sEntSaida, dValorOper)
                                End If
                            End If
                            Sair()
                        End If
                    Else
                        If MessageBox.Show(Me, "Confirma Movimentação " & HistoricoTextBox.Text.Trim & " ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = System.Windows.Forms.DialogResult.Yes Then
                            ' With free text there is no account or related code, so those three
                            ' columns get empty strings and the history text becomes the
                            ' description.
                            .Rows.Add(HistoricoTextBox.Text.Trim, String.Empty, String.Empty, String.Empty, sTemp, sEntSaida, dValorOper)
                            Sair()
                        End If
                    End If
                End With
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Confirma", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FormCartao_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim objeto As New Object
        Try
            ' Without a local connection nothing else can query, so the form closes at once and
            ' the rest of the setup is skipped.
            If FuncoesClass.ConectarLocal(_oComando) = False Then
                MessageBox.Show(Me, "Não Foi Possível Conectar em Base Local .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Sair()
                Return
            End If
            ' Starts the value at zero, formatted with the store's configured number of decimal
            ' places.
            ValorTextBox.Text = Publicas.objAUX.FormatDec(0, Almevik.ProPublicas.iCasasVlr, True)
            ValorTextBox.Select()

            ' Only five species are offered (indices 0 to 4). The `Conta_Corrente` and `Convenio`
            ' enum values have no matching combo item here.
            With EspecieComboBox.Items
                .Add("Dinheiro")
                .Add("Cheque")
                .Add("Cartão")
                .Add("Cartão TEF")
                .Add("Outros")
            End With
            EspecieComboBox.Enabled = True
            EspecieComboBox.SelectedIndex = 0

            rbEntrada.Enabled = True
            rbSaida.Enabled = True

            ' Loads accounts for the default species and whichever radio the designer left
            ' checked.
            CarregaCombo()

            EspecieComboBox.Select()
            _bVda = False
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormCartao_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Maps the selected combo index to a payment code (first argument) and a two-letter flag
    ''' (second argument). For an index with no case, both outputs keep whatever the caller passed
    ''' in, which here is an empty string.
    ''' </summary>
    Private Sub PegaTipoPgt(ByRef sMeioPgt As String, ByRef sFlgRel As String)
        Try
            Select Case EspecieComboBox.SelectedIndex
                Case SEl.Cartao
                    sMeioPgt = MeioPagamento.Cartao
                    sFlgRel = "CA"
                Case SEl.Cheque
                    sMeioPgt = MeioPagamento.Cheque
                    sFlgRel = "CH"
                Case SEl.Conta_Corrente
                    sMeioPgt = MeioPagamento.Conta_Corrente
                    sFlgRel = "CC"
                Case SEl.Convenio
                    sMeioPgt = MeioPagamento.Convenio
                    sFlgRel = "CN"
                Case SEl.Dinheiro
                    sMeioPgt = MeioPagamento.Dinheiro
                    sFlgRel = "DN"
                Case SEl.Outros
                    sMeioPgt = MeioPagamento.Outros
                    sFlgRel = "TK"
                Case SEl.Cartao_TEF
                    sMeioPgt = MeioPagamento.TEF
                    sFlgRel = "CR"
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro PegaTipoPgt", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Returns False when the till row marks the selected species with "N". Unlisted indices and
    ''' missing errors give True, and any exception, such as `_drCaixa` not being set, gives False
    ''' after showing it.
    ''' </summary>
    Private Function VerificaEspecie()
        Try
            VerificaEspecie = True
            Select Case EspecieComboBox.SelectedIndex
                Case SEl.Cartao
                    If _drCaixa("FLG_CARTAO").ToString = "N" Then
                        Return False
                    End If
                Case SEl.Cartao_TEF
                    If _drCaixa("FLG_CARTAO_ON").ToString = "N" Then
                        Return False
                    End If
                Case SEl.Cheque
                    If _drCaixa("FLG_CHEQUE").ToString = "N" Then
                        Return False
                    End If
                Case SEl.Dinheiro
                    If _drCaixa("FLG_DINHEIRO").ToString = "N" Then
                        Return False
                    End If
                Case SEl.Outros
                    If _drCaixa("FLG_OUTROS").ToString = "N" Then
                        Return False
                    End If
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro VerificaEspecie", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Balance for a species is sales plus entries minus withdrawals minus returns. Example for
    ''' Dinheiro: 500 + 100 − 50 − 30 = 520, so withdrawing 600 returns False and 520 passes. A
    ''' value of zero or less skips the check and returns True.
    ''' </summary>
    Private Function VerificaValor(ByVal dValor As Decimal) As Boolean
        Dim dValorSaldo As Decimal = 0
        Try
            VerificaValor = True
            If dValor > 0 Then
                With _drCaixa
                    Select Case EspecieComboBox.SelectedIndex
                        Case SEl.Cartao
                            dValorSaldo = CDec(.Item("VLR_CARTAO_VENDAS") + .Item("VLR_CARTAO_ENTRADA") - _
                                                             .Item("VLR_CARTAO_SAIDA") - .Item("VLR_CARTAO_DEVOLUCAO"))
                            If dValor > dValorSaldo Then
                                Return False
                            End If
                        Case SEl.Cartao_TEF
                            dValorSaldo = CDec(.Item("VLR_CARTAOON_VENDAS") + .Item("VLR_CARTAOON_ENTRADA") - _
                                                             .Item("VLR_CARTAOON_SAIDA") - .Item("VLR_CARTAOON_DEVOLUCAO"))
                            If dValor > dValorSaldo Then
                                Return False
                            End If
                        Case SEl.Cheque
                            dValorSaldo = CDec(.Item("VLR_CHEQUE_VENDAS") + .Item("VLR_CHEQUE_ENTRADA") - _
                                                            .Item("VLR_CHEQUE_SAIDA") - .Item("VLR_CHEQUE_DEVOLUCAO"))
                            If dValor > dValorSaldo Then
                                Return False
                            End If
                        Case SEl.Dinheiro
                            dValorSaldo = CDec(.Item("VLR_DINHEIRO_VENDAS") + .Item("VLR_DINHEIRO_ENTRADA") - _
                                                             .Item("VLR_DINHEIRO_SAIDA") - .Item("VLR_DINHEIRO_DEVOLUCAO"))
                            If dValor > dValorSaldo Then
                                Return False
                            End If
                        Case SEl.Outros
                            dValorSaldo = CDec(.Item("VLR_OUTROS_VENDAS") + .Item("VLR_OUTROS_ENTRADA") - _
                                                            .Item("VLR_OUTROS_SAIDA") - .Item("VLR_OUTROS_DEVOLUCAO"))
                            If dValor > dValorSaldo Then
                                Return False
                            End If
                    End Select
                End With
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro VerificaValor", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Runs only for withdrawals. Card and TEF open the sale picker unless a sale is already
    ''' chosen, and any other species resets `_bVda`. The function returns False only when the user
    ''' leaves the dialog with F9.
    ''' </summary>
    Private Function SelVdaCartao() As Boolean
        Dim f As New FormSangriaCartao
        Try
            SelVdaCartao = True
            If rbSaida.Checked Then
                Dim bExec As Boolean
                If EspecieComboBox.SelectedIndex = SEl.Cartao Then
                    f._iTipo = MeioPagamento.Cartao

                    ' Opening the dialog is skipped when `_bVda` is already True, so the sale
                    ' chosen earlier is kept.
                    bExec = Not _bVda
                ElseIf EspecieComboBox.SelectedIndex = SEl.Cartao_TEF Then
                    f._iTipo = MeioPagamento.TEF

                    bExec = Not _bVda
                Else
                    bExec = False
                    _bVda = False
                End If

                If bExec Then
                    f._oConexao = _oComando.Connection
                    f._sCaixa = _drCaixa("COD_USUARIO_SISTEMA").ToString.Trim
                    f.ShowDialog(Me)
                    ' On a normal close, the dialog's value is written to the locked value box, so
                    ' the amount withdrawn equals the chosen sales.
                    If f._bF9 = False Then
                        ValorTextBox.Enabled = False
                        _sSql = f._sSql
                        ValorTextBox.Text = Publicas.objAUX.FormatDec(f._dValor, Almevik.ProPublicas.iCasasVlr, True)
                        _bVda = True
                    Else
                        SelVdaCartao = False
                        _bVda = False
                    End If
                End If
            End If
        Catch ex As Exception
            ' Errors are rethrown rather than shown, so the calling handler shows them and stops
            ' what it was doing.
            Throw New Exception("Erro SelVdaCartao" & ControlChars.NewLine & ex.Message)
        End Try
    End Function

    Private Sub Sair()
        Try
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Enter moves the user field by field and finally triggers `Confirma`. The control is
    ''' identified by its name, read late-bound from the sender.
    ''' </summary>
    Private Sub Enter_KeyDown(sender As Object, e As KeyEventArgs) Handles _
            HistoricoTextBox.KeyDown, PlanoContaComboBox.KeyDown, rbEntrada.KeyDown, _
            rbSaida.KeyDown, EspecieComboBox.KeyDown, ValorTextBox.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then
                Select Case sender.name.ToString.ToUpper
                    Case "ESPECIECOMBOBOX"
                        Auxiliar.TabWindows()
                        e.Handled = True
                    Case "RBENTRADA"
                        ValorTextBox.Focus()
                        ValorTextBox.Select()
                    Case "RBSAIDA"
                        ' A withdrawal by card or TEF opens the sale picker here. If the user
                        ' leaves it, the key is swallowed and focus stays on the radio.
                        If SelVdaCartao() Then
                            If ValorTextBox.Enabled Then
                                ValorTextBox.Focus()
                                ValorTextBox.Select()
                            Else
                                If PlanoContaComboBox.Enabled Then
                                    PlanoContaComboBox.Select()
                                Else
                                    HistoricoTextBox.Select()
                                End If
                            End If
                        Else
                            e.Handled = True
                        End If
                    Case "VALORTEXTBOX"
                        ' When the picker is left with F9, focus stays on the value box, so
                        ' confirmation cannot start.
                        If SelVdaCartao() Then
                            If PlanoContaComboBox.Enabled Then
                                PlanoContaComboBox.Select()
                            Else
                                HistoricoTextBox.Select()
                            End If
                        End If
                    Case "PLANOCONTACOMBOBOX"
                        Confirma()
                    Case "HISTORICOTEXTBOX"
                        If HistoricoTextBox.Text.Trim <> String.Empty Then
                            Confirma()
                        Else
                            MessageBox.Show(Me, "Informe o Histórico .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            HistoricoTextBox.Select()
                        End If
                End Select
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Enter_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Escape and F9 both close the form without building `_dtExtrato`.
    ''' </summary>
    Private Sub FormCartao_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            Select Case e.KeyValue
                Case Keys.Escape, Keys.F9
                    F9Button_Click(sender, New System.EventArgs)
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormCartao_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Each typed character is passed to `FormatVal.Valor` with the configured number of decimal
    ''' places.
    ''' </summary>
    Private Sub ValorTextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles ValorTextBox.KeyPress
        Try
            Auxiliares.FormatVal.Valor(e, sender, False, Almevik.ProPublicas.iCasasVlr)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ValorTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' On leaving the species combo, checks that the till accepts the species, then handles the
    ''' card sale or resets to an entry, and finally reloads the accounts.
    ''' </summary>
    Private Sub EspecieComboBox_Validated(sender As Object, e As EventArgs) Handles EspecieComboBox.Validated
        Dim f As New FormSangriaCartao
        Dim bVlrNull As Boolean = False
        Try
            If Not VerificaEspecie() Then
                MessageBox.Show(Me, "Este Caixa Não Utiliza Esta Espécie de Moeda !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ' `BeginInvoke` defers the reselect until the current focus change has finished. A
                ' direct `Select` inside `Validated` would be undone by that change.
                BeginInvoke(New MethodInvoker(AddressOf EspecieComboBox.Select))
                Return
            End If

            ' Leaving toward the F9 button skips dialogs, so the user can close without being
            ' asked about card sales.
            If F9Button.Focused Then Exit Sub
            Select Case EspecieComboBox.SelectedIndex
                Case SEl.Cartao, SEl.Cartao_TEF
                    ' A non-zero value already present means a card sale was chosen before. The
                    ' user is asked whether to discard it, and keeping it leaves the current value
                    ' and `_sSql` as they are.
                    If ValorTextBox.Text = String.Empty OrElse (Publicas.objAUX.TestNumero(ValorTextBox.Text) AndAlso Convert.ToDecimal(ValorTextBox.Text) = 0) Then
                        bVlrNull = True
                    ElseIf MessageBox.Show(Me, "Cancela Operação Anterior?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = System.Windows.Forms.DialogResult.Yes Then
                        ValorTextBox.Text = String.Empty
                        _sSql = String.Empty
                        _bVda = False
                        bVlrNull = True
                    Else
                        bVlrNull = False
                    End If

                    If bVlrNull Then
                        ' The picker opens here only when focus has moved to a checked withdrawal
                        ' radio. Otherwise focus is sent to the entry radio.
                        If rbSaida.Checked AndAlso rbSaida.Focused Then
                            f._oConexao = _oComando.Connection
                            f._sCaixa = _drCaixa("COD_USUARIO_SISTEMA").ToString.Trim

                            If EspecieComboBox.SelectedIndex = SEl.Cartao Then
                                f._iTipo = MeioPagamento.Cartao
                            Else
                                f._iTipo = MeioPagamento.TEF
                            End If

                            f.ShowDialog(Me)
                            If f._bF9 = False Then
                                ValorTextBox.Enabled = False
                                _sSql = f._sSql

                                ValorTextBox.Text = Publicas.objAUX.FormatDec(f._dValor, Almevik.ProPublicas.iCasasVlr, True)
                                _bVda = True
                            Else
                                BeginInvoke(New MethodInvoker(AddressOf EspecieComboBox.Select))
                                Return
                            End If
                        Else
                            rbEntrada.Focus()
                            rbEntrada.Select()
                        End If
                    End If
                ' Species other than card or TEF force an entry and unlock the value box, which
                ' may have been locked by an earlier card sale.
                Case Else
                    rbEntrada.Checked = True
                    rbSaida.Checked = False
                    rbEntrada.Enabled = True
                    ValorTextBox.Enabled = True
                    _sSql = String.Empty
            End Select

            ' Reloads the accounts because the two-letter species code used by the query may have
            ' changed.
            If EspecieComboBox.Enabled Then
                CarregaCombo()
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro EspecieComboBox_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub ValorTextBox_Validated(sender As Object, e As EventArgs) Handles ValorTextBox.Validated
        Try
            ' An empty or negative value is reset to zero and focus is sent back. Non-numeric text
            ' makes the conversion throw, and the catch below reports it.
            If ValorTextBox.Text = String.Empty OrElse Convert.ToDecimal(ValorTextBox.Text) < 0 Then
                ValorTextBox.Text = Publicas.objAUX.FormatDec(0, Almevik.ProPublicas.iCasasVlr, True)
                BeginInvoke(New MethodInvoker(AddressOf ValorTextBox.Select))
            Else
                ValorTextBox.Text = Publicas.objAUX.FormatDec(ValorTextBox.Text.Trim, Almevik.ProPublicas.iCasasVlr, True)

                ' For withdrawals, a value above the species balance is refused and reset to zero.
                If rbSaida.Checked AndAlso VerificaValor(Convert.ToDecimal(ValorTextBox.Text)) = False Then
                    MessageBox.Show(Me, "Valor de Retirada Inválido, Saldo Insuficiente !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    ValorTextBox.Text = Publicas.objAUX.FormatDec(0, Almevik.ProPublicas.iCasasVlr, True)
                    BeginInvoke(New MethodInvoker(AddressOf ValorTextBox.Select))
                ElseIf _drCaixa("VLR_LIMITE_SANGRIA") > 0 AndAlso _drCaixa("VLR_LIMITE_SANGRIA") < Convert.ToDecimal(ValorTextBox.Text) Then
                    MessageBox.Show(Me, "Valor Informado Supera o Limite !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    ValorTextBox.Text = Publicas.objAUX.FormatDec(0, Almevik.ProPublicas.iCasasVlr, True)
                    BeginInvoke(New MethodInvoker(AddressOf ValorTextBox.Select))
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ValorTextBox_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
