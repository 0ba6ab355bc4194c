' Handles the Enter key for six fields of the checkout form and walks the operator through order
' number, seller, product, quantity, price and discount. A form-level flag, _bPopKeyAll, blocks a
' second keystroke from being handled while one is still running, and the Finally block clears it.
' The sender's name picks the branch. Each branch checks its field and calls the form's helpers to
' load or create the order, look up the product, check stock, match the quantity authorized in
' _strPbmAut or apply the discount limits. It then moves focus to the next field or keeps it on
' the field that failed.
Imports System.IO.Ports

Imports Conexao
Imports Conexao.Util

Imports TorneRia
Imports Auxiliares.Publicas

Imports Identificacao
Imports Almevik.ProPublicas
Imports Boleto

Partial Public Class FormCheckOut
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' One handler is shared by all six boxes, so every branch below must work out which control
    ''' raised the event from sender rather than assume one.
    ''' </summary>
    Private Sub Enter_KeyDown(sender As Object, e As KeyEventArgs) Handles _
        NroVendaTextBox.KeyDown,
            ProdutoTextBox.KeyDown,
            QtdTextBox.KeyDown,
            ValorTextBox.KeyDown,
            PerDescTextBox.KeyDown,
            VendedorTextBox.KeyDown

        ' While another keystroke is still being handled, the event is only pumped and dropped.
        ' This exit sits before the Try, so it leaves the flag set for the running call to clear.
        If _bPopKeyAll Then
            Application.DoEvents()
            Exit Sub
        End If

        Dim decDesc As Decimal = 0
        Dim decPoderDesconto As Decimal = 0

        Dim bNovo As Boolean
        Dim bLogErro As Boolean

        Dim sNumeroForn As String = New String(Microsoft.VisualBasic.Constants.vbNullString)
        Dim sErro As String = New String(Microsoft.VisualBasic.Constants.vbNullString)
        Dim Carac As String = New String(Microsoft.VisualBasic.Constants.vbNullString)
        Dim sAutoriza As String = New String(Microsoft.VisualBasic.Constants.vbNullString)
        Dim sUf As String = New String(Microsoft.VisualBasic.Constants.vbNullString)

        Dim dt As New DataTable
        Dim dtRecup As New DataTable
        Dim oMsg As New Auxiliares.SMessages

        Dim bUsaEcf As Boolean
        Dim bOk As Boolean
        Dim bDevolucao As Boolean
        Dim sSql As String = String.Empty

        ' The flag is raised before any work. Every Exit Sub and Return inside the Try still
        ' passes through Finally, so the flag is lowered on each way out.
        _bPopKeyAll = True

        Try
            If e.KeyCode = Keys.Enter Then

                ' Carac becomes "S" only in value-alteration mode. It is passed to VerificaValor
                ' below to decide whether the price field must be edited.
                If _bAlteracaoValor Then
                    Carac = "S"
                End If

                ' sender is typed Object, so Name is resolved late-bound. Upper-casing lets the
                ' Case labels match no matter how the control was named.
                Select Case sender.name.ToUpper

                    Case "QTDTEXTBOX"

                        ' A quantity is meaningless without a looked-up product, so focus goes
                        ' back to the product field.
                        If _drProd Is Nothing Then

                            ProdutoTextBox.Focus()
                            ProdutoTextBox.Select()
                            ProdutoTextBox.SelectAll()
                            Exit Sub

                        End If

                        If Not objAUX.TestNumero(QtdTextBox.Text) Then  'testa se digitaram somente numeros

                            ' Non-numeric input is replaced with a quantity of 1, formatted to the
                            ' configured number of quantity decimals, before any later check reads
                            ' it.
                            QtdTextBox.Text = objAUX.FormatDec(1, Almevik.ProPublicas.iCasasQtd, True)

                        End If
                        '***********************Verifica se o produto é de um Orçamento
                        If Not _strPbmAut.sCodPbm Is Nothing Then

                            ' The authorized-quantity match runs only when an authorization code
                            ' is present, _sInfProd is "S" and the code is one of the five kinds
                            ' handled below.
                            If _sInfProd = "S" Then

                                If _strPbmAut.sCodPbm = "E" Or _strPbmAut.sCodPbm = "N" Or _strPbmAut.sCodPbm = "S" Or _strPbmAut.sCodPbm = "4" Or _strPbmAut.sCodPbm = "T" Then

                                    ' If no item in the authorization matches the product, the
                                    ' quantity is checked against this default of 1.
                                    Dim iQtdAutorizada As Decimal = 1

                                    Select Case _strPbmAut.sCodPbm

                                        Case "E"

                                            ' Each Case scans its own item list for the entry
                                            ' whose product code equals COD_PRODUTO and stops at
                                            ' the first match. The matched quantity is converted
                                            ' to Int32 before the comparison.
                                            For i = 0 To _strPbmAut.strEPharma.strItem.Count - 1

                                                With _strPbmAut.strEPharma.strItem(i)
                                                    If _drProd("COD_PRODUTO").ToString = .strItemEpharma.sPRD_EAN Then
                                                        iQtdAutorizada = CType(.strItemEpharma.dPRD_QTD, Int32)
                                                        Exit For
                                                    End If
                                                End With

                                            Next

                                        Case "N"

                                            For i = 0 To _strPbmAut.strFuncionalCard.strItem.Count - 1

                                                With _strPbmAut.strFuncionalCard.strItem(i)

                                                    If _drProd("COD_PRODUTO").ToString = .strItemFuncionalCard.sPRD_EAN Then
                                                        iQtdAutorizada = CType(.strItemFuncionalCard.dPRD_QTD, Int32)
                                                        Exit For
                                                    End If
                                                End With

                                            Next
                                        Case "S"

                                            For i = 0 To _strPbmAut.strPrevSaude.strItem.Count - 1

                                                With _strPbmAut.strPrevSaude.strItem(i)

                                                    If _drProd("COD_PRODUTO").ToString = .strItemPrevSaude.sCOD_EAN Then
                                                        iQtdAutorizada = CType(.strItemPrevSaude.dQTDE, Int32)
                                                        Exit For
                                                    End If
                                                End With

                                            Next

                                        Case "4"

                                            For i = 0 To _strPbmAut.strItem.Count - 1

                                                With _strPbmAut.strItem(i)

                                                    If _drProd("COD_PRODUTO").ToString = .sCodPrd Then
                                                        iQtdAutorizada = CType(.dQtdAutorizada, Int32)
                                                        Exit For
                                                    End If
                                                End With

                                            Next
                                        ' For this kind the product code is trimmed before
                                        ' comparing, and the quantity comes from the s905_000
                                        ' field of the same entry.
                                        Case "T" 'Transação
                                            For i = 0 To _strPbmAut.strDados.strProduto.Count - 1

                                                With _strPbmAut.strDados.strProduto(i)
                                                    If _drProd("COD_PRODUTO").ToString = .s902_000.Trim Then
                                                        iQtdAutorizada = CType(.s905_000, Int32)
                                                        Exit For
                                                    End If
                                                End With

                                            Next

                                    End Select
                                    'Autorização
                                    If iQtdAutorizada <> objAUX.FormatDec(QtdTextBox.Text, Almevik.ProPublicas.iCasasQtd, True) Then

                                        'Produto com Quantidade Diferente da Autorização, Informe Quantidade !

                                        bOk = False
                                        ' Reached when the typed quantity differs from the
                                        ' authorized one. For example, with 2 authorized and 1
                                        ' typed, the operator stays in the quantity field and
                                        ' nothing is added.
                                        MessageBox.Show(Me, "Produto com Quantidade Diferente da Autorização, Informe Quantidade !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                        QtdTextBox.Focus()
                                        QtdTextBox.SelectAll()
                                        Return

                                    End If
                                End If
                            End If

                        End If
                        '************************

                        QtdTextBox.Text = objAUX.FormatDec(QtdTextBox.Text, Almevik.ProPublicas.iCasasQtd, True)

                        ' Whatever VerificaQtdProd returns for the grid and this product code is
                        ' added to the typed quantity for the stock check. For example, typed 3
                        ' plus 2 returned means VerificaEstoque is asked about 5.
                        Dim decQtdVerif As Decimal = VerificaQtdProd(ProdutoDataGridView, _drProd("COD_PRODUTO"))

                        ' Stock is only checked here for quantities above 1. It only applies when
                        ' sale without stock is off or the product is controlled (FLAG_CONTROLE = "S").
                        If Convert.ToDecimal(QtdTextBox.Text) > 1 Then

                            If Not _bSemEstoque OrElse _drProd("FLAG_CONTROLE").ToString.Trim = "S" Then
                                ' A failed stock check keeps focus on the quantity so the operator
                                ' can lower it. _bSemEstPsi and _bAutori are passed along so
                                ' VerificaEstoque can use them.
                                If Not VerificaEstoque(CType(QtdTextBox.Text, Double) + decQtdVerif, Almevik.ProPublicas.sUser, NroVendaTextBox.Text.Trim, _drProd, _oComandoLocal, False, _bSemEstPsi, _bAutori) Then

                                    QtdTextBox.Focus()
                                    QtdTextBox.SelectAll()
                                    Exit Sub

                                End If
                            End If

                        End If

                        ' VerificaValor gets the F8 state, Carac, the seller's ID_ALTERA_VALORES
                        ' permission and whether the price is zero. True means the price must be
                        ' typed next. Convert.ToDecimal throws on an empty or non-numeric price,
                        ' and the Catch below reports it.
                        If VerificaValor(_bF8, Carac, _drVendedor("ID_ALTERA_VALORES").ToString.ToUpper, Convert.ToDecimal(ValorTextBox.Text) = 0) Then

                            ' The price box may be disabled, so it is enabled before receiving
                            ' focus.
                            If ValorTextBox.Enabled = False Then

                                ValorTextBox.Enabled = True

                            End If

                            ValorTextBox.Select()
                            ValorTextBox.SelectAll()
                            Exit Sub

                        Else

                            ' With no price to edit, the flow goes on to the discount if that
                            ' field is active.
                            If PerDescTextBox.Enabled Then

                                PerDescTextBox.Focus()
                                PerDescTextBox.SelectAll()

                            Else

                                ' With the discount field disabled, the item is completed here.
                                ' PreencheProduto runs after focus has returned to the product
                                ' field, ready for the next item.
                                ProdutoTextBox.Focus()
                                ProdutoTextBox.Select()
                                ProdutoTextBox.SelectAll()
                                PreencheProduto()
                                Exit Sub

                            End If

                        End If


                    ' Order-number branch: an empty number can start a cancellation when F6 mode
                    ' is on. Otherwise the number is padded and used to load or create the order.
                    Case "NROVENDATEXTBOX"

                        If Trim(NroVendaTextBox.Text) = String.Empty Then
                            If _bF6 Then
                                ' Cancel_Devolucao is called with an empty number here. What it
                                ' does with that is up to the method.
                                Cancel_Devolucao(Trim(NroVendaTextBox.Text), False)
                            End If
                        Else

                            ' Numbers are left-padded with zeros to seven digits, so "123" becomes
                            ' "0000123" before any lookup or insert uses it.
                            NroVendaTextBox.Text = objSTR.PadL(Trim(NroVendaTextBox.Text), 7, "0")
                            ' In manual mode with F6 the operator decides whether this number is a
                            ' cancellation or return. Outside manual mode, F6 alone makes it one.
                            If _bManual Then
                                If _bF6 Then
                                    If MessageBox.Show(Me, "Essa Movimentacao é de Cancelamento\Devolução?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk) = DialogResult.Yes Then
                                        bDevolucao = True
                                    Else
                                        bDevolucao = False
                                    End If
                                End If
                            ElseIf _bF6 Then
                                bDevolucao = True
                            End If


                            If _bF6 AndAlso bDevolucao Then

                                ' The seller is not asked for during a cancellation or return, so
                                ' its field is disabled before Cancel_Devolucao runs.
                                If VendedorTextBox.Enabled Then

                                    VendedorTextBox.Enabled = False

                                End If
                                Cancel_Devolucao(Trim(NroVendaTextBox.Text), False)

                            Else

                                sNumeroForn = Trim(NroVendaTextBox.Text)

                                Dim strNumeroAcerto As String = String.Empty
                                Dim strTipoEcf As String

                                ' The terminal type from the cashier row decides whether the order
                                ' search uses the fiscal-printer path. Types "S" and "F" both
                                ' count as ECF.
                                strTipoEcf = _drCaixa("FLG_TIPO_TERMINAL").ToString.Trim.ToUpper

                                bUsaEcf = strTipoEcf = "S" OrElse strTipoEcf = "F"

                                ' The order is searched by store, supplied number and the
                                ' company's billing date, formatted by DToS.
                                _oComandoLocal.CommandText = ComandoClass.PesquisaOrcamento(sCodLoja, String.Empty, strNumeroAcerto, sNumeroForn, _oData.DToS(drEmpresa("DTA_FATURAMENTO")), False, String.Empty, bUsaEcf, True)
                                If _oAdo.GenericReadSql(dt, _oComandoLocal, "TB_ORCAMENTO", Nothing, True) AndAlso dt.Rows.Count > 0 Then   'rowcount de 0 qdo é o primeiro item a ser buscado

                                    bNovo = False

                                    ' Only orders with status "V", "O" or "A" are reopened. Any
                                    ' other status is shown by Mensagem and focus stays on the
                                    ' number.
                                    If dt.Rows(0)("STS_ORCAMENTO").ToString.ToUpper = "V" OrElse dt.Rows(0)("STS_ORCAMENTO").ToString.ToUpper = "O" OrElse dt.Rows(0)("STS_ORCAMENTO").ToString.ToUpper = "A" Then

                                        ' PreencheF3 fills the client, order and support screens
                                        ' from the found row. If it fails, the order is finalized,
                                        ' the screen cleared and a fresh order started, in that
                                        ' order.
                                        If Not PreencheF3(dt.Rows(0), True, False) Then   'preenche as telas de cliente, orçamento e apoio

                                            MessageBox.Show(Me, "Erro ao Carregar Orçamento " & vbNewLine & sErro, "Erro PesquisaOrcamento", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                            FinalizaOrc(False)
                                            LimpaTela1(True, False)
                                            If IniciaOrcamento() Then
                                                IniciaTelaCheck(True, True)
                                            End If
                                            Exit Sub

                                        End If

                                    Else

                                        Mensagem(dt.Rows(0)("STS_ORCAMENTO"), sNumeroForn, False)
                                        NroVendaTextBox.Select()
                                        Exit Sub

                                    End If
                                Else

                                    ' A read that returns False and a search that finds no rows
                                    ' both lead here, so the number is treated as a new order.
                                    bNovo = True

                                End If

                                ' Fields are activated and the check screen is initialized whether
                                ' the order was found or is new. IniciaTelaCheck gets bNovo for
                                ' both of its flags.
                                AtivaCampos(True)

                                IniciaTelaCheck(bNovo, bNovo)

                                ' The fiscal printer code is sent as the authorization only when
                                ' both _bPaf and _bEcf are set. Otherwise sAutoriza stays empty.
                                If _bPaf AndAlso _bEcf Then

                                    sAutoriza = _drCaixa("COD_IMPRESSORA_FISCAL").ToString

                                End If

                                If bNovo Then

                                    ' A new order is inserted with the padded number, the date
                                    ' label, the seller's system user code and the type "U". A
                                    ' failed insert marks the form for closing and calls Sair.
                                    If Not InsertOrcamento(Trim(NroVendaTextBox.Text), Trim(DataLabel.Text), _drVendedor("COD_USUARIO_SISTEMA").ToString.Trim, "U", _oComandoLocal, _strOrcamento, sAutoriza, True) Then

                                        _bFecha = True
                                        Sair()

                                    End If

                                End If

                            End If

                        End If

                        ' Sale type "D" always needs a seller, so the field is re-enabled even
                        ' after a cancellation disabled it.
                        If _sVenda = "D" Then

                            If Not VendedorTextBox.Enabled Then VendedorTextBox.Enabled = True

                        End If

                        ' Focus moves to the seller when that field is enabled. Otherwise it goes
                        ' straight to the product.
                        If VendedorTextBox.Enabled Then

                            VendedorTextBox.Select()
                            VendedorTextBox.SelectAll()

                        Else

                            If ProdutoTextBox.Enabled Then

                                ProdutoTextBox.Focus()
                                ProdutoTextBox.Select()
                                ProdutoTextBox.SelectAll()

                            End If
                            Exit Sub

                        End If

                    Case "PERDESCTEXTBOX"

                        ' The discount is normalized to two decimals before being read as a
                        ' number.
                        PerDescTextBox.Text = objAUX.FormatDec(PerDescTextBox.Text, 2, True)

                        decDesc = PerDescTextBox.Text

                        ' Any discount needs a product. A zero discount with a product skips this check.
                        If decDesc > 0 OrElse _drProd Is Nothing Then

                            If _drProd Is Nothing OrElse ProdutoTextBox.Text.Trim = String.Empty Then

                                MessageBox.Show(Me, "Selecione Um Produto!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                ProdutoTextBox.Text = String.Empty
                                ProdutoTextBox.Focus()
                                ProdutoTextBox.Select()
                                Exit Sub

                            End If

                        End If

                        ' The seller's data for this store is reloaded on every discount entry, so
                        ' limits changed elsewhere take effect.
                        Dim dtVendedor As DataTable = DadosVendedor(Me, _drVendedor("COD_USUARIO_SISTEMA"), sCodLoja)

                        ' The ECF discount is reset before PermiteDesconto runs.
                        _dDescEcf = 0

                        Dim drVendLinha As DataRow() = Nothing

                        decPoderDesconto = 0
                        ' The seller's limit is looked up for the product's line. With no matching
                        ' row the limit stays 0.
                        drVendLinha = dtVendedor.Select("COD_LINHA_PRODUTO = '" & _drProd("COD_LINHA_PRODUTO").ToString & "'")

                        If Not drVendLinha Is Nothing AndAlso drVendLinha.Length > 0 Then

                            decPoderDesconto = CType(drVendLinha(0)("PER_LIMITADOR"), Decimal)

                        End If
                        ' PermiteDesconto weighs the seller and operator limits against the
                        ' requested discount, the client row and the order number. Afterwards the
                        ' box is rewritten from decDesc.
                        Dim bPermite As Boolean = PermiteDesconto(Me, _drProd, _drVendedor, TorneRia.publica.oCliDataRow, _oComandoLocal, NroVendaTextBox.Text.Trim, True, String.Empty, decDesc, decPoderDesconto, True)
                        PerDescTextBox.Text = objAUX.FormatDec(decDesc, 2, True)

                        ' Focus stays on the discount either way. Only an allowed discount commits
                        ' the item through PreencheProduto.
                        If bPermite Then 'If permite desconto do vendedor e desconto do operador
                            PerDescTextBox.Focus()
                            PerDescTextBox.SelectAll()
                            PreencheProduto()
                        Else
                            PerDescTextBox.Focus()
                            PerDescTextBox.SelectAll()
                        End If

                    ' Product branch: the product is looked up by the typed code or barcode,
                    ' controlled-item and authorization rules are checked, and on success the item
                    ' is put on screen.
                    Case "PRODUTOTEXTBOX"

                        Dim decQtdAutorizada As Decimal

                        ' _strBarra is cleared so that barcode data from the previous product
                        ' cannot leak into this lookup.
                        _strBarra = Nothing

                        ' The client's UF is used when a client is loaded. Otherwise the company's
                        ' UF is used, and it is passed to PesquisaProduto.
                        If TorneRia.publica.oCliDataRow IsNot Nothing Then
                            sUf = TorneRia.publica.oCliDataRow("UF").ToString
                        Else
                            sUf = drEmpresa("UF").ToString
                        End If

                        ' The previous product's image is cleared before the lookup, so a failed
                        ' search shows none.
                        Call DisplayImagemProduto("")

                        If PesquisaProduto(Trim(ProdutoTextBox.Text), False, _drProd, _drPromocao, True, _oComandoLocal, _strBarra, False, True, _bTecnica, sUf) Then

                            bOk = True

                            ' Each new product starts with _bAutori cleared and a zero discount.
                            ' The quantity branch passes _bAutori on to VerificaEstoque.
                            _bAutori = False

                            PerDescTextBox.Text = objAUX.FormatDec("0", 2, True)

                            ' A controlled product that is not part of the order must be on the
                            ' card. VerificaProdCartao decides that, and a refusal keeps the
                            ' operator on the product field.
                            If _sInfProd = "S" AndAlso _sProdutoPertenceOrcamento.ToUpper = "N" AndAlso _drProd("FLAG_CONTROLE").ToString.ToUpper = "S" Then

                                If Not VerificaProdCartao(False, _drProd("COD_PRODUTO").ToString, 1, Nothing, False, 0, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty) Then

                                    MessageBox.Show(Me, "Produto " & _drProd("DSC_PRODUTO").ToString & ", Controlado não Pertence ao Orçamento !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    ProdutoTextBox.Select()
                                    ProdutoTextBox.SelectAll()
                                    Exit Sub

                                End If

                            End If


                            If Not _strPbmAut.sCodPbm Is Nothing Then

                                If _strPbmAut.sCodPbm <> String.Empty Then

                                    ' When _sInfProd is empty, "N" or "A", only the "T"
                                    ' authorization is checked, and only to refuse a product
                                    ' already listed in it.
                                    If _sInfProd = String.Empty OrElse _sInfProd = "N" OrElse _sInfProd = "A" Then

                                        Select Case _strPbmAut.sCodPbm
                                            Case "T"


                                                If _strPbmAut.strDados.strProduto.Count > 0 Then

                                                    For i = 0 To _strPbmAut.strDados.strProduto.Count - 1

                                                        With _strPbmAut.strDados.strProduto(i)

                                                            If _drProd("COD_PRODUTO").ToString = .s902_000.Trim Then

                                                                bOk = False

                                                                MessageBox.Show(Me, "Produto Existente na Autorização !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                                                Exit For

                                                            End If

                                                        End With

                                                    Next

                                                End If

                                        End Select

                                    Else

                                        ' In the other mode, each kind finds the authorized
                                        ' quantity for this product. A match sets bOk to True
                                        ' unless grid column 2 already holds the same product
                                        ' code.
                                        Select Case _strPbmAut.sCodPbm

                                            Case "E"

                                                ' These loops do not stop at a match, so when the
                                                ' list holds the product more than once the last
                                                ' match decides decQtdAutorizada and bOk.
                                                If _strPbmAut.strEPharma.strItem.Count > 0 Then

                                                    For i = 0 To _strPbmAut.strEPharma.strItem.Count - 1

                                                        With _strPbmAut.strEPharma.strItem(i)

                                                            If _drProd("COD_PRODUTO").ToString = .strItemEpharma.sPRD_EAN Then

                                                                decQtdAutorizada = CType(.strItemEpharma.dPRD_QTD, Int32)

                                                                bOk = True

                                                                For x = 0 To ProdutoDataGridView.RowCount - 1

                                                                    ' Column 2 of the grid holds the product code of
                                                                    ' items already entered. One match there means the
                                                                    ' authorized item was already used.
                                                                    If _drProd("COD_PRODUTO").ToString = ProdutoDataGridView.Rows(x).Cells(2).Value Then

                                                                        bOk = False
                                                                        Exit For

                                                                    End If

                                                                Next

                                                            End If

                                                        End With

                                                    Next

                                                End If

                                            Case "N"

                                                If _strPbmAut.strFuncionalCard.strItem.Count > 0 Then

                                                    For i = 0 To _strPbmAut.strFuncionalCard.strItem.Count - 1

                                                        With _strPbmAut.strFuncionalCard.strItem(i)

                                                            If _drProd("COD_PRODUTO").ToString = .strItemFuncionalCard.sPRD_EAN Then

                                                                decQtdAutorizada = CType(.strItemFuncionalCard.dPRD_QTD, Int32)

                                                                bOk = True

                                                                For x = 0 To ProdutoDataGridView.RowCount - 1

                                                                    If _drProd("COD_PRODUTO").ToString = ProdutoDataGridView.Rows(x).Cells(2).Value Then

                                                                        bOk = False
                                                                        Exit For

                                                                    End If

                                                                Next

                                                            End If

                                                        End With

                                                    Next

                                                End If

                                            Case "S"

                                                If _strPbmAut.strPrevSaude.strItem.Count > 0 Then

                                                    For i = 0 To _strPbmAut.strPrevSaude.strItem.Count - 1

                                                        With _strPbmAut.strPrevSaude.strItem(i)

                                                            If _drProd("COD_PRODUTO").ToString = .strItemPrevSaude.sCOD_EAN Then

                                                                decQtdAutorizada = CType(.strItemPrevSaude.dQTDE, Int32)

                                                                bOk = True

                                                                For x = 0 To ProdutoDataGridView.RowCount - 1

                                                                    If _drProd("COD_PRODUTO").ToString = ProdutoDataGridView.Rows(x).Cells(2).Value Then

                                                                        bOk = False
                                                                        Exit For

                                                                    End If

                                                                Next

                                                            End If

                                                        End With

                                                    Next

                                                End If

                                            Case "4"

                                                If _strPbmAut.strItem.Count > 0 Then

                                                    For i = 0 To _strPbmAut.strItem.Count - 1

                                                        With _strPbmAut.strItem(i)

                                                            If _drProd("COD_PRODUTO").ToString = .sCodPrd Then

                                                                decQtdAutorizada = CType(.dQtdAutorizada, Int32)

                                                                bOk = True

                                                                For x = 0 To ProdutoDataGridView.RowCount - 1

                                                                    If _drProd("COD_PRODUTO").ToString = ProdutoDataGridView.Rows(x).Cells(2).Value Then

                                                                        bOk = False
                                                                        Exit For

                                                                    End If

                                                                Next

                                                            End If

                                                        End With

                                                    Next

                                                End If

                                            Case "T"

                                                If _strPbmAut.strDados.strProduto.Count > 0 Then

                                                    For i = 0 To _strPbmAut.strDados.strProduto.Count - 1

                                                        With _strPbmAut.strDados.strProduto(i)

                                                            If _drProd("COD_PRODUTO").ToString = .s902_000.Trim Then

                                                                decQtdAutorizada = CType(_strPbmAut.strDados.strProduto(i).s905_000, Int32)

                                                                bOk = True

                                                                For x = 0 To ProdutoDataGridView.RowCount - 1

                                                                    If _drProd("COD_PRODUTO").ToString = ProdutoDataGridView.Rows(x).Cells(2).Value Then

                                                                        bOk = False
                                                                        Exit For

                                                                    End If

                                                                Next

                                                            End If

                                                        End With

                                                    Next

                                                End If

                                        End Select

                                        ' When no authorization item matches, bOk stays True from
                                        ' the successful lookup and decQtdAutorizada keeps its
                                        ' default of 0.
                                        If Not bOk Then

                                            MessageBox.Show(Me, "Produto Existente na Autorização !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)

                                        ElseIf (Not _strBarra.sCodProd Is Nothing AndAlso _strBarra.sCodProd <> String.Empty) OrElse Not QtdTextBox.Enabled Then

                                            'Autorização

                                            If decQtdAutorizada <> objAUX.FormatDec(QtdTextBox.Text, Almevik.ProPublicas.iCasasQtd, True) Then

                                                'Produto com Quantidade Diferente da Autorização, Informe Quantidade !

                                                bOk = False
                                                ' The quantity is checked at this point only when
                                                ' the barcode carried a product code or the quantity
                                                ' field is disabled. A mismatch opens the F4 action.
                                                MessageBox.Show(Me, "Produto com Quantidade Diferente da Autorização, Informe Quantidade !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                                F4Button_Click(sender, New System.EventArgs)

                                            End If
                                        End If

                                    End If

                                End If

                            End If

                            ' Products with FLAG_ENDERECO "S" and an address description show that
                            ' description together with the product name before being entered.
                            If Not _drProd Is Nothing Then

                                If _drProd("FLAG_ENDERECO").ToString = "S" AndAlso _drProd("DSC_ENDERECO_PRODUTO").ToString <> String.Empty Then
                                    MessageBox.Show(Me, _drProd("DSC_ENDERECO_PRODUTO").ToString & vbNewLine & _drProd("DSC_PRODUTO").ToString, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)

                                End If
                            End If

                            If bOk Then

                                ' _bReceitaIde is set only when _sInfProd is "S" and both
                                ' _dtICartao and _dtReceita have rows. It is never cleared here.
                                If _sInfProd.ToUpper = "S" AndAlso _dtICartao.Rows.Count > 0 AndAlso _dtReceita.Rows.Count > 0 Then
                                    _bReceitaIde = True
                                End If

                                DisplayImagemProduto(_drProd("COD_PRODUTO").ToString)

                                ' PreencheTela runs only when every check above left bOk True. A
                                ' refused product is left in the field with its image unchanged.
                                PreencheTela()
                            End If
                        Else
                            If ProdutoTextBox.Text.Trim <> String.Empty Then
                                If objAUX.TestNumeroInt64(ProdutoTextBox.Text.Trim) Then
                                    ' Input of 8, 12, 13 or 14 digits that was not found is
                                    ' cleared, since those are the usual barcode lengths. Other
                                    ' input stays so it can be corrected.
                                    Select Case ProdutoTextBox.Text.Length
                                        Case 8, 12, 13, 14
                                            ProdutoTextBox.Text = String.Empty
                                    End Select
                                End If
                            End If
                            ProdutoTextBox.Focus()
                            ProdutoTextBox.Select()
                            ProdutoTextBox.SelectAll()
                            Exit Sub

                        End If

                    ' The price field's Enter is handled entirely by Valor.
                    Case "VALORTEXTBOX"

                        Valor()

                    Case "VENDEDORTEXTBOX"

                        ' Confirming the seller enables the substitute-detail and missing-item
                        ' buttons and unlocks product entry.
                        SubsDetalheButton.Enabled = True
                        FaltaButton.Enabled = True

                        ProdutoTextBox.Enabled = True

                        If ProdutoTextBox.Enabled Then

                            ProdutoTextBox.Focus()
                            ProdutoTextBox.Select()
                            ProdutoTextBox.SelectAll()

                        End If

                End Select

            ElseIf e.KeyCode = Keys.F9 OrElse e.KeyCode = Keys.Escape Then

                If sender.name.ToUpper = "PERDESCTOTTEXTBOX" Then
                    Recomeca()

                End If

            End If

        Catch ex As Exception

            If bLogErro Then

                ' The log entry holds the method name, the order number and the message, filed
                ' under the billing date, the store, type "K" and the current user, on the local
                ' command's connection.
                Util.Registra_Ocor("Enter_KeyDown (" & NroVendaTextBox.Text & ")=> " & ex.Message, _oData.DToS(drEmpresa("DTA_FATURAMENTO")), sCodLoja, "K", NroVendaTextBox.Text, ProPublicas.sUser, _oComandoLocal.Connection)

            End If

            ' The message box is shown for every exception, whether or not it was logged.
            MessageBox.Show(Me, ex.Message, "Erro Enter_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally

            ' Lowering the flag here re-enables the handler on every path through the Try,
            ' including the early Exit Sub and Return statements.
            _bPopKeyAll = False

        End Try

    End Sub

End Class
