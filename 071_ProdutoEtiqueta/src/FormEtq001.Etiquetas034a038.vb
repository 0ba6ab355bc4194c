' Builds label data from the product grid and opens a print preview for five label layouts. Each
' routine shows a progress window and defines the columns of the print form's DataTable. It then
' walks the grid rows that are selected and have a quantity above zero, writing one label per unit
' of quantity into table rows. It closes the progress window and shows the preview only if at
' least one label was written. The routines differ in how many labels share a table row and in
' which fields they fill: either store name, code, description and sale price, or description,
' sale price and a final price that switches to the promotional price when _bPromo is set. The
' print form is disposed in the Finally block whether the routine succeeds or fails.
Imports Auxiliares
Imports Almevik

Partial Public Class FormEtq001
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each label fills the next numbered slot of the current table row, and a new row is started
    ''' after three slots are used. iEtq is passed to the print form as it is.
    ''' </summary>
    Private Sub Etiqueta_034(iEtq As Integer)
        Dim ProView As New ClassPrint.FormPrint
        Dim iEtiqueta, iContaProduto As Integer
        Dim lPrint As Boolean = False
        Dim sNomeEmpresa As String = String.Empty
        Try
            _oMsg = New FrmShowAlert
            _oMsg.Show(Me)

            _oMsg.lblMSG.Text = "Aguarde..."
            _oMsg.lblMSG.Refresh()
            _oMsg.Refresh()

            ' Four slot groups are declared, but the loop below only writes slots 1 to 3 of each
            ' row.
            With ProView.dtEtiqueta
                .Columns.Add("DSC_LOJA")
                .Columns.Add("DSC_PRODUTO1")
                .Columns.Add("COD_PRODUTO1")
                .Columns.Add("VALOR_VENDA1")

                .Columns.Add("DSC_PRODUTO2")
                .Columns.Add("COD_PRODUTO2")
                .Columns.Add("VALOR_VENDA2")

                .Columns.Add("DSC_PRODUTO3")
                .Columns.Add("COD_PRODUTO3")
                .Columns.Add("VALOR_VENDA3")

                .Columns.Add("DSC_PRODUTO4")
                .Columns.Add("COD_PRODUTO4")
                .Columns.Add("VALOR_VENDA4")
            End With

            ' Row 0 exists before the loop so the first label has a row to write into, and later
            ' rows are added only when the current one is full. If no grid row qualifies, the
            ' table keeps this single blank row, but lPrint stays False and no preview is shown.
            ProView.dtEtiqueta.Rows.Add()
            iEtiqueta = 1
            iContaProduto = 0
            ' The store name is read once and then copied into every row that receives labels.
            sNomeEmpresa = drEmpresa("DSC_LOJA").ToString

            For i = 1 To ProdutoDataGridView.Rows.Count
                _oMsg.lblMSG.Text = "Produto " & i & " De " & ProdutoDataGridView.Rows.Count
                _oMsg.lblMSG.Refresh()
                _oMsg.Refresh()

                ' The cell values are late bound, so SEL must convert to Boolean and QTD must
                ' compare as a number. A conversion failure jumps to the Catch block and no
                ' preview appears.
                If ProdutoDataGridView.Rows(i - 1).Cells("SEL").Value AndAlso ProdutoDataGridView.Rows(i - 1).Cells("QTD").Value > 0 Then
                    lPrint = True

                    ' Puts the store name on the row the next label lands in. This matters for row
                    ' 0, because rows added later get the name when they are created.
                    ProView.dtEtiqueta.Rows(iContaProduto)("DSC_LOJA") = sNomeEmpresa

                    ' The loop runs once per unit of QTD, so a QTD of 2 produces two identical
                    ' labels for this product.
                    For j1 As Integer = 0 To ProdutoDataGridView.Rows(i - 1).Cells("QTD").Value - 1
                        With ProdutoDataGridView.Rows(i - 1)
                            ' iEtiqueta is the next free slot. Example with QTD 5 starting at row
                            ' 0: slots 1, 2 and 3 are filled and iEtiqueta reaches 4. The fourth
                            ' label adds row 1, goes to slot 1 and sets iEtiqueta to 2. The fifth
                            ' label goes to slot 2, leaving iEtiqueta at 3.
                            If iEtiqueta > 3 Then
                                ProView.dtEtiqueta.Rows.Add()
                                ' It is set to 2, not 1, because slot 1 of the new row is written
                                ' just below.
                                iEtiqueta = 2
                                ' Points at the row just added, so the following labels write into
                                ' it.
                                iContaProduto = ProView.dtEtiqueta.Rows.Count - 1

                                ProView.dtEtiqueta.Rows(iContaProduto)("DSC_LOJA") = sNomeEmpresa
                                ProView.dtEtiqueta.Rows(iContaProduto)("COD_PRODUTO1") = .Cells("CODIGO").Value

                                ProView.dtEtiqueta.Rows(iContaProduto)("DSC_PRODUTO1") = .Cells("DESCRICAO").Value
                                ' The price is passed through objAUX.FormatDec using the form's
                                ' iCasasVlr setting. The same call is used for every price column
                                ' in this file.
                                ProView.dtEtiqueta.Rows(iContaProduto)("VALOR_VENDA1") = objAUX.FormatDec(.Cells("VENDA").Value, iCasasVlr, True)
                            Else
                                ' The column name is built from the slot number, so iEtiqueta 3
                                ' writes COD_PRODUTO3, DSC_PRODUTO3 and VALOR_VENDA3.
                                ProView.dtEtiqueta.Rows(iContaProduto)("COD_PRODUTO" & iEtiqueta) = .Cells("CODIGO").Value

                                ProView.dtEtiqueta.Rows(iContaProduto)("DSC_PRODUTO" & iEtiqueta) = .Cells("DESCRICAO").Value
                                ProView.dtEtiqueta.Rows(iContaProduto)("VALOR_VENDA" & iEtiqueta) = objAUX.FormatDec(.Cells("VENDA").Value, iCasasVlr, True)

                                iEtiqueta += 1
                            End If
                        End With
                    Next
                End If
            Next

            ' Closes the progress window before the modal preview opens. The Finally block calls
            ' FechaShow again on both the success and the failure paths.
            FechaShow(_oMsg)

            ' lPrint becomes True only when at least one grid row passed the selection and
            ' quantity test.
            If lPrint Then
                ProView.iEtiqueta = iEtq
                ProView.ShowDialog()
            End If
        Catch ex As Exception
            ' Any exception ends the routine with a message box whose caption names the routine,
            ' and the preview is skipped.
            MessageBox.Show(Me, ex.Message, "Erro Etiqueta_034", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            FechaShow(_oMsg)
            ' Runs whether or not the preview was shown, so the print form never outlives this
            ' call.
            ProView.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Puts one label per table row, holding description, sale price and final price. It has no
    ''' store name or code.
    ''' </summary>
    Private Sub Etiqueta_035(iEtq As Integer)
        Dim ProView As New ClassPrint.FormPrint
        Dim iEtiqueta, iContaProduto As Integer
        Dim lPrint As Boolean = False
        Try
            _oMsg = New FrmShowAlert
            _oMsg.Show(Me)

            _oMsg.lblMSG.Text = "Aguarde..."
            _oMsg.lblMSG.Refresh()
            _oMsg.Refresh()

            ' Only slot 1 columns exist, matching the one-label-per-row layout.
            With ProView.dtEtiqueta
                .Columns.Add("DSC_PRODUTO1")
                .Columns.Add("VALOR_VENDA1")
                .Columns.Add("VLR_FINAL1")
            End With

            ProView.dtEtiqueta.Rows.Add()
            iEtiqueta = 1
            iContaProduto = 0

            For i = 1 To ProdutoDataGridView.Rows.Count
                _oMsg.lblMSG.Text = "Produto " & i & " De " & ProdutoDataGridView.Rows.Count
                _oMsg.lblMSG.Refresh()
                _oMsg.Refresh()

                If ProdutoDataGridView.Rows(i - 1).Cells("SEL").Value AndAlso ProdutoDataGridView.Rows(i - 1).Cells("QTD").Value > 0 Then
                    lPrint = True

                    For j1 As Integer = 0 To ProdutoDataGridView.Rows(i - 1).Cells("QTD").Value - 1
                        With ProdutoDataGridView.Rows(i - 1)
                            ' After the first label iEtiqueta is 2, so every later label starts a
                            ' new row, even when it belongs to a different product. Example: two
                            ' products with QTD 2 and 1 give three rows.
                            If iEtiqueta > 1 Then
                                ProView.dtEtiqueta.Rows.Add()
                                iEtiqueta = 1
                                iContaProduto = ProView.dtEtiqueta.Rows.Count - 1
                            End If

                            ProView.dtEtiqueta.Rows(iContaProduto)("DSC_PRODUTO1") = .Cells("DESCRICAO").Value
                            ProView.dtEtiqueta.Rows(iContaProduto)("VALOR_VENDA1") = objAUX.FormatDec(.Cells("VENDA").Value, iCasasVlr, True)

                            ' The final price comes from VLR_PROMO when _bPromo is set and from
                            ' VENDA otherwise. When promotions are off, VALOR_VENDA1 and
                            ' VLR_FINAL1 therefore hold the same text.
                            If _bPromo Then
                                ' iEtiqueta is always 1 at this point, so the column written is
                                ' VLR_FINAL1.
                                ProView.dtEtiqueta.Rows(iContaProduto)("VLR_FINAL" & iEtiqueta) = objAUX.FormatDec(.Cells("VLR_PROMO").Value, iCasasVlr, True)
                            Else
                                ProView.dtEtiqueta.Rows(iContaProduto)("VLR_FINAL" & iEtiqueta) = objAUX.FormatDec(.Cells("VENDA").Value, iCasasVlr, True)
                            End If

                            ' Marks the row as used, so the next label triggers a new row.
                            iEtiqueta += 1
                        End With
                    Next
                End If
            Next

            FechaShow(_oMsg)

            If lPrint Then
                ProView.iEtiqueta = iEtq
                ProView.ShowDialog()
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Etiqueta_035", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            FechaShow(_oMsg)
            ProView.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same columns and store-name handling as Etiqueta_034, but starts a new row once
    ''' slot 1 is used. The result is one label per row, always in slot 1.
    ''' </summary>
    Private Sub Etiqueta_036(iEtq As Integer)
        Dim ProView As New ClassPrint.FormPrint
        Dim iEtiqueta, iContaProduto As Integer
        Dim lPrint As Boolean = False
        Dim sNomeEmpresa As String = String.Empty
        Try
            _oMsg = New FrmShowAlert
            _oMsg.Show(Me)

            _oMsg.lblMSG.Text = "Aguarde..."
            _oMsg.lblMSG.Refresh()
            _oMsg.Refresh()

            With ProView.dtEtiqueta
                .Columns.Add("DSC_LOJA")
                .Columns.Add("DSC_PRODUTO1")
                .Columns.Add("COD_PRODUTO1")
                .Columns.Add("VALOR_VENDA1")

                .Columns.Add("DSC_PRODUTO2")
                .Columns.Add("COD_PRODUTO2")
                .Columns.Add("VALOR_VENDA2")

                .Columns.Add("DSC_PRODUTO3")
                .Columns.Add("COD_PRODUTO3")
                .Columns.Add("VALOR_VENDA3")

                .Columns.Add("DSC_PRODUTO4")
                .Columns.Add("COD_PRODUTO4")
                .Columns.Add("VALOR_VENDA4")
            End With

            ProView.dtEtiqueta.Rows.Add()
            iEtiqueta = 1
            iContaProduto = 0

            sNomeEmpresa = drEmpresa("DSC_LOJA").ToString

            For i = 1 To ProdutoDataGridView.Rows.Count
                _oMsg.lblMSG.Text = "Produto " & i & " De " & ProdutoDataGridView.Rows.Count
                _oMsg.lblMSG.Refresh()
                _oMsg.Refresh()

                If ProdutoDataGridView.Rows(i - 1).Cells("SEL").Value AndAlso ProdutoDataGridView.Rows(i - 1).Cells("QTD").Value > 0 Then
                    lPrint = True

                    ' This only affects the current row. Rows added inside the loop get the store
                    ' name when they are created.
                    ProView.dtEtiqueta.Rows(iContaProduto)("DSC_LOJA") = sNomeEmpresa

                    For j1 As Integer = 0 To ProdutoDataGridView.Rows(i - 1).Cells("QTD").Value - 1
                        With ProdutoDataGridView.Rows(i - 1)
                            ' Example with QTD 3: the first label takes the Else branch into slot
                            ' 1 of row 0, and iEtiqueta becomes 2. The second and third labels
                            ' each add a row and write slot 1, giving three rows. The Else branch
                            ' runs only for the very first label of the whole run.
                            If iEtiqueta > 1 Then
                                ProView.dtEtiqueta.Rows.Add()
                                ' Stays 2, so the next label again exceeds the threshold and opens
                                ' another row.
                                iEtiqueta = 2
                                iContaProduto = ProView.dtEtiqueta.Rows.Count - 1

                                ProView.dtEtiqueta.Rows(iContaProduto)("DSC_LOJA") = sNomeEmpresa
                                ProView.dtEtiqueta.Rows(iContaProduto)("COD_PRODUTO1") = .Cells("CODIGO").Value

                                ProView.dtEtiqueta.Rows(iContaProduto)("DSC_PRODUTO1") = .Cells("DESCRICAO").Value
                                ProView.dtEtiqueta.Rows(iContaProduto)("VALOR_VENDA1") = objAUX.FormatDec(.Cells("VENDA").Value, iCasasVlr, True)
                            Else
                                ProView.dtEtiqueta.Rows(iContaProduto)("COD_PRODUTO" & iEtiqueta) = .Cells("CODIGO").Value

                                ProView.dtEtiqueta.Rows(iContaProduto)("DSC_PRODUTO" & iEtiqueta) = .Cells("DESCRICAO").Value
                                ProView.dtEtiqueta.Rows(iContaProduto)("VALOR_VENDA" & iEtiqueta) = objAUX.FormatDec(.Cells("VENDA").Value, iCasasVlr, True)

                                iEtiqueta += 1
                            End If
                        End With
                    Next
                End If
            Next

            ' Closes the progress window before the preview. The Finally block closes it again
            ' either way.
            FechaShow(_oMsg)

            If lPrint Then
                ProView.iEtiqueta = iEtq
                ProView.ShowDialog()
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Etiqueta_036", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            FechaShow(_oMsg)
            ProView.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' The body matches Etiqueta_036 statement for statement, and only the error caption differs. A
    ''' change to one routine does not carry over to the other.
    ''' </summary>
    Private Sub Etiqueta_037(iEtq As Integer)
        Dim ProView As New ClassPrint.FormPrint
        Dim iEtiqueta, iContaProduto As Integer
        Dim lPrint As Boolean = False
        Dim sNomeEmpresa As String = String.Empty
        Try
            _oMsg = New FrmShowAlert
            _oMsg.Show(Me)

            _oMsg.lblMSG.Text = "Aguarde..."
            _oMsg.lblMSG.Refresh()
            _oMsg.Refresh()

            With ProView.dtEtiqueta
                .Columns.Add("DSC_LOJA")
                .Columns.Add("DSC_PRODUTO1")
                .Columns.Add("COD_PRODUTO1")
                .Columns.Add("VALOR_VENDA1")

                .Columns.Add("DSC_PRODUTO2")
                .Columns.Add("COD_PRODUTO2")
                .Columns.Add("VALOR_VENDA2")

                .Columns.Add("DSC_PRODUTO3")
                .Columns.Add("COD_PRODUTO3")
                .Columns.Add("VALOR_VENDA3")

                .Columns.Add("DSC_PRODUTO4")
                .Columns.Add("COD_PRODUTO4")
                .Columns.Add("VALOR_VENDA4")
            End With

            ProView.dtEtiqueta.Rows.Add()
            iEtiqueta = 1
            iContaProduto = 0

            sNomeEmpresa = drEmpresa("DSC_LOJA").ToString

            For i = 1 To ProdutoDataGridView.Rows.Count
                _oMsg.lblMSG.Text = "Produto " & i & " De " & ProdutoDataGridView.Rows.Count
                _oMsg.lblMSG.Refresh()
                _oMsg.Refresh()

                If ProdutoDataGridView.Rows(i - 1).Cells("SEL").Value AndAlso ProdutoDataGridView.Rows(i - 1).Cells("QTD").Value > 0 Then
                    lPrint = True

                    ' Writes the store name into the current row before its labels are placed.
                    ProView.dtEtiqueta.Rows(iContaProduto)("DSC_LOJA") = sNomeEmpresa

                    For j1 As Integer = 0 To ProdutoDataGridView.Rows(i - 1).Cells("QTD").Value - 1
                        With ProdutoDataGridView.Rows(i - 1)
                            ' With a threshold of 1, every label after the first opens its own row
                            ' and writes slot 1.
                            If iEtiqueta > 1 Then
                                ProView.dtEtiqueta.Rows.Add()
                                iEtiqueta = 2
                                iContaProduto = ProView.dtEtiqueta.Rows.Count - 1

                                ProView.dtEtiqueta.Rows(iContaProduto)("DSC_LOJA") = sNomeEmpresa
                                ProView.dtEtiqueta.Rows(iContaProduto)("COD_PRODUTO1") = .Cells("CODIGO").Value

                                ProView.dtEtiqueta.Rows(iContaProduto)("DSC_PRODUTO1") = .Cells("DESCRICAO").Value
                                ProView.dtEtiqueta.Rows(iContaProduto)("VALOR_VENDA1") = objAUX.FormatDec(.Cells("VENDA").Value, iCasasVlr, True)
                            Else
                                ProView.dtEtiqueta.Rows(iContaProduto)("COD_PRODUTO" & iEtiqueta) = .Cells("CODIGO").Value

                                ProView.dtEtiqueta.Rows(iContaProduto)("DSC_PRODUTO" & iEtiqueta) = .Cells("DESCRICAO").Value
                                ProView.dtEtiqueta.Rows(iContaProduto)("VALOR_VENDA" & iEtiqueta) = objAUX.FormatDec(.Cells("VENDA").Value, iCasasVlr, True)

                                iEtiqueta += 1
                            End If
                        End With
                    Next
                End If
            Next

            ' The progress window is closed here and again in Finally.
            FechaShow(_oMsg)

            If lPrint Then
                ProView.iEtiqueta = iEtq
                ProView.ShowDialog()
            End If
        Catch ex As Exception
            ' The caption identifies this routine, which helps tell it apart from Etiqueta_036
            ' when an error is reported.
            MessageBox.Show(Me, ex.Message, "Erro Etiqueta_037", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            FechaShow(_oMsg)
            ProView.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Works like Etiqueta_035, one label per row with a promotional final price, except the
    ''' description and sale price columns are named from iEtiqueta.
    ''' </summary>
    Private Sub Etiqueta_038(iEtq As Integer)
        Dim ProView As New ClassPrint.FormPrint
        Dim iEtiqueta, iContaProduto As Integer
        Dim lPrint As Boolean = False
        Try
            _oMsg = New FrmShowAlert
            _oMsg.Show(Me)

            _oMsg.lblMSG.Text = "Aguarde..."
            _oMsg.lblMSG.Refresh()
            _oMsg.Refresh()

            With ProView.dtEtiqueta
                .Columns.Add("DSC_PRODUTO1")
                .Columns.Add("VALOR_VENDA1")
                .Columns.Add("VLR_FINAL1")
            End With

            ' A starting row is needed because a new row is only added once iEtiqueta exceeds 1.
            ProView.dtEtiqueta.Rows.Add()
            iEtiqueta = 1
            iContaProduto = 0

            For i = 1 To ProdutoDataGridView.Rows.Count
                _oMsg.lblMSG.Text = "Produto " & i & " De " & ProdutoDataGridView.Rows.Count
                _oMsg.lblMSG.Refresh()
                _oMsg.Refresh()

                If ProdutoDataGridView.Rows(i - 1).Cells("SEL").Value AndAlso ProdutoDataGridView.Rows(i - 1).Cells("QTD").Value > 0 Then
                    lPrint = True

                    For j1 As Integer = 0 To ProdutoDataGridView.Rows(i - 1).Cells("QTD").Value - 1
                        With ProdutoDataGridView.Rows(i - 1)
                            ' After each label iEtiqueta is 2, so every following label adds a row
                            ' and resets the slot to 1.
                            If iEtiqueta > 1 Then
                                ProView.dtEtiqueta.Rows.Add()
                                iEtiqueta = 1
                                iContaProduto = ProView.dtEtiqueta.Rows.Count - 1
                            End If

                            ' iEtiqueta is 1 here in every pass, so these names resolve to
                            ' DSC_PRODUTO1 and VALOR_VENDA1, the only slot columns defined.
                            ProView.dtEtiqueta.Rows(iContaProduto)("DSC_PRODUTO" & iEtiqueta) = .Cells("DESCRICAO").Value
                            ProView.dtEtiqueta.Rows(iContaProduto)("VALOR_VENDA" & iEtiqueta) = objAUX.FormatDec(.Cells("VENDA").Value, iCasasVlr, True)

                            ' Selects VLR_PROMO or VENDA for the final price according to _bPromo,
                            ' as in Etiqueta_035.
                            If _bPromo Then
                                ProView.dtEtiqueta.Rows(iContaProduto)("VLR_FINAL" & iEtiqueta) = objAUX.FormatDec(.Cells("VLR_PROMO").Value, iCasasVlr, True)
                            Else
                                ProView.dtEtiqueta.Rows(iContaProduto)("VLR_FINAL" & iEtiqueta) = objAUX.FormatDec(.Cells("VENDA").Value, iCasasVlr, True)
                            End If

                            iEtiqueta += 1
                        End With
                    Next
                End If
            Next

            FechaShow(_oMsg)

            ' The preview opens only when some product qualified. Otherwise the routine ends
            ' silently after closing the progress window.
            If lPrint Then
                ProView.iEtiqueta = iEtq
                ProView.ShowDialog()
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Etiqueta_038", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            FechaShow(_oMsg)
            ' Disposes the print form after the preview closes or after an error has been
            ' reported.
            ProView.Dispose()
        End Try
    End Sub
End Class
