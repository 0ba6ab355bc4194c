' Records one cash-drawer entry or withdrawal for a chosen payment kind and, for cash withdrawals,
' the supplier bill it pays. On load the form connects to the local database, fills the
' payment-kind list and loads the accounts that fit the kind and direction. Value, kind and
' direction are checked against the flags and running totals in `_drCaixa`, and a card withdrawal
' first opens `FormSangriaCartao` to pick the sales behind it. `Confirma` puts the result in
' `_dtExtrato` as at most one row and closes the form. Enter moves from field to field, and Enter
' on the last field triggers `Confirma`.
Imports System.Data
Imports Conexao
Imports Conexao.ADOSeven
Imports Auxiliares
Imports Almevik

Public Class FormSangriaFornecedor
    ''' <summary>
    ''' Reads account lists and withdrawal data through the command below, so `_oComando` must
    ''' already hold the connection opened in `FormCartao_Load`.
    ''' </summary>
    Dim _oAdo As New ADOSeven.GenericSql
    ''' <summary>
    ''' Its connection comes from `FuncoesClass.ConectarLocal` and is handed to the card dialog, so
    ''' both forms use one connection.
    ''' </summary>
    Dim _oComando As New Conexao.GenericCommand
    ''' <summary>
    ''' Cash-drawer row with the allowed-kind flags, the per-kind totals, the withdrawal limit and
    ''' the drawer user code. It is never assigned in this class, so it must be set before the user
    ''' validates a kind or value; otherwise the lookups throw and the error box appears.
    ''' </summary>
    Public _drCaixa As DataRow
    ''' <summary>
    ''' Supplier row picked through the search dialog. Only a non-Nothing row with non-blank
    ''' supplier text adds supplier, bill number and due date to the movement.
    ''' </summary>
    Public _drFabricante As DataRow
    ''' <summary>
    ''' Rebuilt on each confirmation that passes the value checks, so it holds at most the row from
    ''' the latest confirmation.
    ''' </summary>
    Public _dtExtrato As New DataTable
    ''' <summary>
    ''' SQL text returned by the card dialog. It is cleared whenever the kind changes to a non-card
    ''' kind or the earlier card choice is cancelled.
    ''' </summary>
    Public _sSql As String = String.Empty
    Dim _oData As New Auxiliares.Data
    ''' <summary>
    ''' True once card sales were picked for the current withdrawal, so `SelVdaCartao` does not open
    ''' the dialog again for the same operation.
    ''' </summary>
    Dim _bVda As Boolean
    ''' <summary>
    ''' Values follow the order of the items added to `EspecieComboBox` in `FormCartao_Load`, so
    ''' `SelectedIndex` can be compared with them directly; adding or moving a combo item requires
    ''' the same change here.
    ''' </summary>
    Public Enum SEl

        Dinheiro
        Cheque
        Cartao
        Cartao_TEF
        Outros
        Pix
    End Enum

    ''' <summary>
    ''' Numeric payment codes starting at 1 (Cheque = 2, Cartao = 3, Outros = 5, TEF = 6, Pix = 12).
    ''' `PegaTipoPgt` stores them as text in `COD_MEIO_PAGTO`, so changing the order changes the
    ''' stored codes.
    ''' </summary>
    Public Enum MeioPagamento

        Dinheiro = 1
        Cheque
        Cartao
        Prazo
        Outros
        TEF
        Cheque_Consulta
        Normal
        Conta_Corrente
        Convenio
        Crediario
        Pix
    End Enum

    Private Sub EspecieComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles EspecieComboBox.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Disabling the button while closing keeps a second F9 or Escape from calling `Sair` again
    ''' during the close. This is also the path taken by the form-level F9 and Escape keys.
    ''' </summary>
    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try
            If F9Button.Enabled = True Then
                F9Button.Enabled = False
                Sair()
                F9Button.Enabled = True
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


    ''' <summary>
    ''' Handles clicks on both direction buttons. The account list is reloaded because the query
    ''' depends on entry or withdrawal. Supplier, bill and due-date fields are opened only for a
    ''' cash withdrawal (index 0 is Dinheiro); any other combination discards the chosen supplier.
    ''' </summary>
    Private Sub rbEntrada_Click(sender As Object, e As EventArgs) Handles rbSaida.Click, rbEntrada.Click

        Try

            If rbEntrada.Enabled = True AndAlso rbSaida.Enabled = True Then

                CarregaCombo()
                If ValorTextBox.Enabled = False Then
                    ValorTextBox.Enabled = True
                End If
                If rbSaida.Checked = True AndAlso EspecieComboBox.SelectedIndex = 0 Then
                    FabricanteTextBox.Enabled = True
                    TituloTextBox.Enabled = True
                    VencimentoMaskedTextBox.Enabled = True
                Else
                    _drFabricante = Nothing
                    FabricanteTextBox.Text = String.Empty
                    TituloTextBox.Text = String.Empty
                    FabricanteTextBox.Enabled = False
                    TituloTextBox.Enabled = False
                    VencimentoMaskedTextBox.Enabled = False
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro rb_CheckedChanged", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the account combo for the current kind flag and direction. The combo's `Enabled` state
    ''' that this leaves behind decides which branch `Confirma` takes: account-based or free-text
    ''' history. When the query returns no rows, the history box replaces the combo. When the read
    ''' itself fails, the combo keeps its previous visibility with no data source.
    ''' </summary>
    Private Sub CarregaCombo()

        Dim dtPlano As New DataTable
        Dim sFlgRel As String = String.Empty

        Try
            ' `Items.Clear` is not allowed while a `DataSource` is bound, so the binding is
            ' removed first.
            PlanoContaComboBox.DataSource = Nothing
            PlanoContaComboBox.Items.Clear()
            Dim sDado As String = String.Empty
            ' Only the two-letter flag is needed here. For Cheque the query gets "CH"; when no
            ' kind is selected, the flag stays empty.
            PegaTipoPgt(sDado, sFlgRel)
            If rbEntrada.Checked = True Then
                _oComando.CommandText = Atendimento.ComandoClass.SelectPlanoContas(ProPublicas.sCodLoja, "E", sFlgRel)
            Else
                _oComando.CommandText = Atendimento.ComandoClass.SelectPlanoContas(ProPublicas.sCodLoja, "S", sFlgRel)
            End If
            If _oAdo.GenericReadSql(dtPlano, _oComando, "TB_PLANO_CONTAS") = True Then
                If dtPlano.Rows.Count > 0 Then
                    With PlanoContaComboBox
                        .DataSource = dtPlano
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
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro CarregaCombo", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Checks the value, runs the card-sale step for card withdrawals and checks the balance. It
    ''' then collects supplier data and adds one movement row to `_dtExtrato` after the user
    ''' confirms. Each early `Return` leaves the form open with focus on the field at fault.
    ''' </summary>
    Private Sub Confirma()

        Dim sOperacao As String = New String(String.Empty)
        Dim sMov As String = New String(String.Empty)
        Dim sMovNum As String = New String(String.Empty)
        Dim sFabricante As String = New String(String.Empty)
        Dim sVencimento As String = New String(String.Empty)
        Dim sTitulo As String = New String(String.Empty)
        Dim sRelacionado As String = New String(String.Empty)
        Dim dTota As Decimal = 0
        Dim _dtPlano As New DataTable
        Try

            ' A blank, zero or negative value stops here. Non-numeric text makes
            ' `Convert.ToDecimal` throw, which ends in the error box.
            If ValorTextBox.Text.Trim = String.Empty OrElse Convert.ToDecimal(ValorTextBox.Text) <= 0 Then
                MessageBox.Show(Me, "Valor Inválido !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ValorTextBox.Select()
                ValorTextBox.SelectAll()
                Return
            End If

            ' A False result means the card dialog was cancelled, and the confirmation then ends
            ' silently without building a row.
            If SelVdaCartao() = True Then

                ' Example: a cash drawer with 500 in sales, 100 in entries, 200 in withdrawals and
                ' 50 in returns has 350 available, so a withdrawal of 400 is refused here.
                If rbSaida.Checked = True AndAlso VerificaValor(Convert.ToDecimal(ValorTextBox.Text)) = False Then
                    MessageBox.Show(Me, "Valor de Retirada Inválido, Saldo Insuficiente!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    EspecieComboBox.Select()
                    Return
                End If
                ' Eleven columns are declared, but both `Rows.Add` calls pass ten values in this
                ' order, so `NRO_CNPJ` is left unfilled.
                _dtExtrato = New DataTable

                With _dtExtrato

                    .Columns.Add("DSC_MOVCAIXA")
                    .Columns.Add("COD_PLANO_CONTAS")
                    .Columns.Add("COD_RELACIONADO")
                    .Columns.Add("FLG_RELACIONADO")
                    .Columns.Add("COD_MEIO_PAGTO")
                    .Columns.Add("FLG_OPERACAO")
                    .Columns.Add("VLR_OPERACAO")
                    .Columns.Add("COD_FABRICANTE")
                    .Columns.Add("NRO_TITULO_BANCARIO")
                    .Columns.Add("DTA_VENCIMENTO")
                    .Columns.Add("NRO_CNPJ")
                End With

                dTota = Convert.ToDecimal(ValorTextBox.Text)
                If rbEntrada.Checked = True Then
                    sOperacao = "E"
                Else
                    sOperacao = "S"
                End If
                ' Arguments are in output order: `sMovNum` receives the numeric payment code and
                ' `sMov` the two-letter flag. Pix, for example, gives "12" and "PX".
                PegaTipoPgt(sMovNum, sMov)
                ' If the supplier fields are enabled but no supplier was picked or the text is
                ' blank, supplier, bill and due date all stay empty and the movement goes on
                ' without them.
                If FabricanteTextBox.Enabled = True Then
                    If _drFabricante IsNot Nothing AndAlso FabricanteTextBox.Text.Trim <> String.Empty Then
                        sFabricante = _drFabricante("COD_FABRICANTE").ToString
                        Dim dCNPJ As String = _drFabricante("CNPJCPF").ToString
                        If TituloTextBox.Text.Trim <> String.Empty Then
                            sTitulo = TituloTextBox.Text.Trim
                        Else
                            MessageBox.Show(Me, "Número de Titulo Inválido!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            TituloTextBox.Select()
                            Return
                        End If
                        ' A mask holding only its slashes and blanks counts as no date. Any other
                        ' text goes through `_oData.CToS` for storage.
                        If VencimentoMaskedTextBox.Text.Replace("/", "").Trim <> String.Empty Then
                            sVencimento = _oData.CToS(VencimentoMaskedTextBox.Text)
                        Else
                            MessageBox.Show(Me, "Data de Vencimento Inválida!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            VencimentoMaskedTextBox.Select()
                            Return
                        End If
                    End If
                Else
                    sFabricante = String.Empty
                    sVencimento = String.Empty
                    sTitulo = String.Empty
                End If
                ' The enabled account combo takes the account branch. Otherwise, `CarregaCombo`
                ' found no accounts and the history text becomes the description.
                If PlanoContaComboBox.Enabled = True Then
                    ' The No button is the default, so an accidental Enter does not confirm the
                    ' movement.
                    If MessageBox.Show(Me, "Confirma Movimento Para :" & vbCrLf & PlanoContaComboBox.SelectedValue.Trim & " - " & PlanoContaComboBox.Text.Trim & " ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then

                        ' Looks up the related code for this store, direction, account and kind
                        ' flag. That code fills `COD_RELACIONADO`.
                        _oComando.CommandText = Atendimento.ComandoClass.SelectDadosSangria(ProPublicas.sCodLoja, sOperacao, PlanoContaComboBox.SelectedValue.Trim, sMov, False)
                        If _oAdo.GenericReadSql(_dtPlano, _oComando, "TB_DADOS_SANGRIA") = True Then

                            If _dtPlano.Rows.Count > 0 Then
                                ' A row is added only when the lookup returns data. The form still
                                ' closes after Yes either way, so `_dtExtrato` can come back with
                                ' columns but no row.
                                _dtExtrato.Rows.Add(PlanoContaComboBox.Text.Trim, PlanoContaComboBox.SelectedValue.Trim, _dtPlano.Rows(0)("COD_RELACIONADO"), sMov, sMovNum, sOperacao, dTota, sFabricante, sTitulo, sVencimento)
                            End If

                        End If

                        Sair()
                    End If
                Else
                    If MessageBox.Show(Me, "Confirma Movimentação " & HistoricoTextBox.Text.Trim & " ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                        ' With no account, the plan code, related code and kind flag are stored
                        ' empty, and the history text is the description.
                        _dtExtrato.Rows.Add(HistoricoTextBox.Text.Trim, String.Empty, String.Empty, String.Empty, sMovNum, sOperacao, dTota, sFabricante, sTitulo, sVencimento)
                        Sair()
                    End If
                End If

            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Confirma", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Ends right away by closing the form if the local connection fails, because every later query
    ''' needs it.
    ''' </summary>
    Private Sub FormCartao_Load(sender As Object, e As EventArgs) Handles Me.Load

        Dim _LockThisObject As New Object()
        Try

            If FuncoesClass.ConectarLocal(_oComando) = False Then
                MessageBox.Show(Me, "Não Foi Possível Conectar em Base Local .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Sair()
                Return
            End If
            ValorTextBox.Text = Publicas.objAUX.FormatDec(0, ProPublicas.iCasasVlr, True)
            ValorTextBox.Select()
            ' Item order must match the `SEl` enum. `PegaTipoPgt`, `VerificaEspecie`,
            ' `VerificaValor` and `SelVdaCartao` all branch on `SelectedIndex`.
            With EspecieComboBox.Items
                .Add("Dinheiro")
                .Add("Cheque")
                .Add("Cartão")
                .Add("Cartão TEF")
                .Add("Outros")
                .Add("Pix")

            End With
            EspecieComboBox.Enabled = True
            ' Starts on Dinheiro, so the first account load uses flag "DN" with the default entry
            ' direction.
            EspecieComboBox.SelectedIndex = 0
            rbEntrada.Enabled = True
            rbSaida.Enabled = True
            CarregaCombo()
            ' The company's billing date becomes the default due date for a supplier bill.
            VencimentoMaskedTextBox.Text = _oData.DToC(Publicas.drEmpresa("DTA_FATURAMENTO"))
            EspecieComboBox.Select()
            _bVda = False

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormCartao_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Maps the selected combo index to a `MeioPagamento` code, converted to text, and a two-letter
    ''' flag. Example: index 4 (Outros) gives "5" and "TK". If no index matches, for example -1,
    ''' both ByRef values keep what the caller passed in.
    ''' </summary>
    Private Sub PegaTipoPgt(ByRef sMeioPgt As String, ByRef sFlgRel As String)

        Try
            Select Case EspecieComboBox.SelectedIndex

                Case SEl.Cartao
                    sMeioPgt = CInt(MeioPagamento.Cartao)
                    sFlgRel = "CA"
                Case SEl.Cheque
                    sMeioPgt = CInt(MeioPagamento.Cheque)
                    sFlgRel = "CH"
                Case SEl.Dinheiro
                    sMeioPgt = CInt(MeioPagamento.Dinheiro)
                    sFlgRel = "DN"
                Case SEl.Outros
                    sMeioPgt = CInt(MeioPagamento.Outros)
                    sFlgRel = "TK"
                Case SEl.Cartao_TEF
                    sMeioPgt = CInt(MeioPagamento.TEF)
                    sFlgRel = "CR"
                Case SEl.Pix
                    sMeioPgt = CInt(MeioPagamento.Pix)
                    sFlgRel = "PX"
            End Select

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro PegaTipoPgt", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Returns False only when the drawer flag for the chosen kind is exactly "N". Any other flag
    ''' value, or no selected kind, allows it. A failed lookup, such as a Nothing `_drCaixa` or a
    ''' missing column, shows the error and also returns False.
    ''' </summary>
    Private Function VerificaEspecie()
        Dim bRet As Boolean = True

        Try

            Select Case EspecieComboBox.SelectedIndex

                Case SEl.Cartao
                    If _drCaixa("FLG_CARTAO").ToString = "N" Then
                        bRet = False
                    End If

                Case SEl.Cartao_TEF
                    If _drCaixa("FLG_CARTAO_ON").ToString = "N" Then
                        bRet = False
                    End If


                Case SEl.Cheque
                    If _drCaixa("FLG_CHEQUE").ToString = "N" Then
                        bRet = False
                    End If

                Case SEl.Dinheiro
                    If _drCaixa("FLG_DINHEIRO").ToString = "N" Then
                        bRet = False
                    End If
                Case SEl.Outros
                    If _drCaixa("FLG_OUTROS").ToString = "N" Then
                        bRet = False
                    End If

                Case SEl.Pix
                    If _drCaixa("FLG_PIX").ToString = "N" Then
                        bRet = False
                    End If


            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro VerificaEspecie", MessageBoxButtons.OK, MessageBoxIcon.Error)
            bRet = False
        End Try
        Return bRet
    End Function

    ''' <summary>
    ''' Available balance for the chosen kind is sales plus entries minus withdrawals minus returns,
    ''' and only a value above it fails. A value of zero or less, or an unselected kind, is not
    ''' checked and returns True.
    ''' </summary>
    Private Function VerificaValor(ByVal dValor As Decimal) As Boolean

        Dim bRet As Boolean = True
        Dim ValorTot As Decimal = 0
        Try
            If dValor > 0 Then
                With _drCaixa
                    Select Case EspecieComboBox.SelectedIndex

                        Case SEl.Cartao
                            ValorTot = .Item("VLR_CARTAO_VENDAS") + .Item("VLR_CARTAO_ENTRADA") - .Item("VLR_CARTAO_SAIDA") - .Item("VLR_CARTAO_DEVOLUCAO")
                            If dValor > ValorTot Then
                                bRet = False
                            End If
                        Case SEl.Cartao_TEF
                            ValorTot = .Item("VLR_CARTAOON_VENDAS") + .Item("VLR_CARTAOON_ENTRADA") - .Item("VLR_CARTAOON_SAIDA") - .Item("VLR_CARTAOON_DEVOLUCAO")
                            If dValor > ValorTot Then
                                bRet = False
                            End If

                        Case SEl.Cheque
                            ValorTot = .Item("VLR_CHEQUE_VENDAS") + .Item("VLR_CHEQUE_ENTRADA") - .Item("VLR_CHEQUE_SAIDA") - .Item("VLR_CHEQUE_DEVOLUCAO")
                            If dValor > ValorTot Then
                                bRet = False
                            End If
                        Case SEl.Dinheiro
                            ValorTot = (.Item("VLR_DINHEIRO_VENDAS") + .Item("VLR_DINHEIRO_ENTRADA")) - .Item("VLR_DINHEIRO_SAIDA") - .Item("VLR_DINHEIRO_DEVOLUCAO")
                            If dValor > ValorTot Then
                                bRet = False
                            End If
                        Case SEl.Outros
                            ValorTot = .Item("VLR_OUTROS_VENDAS") + .Item("VLR_OUTROS_ENTRADA") - .Item("VLR_OUTROS_SAIDA") - .Item("VLR_OUTROS_DEVOLUCAO")
                            If dValor > ValorTot Then
                                bRet = False
                            End If
                        Case SEl.Pix
                            ValorTot = .Item("VLR_PIX_VENDAS") + .Item("VLR_PIX_ENTRADA") - .Item("VLR_PIX_SAIDA") - .Item("VLR_PIX_DEVOLUCAO")
                            If dValor > ValorTot Then
                                bRet = False
                            End If
                    End Select
                End With

            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro VerificaValor", MessageBoxButtons.OK, MessageBoxIcon.Error)
            bRet = False
        End Try
        Return bRet
    End Function

    ''' <summary>
    ''' For a card or TEF withdrawal not yet linked to sales, opens the card dialog. After a pick,
    ''' the value box is locked to the chosen total and `_bVda` is set. Cancelling returns False and
    ''' clears `_bVda`. A withdrawal of any other kind clears `_bVda`, and an entry changes nothing.
    ''' Errors are rethrown with this method's name so the caller's error box shows them.
    ''' </summary>
    Private Function SelVdaCartao() As Boolean
        Dim Cartao As New FormSangriaCartao
        Dim bRet As Boolean = True
        Dim bMostra As Boolean

        Try

            If rbSaida.Checked = True Then
                If EspecieComboBox.SelectedIndex = SEl.Cartao Then
                    Cartao._iTipo = MeioPagamento.Cartao
                    bMostra = Not _bVda
                ElseIf EspecieComboBox.SelectedIndex = SEl.Cartao_TEF Then
                    Cartao._iTipo = MeioPagamento.TEF
                    bMostra = Not _bVda
                Else
                    bMostra = False
                    _bVda = False
                End If
                If bMostra = True Then
                    ' The dialog reuses this form's open connection and is told which drawer user
                    ' it works for.
                    Cartao._oConexao = _oComando.Connection
                    Cartao._sCaixa = _drCaixa("COD_USUARIO_SISTEMA").ToString.Trim
                    Cartao.ShowDialog(Me)
                    ' `_bF9` False means the dialog closed with a selection rather than being
                    ' cancelled.
                    If Cartao._bF9 = False Then
                        ValorTextBox.Enabled = False
                        _sSql = Cartao._sSql
                        ValorTextBox.Text = Publicas.objAUX.FormatDec(Cartao._dValor, ProPublicas.iCasasVlr, True)
                        _bVda = True
                    Else
                        bRet = False
                        _bVda = False
                    End If
                End If
            End If
        Catch ex As Exception
            Throw New Exception("Erro SelVdaCartao" & vbNewLine & ex.Message)
        End Try
        Return bRet
    End Function

    Private Sub Sair()

        Try

            Me.Close()

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Shared Enter handler for the input controls. It picks the next field by the sender's
    ''' upper-cased name, so renaming a control stops its Enter handling. Enter on the due date
    ''' always confirms. Enter on the account combo or the history text confirms only when the
    ''' supplier fields are disabled.
    ''' </summary>
    Private Sub Enter_KeyDown(sender As Object, e As KeyEventArgs) _
     Handles VencimentoMaskedTextBox.KeyDown, TituloTextBox.KeyDown, ValorTextBox.KeyDown,
FabricanteTextBox.KeyDown, HistoricoTextBox.KeyDown, rbSaida.KeyDown,
PlanoContaComboBox.KeyDown, rbEntrada.KeyDown, EspecieComboBox.KeyDown

        Dim pForm As Almevik.Formsl001 = New Almevik.Formsl001
        Try
            If e.KeyValue = Keys.Enter Then
                Select Case CType(sender, Object).name.ToString.ToUpper
                    Case "VENCIMENTOMASKEDTEXTBOX"
                        Confirma()
                    Case "TITULOTEXTBOX"
                        VencimentoMaskedTextBox.Select()
                        VencimentoMaskedTextBox.SelectAll()
                    Case "FABRICANTETEXTBOX"
                        If FabricanteTextBox.Text.Trim <> String.Empty Then
                            ' The search dialog opens only when no supplier is chosen or the typed
                            ' text differs from the chosen supplier's trade name. Enter on an
                            ' unchanged name just moves to the bill number.
                            If _drFabricante Is Nothing OrElse (_drFabricante IsNot Nothing AndAlso _drFabricante("DSC_FANTASIA").ToString.Trim <> FabricanteTextBox.Text.Trim) Then

                                pForm.cOpcao = "F"c
                                pForm.pesquisaTextBox.Text = FabricanteTextBox.Text
                                pForm.ShowDialog(Me)
                                ' Both cancelling and a search with no result clear the text and
                                ' the selected row and keep focus here, so a half-typed name is
                                ' never kept.
                                If pForm.bSair = False Then
                                    _drFabricante = pForm.drPesquisa
                                    If _drFabricante IsNot Nothing Then
                                        FabricanteTextBox.Text = _drFabricante("DSC_FANTASIA").ToString.Trim
                                        TituloTextBox.Select()
                                    Else
                                        FabricanteTextBox.Text = String.Empty
                                        _drFabricante = Nothing
                                        FabricanteTextBox.Select()
                                    End If
                                Else
                                    FabricanteTextBox.Text = String.Empty
                                    _drFabricante = Nothing
                                    FabricanteTextBox.Select()
                                End If

                            Else
                                TituloTextBox.Select()
                            End If
                        Else
                            ' Blank supplier text drops any earlier pick, so `Confirma` saves no
                            ' supplier.
                            If _drFabricante IsNot Nothing Then
                                _drFabricante = Nothing

                            End If
                            TituloTextBox.Select()
                        End If
                    Case "HISTORICOTEXTBOX"

                        If HistoricoTextBox.Text.Trim <> String.Empty Then
                            If FabricanteTextBox.Enabled = True Then
                                FabricanteTextBox.Select()
                            Else
                                Confirma()
                            End If
                        Else
                            MessageBox.Show(Me, "Informe o Histórico .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            HistoricoTextBox.Select()
                        End If

                    Case "PLANOCONTACOMBOBOX"
                        If FabricanteTextBox.Enabled = True Then
                            FabricanteTextBox.Select()
                        Else
                            Confirma()
                        End If

                    Case "RBENTRADA"

                        ValorTextBox.Focus()
                        ValorTextBox.Select()
                    Case "RBSAIDA"
                        ' May open the card dialog. A locked value box means card sales were
                        ' picked, so focus skips to the account or history field. If the dialog
                        ' was cancelled, the key is marked handled and focus stays put.
                        If SelVdaCartao() = True Then
                            If ValorTextBox.Enabled = True Then
                                ValorTextBox.Focus()
                                ValorTextBox.Select()
                            Else
                                If PlanoContaComboBox.Enabled = True Then
                                    PlanoContaComboBox.Select()
                                Else
                                    HistoricoTextBox.Select()
                                End If
                            End If
                        Else
                            e.Handled = True
                        End If
                    Case "VALORTEXTBOX"
                        ' A cancelled card dialog leaves focus in the value box.
                        If SelVdaCartao() = True Then
                            If PlanoContaComboBox.Enabled = True Then
                                PlanoContaComboBox.Select()
                            Else
                                HistoricoTextBox.Select()
                            End If
                        End If
                    Case "ESPECIECOMBOBOX"
                        ' The key is marked handled so the combo does no Enter processing of its
                        ' own.
                        Auxiliar.TabWindows()
                        e.Handled = True
                End Select

            End If


        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Enter_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


    Private Sub FormCartao_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown

        Try
            Select Case e.KeyValue
                ' Escape behaves like F9 and closes the form without confirming.
                Case Keys.F9, Keys.Escape
                    F9Button_Click(sender, New EventArgs)
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormCartao_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub
    Private Sub ValorTextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles ValorTextBox.KeyPress
        Try
            ' Keystrokes go to `FormatVal.Valor` together with the configured number of value
            ' decimals.
            FormatVal.Valor(e, sender, False, ProPublicas.iCasasVlr)

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ValorTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Runs when focus leaves the kind combo. A kind the drawer does not accept shows a message and
    ''' returns focus through `BeginInvoke`, which moves focus only after the current focus change
    ''' ends. Card kinds may cancel an earlier card choice and open the card dialog. Other kinds
    ''' reset to an editable entry. The account list is then reloaded.
    ''' </summary>
    Private Sub EspecieComboBox_Validated(sender As Object, e As EventArgs) Handles EspecieComboBox.Validated
        Dim Cartao As New FormSangriaCartao
        Dim bRet As Boolean = False
        Try
            If Not VerificaEspecie() Then
                MessageBox.Show(Me, "Este Caixa Não Utiliza Esta Espécie de Moeda !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                BeginInvoke(New MethodInvoker(AddressOf EspecieComboBox.Select))
            Else
                ' Leaving toward F9 means the user is closing, so no dialogs or reloads happen.
                If F9Button.Focused Then Exit Sub

                Select Case EspecieComboBox.SelectedIndex
                    Case SEl.Cartao, SEl.Cartao_TEF

                        ' A blank or zero value means no earlier card operation is pending.
                        ' Otherwise the user must agree to discard it, which clears the value, the
                        ' SQL and `_bVda`.
                        If ValorTextBox.Text = String.Empty OrElse (Publicas.objAUX.TestNumero(ValorTextBox.Text) AndAlso Convert.ToDecimal(ValorTextBox.Text) = 0) Then
                            bRet = True
                        ElseIf MessageBox.Show(Me, "Cancela Operação Anterior?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                            ValorTextBox.Text = String.Empty
                            _sSql = String.Empty
                            _bVda = False
                            bRet = True
                        Else
                            bRet = False
                        End If

                        If bRet = True Then
                            ' The dialog opens only when the withdrawal button is checked and
                            ' focused. Otherwise focus goes to the entry button.
                            If rbSaida.Checked = True AndAlso rbSaida.Focused = True Then

                                Cartao._oConexao = _oComando.Connection
                                Cartao._sCaixa = _drCaixa("COD_USUARIO_SISTEMA").ToString.Trim
                                ' Index 2 is `SEl.Cartao`; any other card index here is TEF.
                                If EspecieComboBox.SelectedIndex = 2 Then
                                    Cartao._iTipo = MeioPagamento.Cartao
                                Else
                                    Cartao._iTipo = MeioPagamento.TEF
                                End If
                                Cartao.ShowDialog(Me)
                                If Cartao._bF9 = False Then
                                    ValorTextBox.Enabled = False
                                    _sSql = Cartao._sSql
                                    ValorTextBox.Text = Publicas.objAUX.FormatDec(Cartao._dValor, ProPublicas.iCasasVlr, True)
                                    _bVda = True

                                Else
                                    ' A cancelled dialog sends focus back to the kind combo and
                                    ' skips the account reload below.
                                    BeginInvoke(New MethodInvoker(AddressOf EspecieComboBox.Select))
                                    Return
                                End If
                            Else

                                rbEntrada.Focus()
                                rbEntrada.Select()
                            End If
                        End If
                    Case Else
                        ' Non-card kinds always restart as an entry with an editable value.
                        ' Setting `Checked` in code does not raise `Click`, so `rbEntrada_Click`
                        ' does not run for this change.
                        rbEntrada.Checked = True
                        rbSaida.Checked = False
                        rbEntrada.Enabled = True
                        ValorTextBox.Enabled = True
                        _sSql = String.Empty
                End Select
                If EspecieComboBox.Enabled = True Then
                    CarregaCombo()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro EspecieComboBox_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Normalizes the value when focus leaves. Blank or negative text becomes a formatted zero.
    ''' Otherwise the value is formatted and then checked, for withdrawals only, against the kind
    ''' balance. Any value that passes that point is checked against the drawer limit. Each
    ''' rejection resets the value to zero and, through `BeginInvoke`, returns focus after the focus
    ''' change ends.
    ''' </summary>
    Private Sub ValorTextBox_Validated(sender As Object, e As EventArgs) Handles ValorTextBox.Validated

        Try
            If ValorTextBox.Text = String.Empty OrElse Convert.ToDecimal(ValorTextBox.Text) < 0 Then
                ValorTextBox.Text = Publicas.objAUX.FormatDec(0, ProPublicas.iCasasVlr, True)
                BeginInvoke(New MethodInvoker(AddressOf ValorTextBox.Select))
            Else
                ValorTextBox.Text = Publicas.objAUX.FormatDec(ValorTextBox.Text.Trim, ProPublicas.iCasasVlr, True)
                If rbSaida.Checked = True AndAlso VerificaValor(Convert.ToDecimal(ValorTextBox.Text)) = False Then
                    MessageBox.Show(Me, "Valor de Retirada Inválido, Saldo Insuficiente !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    ValorTextBox.Text = Publicas.objAUX.FormatDec(0, ProPublicas.iCasasVlr, True)

                    BeginInvoke(New MethodInvoker(AddressOf ValorTextBox.Select))
                ElseIf _drCaixa("VLR_LIMITE_SANGRIA") > 0 AndAlso _drCaixa("VLR_LIMITE_SANGRIA") < Convert.ToDecimal(ValorTextBox.Text) Then
                    MessageBox.Show(Me, "Valor Informado Supera o Limite !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    ValorTextBox.Text = Publicas.objAUX.FormatDec(0, ProPublicas.iCasasVlr, True)
                    BeginInvoke(New MethodInvoker(AddressOf ValorTextBox.Select))
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ValorTextBox_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
