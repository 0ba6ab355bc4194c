' Refreshes the purchase form's summary labels, either from the current product record or from one
' row of the products grid, and switches two function-key buttons on or off. AtualizaGrid first
' adds up quantity and total over every grid row. It then fills the labels from drProduto when
' bEntrada is true, or from the chosen grid row otherwise. Numbers pass through objAUX.FormatDec
' using the form-level decimal counts iCasasQtd and iCasasVlr. Any exception is shown in a message
' box instead of being raised.
Imports System.Data.SqlClient
Imports Almevik.ProPublicas
Imports Almevik.ProProdutos
Imports Auxiliares.Publicas
Imports Produto_Etiqueta.DataModule
Partial Public Class FormCpa011
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' bEntrada reads from the product record, while bPrimeiro chooses row 0 instead of the current
    ''' cell's row when reading from the grid.
    ''' </summary>
    Private Sub AtualizaGrid(bPrimeiro As Boolean, bEntrada As Boolean)


        '---- variaveis 
        Dim iLinha As Integer = -1
        Dim Qtd As Decimal = 0.0
        Dim Total As Decimal = 0.0

        Try

            ' Both sums cover all rows, whatever row is selected. For example, rows with COMPRA 2
            ' and 3 give Qtd 5.
            For i = 0 To ProdutosDataGridView.Rows.Count - 1
                Qtd += ProdutosDataGridView.Rows(i).Cells("COMPRA").Value
                Total += ProdutosDataGridView.Rows(i).Cells("TOTAL").Value
            Next

            If bEntrada = True Then
                EmbalagemLabel.Text = objAUX.FormatDec(drProduto("QTA_EMBALAGEM"), iCasasQtd, True)
                ' On this branch the suggestion always shows zero in the quantity format.
                SugestaoLabel.Text = objAUX.FormatDec("0,000", iCasasQtd, True)
                LinhaLabel.Text = drProduto("DSC_LINHA_PRODUTO").ToString
                FabricanteLabel.Text = drProduto("DSC_FANTASIA").ToString
                ' The code "T" shows the tax percentage with two decimals. Any other code, or an
                ' empty one, is shown as its own text.
                If drProduto("COD_TRIBUTACAO") IsNot DBNull.Value AndAlso drProduto("COD_TRIBUTACAO") = "T" Then
                    TributacaoLabel.Text = objAUX.FormatDec(drProduto("TRIBUTACAO"), 2, True)
                Else
                    TributacaoLabel.Text = drProduto("COD_TRIBUTACAO").ToString
                End If
                MargemLabel.Text = objAUX.FormatDec(drProduto("PER_MARGEM"), 2, True)
                Atributo1Label.Text = drProduto("DSC_ATRIBUTO_1").ToString
                Atributo2Label.Text = drProduto("DSC_ATRIBUTO_2").ToString


                AbcQLabel.Text = drProduto("CURVA_ABCQ").ToString
                RankQLabel.Text = drProduto("CURVA_RANKQ").ToString
                ' A null date leaves the label holding whatever it showed before.
                If drProduto("DTA_ULTIMA_COMPRA") IsNot DBNull.Value Then
                    dtCompraLabel.Text = oData.DToC(drProduto("DTA_ULTIMA_COMPRA"))
                End If
                CompraLabel.Text = objAUX.FormatDec(drProduto("VALOR_COMPRA"), iCasasVlr, True)

                QtdGridLabel.Text = objAUX.FormatDec(ProdutosDataGridView.Rows.Count, iCasasQtd, True)

                QtdLabel.Text = objAUX.FormatDec(Qtd, iCasasQtd, True)

                AbcVLabel.Text = drProduto("CURVA_ABCV").ToString
                RankVLabel.Text = drProduto("CURVA_RANKV").ToString
                If drProduto("DTA_ULTIMA_VENDA") IsNot DBNull.Value Then
                    dtVendaLabel.Text = oData.DToC(drProduto("DTA_ULTIMA_VENDA"))
                End If
                VendaLabel.Text = objAUX.FormatDec(drProduto("VALOR_VENDA"), iCasasVlr, True)
                ' Coverage is stock divided by computed demand, shown with no decimals, so stock
                ' 120 with demand 40 gives 3. Demand of zero or less shows "*" and the division is
                ' not done.
                If drProduto("QTA_DEMANDA_CALCULADA") <= 0 Then
                    EstoqueLabel.Text = "*"
                Else
                    EstoqueLabel.Text = objAUX.FormatDec(drProduto("QTA_ESTOQUE") / drProduto("QTA_DEMANDA_CALCULADA"), 0, True)
                End If
                ' On this branch the purchase coverage label simply copies the stock coverage.
                CompraDemLabel.Text = EstoqueLabel.Text
                TotalLabel.Text = objAUX.FormatDec(Total, iCasasVlr, True)

            Else
                '--- determina linha
                If bPrimeiro = True AndAlso ProdutosDataGridView.Rows.Count > 0 Then
                    ' The first row is used only when the grid has rows. With bPrimeiro false, the
                    ' current cell's row is used.
                    iLinha = 0
                ElseIf bPrimeiro = False Then
                    iLinha = ProdutosDataGridView.CurrentCell.RowIndex
                End If
                If iLinha >= 0 Then
                    ' Cell values are copied as their stored text, without going through FormatDec
                    ' again.
                    ProdutoTextBox.Text = ProdutosDataGridView.Rows(iLinha).Cells("DESCRICAO").Value.ToString
                    EmbalagemLabel.Text = ProdutosDataGridView.Rows(iLinha).Cells("EMBALAGEM").Value.ToString
                    SugestaoLabel.Text = ProdutosDataGridView.Rows(iLinha).Cells("SUGESTAO").Value.ToString
                    LinhaLabel.Text = ProdutosDataGridView.Rows(iLinha).Cells("LINHA").Value.ToString
                    FabricanteLabel.Text = ProdutosDataGridView.Rows(iLinha).Cells("FABRICANTE").Value.ToString
                    If ProdutosDataGridView.Rows(iLinha).Cells("TRIBUTADO").Value IsNot DBNull.Value AndAlso ProdutosDataGridView.Rows(iLinha).Cells("TRIBUTADO").Value = "T" Then
                        TributacaoLabel.Text = ProdutosDataGridView.Rows(iLinha).Cells("TRIBUTACAO").Value.ToString
                    Else
                        TributacaoLabel.Text = ProdutosDataGridView.Rows(iLinha).Cells("TRIBUTADO").Value.ToString
                    End If
                    MargemLabel.Text = ProdutosDataGridView.Rows(iLinha).Cells("MARGEM").Value.ToString
                    Atributo1Label.Text = ProdutosDataGridView.Rows(iLinha).Cells("ATRIBUTO1").Value.ToString
                    Atributo2Label.Text = ProdutosDataGridView.Rows(iLinha).Cells("ATRIBUTO2").Value.ToString

                    AbcQLabel.Text = ProdutosDataGridView.Rows(iLinha).Cells("ABCQTD").Value.ToString
                    RankQLabel.Text = ProdutosDataGridView.Rows(iLinha).Cells("RANKINGQTD").Value.ToString
                    ' An empty cell keeps the previous date text on the label.
                    If ProdutosDataGridView.Rows(iLinha).Cells("ULTIMACOMPRA").Value IsNot Nothing Then
                        dtCompraLabel.Text = ProdutosDataGridView.Rows(iLinha).Cells("ULTIMACOMPRA").Value.ToString
                    End If
                    CompraLabel.Text = ProdutosDataGridView.Rows(iLinha).Cells("VALORCOMPRA").Value.ToString
                    ' Only this branch sets the order number, and it takes it from drPedido.
                    PedidoLabel.Text = drPedido("NRO_PEDIDO").ToString

                    QtdGridLabel.Text = objAUX.FormatDec(ProdutosDataGridView.Rows.Count, iCasasQtd, True)

                    QtdLabel.Text = objAUX.FormatDec(Qtd, iCasasQtd, True)

                    AbcVLabel.Text = ProdutosDataGridView.Rows(iLinha).Cells("ABCVALOR").Value.ToString
                    RankVLabel.Text = ProdutosDataGridView.Rows(iLinha).Cells("RANKINGVALOR").Value.ToString
                    If ProdutosDataGridView.Rows(iLinha).Cells("ULTIMAVENDA").Value IsNot Nothing Then
                        dtVendaLabel.Text = ProdutosDataGridView.Rows(iLinha).Cells("ULTIMAVENDA").Value.ToString
                    End If
                    VendaLabel.Text = ProdutosDataGridView.Rows(iLinha).Cells("VALORVENDA").Value.ToString
                    ' A demand of zero or less turns both coverage labels into "*". Otherwise the
                    ' purchase coverage is the row's COMPRA divided by demand, so 80 with demand
                    ' 40 gives 2.
                    If ProdutosDataGridView.Rows(iLinha).Cells("DEMANDACALCULADA").Value <= 0 Then
                        EstoqueLabel.Text = "*"
                        CompraDemLabel.Text = "*"
                    Else
                        EstoqueLabel.Text = objAUX.FormatDec(ProdutosDataGridView.Rows(iLinha).Cells("ESTOQUE").Value / ProdutosDataGridView.Rows(iLinha).Cells("DEMANDACALCULADA").Value, 0, True)
                        CompraDemLabel.Text = objAUX.FormatDec(ProdutosDataGridView.Rows(iLinha).Cells("COMPRA").Value / ProdutosDataGridView.Rows(iLinha).Cells("DEMANDACALCULADA").Value, 0, True)
                    End If

                    ' This is the total of all grid rows, not just the selected row.
                    TotalLabel.Text = objAUX.FormatDec(Total, iCasasVlr, True)
                End If
            End If

        Catch ex As Exception
            ' Labels written before the failure keep their new text, and the rest keep their old
            ' text.
            MessageBox.Show(ex.Message, "Erro AtualizaGrid", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub
    ''' <summary>
    ''' F2 and F5 are enabled exactly when the products grid is enabled.
    ''' </summary>
    Private Sub Botao(bHab As Boolean)
        Try

            F2Button.Enabled = ProdutosDataGridView.Enabled
            F5Button.Enabled = ProdutosDataGridView.Enabled

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Botao", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
