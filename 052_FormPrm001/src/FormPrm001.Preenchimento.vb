' Fills the promotion form's product grid and turns that grid back into promotion commands.
' PreencheProduto takes one product DataRow and works out a discount percentage, a final price and
' a discounted value. It uses the promotion row _drPromo and the selected radio options (final
' price, discount, index, buy/pay quantities), then adds one grid row. PreencheProdutoFim sorts
' the grid and moves the cursor to a given product, and PreencheTela copies the current row into
' the labels. Produtos walks the grid, compares each row with _dtProduto and appends
' CommandPromocao text to the caller's StringBuilder, asking before each deletion; _bAddProd and
' _bAddTab are cleared after use.
Imports System.Text
Imports Conexao.ConstantesDB
Imports clseCommerce.CommercialTypes
Imports Almevik.ProPublicas
Imports Auxiliares.Publicas

Partial Public Class FormPrm001
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Adds one grid row for drProduto, and does nothing when drProduto is Nothing. The row's check
    ''' value (bAchou) starts as "discount found" and is forced on when bNovo or the e-commerce box
    ''' is set. Errors are not rethrown; they are shown with the product code and description when
    ''' those were already read.
    ''' </summary>
    Private Sub PreencheProduto(drProduto As DataRow, bNovo As Boolean)

        Dim nPercDesc As Decimal = 0
        Dim nVlrFinal As Decimal = 0
        Dim nVlrDesconto As Decimal = 0
        ' Records that the grid was disabled on entry, so it can be disabled again after the row
        ' is added and also in the Catch.
        Dim bDesconto As Boolean = False
        'conv
        Dim nIndice As Double = 0.0
        Dim sQtdCompre As String
        Dim sQtdPague As String
        Dim sQtdAntCompre As String
        Dim sQtdAntPague As String
        Dim sCodigo As String = ""
        Dim sDescricao As String = ""
        'fim conv
        Try
            Dim bAchou As Boolean = False

            If drProduto IsNot Nothing Then

                ' Defaults: buy 1, pay 1 means no quantity discount, and previous quantities of 0
                ' mean none were stored.
                sQtdCompre = "1"
                sQtdPague = "1"
                sQtdAntCompre = "0"
                sQtdAntPague = "0"

                If Not ProdutoDataGridView.Enabled Then
                    ProdutoDataGridView.Enabled = True
                    bDesconto = True
                End If

                With drProduto

                    sCodigo = drProduto("COD_PRODUTO").ToString.Trim
                    sDescricao = drProduto("DSC_PRODUTO").ToString.Trim
                    ' The percentage path is taken only when the row carries NRO_DESCONTO and
                    ' quantity mode is off.
                    If (drProduto.Table.Columns.IndexOf("NRO_DESCONTO") >= 0) AndAlso Not QtdRadionButton.Checked Then

                        ' With promotion flag "F" or the final-price option, the percentage is
                        ' derived from the stored final price.
                        If (_drPromo IsNot Nothing AndAlso _drPromo("FLAG_PROMOCAO").ToString = "F") OrElse
                            PrecoFinalRadioButton.Checked Then

                            If (drProduto.Table.Columns.IndexOf("VLR_FINAL") >= 0) Then
                                ' Example: VALOR_VENDA 20 and VLR_FINAL 15 give 15 * 100 / 20 =
                                ' 75, then 100 - 75 + 0.004 = 25.004 before it is formatted to
                                ' iCasasVlr places.
                                nPercDesc = (drProduto("VLR_FINAL") * 100) / .Item("VALOR_VENDA")
                                nPercDesc = 100 - nPercDesc + 0.004
                                ' A final price above the sale price gives a negative percentage,
                                ' and outside e-commerce its sign is dropped: 25 over 20 gives
                                ' -24.996, which becomes 24.996.
                                If nPercDesc < 0 Then
                                    If Not VerificarEcommerce() Then
                                        nPercDesc *= -1
                                    End If
                                End If
                                ' In this mode the final and discounted values both hold the
                                ' stored final price.
                                nVlrFinal = CDec(drProduto("VLR_FINAL"))
                                nVlrDesconto = CDec(drProduto("VLR_FINAL"))
                            Else
                                ' Without a VLR_FINAL column the sale price is kept and the
                                ' discount is zero.
                                nPercDesc = 0
                                nVlrFinal = CDec(drProduto("VALOR_VENDA"))
                                nVlrDesconto = CDec(drProduto("VALOR_VENDA"))
                            End If

                        ElseIf (_drPromo IsNot Nothing AndAlso _drPromo("FLAG_PROMOCAO").ToString = "D") OrElse
                            DescontoRadioButton.Checked Then

                            ' With flag "D" or the discount option, the stored percentage is
                            ' applied to the sale price: 20 at 10% gives 20 - 2 = 18.
                            nPercDesc = CDec(drProduto("NRO_DESCONTO"))
                            nVlrFinal = CDec(.Item("VALOR_VENDA") - (.Item("VALOR_VENDA") * nPercDesc) / 100)
                            nVlrDesconto = CDec(.Item("VALOR_VENDA") - (.Item("VALOR_VENDA") * nPercDesc) / 100)
                        Else
                            ' Every other case takes PER_INDICE from _drPromo; when _drPromo is
                            ' Nothing, indexing it raises an exception that ends in the Catch.
                            nPercDesc = CDec(_drPromo("PER_INDICE"))
                            nVlrFinal = CDec(.Item("VALOR_VENDA") - (.Item("VALOR_VENDA") * nPercDesc) / 100)
                            nVlrDesconto = CDec(.Item("VALOR_VENDA") - (.Item("VALOR_VENDA") * nPercDesc) / 100)
                        End If

                        ' Here the row counts as found only for a positive percentage.
                        bAchou = nPercDesc > 0

                    ElseIf QtdRadionButton.Checked AndAlso PrecoFinalRadioButton.Checked Then

                        ' In quantity plus final-price mode, a product that is not being newly
                        ' added takes its buy/pay quantities from the row. It also keeps them as
                        ' the previous quantities, which Produtos later compares to detect a
                        ' change. Blank values fall back to the defaults.
                        If Not _bAddProd Then
                            'conv
                            sQtdCompre = drProduto("QTD_COMPRE").ToString
                            sQtdPague = drProduto("QTD_PAGUE").ToString
                            sQtdAntCompre = drProduto("QTD_COMPRE").ToString
                            sQtdAntPague = drProduto("QTD_PAGUE").ToString

                            If sQtdCompre = String.Empty Then sQtdCompre = "1"
                            If sQtdPague = String.Empty Then sQtdPague = "1"
                            If sQtdAntCompre = String.Empty Then sQtdAntCompre = "0"
                            If sQtdAntPague = String.Empty Then sQtdAntPague = "0"
                            'fim conv
                        End If
                        '2
                        If _bAddProd Then
                            ' conv
                            nIndice = CDbl(1 - CDbl(System.Convert.ToInt32(sQtdPague)) / CDbl(System.Convert.ToInt32(sQtdCompre))) * 100
                            ' This runs only while _bAddProd is set, so the quantities are still
                            ' the defaults 1 and 1 and the ratio gives (1 - 1/1) * 100 = 0.
                            nPercDesc = nIndice
                            'fim conv
                        Else
                            ' An existing product keeps its stored NRO_DESCONTO.
                            nPercDesc = drProduto("NRO_DESCONTO").ToString
                        End If
                        'Conv
                        '3
                        nVlrFinal = CDec(.Item("VLR_FINAL").ToString)
                        ' The discounted value is the final price times the buy quantity: a final
                        ' price of 5 with buy 3 gives 15. In this mode the row counts as found
                        ' when the final price is positive, not the percentage.
                        nVlrDesconto = nVlrFinal * System.Convert.ToInt32(sQtdCompre)
                        'fim conv
                        bAchou = nVlrFinal > 0
                    Else
                        'conv
                        If QtdRadionButton.Checked Then
                            ' In quantity mode the row's quantities are used, and blanks become 1
                            ' on the next lines.
                            sQtdPague = drProduto("QTD_PAGUE").ToString
                            sQtdCompre = drProduto("QTD_COMPRE").ToString
                        End If

                        If sQtdPague = String.Empty Then sQtdPague = "1"
                        If sQtdCompre = String.Empty Then sQtdCompre = "1"
                        'fim conv

                        If IndiceRadioButton.Checked Then
                            ' The comma is replaced because Val reads only a point as the decimal
                            ' separator, and text Val cannot read yields 0. Example: "12,5" gives
                            ' 12.5, a sale price of 40 becomes 35, and with buy 2 the discounted
                            ' value is 70.
                            nPercDesc = Val(PercTextBox.Text.Replace(",", "."))
                            nVlrFinal = CDec(.Item("VALOR_VENDA") - (.Item("VALOR_VENDA") * nPercDesc) / 100)
                            'Conv
                            nVlrDesconto = nVlrFinal * System.Convert.ToInt32(sQtdCompre)
                            'Fim conv
                        Else
                            ' No discount: the final price is the sale price, and the discounted
                            ' value multiplies it by the pay quantity, not the buy quantity.
                            nPercDesc = 0
                            nVlrFinal = CDec(.Item("VALOR_VENDA"))
                            'Conv
                            nVlrDesconto = nVlrFinal * System.Convert.ToInt32(sQtdPague)
                            'Fim Conv
                        End If
                        bAchou = nPercDesc > 0
                    End If
                    ' A product without a discount is still ticked when bNovo is set or the
                    ' e-commerce box is checked.
                    If Not bAchou Then bAchou = (bNovo OrElse EcommCheckBox.Checked)
                    ' The values follow the grid's column order. The unit cost shown is VALOR_PMU
                    ' divided by QTA_EMBALAGEM, and the last two values are the previous buy/pay
                    ' quantities, which Produtos reads back as COMPREANT and PAGUEANT.
                    ProdutoDataGridView.Rows.Add(.Item("COD_PRODUTO").ToString,
                    .Item("DSC_PRODUTO").ToString,
                    Convert.ToDecimal(objAUX.FormatDec(.Item("QTA_ESTOQUE").ToString, iCasasQtd, True)),
                    .Item("DSC_FANTASIA").ToString,
                    Convert.ToDecimal(objAUX.FormatDec(CStr(.Item("VALOR_PMU") / .Item("QTA_EMBALAGEM")), 2, True)),
                    Convert.ToDecimal(objAUX.FormatDec(.Item("VALOR_COMPRA").ToString, iCasasVlr, True)),
                    Convert.ToDecimal(objAUX.FormatDec(.Item("PER_MARGEM").ToString, 2, True)),
                    Convert.ToDecimal(objAUX.FormatDec(.Item("VALOR_VENDA").ToString, iCasasVlr, True)),
                    Convert.ToInt32(sQtdCompre.ToString()),
                    Convert.ToInt32(sQtdPague.ToString()),
                    Convert.ToDecimal(objAUX.FormatDec(nPercDesc.ToString, iCasasVlr, True)),
                    Convert.ToDecimal(objAUX.FormatDec(nVlrDesconto.ToString, iCasasVlr, False)),
                    Convert.ToDecimal(objAUX.FormatDec(nVlrFinal.ToString, iCasasVlr, False)),
                    bAchou,
                    .Item("DSC_LINHA_PRODUTO").ToString,
                    .Item("DSC_ATRIBUTO_1").ToString,
                    .Item("DSC_ATRIBUTO_2").ToString,
                    Convert.ToInt32(sQtdAntCompre.ToString()),
                    Convert.ToInt32(sQtdAntPague.ToString())
                    )

                End With

                ' _bAddProd applies to one call only and is also cleared by a bNovo call.
                If _bAddProd OrElse bNovo Then _bAddProd = False
            End If

            ' Restores the disabled state recorded in bDesconto.
            If bDesconto Then ProdutoDataGridView.Enabled = False

        Catch ex As Exception
            ' Also on error, so the grid is not left enabled.
            If bDesconto Then ProdutoDataGridView.Enabled = False
            'Conv
            MessageBox.Show(ex.Message & If(sCodigo <> String.Empty, vbNewLine & "Código: " & sCodigo, "") & If(sDescricao <> String.Empty, vbNewLine & "Descrição: " & sDescricao, ""), "Erro PreencheProduto", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            'Fim conv
        End Try

    End Sub
    'Linhas Inseridas na Tela de Seleção (COD Produto / Descrição / Linha / DataGrid)
    Private Sub PreencheProdutoFim(sCodProduto As String)

        ' Sorts the rows by description, then makes the DESCONTO cell current: first on row 0, so
        ' a cursor exists even without a match, then on the row whose trimmed code equals
        ' sCodProduto. Errors are swallowed, and DoEvents lets pending UI messages run before the
        ' method returns.
        Try
            If ProdutoDataGridView.RowCount > 0 Then
                ProdutoDataGridView.Sort(ProdutoDataGridView.Columns(Colunas.Descricao), System.ComponentModel.ListSortDirection.Ascending)
                If sCodProduto <> String.Empty Then
                    'Coloca a primeira linha como Cursor
                    ProdutoDataGridView.CurrentCell = ProdutoDataGridView.Rows(0).Cells("DESCONTO")
                    ProdutoDataGridView.Rows(0).Cells("DESCONTO").Selected = True

                    For Each oRow As DataGridViewRow In ProdutoDataGridView.Rows
                        If oRow.Cells(Colunas.Codigo).Value.ToString().Trim() = sCodProduto Then
                            ProdutoDataGridView.CurrentCell = oRow.Cells("DESCONTO")
                            oRow.Cells("DESCONTO").Selected = True
                            Exit For
                        End If
                    Next
                End If
            End If
            Application.DoEvents()
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Copies the current grid row into the screen fields. With the Linha option only the line
    ''' label is set. Each column is checked first, so a column the grid lacks is skipped, and any
    ''' error is rethrown with the method name prepended.
    ''' </summary>
    Private Sub PreencheTela()

        Dim iSelRow As Integer = -1

        Try
            ' Needs rows, an enabled grid and a current cell to take the row index from.
            If ProdutoDataGridView.Rows.Count > 0 AndAlso ProdutoDataGridView.Enabled Then
                iSelRow = ProdutoDataGridView.CurrentCell.RowIndex
                With ProdutoDataGridView.Rows(iSelRow)
                    If LinhaRadioButton.Checked Then
                        If ProdutoDataGridView.Columns.IndexOf(ProdutoDataGridView.Columns("Linha")) >= 0 Then
                            LinhaLabel.Text = .Cells("Linha").Value
                        End If
                    Else

                        If ProdutoDataGridView.Columns.IndexOf(ProdutoDataGridView.Columns("Produto")) >= 0 Then
                            DescricaoTextBox.Text = .Cells("Produto").Value
                        End If
                        If ProdutoDataGridView.Columns.IndexOf(ProdutoDataGridView.Columns("Linha")) >= 0 Then
                            LinhaLabel.Text = .Cells("Linha").Value
                        End If

                        If ProdutoDataGridView.Columns.IndexOf(ProdutoDataGridView.Columns("Atributo1")) >= 0 Then
                            Atributo1Label.Text = .Cells("Atributo1").Value
                        End If

                        If ProdutoDataGridView.Columns.IndexOf(ProdutoDataGridView.Columns("Atributo2")) >= 0 Then
                            Atributo2Label.Text = .Cells("Atributo2").Value
                        End If

                        If ProdutoDataGridView.Columns.IndexOf(ProdutoDataGridView.Columns("Fabricante")) >= 0 Then
                            FabricanteLabel.Text = .Cells("fabricante").Value
                        End If

                        If ProdutoDataGridView.Columns.IndexOf(ProdutoDataGridView.Columns("ESTOQUE")) >= 0 Then
                            EstoqueLabel.Text = .Cells("estoque").Value
                        End If
                    End If
                End With
            End If
        Catch ex As Exception
            Throw New Exception("Erro PreencheTela" & vbNewLine & ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Appends one command per grid row to sbComando, based on its tick, discount, presence in
    ''' _dtProduto and, in quantity mode, its buy/pay quantities. Returns True on success; any error
    ''' is rethrown wrapped with the method name.
    ''' </summary>
    Private Function Produtos(ByRef sbComando As StringBuilder) As Boolean

        ' sCodProdutos collects the codes deleted in this pass for the occurrence log.
        Dim sCodProdutos As String = New String(String.Empty)
        Dim sNovaTabela As String = New String(String.Empty)
        Dim alProduto As New ArrayList
        Dim dtProduto As New DataTable
        Try
            Dim bAchou As Boolean = False
            Dim bNovo As Boolean = False

            _oComando.CommandText = String.Empty
            ' For each grid row, bNovo becomes True when its code is found in _dtProduto.
            For iRow As Integer = 0 To ProdutoDataGridView.RowCount - 1
                bNovo = False
                For iProd As Integer = 0 To _dtProduto.Rows.Count - 1
                    If ProdutoDataGridView.Rows(iRow).Cells("CODIGO").Value = _dtProduto.Rows(iProd).Item("COD_PRODUTO") Then
                        bNovo = True
                        Exit For
                    End If
                Next
                'Conv
                Dim iQtdAntPague As Integer
                Dim iQtdAntCompre As Integer
                Dim iQtdPague As Integer
                Dim iQtdCompre As Integer
                ' Quantities are read only in quantity mode; otherwise all four stay 0 and are
                ' passed that way.
                If QtdRadionButton.Checked Then
                    iQtdPague = Convert.ToInt32(ProdutoDataGridView.Rows(iRow).Cells("PAGUE").Value)
                    iQtdCompre = Convert.ToInt32(ProdutoDataGridView.Rows(iRow).Cells("COMPRE").Value)
                    iQtdAntPague = Convert.ToInt32(ProdutoDataGridView.Rows(iRow).Cells("PAGUEANT").Value)
                    iQtdAntCompre = Convert.ToInt32(ProdutoDataGridView.Rows(iRow).Cells("COMPREANT").Value)
                    If String.IsNullOrEmpty(iQtdPague) Then
                        iQtdPague = 0
                        iQtdAntPague = 0
                    ElseIf String.IsNullOrEmpty(iQtdCompre) Then
                        iQtdCompre = 0
                        iQtdAntCompre = 0
                    End If
                End If
                'fim Conv
                If CBool(ProdutoDataGridView.Rows(iRow).Cells("CHK").Value) AndAlso
                    (CBool(ProdutoDataGridView.Rows(iRow).Cells("Desconto").Value > 0) OrElse EcommCheckBox.Checked) Then

                    ' Ticked rows with a positive discount, or any ticked row in e-commerce mode,
                    ' are written with status "A". A row not in _dtProduto targets the promotion
                    ' code, or the Tabela1TextBox code when there is no _drPromo. In quantity mode
                    ' it is skipped when buy or pay is 0.
                    If Not bNovo Then
                        If Not QtdRadionButton.Checked OrElse (iQtdCompre <> 0 AndAlso iQtdPague <> 0) Then
                            If Not _drPromo Is Nothing Then
                                sNovaTabela = _drPromo("COD_PROMOCAO")
                            Else
                                sNovaTabela = Tabela1TextBox.Text.Trim
                            End If
                            sbComando.AppendLine(CommandPromocao.UpdateProdPromocao(Convert.ToDecimal(ProdutoDataGridView.Rows(iRow).Cells(Colunas.Desconto).Value), Convert.ToDecimal(ProdutoDataGridView.Rows(iRow).Cells(Colunas.Final).Value), "A", ProdutoDataGridView.Rows(iRow).Cells("CODIGO").Value, sNovaTabela, iQtdPague, iQtdCompre, iQtdAntPague, iQtdAntCompre))
                        End If
                    Else
                        ' A row found in _dtProduto always gets an update. When its buy/pay
                        ' quantities differ from the previous ones, a delete follows for the
                        ' previous pair, so a change from 3/2 to 4/3 removes the 3/2 entry. The
                        ' flag passed tells DeletePromoProd whether "DECLARE @MAX" is still absent
                        ' from the text built so far.
                        sbComando.AppendLine(CommandPromocao.UpdateProdPromocao(Convert.ToDecimal(ProdutoDataGridView.Rows(iRow).Cells(Colunas.Desconto).Value), Convert.ToDecimal(ProdutoDataGridView.Rows(iRow).Cells(Colunas.Final).Value), "A", ProdutoDataGridView.Rows(iRow).Cells(Colunas.Codigo).Value, _drPromo("COD_PROMOCAO"), iQtdPague, iQtdCompre, iQtdAntPague, iQtdAntCompre))
                        If iQtdPague <> iQtdAntPague OrElse iQtdCompre <> iQtdAntCompre Then
                            sbComando.AppendLine(CommandPromocao.DeletePromoProd(ProdutoDataGridView.Rows(iRow).Cells(Colunas.Codigo).Value, _drPromo("COD_PROMOCAO"), Almevik.ProPublicas.sCodLoja, sbComando.ToString.IndexOf("DECLARE @MAX") < 0, iQtdAntCompre, iQtdAntPague, objDATA.DToS(CDate(drEmpresa("DTA_FATURAMENTO")))))
                        End If
                    End If

                Else
                    ' This branch covers unticked rows, or rows without a discount, that are in
                    ' _dtProduto. Each one needs a Yes before it is deleted. With _bRenvotra set,
                    ' nothing is written for them.
                    If bNovo AndAlso Not _bRenvotra Then
                        ' On Yes, DeletaProduto appends the removal and the code joins the log
                        ' list; on No, the row is written back as active with previous quantities
                        ' of 0.
                        If (MessageBox.Show("Confirma Exclusão do Produto ?" & vbNewLine & ProdutoDataGridView.Rows(iRow).Cells("PRODUTO").Value, "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1) = DialogResult.Yes) Then
                            DeletaProduto(sbComando, alProduto, iRow)
                            sCodProdutos &= ProdutoDataGridView.Rows(iRow).Cells("CODIGO").Value & " , "
                        Else

                            sbComando.AppendLine(CommandPromocao.UpdateProdPromocao(Convert.ToDecimal(ProdutoDataGridView.Rows(iRow).Cells(Colunas.Desconto).Value), Convert.ToDecimal(ProdutoDataGridView.Rows(iRow).Cells(Colunas.Final).Value), "A", ProdutoDataGridView.Rows(iRow).Cells("CODIGO").Value, _drPromo("COD_PROMOCAO"), iQtdPague, iQtdCompre, 0, 0))
                        End If
                    End If
                End If

            Next

            ' _bAddTab is cleared after one pass.
            If _bAddTab Then _bAddTab = False
            If sCodProdutos <> String.Empty Then
                ' One occurrence entry lists every code deleted in this pass, separated by " , ",
                ' and is dated with the company's DTA_FATURAMENTO.
                Conexao.Util.Registra_Ocor("Os Produtos Deletado da Promoção " & Tabela1TextBox.Text & " São : " & sCodProdutos, objDATA.DToST(CDate(drEmpresa("DTA_FATURAMENTO")), False), sCodLoja, "M", Tabela1TextBox.Text, sUser, Nothing)
            End If
            Produtos = True
        Catch ex As Exception
            Produtos = False
            Throw New Exception("Erro Produtos" & vbNewLine & ex.Message)
        End Try

    End Function
End Class
