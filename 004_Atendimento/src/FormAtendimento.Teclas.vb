' Drives keyboard data entry on the service form. Enter_KeyDown is shared by seven text boxes and
' branches on the sender's name, moving the user from sale number to seller, product, quantity,
' price and discount, and finally to a whole-order discount. It validates each value and hands off
' to helpers such as PreencheProduto, VerificaGrid and ConfirmaOrcamento. The branches share form
' state: _drProd (filled by the product search and read by the quantity and item-discount steps),
' _drVendedor, _oComandoLocal and the item grid. FormAtend_KeyDown maps function keys to their
' button handlers and opens a sale-data dialog on Alt+M, and NroVendaTextBox_KeyPress limits the
' sale number to digits.
Imports Conexao
Imports Auxiliares
Imports Auxiliares.Publicas
Imports Almevik

Partial Public Class FormAtendimento
    Inherits System.Windows.Forms.Form

#Region "DECLARAÇÕES"

#End Region

#Region "EVENTOS"
    ''' <summary>
    ''' One handler serves all seven boxes and picks its branch by comparing the upper-cased control
    ''' name to fixed literals, so a renamed control no longer reaches its branch. Any exception in
    ''' a branch is shown in a message box titled with this method's name and is not rethrown.
    ''' </summary>
    Private Sub Enter_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles QtdTextBox.KeyDown, ValorTextBox.KeyDown, PerDescTextBox.KeyDown, PerDescTotTextBox.KeyDown, NroVendaTextBox.KeyDown, ProdutoTextBox.KeyDown, VendedorTextBox.KeyDown
        Dim dValor As Decimal = 0
        Dim dVlrTot As Decimal = 0
        Dim dVlrFin As Decimal = 0
        Dim dDescValor As Decimal = 0
        Dim dDesconto As Decimal = 0
        Dim dLimite As Decimal = 0
        Dim dLimDigitado As Decimal = 0
        Dim dTotal As Decimal = 0
        Dim dQtdGrid As Decimal = 0
        Dim bAutoriza As Boolean = False
        Dim bAutorizaDesc As Boolean = False
        Dim sNroVenda As New String(CType(String.Empty, Char()))
        Dim dtOrcamento As New DataTable
        Dim dtDescVendedor As New DataTable
        Dim dtTeste As New DataTable
        Dim dtDescAutoriza As New DataTable
        Dim bFecha As Boolean = False
        Dim msg As New SMessages
        Dim row As DataRow
        Dim _row As DataRow
        Dim _oCommand As New GenericCommand
        Dim rowsDescVendedor As DataRow()

        Try
            ' Only Enter is handled here; every other key passes through to the control's default
            ' behavior.
            If e.KeyCode = Keys.Enter Then
                Select Case sender.name.toupper
                    Case "QTDTEXTBOX"
                        ' With no product loaded, the quantity is ignored and focus goes back to
                        ' the product box.
                        If Not _drProd Is Nothing Then
                            ' A non-numeric or non-positive quantity is replaced by 1, formatted
                            ' with ProPublicas.iCasasQtd decimal places. For example, "abc" or
                            ' "-2" both become 1.
                            If Not objAUX.TestNumero(QtdTextBox.Text) Then
                                QtdTextBox.Text = objAUX.FormatDec(1, ProPublicas.iCasasQtd, True)
                            End If

                            If Convert.ToDecimal(QtdTextBox.Text) <= 0 Then
                                QtdTextBox.Text = objAUX.FormatDec(1, ProPublicas.iCasasQtd, True)
                            End If

                            ' The stock check runs only for quantities above 1 and covers the
                            ' total for this product, including what is already in the grid. For
                            ' example, typing 3 with 2 already listed checks 5.
                            If Convert.ToDecimal(QtdTextBox.Text) > 1 Then
                                'busca na tela do grid quandidade pre existente
                                dQtdGrid = FuncoesClass.VerificaQtdProd(ProdutoDataGridView, _drProd.Item("COD_PRODUTO"))

                                If _bSemEstoque OrElse _drProd.Item("FLAG_CONTROLE").ToString.Trim = "S" Then
                                    ' If the stock check fails, focus stays on the quantity and
                                    ' nothing further happens for this Enter.
                                    If Not FuncoesClass.VerificaEstoque(CDec(QtdTextBox.Text + dQtdGrid), ProPublicas.sUser, NroVendaTextBox.Text.Trim, _drProd, _oComandoLocal, False, _bSemEstPsi, _bAutori) Then
                                        QtdTextBox.Focus()
                                        QtdTextBox.SelectAll()
                                        Exit Sub
                                    End If
                                End If
                            End If

                            ' VerificaValor gets the F8 flag, whether price changes are allowed
                            ' ("S"/"N"), the seller's ID_ALTERA_VALORES and whether the price is
                            ' zero. When it returns True, the price box is enabled and focused so
                            ' the user can type a price, which Valor() then handles.
                            If FuncoesClass.VerificaValor(_bF8, If(_bAlteracaoValor, "S", "N"), _drVendedor.Item("ID_ALTERA_VALORES").ToString.ToUpper, Convert.ToDecimal(ValorTextBox.Text) = 0) Then
                                If Not ValorTextBox.Enabled Then
                                    ValorTextBox.Enabled = True
                                End If
                                ValorTextBox.Select()
                                ValorTextBox.SelectAll()
                            Else
                                ' A zero price that may not be edited here is rejected, and the
                                ' user is sent back to choose a product.
                                If Convert.ToDecimal(ValorTextBox.Text) = 0 Then
                                    MessageBox.Show(Me, "Valor Inválido !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    ProdutoTextBox.Select()
                                    ProdutoTextBox.SelectAll()
                                Else
                                    ' If item discounts are allowed, the flow goes to the discount
                                    ' box. Otherwise the price is checked again and the item is
                                    ' added through PreencheProduto, with focus left on the
                                    ' product box for the next item.
                                    If PerDescTextBox.Enabled Then
                                        PerDescTextBox.Focus()
                                        PerDescTextBox.SelectAll()
                                    Else
                                        If Not IsNumeric(ValorTextBox.Text) OrElse Convert.ToDecimal(ValorTextBox.Text) <= 0 Then
                                            MessageBox.Show(Me, "Valor Inválido !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                            QtdTextBox.SelectAll()
                                            QtdTextBox.Select()
                                        Else
                                            ProdutoTextBox.Select()
                                            ProdutoTextBox.SelectAll()
                                            PreencheProduto()
                                        End If
                                    End If
                                End If
                            End If
                        Else
                            ProdutoTextBox.Select()
                            ProdutoTextBox.SelectAll()
                        End If
                    Case "NROVENDATEXTBOX"
                        ' bFecha starts True, meaning no existing budget was found. It becomes
                        ' False only when the lookup returns a row. It then tells
                        ' IniciaTelaOrcamento which mode to use and decides whether a new budget
                        ' record is inserted.
                        bFecha = True
                        If Trim(NroVendaTextBox.Text) = String.Empty Then
                            NroVendaTextBox.Select()
                        Else
                            ' Left-pads with zeros to 7 characters, so "45" becomes "0000045"
                            ' before the search.
                            NroVendaTextBox.Text = objSTR.PadL(Trim(NroVendaTextBox.Text), 7, "0"c)

                            sNroVenda = Trim(NroVendaTextBox.Text)
                            ' Looks up the budget by store, number and the company's billing date,
                            ' converted through _oData.DToS.
                            _oComandoLocal.CommandText = ComandoClass.PesquisaOrcamento(ProPublicas.sCodLoja, String.Empty, String.Empty, sNroVenda, _oData.DToS(CDate(Auxiliares.Publicas.drEmpresa("DTA_FATURAMENTO"))), False, String.Empty, True, True)

                            ' A failed read or an empty result keeps bFecha True, so the number is
                            ' treated as a new budget.
                            If _oAdo.GenericReadSql(dtOrcamento, _oComandoLocal, "TB_ORCAMENTO", Nothing, True) Then
                                If dtOrcamento.Rows.Count > 0 Then
                                    bFecha = False

                                    ' Only statuses V, O and A are loaded into the screen by
                                    ' PreencheF3. Any other status shows FuncoesClass.Mensagem and
                                    ' returns focus to the number before the fields are activated.
                                    If dtOrcamento.Rows(0)("STS_ORCAMENTO").ToString.ToUpper = "V" OrElse
                                       dtOrcamento.Rows(0)("STS_ORCAMENTO").ToString.ToUpper = "O" OrElse
                                       dtOrcamento.Rows(0)("STS_ORCAMENTO").ToString.ToUpper = "A" Then
                                        If Not PreencheF3(dtOrcamento.Rows(0)) Then
                                            MessageBox.Show(Me, "Erro ao Carregar Orçamento .", "Erro PesquisaOrcamento", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                            Sair()
                                            Exit Sub
                                        End If
                                    Else
                                        FuncoesClass.Mensagem(dtOrcamento.Rows(0).Item("STS_ORCAMENTO"), sNroVenda, False)
                                        NroVendaTextBox.Select()
                                        Exit Sub
                                    End If
                                End If
                            End If
                            AtivaCampos(True)
                            IniciaTelaOrcamento(bFecha)

                            If bFecha = True Then
                                ' A new budget is inserted with the seller's system user code,
                                ' type "U" and the date shown in DataLabel. If the insert fails,
                                ' _bFecha is set and the form leaves through Sair.
                                If Not FuncoesClass.InsertOrcamento(Trim(NroVendaTextBox.Text), _oData.CToST(DataLabel.Text), _drVendedor.Item("COD_USUARIO_SISTEMA").ToString.Trim, "U", _oComandoLocal, _strOrcamento, String.Empty, False) Then
                                    _bFecha = True
                                    Sair()
                                End If
                            End If
                        End If

                        ' Also runs when the number was empty, so focus moves to the seller box if
                        ' enabled, otherwise to the product box.
                        If VendedorTextBox.Enabled Then
                            VendedorTextBox.Select()
                            VendedorTextBox.SelectAll()
                        ElseIf ProdutoTextBox.Enabled Then
                            ProdutoTextBox.Select()
                            ProdutoTextBox.SelectAll()
                        End If
                    Case "PERDESCTEXTBOX"
                        ' The typed percentage is normalized to 2 decimals before it is read back
                        ' as a Decimal.
                        PerDescTextBox.Text = objAUX.FormatDec(PerDescTextBox.Text, 2, True)
                        dDesconto = PerDescTextBox.Text

                        ' A positive item discount needs a selected product; a zero discount skips
                        ' this check.
                        If dDesconto > 0 Then
                            If _drProd Is Nothing OrElse ProdutoTextBox.Text.Trim = String.Empty Then
                                MessageBox.Show(Me, "Selecione Um Produto!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                                ProdutoTextBox.Text = String.Empty
                                ProdutoTextBox.Select()
                                Exit Sub
                            End If
                        End If

                        ' Loads the seller's per-product-line limits. The first row matching the
                        ' product's line supplies PER_LIMITADOR; with no match, the limit stays 0.
                        dtDescVendedor = FuncoesClass.DadosVendedor(Me, _drVendedor.Item("COD_USUARIO_SISTEMA"), ProPublicas.sCodLoja)

                        _dDescEcf = 0

                        rowsDescVendedor = Nothing
                        dLimite = 0

                        rowsDescVendedor = dtDescVendedor.Select("COD_LINHA_PRODUTO = '" & _drProd.Item("COD_LINHA_PRODUTO").ToString & "'")
                        If rowsDescVendedor IsNot Nothing Then
                            If rowsDescVendedor.Length > 0 Then
                                dLimite = rowsDescVendedor(0).Item("PER_LIMITADOR")
                            End If
                        End If

                        ' PermiteDesconto decides whether the percentage is allowed for this
                        ' product, seller and customer (TorneRia.publica.oCliDataRow) against
                        ' dLimite. Afterwards the box is rewritten from dDesconto.
                        bAutoriza = FuncoesClass.PermiteDesconto(Me, _drProd, _drVendedor, TorneRia.publica.oCliDataRow, _oComandoLocal,
                                                    NroVendaTextBox.Text.Trim, False, String.Empty, dDesconto, dLimite, True)

                        PerDescTextBox.Text = objAUX.FormatDec(dDesconto, 2, True)

                        dDesconto = 0

                        ' An allowed discount adds the item through PreencheProduto once the price
                        ' is confirmed positive. A refused one leaves focus on the discount box.
                        If bAutoriza Then
                            If Not IsNumeric(ValorTextBox.Text) OrElse Convert.ToDecimal(ValorTextBox.Text) <= 0 Then
                                MessageBox.Show(Me, "Valor Inválido !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                PerDescTextBox.SelectAll()
                                PerDescTextBox.Select()
                            Else
                                PerDescTextBox.Focus()
                                PerDescTextBox.SelectAll()
                                PreencheProduto()
                            End If
                        Else
                            PerDescTextBox.Focus()
                            PerDescTextBox.SelectAll()
                        End If
                    Case "PERDESCTOTTEXTBOX"
                        PerDescTotTextBox.Text = objAUX.FormatDec(PerDescTotTextBox.Text, 2, True)
                        dDesconto = PerDescTotTextBox.Text
                        bAutorizaDesc = False

                        row = Nothing

                        ' A positive whole-order discount first saves the grid into _dgvBkp, then
                        ' prepares dtTeste through MontaDtProd before any row is changed.
                        If dDesconto > 0 Then
                            FuncoesClass.Backup(_dgvBkp, ProdutoDataGridView)
                            FuncoesClass.MontaDtProd(dtTeste)
                            If _drVendedor IsNot Nothing Then
                                ' A null LIM_DESC_DIGITADO leaves the seller's own limit at 0, so
                                ' any positive order discount goes to authorization.
                                If _drVendedor.Item("LIM_DESC_DIGITADO") IsNot DBNull.Value Then
                                    dLimDigitado = CDec(_drVendedor.Item("LIM_DESC_DIGITADO"))
                                End If
                            End If

                            dtDescVendedor = FuncoesClass.DadosVendedor(Me, _drVendedor.Item("COD_USUARIO_SISTEMA"), ProPublicas.sCodLoja)

                            ' Above the seller's limit, AutorizaDesconto is asked for approval.
                            ' When it succeeds, row holds the approving user. That user's line
                            ' limits (dtDescAutoriza) then replace the seller's, and row replaces
                            ' _drVendedor in the per-item permission call.
                            If dDesconto > dLimDigitado Then
                                _oCommand.Connection = _oComandoLocal.Connection

                                row = Nothing
                                If FuncoesClass.AutorizaDesconto(Me, dDesconto, True, _oCommand, NroVendaTextBox.Text.Trim, _drVendedor.Item("COD_USUARIO_SISTEMA"), True, String.Empty, row, False, False) Then
                                    dtDescAutoriza = FuncoesClass.DadosVendedor(Me, row.Item("COD_USUARIO_SISTEMA"), ProPublicas.sCodLoja)
                                End If
                            End If

                            _dDescEcf = 0

                            ' The percentage is re-read from the box for each grid row, so every
                            ' item starts from the value the user typed.
                            For i As Integer = 0 To ProdutoDataGridView.Rows.Count - 1
                                rowsDescVendedor = Nothing
                                dLimite = 0
                                dDesconto = PerDescTotTextBox.Text

                                ' Rows whose column 14 is zero are skipped. The same column is
                                ' later used as the multiplier when the discount base is summed.
                                If Not ProdutoDataGridView.Rows(i).Cells(14).Value = 0 Then
                                    If dtDescAutoriza.Rows.Count = 0 Then
                                        rowsDescVendedor = dtDescVendedor.Select("COD_LINHA_PRODUTO = '" & ProdutoDataGridView.Rows(i).Cells(63).Value & "'")
                                    Else
                                        rowsDescVendedor = dtDescAutoriza.Select("COD_LINHA_PRODUTO = '" & ProdutoDataGridView.Rows(i).Cells(63).Value & "'")
                                    End If

                                    If rowsDescVendedor IsNot Nothing Then
                                        If rowsDescVendedor.Length > 0 Then
                                            dLimite = rowsDescVendedor(0).Item("PER_LIMITADOR")
                                        End If
                                    End If
                                    ' Cells 2, 3, 58, 59, 55 and 56 are copied into a one-row
                                    ' table, so PermiteDesconto gets a DataRow just as it does for
                                    ' a single product.
                                    dtTeste.Rows.Clear()
                                    With ProdutoDataGridView.Rows(i)
                                        dtTeste.Rows.Add(.Cells(2).Value, .Cells(3).Value, _
                                                         .Cells(58).Value, .Cells(59).Value, .Cells(55).Value, .Cells(56).Value)
                                    End With

                                    _row = dtTeste.Rows(0)

                                    If Not row Is Nothing Then
                                        bAutoriza = FuncoesClass.PermiteDesconto(Me, _row, row, TorneRia.publica.oCliDataRow, _oComandoLocal, NroVendaTextBox.Text.Trim,
                                                                     True, String.Empty, dDesconto, 0, True)
                                    Else
                                        bAutoriza = FuncoesClass.PermiteDesconto(Me, _row, _drVendedor, TorneRia.publica.oCliDataRow, _oComandoLocal, NroVendaTextBox.Text.Trim,
                                                               True, String.Empty, dDesconto, 0, True)
                                    End If

                                    ' When dDesconto is still positive after the permission call,
                                    ' DescontoMargem runs and its result replaces bAutoriza for
                                    ' this row.
                                    If dDesconto > 0 Then
                                        bAutoriza = FuncoesClass.DescontoMargem(Me, False, _oComandoLocal, NroVendaTextBox.Text.Trim, dDesconto, _bDescCusto, _dDescMargem, _sDescLinha, ProdutoDataGridView.Rows(i))
                                    End If

                                    ' bAutorizaDesc becomes True as soon as any single row is
                                    ' authorized, and it then decides whether the order discount
                                    ' is confirmed.
                                    If bAutoriza AndAlso Not bAutorizaDesc Then
                                        bAutorizaDesc = True
                                    End If

                                    If bAutoriza Then
                                        ' DescontoVda applies the discount to the grid row.
                                        ' dDescValor is passed in here and afterwards read as the
                                        ' total discount value.
                                        FuncoesClass.DescontoVda(dDesconto, False, ProdutoDataGridView.Rows(i), _strRetornoDesc, False, True, TorneRia.publica.oCliDataRow, dDescValor, dLimDigitado, dLimite, False, 0, 0)
                                    End If
                                End If
                            Next

                            ' Recalculates the grid totals, telling VerificaGrid whether the
                            ' budget carries a trade-in value (dVLR_TROCA).
                            VerificaGrid(False, False, _strOrcamento.dVLR_TROCA <> 0)

                            ' The base for the percentage depends on FLG_SOBRE_DESCONTO. With "S",
                            ' it sums (col12 − col27 − col28 − col29) × col14 over rows whose
                            ' column 7 is not "T". Otherwise it uses the total shown in
                            ' TotalVlrLabel.
                            If Auxiliares.Publicas.drEmpresa("FLG_SOBRE_DESCONTO") = "S" Then
                                dVlrFin = 0
                                For i As Integer = 0 To ProdutoDataGridView.RowCount - 1
                                    With ProdutoDataGridView.Rows(i)
                                        If .Cells(7).Value <> "T" AndAlso .Cells(7).Value <> "T" Then
                                            dVlrTot = .Cells(12).Value - .Cells(27).Value - .Cells(28).Value - .Cells(29).Value
                                            dVlrFin = dVlrFin + (dVlrTot * .Cells(14).Value)
                                        End If
                                    End With
                                Next
                            Else
                                dVlrFin = Convert.ToDecimal(TotalVlrLabel.Text)
                            End If

                            ' The effective percentage is recomputed from the money discount: 15
                            ' off a base of 300 gives 15×100/300 = 5, rounded to 4 and then 2
                            ' places, so 5.00.
                            If dDescValor > 0 Then
                                dValor = dDescValor * 100
                                dValor = dValor / dVlrFin
                                PerDescTotTextBox.Text = objAUX.FormatDec(objAUX.FormatDec(dValor, 4, False), 2, False)
                            Else
                                PerDescTotTextBox.Text = objAUX.FormatDec(0, 2, True)
                            End If

                            dTotal = Convert.ToDecimal(TotalFinalLabel.Text)
                            LiquidoLabel.Text = objAUX.FormatDec(dTotal, 2, True)
                            VlrDescTLabel.Text = objAUX.FormatDec(dDescValor, 2, True)
                        Else
                            ' A zero order discount counts as authorized. It clears columns 25 and
                            ' 28 on every row whose column 7 is not "T".
                            bAutoriza = True
                            bAutorizaDesc = True

                            For i As Integer = 0 To ProdutoDataGridView.Rows.Count - 1
                                If ProdutoDataGridView.Rows(i).Cells(7).Value <> "T" Then
                                    ProdutoDataGridView.Rows(i).Cells(25).Value = 0
                                    ProdutoDataGridView.Rows(i).Cells(28).Value = 0
                                End If
                            Next

                            dTotal = Convert.ToDecimal(TotalFinalLabel.Text)
                            LiquidoLabel.Text = objAUX.FormatDec(dTotal, 2, True)
                            VlrDescTLabel.Text = objAUX.FormatDec(dDescValor, 2, True)
                        End If

                        ' If nothing was authorized, the box resets to 0 and keeps focus.
                        ' Otherwise it is locked and the budget is confirmed with the value shown
                        ' in TotalFinalLabel.
                        If Not bAutorizaDesc Then
                            PerDescTotTextBox.Text = objAUX.FormatDec(0, 2, True)
                            PerDescTotTextBox.Focus()
                            PerDescTotTextBox.SelectAll()
                        Else
                            PerDescTotTextBox.Enabled = False
                            dTotal = Convert.ToDecimal(TotalFinalLabel.Text)
                            LiquidoLabel.Text = objAUX.FormatDec(dTotal, 2, True)
                            ConfirmaOrcamento(dTotal, False)
                        End If
                    Case "PRODUTOTEXTBOX"
                        ' The barcode structure and product image are cleared before the search,
                        ' which fills _drProd, _drPromocao and _strBarra.
                        _strBarra = Nothing
                        DisplayImagemProduto("")

                        If FuncoesClass.PesquisaProduto(Trim(ProdutoTextBox.Text), False,
                                 _drProd, _drPromocao, False, _oComandoLocal, _strBarra, False, True, _bTecnica, "") Then
                            ' A found product resets _bAutori and the item discount to 0. If
                            ' FLAG_ENDERECO is "S" and a location text exists, that location is
                            ' shown with the description before PreencheTela runs.
                            _bAutori = False
                            PerDescTextBox.Text = objAUX.FormatDec("0", 2, True)
                            If _drProd IsNot Nothing AndAlso _drProd.Item("FLAG_ENDERECO").ToString = "S" AndAlso _drProd.Item("DSC_ENDERECO_PRODUTO").ToString <> String.Empty Then
                                MessageBox.Show(Me, _drProd.Item("DSC_ENDERECO_PRODUTO").ToString & vbNewLine & _drProd.Item("DSC_PRODUTO").ToString, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If

                            DisplayImagemProduto(_drProd.Item("COD_PRODUTO").ToString)

                            PreencheTela()
                        Else
                            If ProdutoTextBox.Text.Trim <> String.Empty Then
                                ' When the search fails, an all-digit entry of 8, 12, 13 or 14
                                ' characters is cleared so the next entry starts from an empty
                                ' box. Any other text is kept for correction.
                                If objAUX.TestNumeroInt64(ProdutoTextBox.Text.Trim) Then
                                    Select Case ProdutoTextBox.Text.Length
                                        Case 8, 12, 13, 14
                                            ProdutoTextBox.Text = String.Empty
                                    End Select
                                End If
                            End If
                            ProdutoTextBox.Select()
                        End If
                    Case "VALORTEXTBOX"
                        Valor()
                    Case "VENDEDORTEXTBOX"
                        ' Enter on the seller box only enables the product box and moves focus to
                        ' it; the following check is always True at this point.
                        ProdutoTextBox.Enabled = True
                        If ProdutoTextBox.Enabled Then
                            ProdutoTextBox.Select()
                            ProdutoTextBox.SelectAll()
                        End If
                End Select
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Enter_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


    ''' <summary>
    ''' Maps raw key codes to actions: 18 is Alt, 27 is Esc, and 113–123 are F2–F12. Each function
    ''' key runs its button's Click handler and clears _bAlt, so _bAlt stays set only while Alt was
    ''' the last key pressed.
    ''' </summary>
    Private Sub FormAtend_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Dim oForm As FormDadosVda = Nothing

        Try
            Select Case e.KeyCode
                Case 18 'Alt
                    _bAlt = True
                Case 27 'Esc 
                    ' Esc works only while the sale-number box is disabled. It closes the current
                    ' budget screen and restarts it through IniciaTelaOrcamento(False).
                    If Not NroVendaTextBox.Enabled Then
                        EncerraTelaOrcamento(False, True)

                        IniciaTelaOrcamento(False)
                    End If
                Case 113 'F2
                    F2Button_Click(sender, New System.EventArgs)
                    _bAlt = False
                Case 114 'F3
                    F3Button_Click(sender, New System.EventArgs)
                    _bAlt = False
                Case 115 'F4
                    F4Button_Click(sender, New System.EventArgs)
                    _bAlt = False
                Case 116 'F5
                    F5Button_Click(sender, New System.EventArgs)
                    _bAlt = False
                Case 117 'F6
                    ' F6 and F12 act only when the grid has items. F10 also requires _bF10 and an
                    ' enabled button, and F11 requires an enabled button.
                    If ProdutoDataGridView.Rows.Count > 0 Then
                        F6Button_Click(sender, New System.EventArgs)
                    End If
                    _bAlt = False
                Case 118 'F7
                    F7Button_Click(sender, New System.EventArgs)
                    _bAlt = False
                Case 119 'F8
                    F8Button_Click(sender, New System.EventArgs)
                    _bAlt = False
                Case 120 'F9
                    F9Button_Click(sender, New System.EventArgs)
                    _bAlt = False
                Case 121 'F10
                    If F10Button.Enabled AndAlso _bF10 Then
                        F10Button_Click(sender, New System.EventArgs)
                    End If
                    _bAlt = False
                Case 122 'F11
                    If F11Button.Enabled Then
                        F11Button_Click(sender, New System.EventArgs)
                    End If

                    _bAlt = False
                Case 123 'F12
                    If ProdutoDataGridView.Rows.Count > 0 Then
                        F12Button.Select()
                        F12Button_Click(sender, New System.EventArgs)
                    End If
                    _bAlt = False
                ' Alt+M, with Alt as the only modifier, opens FormDadosVda modally with the sale
                ' number and this form's grid. The dialog is disposed once it closes, and _bAlt is
                ' left as it was.
                Case System.Windows.Forms.Keys.M
                    If System.Windows.Forms.Control.ModifierKeys = System.Windows.Forms.Keys.Alt Then
                        If ProdutoDataGridView.RowCount > 0 Then
                            oForm = New FormDadosVda
                            oForm._sNroVda = NroVendaTextBox.Text
                            oForm._ProdGrid = ProdutoDataGridView
                            oForm.ShowDialog(Me)
                            oForm.Dispose()
                        End If
                    End If
                Case Else
                    _bAlt = False
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormAtend_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


    ''' <summary>
    ''' Rejects every typed character except digits and control keys such as Backspace, so the
    ''' number can be zero-padded on Enter.
    ''' </summary>
    Private Sub NroVendaTextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles NroVendaTextBox.KeyPress
        Try
            If Not Char.IsDigit(e.KeyChar) AndAlso Not Char.IsControl(e.KeyChar) Then
                e.Handled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro NroVendaTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
#End Region
End Class
