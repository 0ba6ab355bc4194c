' Compares each product's registered purchase price with its price on a note, as a discount
' percentage. On load, desenha rebuilds the five result columns, then Preenche reads every row of
' the public dgProduto grid once. Rows where both prices are above zero get the note price after
' its own percentage discount and the percentage gap from the purchase price. Rows with a zero
' price raise a warning instead. Escape, F9 or F12 closes the form.
Imports Auxiliares.Publicas
Imports Almevik

Public Class FormComparacao
    '________________________________________________________________________________________________________________________
    ' Declarações para chamar outros formulários

    Public dgProduto As New System.Windows.Forms.DataGridView

    '________________________________________________________________________________________________________________________
    '   Desenha
    '________________________________________________________________________________________________________________________

    Private Sub desenha()

        Try

            ' Limpa todas as linhas
            If ProdutoDataGridView.RowCount > 0 Then
                ' Clearing rows and columns first lets desenha run again without leaving duplicate
                ' columns or stale rows.
                ProdutoDataGridView.Rows.Clear()
            End If

            ' Limpa todas as colunas
            If ProdutoDataGridView.Columns.Count > 0 Then
                ProdutoDataGridView.Columns.Clear()
            End If

            ' Coloca as colunas no grid
            ProdutoDataGridView.Columns.Add("CODIGO", "Código")
            ' Preenche adds rows by position, so these five columns must stay in this order.
            ProdutoDataGridView.Columns("CODIGO").Width = 150

            ProdutoDataGridView.Columns("CODIGO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

            ProdutoDataGridView.Columns.Add("DESCRICAO", "Descrição")
            ProdutoDataGridView.Columns("DESCRICAO").Width = 150

            ProdutoDataGridView.Columns("DESCRICAO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

            ProdutoDataGridView.Columns.Add("COMPRA", "Cadastro")
            ProdutoDataGridView.Columns("COMPRA").Width = 150

            ProdutoDataGridView.Columns("COMPRA").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            ' A Decimal value type makes the grid parse and format these cells as numbers rather
            ' than text.
            ProdutoDataGridView.Columns("COMPRA").ValueType = GetType(Decimal)

            ProdutoDataGridView.Columns.Add("UNITARIO", "Nota")
            ProdutoDataGridView.Columns("UNITARIO").Width = 150

            ProdutoDataGridView.Columns("UNITARIO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            ProdutoDataGridView.Columns("UNITARIO").ValueType = GetType(Decimal)

            ProdutoDataGridView.Columns.Add("DESCONTO", "Desconto %")
            ProdutoDataGridView.Columns("DESCONTO").Width = 150

            ProdutoDataGridView.Columns("DESCONTO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            ProdutoDataGridView.Columns("DESCONTO").ValueType = GetType(Decimal)

        Catch ex As Exception

            MessageBox.Show(ex.Message, "Erro Desenhar", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub

    '________________________________________________________________________________________________________________________
    '   Load
    '________________________________________________________________________________________________________________________

    Private Sub FormComparacao_Load(sender As Object, e As EventArgs) Handles Me.Load

        Try

            ' desenha must run before Preenche, because Rows.Add needs the columns to exist.
            desenha()

            Preenche()

            ' Mantem o Formulario Aberto na Frente
            objAUX.WinTop000(Me.Handle)

        Catch ex As Exception

            MessageBox.Show(ex.Message, "Erro FormComparacao_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub

    '________________________________________________________________________________________________________________________
    '   Preenche
    '________________________________________________________________________________________________________________________

    Private Sub Preenche()

        Dim dValor As Decimal
        Dim dDesco As Decimal

        Dim sMens As String = String.Empty

        Try

            For k As Integer = 0 To dgProduto.RowCount - 1

                '' ZERA VARIAVEIS
                dValor = 0
                dDesco = 0

                With dgProduto.Rows(k)

                    ' Both prices must be above zero. A zero purchase price would make the
                    ' discount formula divide by zero.
                    If (.Cells("UNITARIO").Value > 0) AndAlso (Convert.ToDecimal(.Cells("COMPRA").Value) > 0) Then

                        ' VALOR ORIGINAL DO PRODUTO NA NOTA
                        dValor = .Cells("UNITARIO").Value

                        ' The note's own discount is a percentage of the unit price. For example,
                        ' UNITARIO 50 with DESCONTO 10 gives 50 - 50 * 10 / 100 = 45.
                        If (.Cells("DESCONTO").Value > 0) Then

                            ' VALOR COM DESCONTO NA NOTA (SE HOUVER)
                            dValor = .Cells("UNITARIO").Value - (.Cells("UNITARIO").Value * .Cells("DESCONTO").Value / 100)

                        End If

                        ' DESCONTO
                        dDesco = ((((Convert.ToDecimal(.Cells("COMPRA").Value) - dValor) / Convert.ToDecimal(.Cells("COMPRA").Value)) * 100))

                        ' dDesco is how far the net note price falls below the purchase price, as
                        ' a percentage. For example, COMPRA 50 and net 45 give (50 - 45) / 50 *
                        ' 100 = 10. A note price above the purchase price gives a negative value.
                        ' The prices pass through FormatDec with ProPublicas.iCasasVlr places and
                        ' the percentage with 2, then go back to Decimal for the typed columns.
                        ProdutoDataGridView.Rows.Add(.Cells("CODIGO").Value _
                                                     , .Cells("DESCRICAO").Value _
                                                     , Convert.ToDecimal(objAUX.FormatDec(.Cells("COMPRA").Value, ProPublicas.iCasasVlr, True)) _
                                                     , Convert.ToDecimal(objAUX.FormatDec(dValor, ProPublicas.iCasasVlr, True)) _
                                                     , Convert.ToDecimal(objAUX.FormatDec(dDesco, 2, True)))

                    Else

                        ' Reset for every rejected row, so each warning names only this product's
                        ' zero prices.
                        sMens = String.Empty

                        If Convert.ToDecimal(.Cells("COMPRA").Value) = 0 Then
                            sMens &= "O Valor De Compra Do Produto Esta Igual A Zero." & vbNewLine
                        End If

                        If Convert.ToDecimal(.Cells("UNITARIO").Value) = 0 Then
                            sMens &= "O Valor Unitário Do Produto Esta Igual A Zero." & vbNewLine
                        End If

                        ' Only exact zeros are reported, so a row skipped for a negative price
                        ' produces no message.
                        If sMens <> String.Empty Then

                            sMens &= "Produto " & .Cells("CODIGO").Value & "."

                            ' One modal warning is shown per rejected row, and the loop continues
                            ' after it is closed.
                            MessageBox.Show(Me, sMens, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)

                        End If

                    End If

                End With

            Next

            ' FOCA NO PRODUTO
            ProdutoDataGridView.Focus()

            ' Puts keyboard focus on the result grid once all rows are added.
            ProdutoDataGridView.Select()

        Catch ex As Exception

            MessageBox.Show(ex.Message, "Erro Preenche", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub

    '________________________________________________________________________________________________________________________
    '   Sair
    '________________________________________________________________________________________________________________________

    Private Sub sair()

        Try

            ' Closing is routed through here so any failure is shown in its own message box.
            Me.Close()

        Catch ex As Exception

            MessageBox.Show(ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub

    '________________________________________________________________________________________________________________________
    '   Teclas De Funções
    '________________________________________________________________________________________________________________________

    Private Sub FormComparacao_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown

        Try

            Select Case e.KeyValue

                ' Other keys are ignored by this handler.
                Case Keys.Escape, Keys.F9, Keys.F12    ' SAIR
                    sair()

            End Select

        Catch ex As Exception

            MessageBox.Show(ex.Message, "Erro FormComparacao_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub

End Class
