' Builds label sheets from the product grid. Each method turns every ticked row with a positive
' quantity into that many copies of a label. It packs them left to right into a flat DataTable,
' with one table row per printed row of labels and numbered column groups (COD_PRODUTO1,
' DSC_PRODUTO1, VALOR_VENDA1 and so on) for each slot. The layouts differ only in slots per row
' (7, 4, 5, 3 and 4) and in which fields they carry: store name, code, description, sale price and
' final price. Each method shows the shared _oMsg alert as a progress counter, hands the filled
' table and iEtq to a FormPrint dialog, and disposes that dialog in Finally.
Imports Almevik
Imports Auxiliares
Imports ClassPrint
Imports Conexao

Partial Public Class FormEtq001
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Seven-slot layout with store name: each copy goes into the current table row until seven
    ''' slots are used, then a new row starts. iEtq is passed unchanged to FormPrint.iEtiqueta just
    ''' before the dialog opens.
    ''' </summary>
    Private Sub Etiqueta_050(iEtq As Integer)

        Dim iLin As Integer
        Dim iCol As Integer
        ' Set once any grid row qualifies. Row 0 exists from the start, so the row count cannot
        ' tell whether anything was filled.
        Dim lAchou As Boolean = False
        ' Created before Try so that Finally can always dispose it; columns are added to the
        ' dtEtiqueta it already holds.
        Dim oPrint As New FormPrint

        Try
            Dim strLoja As String = String.Empty

            ' A new alert is stored in the shared _oMsg field on every call. The Refresh calls
            ' repaint it at once because the scan below runs on the UI thread without yielding.
            _oMsg = New FrmShowAlert
            _oMsg.Show(Me)
            _oMsg.lblMSG.Text = "Aguarde..."
            _oMsg.lblMSG.Refresh()
            _oMsg.Refresh()


            ' Column names follow a name-plus-slot-number scheme that the fill code rebuilds with
            ' CStr(iCol), so the report must use the same names. Columns added without a type
            ' default to String, so the formatted prices are stored as text.
            With oPrint.dtEtiqueta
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
                .Columns.Add("DSC_PRODUTO5")
                .Columns.Add("COD_PRODUTO5")
                .Columns.Add("VALOR_VENDA5")
                .Columns.Add("DSC_PRODUTO6")
                .Columns.Add("COD_PRODUTO6")
                .Columns.Add("VALOR_VENDA6")
                .Columns.Add("DSC_PRODUTO7")
                .Columns.Add("COD_PRODUTO7")
                .Columns.Add("VALOR_VENDA7")
            End With

            ' Row 0 is created up front and iCol starts at 1, so the first label lands in row 0,
            ' slot 1.
            oPrint.dtEtiqueta.Rows.Add()
            iCol = 1
            iLin = 0
            ' Store name is read once from drEmpresa and repeated on every table row.
            strLoja = drEmpresa.Item("DSC_LOJA").ToString

            ' The counter is 1-based for the progress text, and grid access subtracts 1.
            For idxGrid As Integer = 1 To ProdutoDataGridView.Rows.Count
                _oMsg.lblMSG.Text = "Produto " & CStr(idxGrid) & " De " & CStr(ProdutoDataGridView.Rows.Count)
                _oMsg.lblMSG.Refresh()
                _oMsg.Refresh()

                ' Rows with SEL unticked or with QTD of zero or less produce no labels at all.
                If CBool(ProdutoDataGridView.Rows(idxGrid - 1).Cells("SEL").Value) AndAlso ProdutoDataGridView.Rows(idxGrid - 1).Cells("QTD").Value > 0 Then
                    lAchou = True
                    ' Filling DSC_LOJA here covers row 0, which never passes through the new-row
                    ' branch that sets it on later rows.
                    oPrint.dtEtiqueta.Rows(iLin).Item("DSC_LOJA") = strLoja
                    ' One label per unit: a QTD of 3 runs jCount from 0 to 2.
                    For jCount As Integer = 0 To CInt(ProdutoDataGridView.Rows(idxGrid - 1).Cells("QTD").Value - 1)
                        With ProdutoDataGridView.Rows(idxGrid - 1)
                            ' Slot overflow: the eighth copy opens a new row and is written
                            ' straight into slot 1, so iCol is set to 2 as the next free slot.
                            ' Example: 9 copies of one product fill row 0 slots 1–7, then row 1
                            ' slots 1 and 2, leaving iCol at 3.
                            If iCol > 7 Then
                                oPrint.dtEtiqueta.Rows.Add()
                                iCol = 2
                                iLin = oPrint.dtEtiqueta.Rows.Count - 1
                                oPrint.dtEtiqueta.Rows(iLin).Item("DSC_LOJA") = strLoja
                                oPrint.dtEtiqueta.Rows(iLin).Item("COD_PRODUTO1") = .Cells("CODIGO").Value
                                oPrint.dtEtiqueta.Rows(iLin).Item("DSC_PRODUTO1") = .Cells("DESCRICAO").Value
                                oPrint.dtEtiqueta.Rows(iLin).Item("VALOR_VENDA1") = objAUX.FormatDec(.Cells("VENDA").Value, ProPublicas.iCasasVlr, True)
                            Else
                                ' A free slot remains on the current row, so the column names are
                                ' built from iCol, which then advances.
                                oPrint.dtEtiqueta.Rows(iLin).Item("COD_PRODUTO" & CStr(iCol)) = .Cells("CODIGO").Value
                                oPrint.dtEtiqueta.Rows(iLin).Item("DSC_PRODUTO" & CStr(iCol)) = .Cells("DESCRICAO").Value
                                oPrint.dtEtiqueta.Rows(iLin).Item("VALOR_VENDA" & CStr(iCol)) = objAUX.FormatDec(.Cells("VENDA").Value, ProPublicas.iCasasVlr, True)
                                iCol += 1
                            End If
                        End With
                    Next
                End If
            Next

            ' The alert is closed before the modal dialog opens; Finally closes it again for the
            ' error path.
            Auxiliar.FechaShow(_oMsg)

            ' When no row qualified, the dialog is not opened and the table is discarded with the
            ' form.
            If lAchou Then
                oPrint.iEtiqueta = iEtq
                oPrint.ShowDialog(Me)
            End If
        Catch ex As Exception
            ' Any failure inside the scan, such as a grid cell that cannot be converted, is shown
            ' in a message box instead of propagating to the caller.
            MessageBox.Show(Me, ex.Message, "Erro Etiqueta_014_015", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Auxiliar.FechaShow(_oMsg)
            oPrint.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Four-slot variant of the same packing. The fifth copy opens a new row in slot 1, the next
    ''' free slot becomes 2, and the store name is written on every row.
    ''' </summary>
    Private Sub Etiqueta_053(iEtq As Integer)

        Dim iLin As Integer
        Dim iCol As Integer
        Dim lAchou As Boolean = False
        Dim oPrint As New FormPrint

        Try
            'G2 4 COLUNAS COD BARRAS 
            Dim strLoja As String = String.Empty

            _oMsg = New FrmShowAlert
            _oMsg.Show(Me)
            _oMsg.lblMSG.Text = "Aguarde..."
            _oMsg.lblMSG.Refresh()
            _oMsg.Refresh()

            With oPrint.dtEtiqueta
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

            oPrint.dtEtiqueta.Rows.Add()
            iCol = 1
            iLin = 0
            strLoja = drEmpresa.Item("DSC_LOJA").ToString

            For idxGrid As Integer = 1 To ProdutoDataGridView.Rows.Count
                _oMsg.lblMSG.Text = "Produto " & CStr(idxGrid) & " De " & CStr(ProdutoDataGridView.Rows.Count)
                _oMsg.lblMSG.Refresh()
                _oMsg.Refresh()

                If CBool(ProdutoDataGridView.Rows(idxGrid - 1).Cells("SEL").Value) AndAlso ProdutoDataGridView.Rows(idxGrid - 1).Cells("QTD").Value > 0 Then
                    lAchou = True
                    oPrint.dtEtiqueta.Rows(iLin).Item("DSC_LOJA") = strLoja
                    For jCount As Integer = 0 To CInt(ProdutoDataGridView.Rows(idxGrid - 1).Cells("QTD").Value - 1)
                        With ProdutoDataGridView.Rows(idxGrid - 1)
                            ' Example: 6 copies fill row 0 slots 1–4, then row 1 slots 1–2,
                            ' leaving iCol at 3.
                            If iCol > 4 Then
                                oPrint.dtEtiqueta.Rows.Add()
                                iCol = 2
                                iLin = oPrint.dtEtiqueta.Rows.Count - 1
                                oPrint.dtEtiqueta.Rows(iLin).Item("DSC_LOJA") = strLoja
                                oPrint.dtEtiqueta.Rows(iLin).Item("COD_PRODUTO1") = .Cells("CODIGO").Value
                                oPrint.dtEtiqueta.Rows(iLin).Item("DSC_PRODUTO1") = .Cells("DESCRICAO").Value
                                oPrint.dtEtiqueta.Rows(iLin).Item("VALOR_VENDA1") = objAUX.FormatDec(.Cells("VENDA").Value, ProPublicas.iCasasVlr, True)
                            Else
                                oPrint.dtEtiqueta.Rows(iLin).Item("COD_PRODUTO" & CStr(iCol)) = .Cells("CODIGO").Value
                                oPrint.dtEtiqueta.Rows(iLin).Item("DSC_PRODUTO" & CStr(iCol)) = .Cells("DESCRICAO").Value
                                oPrint.dtEtiqueta.Rows(iLin).Item("VALOR_VENDA" & CStr(iCol)) = objAUX.FormatDec(.Cells("VENDA").Value, ProPublicas.iCasasVlr, True)
                                iCol += 1
                            End If
                        End With
                    Next
                End If
            Next

            Auxiliar.FechaShow(_oMsg)

            If lAchou Then
                oPrint.iEtiqueta = iEtq
                oPrint.ShowDialog(Me)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Etiqueta_053", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Auxiliar.FechaShow(_oMsg)
            oPrint.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Five-slot layout without store name that pairs the sale price with a final price in each
    ''' slot. Unlike the others, it creates its own DataTable and adds rows only on demand, so the
    ''' row count alone tells whether any label was produced.
    ''' </summary>
    Private Sub Etiqueta_054(iEtq As Integer)

        'Descrição
        'Cod Produto
        'O valor "De"
        'O valor "Por"

        Dim iCol As Integer
        Dim iLin As Integer
        ' Starts as Nothing and is created inside Try, so Finally must check it before disposing.
        Dim oPrint As FormPrint = Nothing

        Try

            ' Any alert left over in _oMsg is closed before a new one is started.
            Auxiliar.FechaShowAndNull(_oMsg)
            Auxiliar.IniciaShow(_oMsg, "Aguarde...", Me, 0, True)

            oPrint = New FormPrint()
            ' A fresh table replaces whatever FormPrint held, so the columns below are added to an
            ' empty table.
            oPrint.dtEtiqueta = New DataTable
            With oPrint.dtEtiqueta
                .Columns.Add("COD_PRODUTO1")
                .Columns.Add("DSC_PRODUTO1")
                .Columns.Add("VALOR_VENDA1")
                .Columns.Add("VLR_FINAL1")
                .Columns.Add("COD_PRODUTO2")
                .Columns.Add("DSC_PRODUTO2")
                .Columns.Add("VALOR_VENDA2")
                .Columns.Add("VLR_FINAL2")
                .Columns.Add("COD_PRODUTO3")
                .Columns.Add("DSC_PRODUTO3")
                .Columns.Add("VALOR_VENDA3")
                .Columns.Add("VLR_FINAL3")
                .Columns.Add("COD_PRODUTO4")
                .Columns.Add("DSC_PRODUTO4")
                .Columns.Add("VALOR_VENDA4")
                .Columns.Add("VLR_FINAL4")
                .Columns.Add("COD_PRODUTO5")
                .Columns.Add("DSC_PRODUTO5")
                .Columns.Add("VALOR_VENDA5")
                .Columns.Add("VLR_FINAL5")
            End With
            ' No row exists yet; iLin 0 and iCol 1 point at the row that is added when the first
            ' qualifying product is found.
            iCol = 1
            iLin = 0
            For idxGrid As Integer = 1 To ProdutoDataGridView.Rows.Count
                ' Progress text is refreshed through IniciaShow on every grid row instead of
                ' setting the label directly.
                Auxiliar.IniciaShow(_oMsg, "Produto " & CStr(idxGrid) & " De " & CStr(ProdutoDataGridView.Rows.Count), Me, 0, True)

                If CBool(ProdutoDataGridView.Rows(idxGrid - 1).Cells("SEL").Value) AndAlso ProdutoDataGridView.Rows(idxGrid - 1).Cells("QTD").Value > 0 Then

                    ' The first row is added only once a product qualifies, so a grid with nothing
                    ' selected leaves the table empty.
                    If oPrint.dtEtiqueta.Rows.Count < 1 Then
                        oPrint.dtEtiqueta.Rows.Add()
                    End If

                    For jCount As Integer = 0 To ProdutoDataGridView.Rows(idxGrid - 1).Cells("QTD").Value - 1

                        With ProdutoDataGridView.Rows(idxGrid - 1)
                            ' When all five slots are used, a new row is added and iCol returns to
                            ' 1. The shared fill code below then writes slot 1, so this branch
                            ' writes no values itself. Example: 7 copies fill row 0 slots 1–5 and
                            ' row 1 slots 1–2, leaving iCol at 3.
                            If iCol > 5 Then
                                oPrint.dtEtiqueta.Rows.Add()
                                iLin = oPrint.dtEtiqueta.Rows.Count - 1
                                iCol = 1
                            End If

                            oPrint.dtEtiqueta.Rows(iLin).Item("COD_PRODUTO" & CStr(iCol)) = .Cells("CODIGO").Value
                            oPrint.dtEtiqueta.Rows(iLin).Item("DSC_PRODUTO" & CStr(iCol)) = .Cells("DESCRICAO").Value
                            oPrint.dtEtiqueta.Rows(iLin).Item("VALOR_VENDA" & CStr(iCol)) = objAUX.FormatDec(.Cells("VENDA").Value, ProPublicas.iCasasVlr, True)
                            ' The final price comes from VLR_PROMO only when the grid has a column
                            ' of that name. Otherwise it repeats the sale price, so both fields
                            ' carry the same value.
                            If ProdutoDataGridView.Columns.IndexOf(ProdutoDataGridView.Columns("VLR_PROMO")) >= 0 Then
                                oPrint.dtEtiqueta.Rows(iLin).Item("VLR_FINAL" & CStr(iCol)) = objAUX.FormatDec(.Cells("VLR_PROMO").Value, ProPublicas.iCasasVlr, True)
                            Else
                                oPrint.dtEtiqueta.Rows(iLin).Item("VLR_FINAL" & CStr(iCol)) = objAUX.FormatDec(.Cells("VENDA").Value, ProPublicas.iCasasVlr, True)
                            End If

                            iCol += 1
                        End With
                    Next
                End If
            Next

            Auxiliar.FechaShowAndNull(_oMsg)

            ' Rows exist only when some copy was written, so this check plays the role of lAchou
            ' in the other methods.
            If oPrint.dtEtiqueta.Rows.Count > 0 Then
                oPrint.iEtiqueta = iEtq
                oPrint.ShowDialog(Me)
            End If

        Catch ex As Exception
            ' The method name is prefixed to the message so the source of the error is visible in
            ' the dialog.
            MessageBox.Show(Me, "Etiqueta_054: " & ControlChars.NewLine & ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Auxiliar.FechaShowAndNull(_oMsg)
            ' The check is needed because the alert calls that precede the constructor can throw,
            ' leaving oPrint as Nothing.
            If oPrint IsNot Nothing Then
                oPrint.Dispose()
                oPrint = Nothing
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Three-slot variant of the Etiqueta_050 packing with store name. The fourth copy opens a new
    ''' row in slot 1 and iCol becomes 2; unlike 050 and 053, the dialog opens without an owner.
    ''' </summary>
    Private Sub Etiqueta_055(iEtq As Integer)

        Dim iLin As Integer
        Dim iCol As Integer
        Dim lAchou As Boolean = False
        Dim oPrint As New FormPrint

        Try
            Dim strLoja As String = String.Empty

            _oMsg = New FrmShowAlert
            _oMsg.Show(Me)
            _oMsg.lblMSG.Text = "Aguarde..."
            _oMsg.lblMSG.Refresh()
            _oMsg.Refresh()

            With oPrint.dtEtiqueta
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

            oPrint.dtEtiqueta.Rows.Add()
            iCol = 1
            iLin = 0
            strLoja = drEmpresa.Item("DSC_LOJA").ToString

            For idxGrid As Integer = 1 To ProdutoDataGridView.Rows.Count
                _oMsg.lblMSG.Text = "Produto " & CStr(idxGrid) & " De " & CStr(ProdutoDataGridView.Rows.Count)
                _oMsg.lblMSG.Refresh()
                _oMsg.Refresh()

                If CBool(ProdutoDataGridView.Rows(idxGrid - 1).Cells("SEL").Value) AndAlso ProdutoDataGridView.Rows(idxGrid - 1).Cells("QTD").Value > 0 Then
                    lAchou = True
                    oPrint.dtEtiqueta.Rows(iLin).Item("DSC_LOJA") = strLoja
                    For jCount As Integer = 0 To CInt(ProdutoDataGridView.Rows(idxGrid - 1).Cells("QTD").Value - 1)
                        With ProdutoDataGridView.Rows(idxGrid - 1)
                            ' Example: 4 copies fill row 0 slots 1–3 and row 1 slot 1, leaving
                            ' iCol at 2.
                            If iCol > 3 Then
                                oPrint.dtEtiqueta.Rows.Add()
                                iCol = 2
                                iLin = oPrint.dtEtiqueta.Rows.Count - 1
                                oPrint.dtEtiqueta.Rows(iLin).Item("DSC_LOJA") = strLoja
                                oPrint.dtEtiqueta.Rows(iLin).Item("COD_PRODUTO1") = .Cells("CODIGO").Value
                                oPrint.dtEtiqueta.Rows(iLin).Item("DSC_PRODUTO1") = .Cells("DESCRICAO").Value
                                oPrint.dtEtiqueta.Rows(iLin).Item("VALOR_VENDA1") = objAUX.FormatDec(.Cells("VENDA").Value, ProPublicas.iCasasVlr, True)
                            Else
                                oPrint.dtEtiqueta.Rows(iLin).Item("COD_PRODUTO" & CStr(iCol)) = .Cells("CODIGO").Value
                                oPrint.dtEtiqueta.Rows(iLin).Item("DSC_PRODUTO" & CStr(iCol)) = .Cells("DESCRICAO").Value
                                oPrint.dtEtiqueta.Rows(iLin).Item("VALOR_VENDA" & CStr(iCol)) = objAUX.FormatDec(.Cells("VENDA").Value, ProPublicas.iCasasVlr, True)
                                iCol += 1
                            End If
                        End With
                    Next
                End If
            Next

            Auxiliar.FechaShow(_oMsg)

            If lAchou Then
                oPrint.iEtiqueta = iEtq
                oPrint.ShowDialog()
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Etiqueta_055", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Auxiliar.FechaShow(_oMsg)
            oPrint.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Four-slot layout without store name or product code, carrying description, sale price and
    ''' final price in each slot.
    ''' </summary>
    Private Sub Etiqueta_060(iEtq As Integer)

        Dim iLin As Integer
        Dim iCol As Integer
        Dim lAchou As Boolean = False
        Dim oPrint As New FormPrint

        Try
            _oMsg = New FrmShowAlert
            _oMsg.Show(Me)
            _oMsg.lblMSG.Text = "Aguarde..."
            _oMsg.lblMSG.Refresh()
            _oMsg.Refresh()

            With oPrint.dtEtiqueta
                .Columns.Add("DSC_PRODUTO1")
                .Columns.Add("VALOR_VENDA1")
                .Columns.Add("VLR_FINAL1")
                .Columns.Add("DSC_PRODUTO2")
                .Columns.Add("VALOR_VENDA2")
                .Columns.Add("VLR_FINAL2")
                .Columns.Add("DSC_PRODUTO3")
                .Columns.Add("VALOR_VENDA3")
                .Columns.Add("VLR_FINAL3")
                .Columns.Add("DSC_PRODUTO4")
                .Columns.Add("VALOR_VENDA4")
                .Columns.Add("VLR_FINAL4")
            End With

            ' Row 0 is added before the scan, so lAchou rather than the row count decides whether
            ' to print.
            oPrint.dtEtiqueta.Rows.Add()
            iCol = 1
            iLin = 0

            For idxGrid As Integer = 1 To ProdutoDataGridView.Rows.Count
                _oMsg.lblMSG.Text = "Produto " & CStr(idxGrid) & " De " & CStr(ProdutoDataGridView.Rows.Count)
                _oMsg.lblMSG.Refresh()
                _oMsg.Refresh()

                If CBool(ProdutoDataGridView.Rows(idxGrid - 1).Cells("SEL").Value) AndAlso ProdutoDataGridView.Rows(idxGrid - 1).Cells("QTD").Value > 0 Then
                    lAchou = True

                    For jCount As Integer = 0 To CInt(ProdutoDataGridView.Rows(idxGrid - 1).Cells("QTD").Value - 1)
                        With ProdutoDataGridView.Rows(idxGrid - 1)
                            ' A new row resets iCol to 1 and the shared writes below fill slot 1.
                            ' Example: 5 copies fill row 0 slots 1–4 and row 1 slot 1, leaving
                            ' iCol at 2.
                            If iCol > 4 Then
                                oPrint.dtEtiqueta.Rows.Add()
                                iCol = 1
                                iLin = oPrint.dtEtiqueta.Rows.Count - 1
                            End If
                            oPrint.dtEtiqueta.Rows(iLin).Item("DSC_PRODUTO" & CStr(iCol)) = .Cells("DESCRICAO").Value
                            oPrint.dtEtiqueta.Rows(iLin).Item("VALOR_VENDA" & CStr(iCol)) = objAUX.FormatDec(.Cells("VENDA").Value, ProPublicas.iCasasVlr, True)
                            ' The final price follows the form-level _bPromo flag rather than the
                            ' presence of a VLR_PROMO column as in Etiqueta_054. The grid must
                            ' therefore hold a VLR_PROMO column whenever _bPromo is True, or the
                            ' cell lookup raises an error.
                            If _bPromo Then
                                oPrint.dtEtiqueta.Rows(iLin).Item("VLR_FINAL" & CStr(iCol)) = objAUX.FormatDec(.Cells("VLR_PROMO").Value, ProPublicas.iCasasVlr, True)
                            Else
                                oPrint.dtEtiqueta.Rows(iLin).Item("VLR_FINAL" & CStr(iCol)) = objAUX.FormatDec(.Cells("VENDA").Value, ProPublicas.iCasasVlr, True)
                            End If
                            iCol += 1
                        End With
                    Next
                End If
            Next

            Auxiliar.FechaShow(_oMsg)

            If lAchou Then
                oPrint.iEtiqueta = iEtq
                oPrint.ShowDialog()
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Etiqueta_060", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Runs on both paths; on success the alert was already closed before the dialog
            ' opened.
            Auxiliar.FechaShow(_oMsg)
            oPrint.Dispose()
        End Try

    End Sub

End Class
