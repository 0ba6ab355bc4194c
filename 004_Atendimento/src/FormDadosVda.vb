' Shows a summary of a sale's items. On load it builds nine display columns, then copies each row
' of a caller-supplied product grid into them with computed gross value, discount, cost and
' mark-up. It then totals the same source rows into mark-up and discount labels. The caller must
' set _ProdGrid, _sNroVda and _bCheck before the form loads, because they are read only during
' Load. Helper methods wrap failures with their own name and rethrow, and the Load and KeyDown
' handlers show them in a message box.
Imports Auxiliares.Publicas
Imports Almevik

Public Class FormDadosVda

    ''' <summary>
    ''' Source grid whose rows are read by fixed cell index (3, 9, 10, 12, 14, 15, 21, 29, 30). If
    ''' the caller never replaces this new empty grid, no rows are shown and every total stays zero.
    ''' </summary>
    Public _ProdGrid As New DataGridView
    Public _sNroVda As String = String.Empty
    ''' <summary>
    ''' When True, the per-unit discount in cell 29 is left out of every discount amount, both per
    ''' row and in the totals.
    ''' </summary>
    Public _bCheck As Boolean

    ''' <summary>
    ''' Recomputes the footer figures from the source rows, not from the display grid, so it repeats
    ''' the per-row formulas of Preenche in summed form.
    ''' </summary>
    Private Sub AtualizaGrid()

        Dim dDescSum As Decimal
        Dim dValTot As Decimal
        Dim dPrecCusto As Decimal
        Dim dPrecVda As Decimal
        Dim dMarkup As Decimal
        Dim dPerDesc As Decimal
        Dim dValPDesc As Decimal = 0

        Try

            For i As Integer = 0 To _ProdGrid.RowCount - 1

                Dim Linha As DataGridViewRow = _ProdGrid.Rows(i)

                dDescSum += Linha.Cells.Item(30).Value
                ' Cost accumulates as quantity times the ratio cell 10 / cell 9, the same value
                ' Preenche shows in the Custo column.
                dPrecCusto += Linha.Cells.Item(14).Value * (Linha.Cells.Item(10).Value / Linha.Cells.Item(9).Value)
                ' Gross value of the row (quantity times unit price), reassigned each pass and
                ' added to dPrecVda at the end of the loop.
                dValPDesc = Linha.Cells.Item(14).Value * Linha.Cells.Item(12).Value

                ' Null or empty discount cells are skipped, so a row without a discount adds
                ' nothing.
                If Not Linha.Cells.Item(21).Value Is Nothing Then
                    If Not Linha.Cells.Item(21).Value.ToString = "" Then
                        dValTot += Linha.Cells.Item(21).Value
                    End If
                End If
                If Not _bCheck Then
                    If Not Linha.Cells.Item(29).Value Is Nothing Then
                        If Not Linha.Cells.Item(29).Value.ToString = "" Then
                            ' The per-unit discount in cell 29 is scaled by quantity before it is
                            ' added.
                            dValTot += Linha.Cells.Item(14).Value * Linha.Cells.Item(29).Value
                        End If
                    End If
                End If
                dPrecVda += dValPDesc

            Next

            ' Mark-up is taken over net value. For example, net 200 and cost 150 give (200 - 150)
            ' / 200 * 100 = 25.00. With no net value it stays 0.
            If dDescSum <> 0 Then
                dMarkup = ((dDescSum - dPrecCusto) / dDescSum) * 100
            End If
            PerMarkLabel.Text = objAUX.FormatDec(dMarkup, 2, True)

            If dPrecVda <> 0 Then
                ' The discount percentage is relative to gross. For example, a discount of 20 on a
                ' gross of 200 gives 10.00.
                dPerDesc = (dValTot * 100) / dPrecVda
            End If
            ' Money uses the configured number of decimal places, and percentages use 2.
            VlrdescLabel.Text = objAUX.FormatDec(dValTot, ProPublicas.iCasasVlr, True)
            PerdescLabel.Text = objAUX.FormatDec(dPerDesc, 2, True)

            VdaLabel.Text = _sNroVda

        Catch ex As Exception

            Throw New Exception("Erro AtualizaGrid" & vbNewLine & ex.Message)

        End Try
    End Sub
    ''' <summary>
    ''' Adds the nine display columns in the same order in which Preenche passes its values, so any
    ''' column added, removed or reordered here must be matched in that Rows.Add call.
    ''' </summary>
    Private Sub Desenhar()

        Dim newFontTit As New System.Drawing.Font("Arial", 8)

        Try

            With ProdutosDataGridView

                .ColumnHeadersDefaultCellStyle.Font = MyBase.Font

                .Columns.Add("DSC_PRODUTO", "Descrição")
                .Columns("DSC_PRODUTO").Width = 160
                .Columns("DSC_PRODUTO").DefaultCellStyle.Font = newFontTit

                .Columns.Add("QTD_PEDIDO", "Qtde.")
                .Columns("QTD_PEDIDO").Width = 60
                .Columns("QTD_PEDIDO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("QTD_PEDIDO").DefaultCellStyle.Font = newFontTit

                .Columns.Add("VLR_ITEM", "Unitário")
                .Columns("VLR_ITEM").Width = 70
                .Columns("VLR_ITEM").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("VLR_ITEM").DefaultCellStyle.Font = newFontTit

                .Columns.Add("VLR_TOTAL", "Total")
                .Columns("VLR_TOTAL").Width = 70
                .Columns("VLR_TOTAL").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("VLR_TOTAL").DefaultCellStyle.Font = newFontTit

                .Columns.Add("VLR_DESCONTO", "Desc. $")
                .Columns("VLR_DESCONTO").Width = 80
                .Columns("VLR_DESCONTO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("VLR_DESCONTO").DefaultCellStyle.Font = newFontTit

                .Columns.Add("VLR_LIQUIDO", "Liquido")
                .Columns("VLR_LIQUIDO").Width = 75
                .Columns("VLR_LIQUIDO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("VLR_LIQUIDO").DefaultCellStyle.Font = newFontTit

                .Columns.Add("PER_DESCONTO", "Desc. %")
                .Columns("PER_DESCONTO").Width = 85
                .Columns("PER_DESCONTO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("PER_DESCONTO").DefaultCellStyle.Font = newFontTit

                .Columns.Add("VLR_PMU", "Custo")
                .Columns("VLR_PMU").Width = 70
                .Columns("VLR_PMU").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("VLR_PMU").DefaultCellStyle.Font = newFontTit

                .Columns.Add("PER_MARKUP", "Mark-Up")
                .Columns("PER_MARKUP").Width = 65
                .Columns("PER_MARKUP").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                .Columns("PER_MARKUP").DefaultCellStyle.Font = newFontTit

            End With

        Catch ex As Exception

            Throw New Exception("Erro Desenhar" & vbNewLine & ex.Message)

        End Try
    End Sub
    ''' <summary>
    ''' Order matters: Preenche adds rows of nine values, which needs the columns from Desenhar. A
    ''' failure in any step skips the later ones and is reported in one message box.
    ''' </summary>
    Private Sub FormDadosVda_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Try

            Desenhar()
            Preenche()
            AtualizaGrid()

        Catch ex As Exception

            MessageBox.Show(Me, ex.Message, "Erro Load", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try
    End Sub
    Private Sub Preenche()

        Dim dMarkup As Decimal
        Dim dDesc As Decimal
        Dim dPerDesc As Decimal

        Try

            ' An empty source grid adds no rows.
            If _ProdGrid.RowCount > 0 Then

                Dim dValPDesc As Decimal

                For i As Integer = 0 To _ProdGrid.RowCount - 1

                    Dim Linha As DataGridViewRow = _ProdGrid.Rows(i)

                    dDesc = 0
                    dPerDesc = 0
                    ' Per-row mark-up is (net - cost) / net * 100, or 0 when net is 0. For
                    ' example, net 50 and cost 40 give 20.00.
                    dMarkup = (Linha.Cells.Item(30).Value - (Linha.Cells.Item(14).Value * (Linha.Cells.Item(10).Value / Linha.Cells.Item(9).Value)))
                    If Linha.Cells.Item(30).Value <> 0 Then dMarkup = dMarkup / Linha.Cells.Item(30).Value Else dMarkup = 0
                    dMarkup = dMarkup * 100
                    ' Passes through FormatDec with 2 places before it is formatted again for the
                    ' row.
                    dMarkup = objAUX.FormatDec(dMarkup, 2, True)
                    dValPDesc = Linha.Cells.Item(14).Value * Linha.Cells.Item(12).Value

                    If Not Linha.Cells.Item(21).Value Is Nothing Then
                        If Not Linha.Cells.Item(21).Value.ToString = "" Then
                            dDesc = Linha.Cells.Item(21).Value
                        End If
                    End If
                    If Not _bCheck Then
                        If Not Linha.Cells.Item(29).Value Is Nothing Then
                            If Not Linha.Cells.Item(29).Value.ToString = "" Then
                                dDesc += Linha.Cells.Item(14).Value * Linha.Cells.Item(29).Value
                            End If
                        End If
                    End If

                    ' A percentage is computed only for a positive discount, and its base is cell
                    ' 15 rather than the gross value used in the totals. For example, a discount
                    ' of 5 on a base of 100 gives 5.00.
                    If dDesc > 0 Then
                        dPerDesc = (dDesc * 100) / Linha.Cells.Item(15).Value
                    End If

                    ' Values go in column order: description, quantity, unit price, gross,
                    ' discount, net, discount %, cost, mark-up.
                    ProdutosDataGridView.Rows.Add(Linha.Cells.Item(3).Value,
                                                  Linha.Cells.Item(14).Value,
                                                  Linha.Cells.Item(12).Value,
                                                  objAUX.FormatDec(dValPDesc, ProPublicas.iCasasVlr, True),
                                                  objAUX.FormatDec(dDesc, ProPublicas.iCasasVlr, True),
                                                  Linha.Cells.Item(30).Value,
                                                  objAUX.FormatDec(dPerDesc, 2, True),
                                                  objAUX.FormatDec(Linha.Cells.Item(14).Value * (Linha.Cells.Item(10).Value / Linha.Cells.Item(9).Value), ProPublicas.iCasasVlr, True),
                                                  objAUX.FormatDec(dMarkup, 2, True))

                Next

            End If

        Catch ex As Exception

            Throw New Exception("Erro Prenche" & vbNewLine & ex.Message)

        End Try
    End Sub
    ''' <summary>
    ''' Closes the form, wrapping any failure so the key handler can report it.
    ''' </summary>
    Private Sub Sair()
        Try
            Me.Close()
        Catch ex As Exception
            Throw New Exception("Erro Sair" & vbNewLine & ex.Message)
        End Try
    End Sub

    Private Sub FormDadosVda_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown

        Try

            Select Case e.KeyValue

                ' Escape, F9 and F12 all close the form.
                Case Keys.Escape, Keys.F9, Keys.F12
                    Sair()

            End Select

        Catch ex As Exception

            MessageBox.Show(Me, ex.Message, "Erro FormDadosVda_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub

End Class
