' Builds and prints product label sheets from the rows of ProdutoDataGridView, one method per
' label layout. Each method adds numbered slot columns (DSC_PRODUTO1, VALOR_VENDA1, ...) to the
' dtEtiqueta table of a new ClassPrint.FormPrint. It then walks the grid and writes one slot for
' each unit of QTD on every selected row, putting several labels side by side in each DataTable
' row and starting a new row when the slots run out. Progress is shown in the shared _oMsg alert,
' which is closed before the print form is shown modally with iEtiqueta set to the layout number.
' The methods read class state set elsewhere: objAUX and iCasasVlr for values, drEmpresa for the
' store name and _bPromo for the final price.
Imports Almevik
Imports Auxiliares

Partial Public Class FormEtq001
    Inherits System.Windows.Forms.Form

#Region "Layout Etiquetas"
    ''' <summary>
    ''' Puts three labels in each DataTable row, each with description, sale value and promotional
    ''' value, and prints them with layout 17. iCont is the next free slot (1 to 3) in the row at
    ''' iPosicao.
    ''' </summary>
    Private Sub Etiqueta_017()
        Dim obJprintEtq As New ClassPrint.FormPrint
        Dim iCont As Integer
        Dim iPosicao As Integer
        ' Set only when a selected row with QTD above zero is found. If it stays False, the print
        ' form is never shown, even though the table already holds one empty row.
        Dim bHaProdEtq As Boolean = False

        Try
            ' The alert is shown modeless and refreshed by hand because the loop runs on the UI
            ' thread, and the alert would not repaint until the method returns.
            _oMsg = New FrmShowAlert
            _oMsg.Show(Me)
            _oMsg.lblMSG.Text = "Aguarde..."
            _oMsg.lblMSG.Refresh()
            _oMsg.Refresh()

            ' Column names carry the slot number as a suffix, and the loop builds names such as
            ' "DSC_PRODUTO" & iCont, so iCont must never go past the highest suffix added here.
            With obJprintEtq.dtEtiqueta
                .Columns.Add("DSC_PRODUTO1")
                .Columns.Add("VALOR_VENDA1")
                .Columns.Add("VLR_FINAL1")

                .Columns.Add("DSC_PRODUTO2")
                .Columns.Add("VALOR_VENDA2")
                .Columns.Add("VLR_FINAL2")

                .Columns.Add("DSC_PRODUTO3")
                .Columns.Add("VALOR_VENDA3")
                .Columns.Add("VLR_FINAL3")
            End With

            ' Row 0 exists before the loop so that iPosicao = 0 is a valid index for the first
            ' label written.
            obJprintEtq.dtEtiqueta.Rows.Add()
            iCont = 1
            iPosicao = 0

            ' i starts at 1, so every grid access uses i - 1. A grid with no rows skips the loop
            ' and leaves bHaProdEtq False.
            For i As Integer = 1 To ProdutoDataGridView.Rows.Count
                ' The counter text uses the count of all grid rows, not only the selected ones,
                ' for example "Produto 3 De 10".
                _oMsg.lblMSG.Text = "Produto " & i & " De " & ProdutoDataGridView.Rows.Count
                _oMsg.lblMSG.Refresh()
                _oMsg.Refresh()

                ' Rows not marked in SEL, or with QTD of zero or less, give no label. A SEL value
                ' that CBool cannot convert throws, ends in the Catch below and no print form is
                ' shown.
                If CBool(ProdutoDataGridView.Rows(i - 1).Cells("SEL").Value) = True AndAlso ProdutoDataGridView.Rows(i - 1).Cells("QTD").Value > 0 Then
                    bHaProdEtq = True

                    ' One slot per unit: a QTD of 5 writes the same product into five consecutive
                    ' slots, which may span two rows.
                    For iqtd As Integer = 0 To ProdutoDataGridView.Rows(i - 1).Cells("QTD").Value - 1
                        With ProdutoDataGridView.Rows(i - 1)
                            ' Trace with QTD 5 on an empty sheet: units 1 to 3 fill slots 1, 2 and
                            ' 3 of row 0, leaving iCont at 4. Unit 4 sees iCont > 3, adds row 1
                            ' and fills its slot 1. Unit 5 fills slot 2 of row 1, and slot 3 stays
                            ' empty.
                            If iCont > 3 Then
                                obJprintEtq.dtEtiqueta.Rows.Add()

                                ' Slot 1 is written directly below, so the next free slot is 2.
                                iCont = 2
                                iPosicao = obJprintEtq.dtEtiqueta.Rows.Count - 1

                                obJprintEtq.dtEtiqueta.Rows(iPosicao)("DSC_PRODUTO1") = .Cells("DESCRICAO").Value
                                ' Columns added by name only are String columns, so the FormatDec
                                ' result and the raw cell values are stored as text.
                                obJprintEtq.dtEtiqueta.Rows(iPosicao)("VALOR_VENDA1") = objAUX.FormatDec(.Cells("VENDA").Value, iCasasVlr, True)
                                obJprintEtq.dtEtiqueta.Rows(iPosicao)("VLR_FINAL1") = objAUX.FormatDec(.Cells("VLR_PROMO").Value, iCasasVlr, True)
                            Else
                                obJprintEtq.dtEtiqueta.Rows(iPosicao)("DSC_PRODUTO" & iCont) = .Cells("DESCRICAO").Value
                                obJprintEtq.dtEtiqueta.Rows(iPosicao)("VALOR_VENDA" & iCont) = objAUX.FormatDec(.Cells("VENDA").Value, iCasasVlr, True)
                                obJprintEtq.dtEtiqueta.Rows(iPosicao)("VLR_FINAL" & iCont) = objAUX.FormatDec(.Cells("VLR_PROMO").Value, iCasasVlr, True)

                                iCont += 1
                            End If
                        End With
                    Next
                End If
            Next

            ' Closed before ShowDialog so the progress window does not stay open while the modal
            ' print form is in use.
            Auxiliar.FechaShow(_oMsg)

            If bHaProdEtq = True Then
                ' The layout number goes to the print form through iEtiqueta; the column set built
                ' above belongs to layout 17.
                obJprintEtq.iEtiqueta = 17
                obJprintEtq.ShowDialog()
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Etiqueta_017", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Runs on both paths, so the alert is closed even when an exception skipped the
            ' earlier FechaShow. The print form is disposed after its dialog returns or after a
            ' failure.
            Auxiliar.FechaShow(_oMsg)
            obJprintEtq.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Puts four labels in each row and adds the product code (CODIGO) to the description, sale and
    ''' promotional values of each label; printed with layout 18.
    ''' </summary>
    Private Sub Etiqueta_018()
        Dim obJprintEtq As New ClassPrint.FormPrint
        Dim iCont As Integer
        Dim iPosicao As Integer
        Dim bHaProdEtq As Boolean = False

        Try
            _oMsg = New FrmShowAlert
            _oMsg.Show(Me)
            _oMsg.lblMSG.Text = "Aguarde..."
            _oMsg.lblMSG.Refresh()
            _oMsg.Refresh()

            With obJprintEtq.dtEtiqueta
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
            End With

            obJprintEtq.dtEtiqueta.Rows.Add()
            iCont = 1
            iPosicao = 0

            For i As Integer = 1 To ProdutoDataGridView.Rows.Count
                _oMsg.lblMSG.Text = "Produto " & i & " De " & ProdutoDataGridView.Rows.Count
                _oMsg.lblMSG.Refresh()
                _oMsg.Refresh()

                If CBool(ProdutoDataGridView.Rows(i - 1).Cells("SEL").Value) = True AndAlso ProdutoDataGridView.Rows(i - 1).Cells("QTD").Value > 0 Then
                    bHaProdEtq = True

                    For iqtd As Integer = 0 To ProdutoDataGridView.Rows(i - 1).Cells("QTD").Value - 1
                        With ProdutoDataGridView.Rows(i - 1)
                            ' The row changes after the fourth slot. A QTD of 6 fills slots 1 to 4
                            ' of row 0, then slots 1 and 2 of a new row 1, leaving iCont at 3.
                            If iCont > 4 Then
                                obJprintEtq.dtEtiqueta.Rows.Add()

                                iCont = 2
                                iPosicao = obJprintEtq.dtEtiqueta.Rows.Count - 1

                                obJprintEtq.dtEtiqueta.Rows(iPosicao)("COD_PRODUTO1") = .Cells("CODIGO").Value
                                obJprintEtq.dtEtiqueta.Rows(iPosicao)("DSC_PRODUTO1") = .Cells("DESCRICAO").Value
                                obJprintEtq.dtEtiqueta.Rows(iPosicao)("VALOR_VENDA1") = objAUX.FormatDec(.Cells("VENDA").Value, iCasasVlr, True)
                                obJprintEtq.dtEtiqueta.Rows(iPosicao)("VLR_FINAL1") = objAUX.FormatDec(.Cells("VLR_PROMO").Value, iCasasVlr, True)
                            Else
                                obJprintEtq.dtEtiqueta.Rows(iPosicao)("COD_PRODUTO" & iCont) = .Cells("CODIGO").Value
                                obJprintEtq.dtEtiqueta.Rows(iPosicao)("DSC_PRODUTO" & iCont) = .Cells("DESCRICAO").Value
                                obJprintEtq.dtEtiqueta.Rows(iPosicao)("VALOR_VENDA" & iCont) = objAUX.FormatDec(.Cells("VENDA").Value, iCasasVlr, True)
                                obJprintEtq.dtEtiqueta.Rows(iPosicao)("VLR_FINAL" & iCont) = objAUX.FormatDec(.Cells("VLR_PROMO").Value, iCasasVlr, True)

                                iCont += 1
                            End If
                        End With
                    Next
                End If
            Next

            Auxiliar.FechaShow(_oMsg)

            If bHaProdEtq = True Then
                obJprintEtq.iEtiqueta = 18
                obJprintEtq.ShowDialog()
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Etiqueta_018", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Auxiliar.FechaShow(_oMsg)
            obJprintEtq.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Puts four labels in each row with code, description and sale value only, plus one DSC_LOJA
    ''' value per row. There is no VLR_FINAL column. The layout number is whatever the caller passes
    ''' in iEtq.
    ''' </summary>
    Private Sub Etiqueta_030_031(iEtq As Integer)
        Dim obJprintEtq As New ClassPrint.FormPrint
        Dim iCont As Integer
        Dim iPosicao As Integer
        Dim bHaProdEtq As Boolean = False
        Dim sDSC_LOJA As String = String.Empty

        Try
            _oMsg = New FrmShowAlert
            _oMsg.Show(Me)
            _oMsg.lblMSG.Text = "Aguarde..."
            _oMsg.lblMSG.Refresh()
            _oMsg.Refresh()

            With obJprintEtq.dtEtiqueta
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

            obJprintEtq.dtEtiqueta.Rows.Add()

            iCont = 1
            iPosicao = 0

            ' The store name is read once from drEmpresa before the loop and copied into each row
            ' that receives a label. A missing DSC_LOJA column in drEmpresa throws here and is
            ' reported by the Catch.
            sDSC_LOJA = drEmpresa("DSC_LOJA").ToString

            For i As Integer = 1 To ProdutoDataGridView.Rows.Count
                _oMsg.lblMSG.Text = "Produto " & i & " De " & ProdutoDataGridView.Rows.Count
                _oMsg.lblMSG.Refresh()
                _oMsg.Refresh()

                If CBool(ProdutoDataGridView.Rows(i - 1).Cells("SEL").Value) = True AndAlso ProdutoDataGridView.Rows(i - 1).Cells("QTD").Value > 0 Then
                    bHaProdEtq = True

                    ' Writes the store name on the current row as soon as a selected product is
                    ' found, so row 0 gets it. Rows added later get it in the overflow branch.
                    obJprintEtq.dtEtiqueta.Rows(iPosicao)("DSC_LOJA") = sDSC_LOJA

                    For iqtd As Integer = 0 To ProdutoDataGridView.Rows(i - 1).Cells("QTD").Value - 1
                        With ProdutoDataGridView.Rows(i - 1)
                            'Verifica se já adicionou os 4 produtos na etiqueta 
                            'para poder iniciar uma etiqueta com 4 produtos
                            If iCont > 4 Then
                                obJprintEtq.dtEtiqueta.Rows.Add()

                                iCont = 2
                                iPosicao = obJprintEtq.dtEtiqueta.Rows.Count - 1

                                ' A new row starts empty, so the store name must be written again
                                ' before its first slot.
                                obJprintEtq.dtEtiqueta.Rows(iPosicao)("DSC_LOJA") = sDSC_LOJA

                                obJprintEtq.dtEtiqueta.Rows(iPosicao)("COD_PRODUTO1") = .Cells("CODIGO").Value
                                obJprintEtq.dtEtiqueta.Rows(iPosicao)("DSC_PRODUTO1") = .Cells("DESCRICAO").Value
                                obJprintEtq.dtEtiqueta.Rows(iPosicao)("VALOR_VENDA1") = objAUX.FormatDec(.Cells("VENDA").Value, iCasasVlr, True)
                            Else
                                obJprintEtq.dtEtiqueta.Rows(iPosicao)("COD_PRODUTO" & iCont) = .Cells("CODIGO").Value
                                obJprintEtq.dtEtiqueta.Rows(iPosicao)("DSC_PRODUTO" & iCont) = .Cells("DESCRICAO").Value
                                obJprintEtq.dtEtiqueta.Rows(iPosicao)("VALOR_VENDA" & iCont) = objAUX.FormatDec(.Cells("VENDA").Value, iCasasVlr, True)

                                iCont += 1
                            End If
                        End With
                    Next
                End If
            Next

            Auxiliar.FechaShow(_oMsg)

            If bHaProdEtq = True Then
                ' iEtq is passed on unchanged; it is the only thing that differs between the
                ' layouts this method serves.
                obJprintEtq.iEtiqueta = iEtq
                obJprintEtq.ShowDialog()
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Etiqueta_030_031", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Auxiliar.FechaShow(_oMsg)
            obJprintEtq.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Like Etiqueta_017, puts three labels in each row, but the final value depends on _bPromo and
    ''' the slot counter moves once, after both branches.
    ''' </summary>
    Private Sub Etiqueta_032(iEtq As Integer)
        Dim obJprintEtq As New ClassPrint.FormPrint
        Dim iCont As Integer
        Dim iPosicao As Integer
        Dim bHaProdEtq As Boolean = False

        Try
            _oMsg = New FrmShowAlert
            _oMsg.Show(Me)
            _oMsg.lblMSG.Text = "Aguarde..."
            _oMsg.lblMSG.Refresh()
            _oMsg.Refresh()

            With obJprintEtq.dtEtiqueta
                .Columns.Add("DSC_PRODUTO1")
                .Columns.Add("VALOR_VENDA1")
                .Columns.Add("VLR_FINAL1")

                .Columns.Add("DSC_PRODUTO2")
                .Columns.Add("VALOR_VENDA2")
                .Columns.Add("VLR_FINAL2")

                .Columns.Add("DSC_PRODUTO3")
                .Columns.Add("VALOR_VENDA3")
                .Columns.Add("VLR_FINAL3")
            End With

            obJprintEtq.dtEtiqueta.Rows.Add()
            iCont = 1
            iPosicao = 0

            For i As Integer = 1 To ProdutoDataGridView.Rows.Count
                _oMsg.lblMSG.Text = "Produto " & i & " De " & ProdutoDataGridView.Rows.Count
                _oMsg.lblMSG.Refresh()
                _oMsg.Refresh()

                If CBool(ProdutoDataGridView.Rows(i - 1).Cells("SEL").Value) = True AndAlso ProdutoDataGridView.Rows(i - 1).Cells("QTD").Value > 0 Then
                    bHaProdEtq = True

                    For iqtd As Integer = 0 To ProdutoDataGridView.Rows(i - 1).Cells("QTD").Value - 1
                        With ProdutoDataGridView.Rows(i - 1)
                            If iCont > 3 Then
                                obJprintEtq.dtEtiqueta.Rows.Add()

                                ' Reset to 1, not 2 as in the other methods, because VLR_FINAL
                                ' below must still see slot 1. The shared iCont += 1 after it then
                                ' moves the counter to 2.
                                iCont = 1
                                iPosicao = obJprintEtq.dtEtiqueta.Rows.Count - 1

                                obJprintEtq.dtEtiqueta.Rows(iPosicao)("DSC_PRODUTO1") = .Cells("DESCRICAO").Value
                                obJprintEtq.dtEtiqueta.Rows(iPosicao)("VALOR_VENDA1") = objAUX.FormatDec(.Cells("VENDA").Value, iCasasVlr, True)
                            Else
                                obJprintEtq.dtEtiqueta.Rows(iPosicao)("DSC_PRODUTO" & iCont) = .Cells("DESCRICAO").Value
                                obJprintEtq.dtEtiqueta.Rows(iPosicao)("VALOR_VENDA" & iCont) = objAUX.FormatDec(.Cells("VENDA").Value, iCasasVlr, True)
                            End If

                            ' With _bPromo set, the final value comes from VLR_PROMO. Otherwise
                            ' VENDA is written again, so VALOR_VENDA and VLR_FINAL hold the same
                            ' text.
                            If _bPromo = True Then
                                obJprintEtq.dtEtiqueta.Rows(iPosicao)("VLR_FINAL" & iCont) = objAUX.FormatDec(.Cells("VLR_PROMO").Value, iCasasVlr, True)
                            Else
                                obJprintEtq.dtEtiqueta.Rows(iPosicao)("VLR_FINAL" & iCont) = objAUX.FormatDec(.Cells("VENDA").Value, iCasasVlr, True)
                            End If

                            ' Runs for both branches. After a fresh row the counter goes from 1 to
                            ' 2, and after slot 3 it reaches 4, which triggers the next new row.
                            iCont += 1
                        End With
                    Next
                End If
            Next

            Auxiliar.FechaShow(_oMsg)

            If bHaProdEtq = True Then
                obJprintEtq.iEtiqueta = iEtq
                obJprintEtq.ShowDialog()
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Etiqueta_032", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Auxiliar.FechaShow(_oMsg)
            obJprintEtq.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Gives each row a store name plus code, description and sale value per label; the layout
    ''' number comes from iEtq.
    ''' </summary>
    Private Sub Etiqueta_033(iEtq As Integer)
        Dim obJprintEtq As New ClassPrint.FormPrint
        Dim iCont As Integer
        Dim iPosicao As Integer
        Dim bHaProdEtq As Boolean = False
        Dim sDSC_LOJA As String = String.Empty

        Try
            _oMsg = New FrmShowAlert
            _oMsg.Show(Me)
            _oMsg.lblMSG.Text = "Aguarde..."
            _oMsg.lblMSG.Refresh()
            _oMsg.Refresh()

            With obJprintEtq.dtEtiqueta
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

            obJprintEtq.dtEtiqueta.Rows.Add()

            iCont = 1
            iPosicao = 0

            sDSC_LOJA = drEmpresa("DSC_LOJA").ToString

            For i As Integer = 1 To ProdutoDataGridView.Rows.Count
                _oMsg.lblMSG.Text = "Produto " & i & " De " & ProdutoDataGridView.Rows.Count
                _oMsg.lblMSG.Refresh()
                _oMsg.Refresh()

                If CBool(ProdutoDataGridView.Rows(i - 1).Cells("SEL").Value) = True AndAlso ProdutoDataGridView.Rows(i - 1).Cells("QTD").Value > 0 Then
                    bHaProdEtq = True

                    ' Rewritten for every selected product that lands on the same row. The value
                    ' is the same each time, so only the first write matters.
                    obJprintEtq.dtEtiqueta.Rows(iPosicao)("DSC_LOJA") = sDSC_LOJA

                    For iqtd As Integer = 0 To ProdutoDataGridView.Rows(i - 1).Cells("QTD").Value - 1
                        With ProdutoDataGridView.Rows(i - 1)
                            ' The row changes after the third slot. A QTD of 4 fills slots 1 to 3
                            ' of row 0, then adds row 1 with the store name and puts the fourth
                            ' unit in its slot 1, leaving iCont at 2.
                            If iCont > 3 Then
                                obJprintEtq.dtEtiqueta.Rows.Add()

                                iCont = 2
                                iPosicao = obJprintEtq.dtEtiqueta.Rows.Count - 1

                                obJprintEtq.dtEtiqueta.Rows(iPosicao)("DSC_LOJA") = sDSC_LOJA

                                obJprintEtq.dtEtiqueta.Rows(iPosicao)("COD_PRODUTO1") = .Cells("CODIGO").Value
                                obJprintEtq.dtEtiqueta.Rows(iPosicao)("DSC_PRODUTO1") = .Cells("DESCRICAO").Value
                                obJprintEtq.dtEtiqueta.Rows(iPosicao)("VALOR_VENDA1") = objAUX.FormatDec(.Cells("VENDA").Value, iCasasVlr, True)
                            Else
                                obJprintEtq.dtEtiqueta.Rows(iPosicao)("COD_PRODUTO" & iCont) = .Cells("CODIGO").Value
                                obJprintEtq.dtEtiqueta.Rows(iPosicao)("DSC_PRODUTO" & iCont) = .Cells("DESCRICAO").Value
                                obJprintEtq.dtEtiqueta.Rows(iPosicao)("VALOR_VENDA" & iCont) = objAUX.FormatDec(.Cells("VENDA").Value, iCasasVlr, True)

                                iCont += 1
                            End If
                        End With
                    Next
                End If
            Next

            Auxiliar.FechaShow(_oMsg)

            If bHaProdEtq = True Then
                obJprintEtq.iEtiqueta = iEtq
                obJprintEtq.ShowDialog()
            End If

        Catch ex As Exception
            ' Any exception from the grid cells, drEmpresa or FormatDec ends here. The labels
            ' built so far are not printed, and the Finally block still closes the alert.
            MessageBox.Show(Me, ex.Message, "Erro Etiqueta_033", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Auxiliar.FechaShow(_oMsg)
            obJprintEtq.Dispose()
        End Try
    End Sub
#End Region

End Class
