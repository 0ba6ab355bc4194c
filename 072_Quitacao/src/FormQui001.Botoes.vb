' Handles the function-key buttons and grid clicks of the settlement form: F5 toggles the mark on
' one row, F6 marks or unmarks every row, F7 opens a report dialog, F9 closes the form, and F12
' runs the payment. The marking handlers call DefaultObjectGrid before reading the shared oFocused
' field, then call AtualizaValores(False) to recompute totals. Each button handler disables its
' own button while it runs and re-enables it at the end, so a repeated key press does not re-enter
' the handler.
Imports TorneRia

Partial Public Class FormQui001
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Toggles the mark column of the selected row in the grid held by oFocused, recomputes totals,
    ''' and on the sales grid moves one row down, so pressing F5 repeatedly marks rows in sequence.
    ''' </summary>
    Private Sub F5Button_Click(sender As System.Object, e As System.EventArgs) Handles F5Button.Click
        Dim Marcado As New String("")
        Try
            If F5Button.Enabled = True Then
                F5Button.Select()
                F5Button.Enabled = False
                DefaultObjectGrid()
                ' The type check lets through any object of the same grid type. Identity then
                ' picks the column: MARCAR for the sales grid and MARCARPRD for the product grid.
                If oFocused.GetType Is vendaDataGridView.GetType Then
                    F5Button.Enabled = False
                    If oFocused Is vendaDataGridView Then
                        Marcado = "MARCAR"
                    ElseIf oFocused Is produtoDataGridView Then
                        Marcado = "MARCARPRD"
                    End If
                    ' With no selected row nothing is toggled, but the totals are still recomputed
                    ' below.
                    If oFocused.SelectedRows.count > 0 Then
                        If oFocused Is vendaDataGridView Then
                            ' A value of True becomes False, and anything else becomes True. Both
                            ' branches do the same thing for either grid.
                            If oFocused.selectedRows(0).Cells(Marcado).Value = True Then
                                oFocused.selectedRows(0).Cells(Marcado).Value = False
                            Else
                                oFocused.selectedRows(0).Cells(Marcado).Value = True
                            End If
                        Else
                            If oFocused.selectedRows(0).Cells(Marcado).Value = True Then
                                oFocused.selectedRows(0).Cells(Marcado).Value = False
                            Else
                                oFocused.selectedRows(0).Cells(Marcado).Value = True
                            End If
                        End If
                    End If
                    oFocused.focus()
                End If
                AtualizaValores(False)
                If oFocused Is vendaDataGridView Then
                    ' The Down key goes to the focused control, which is the grid focused just
                    ' above, so the selection advances one row.
                    SendKeys.Send("{DOWN}")
                End If
                F5Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F5Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Marks or unmarks every row of the focused grid, but only when the sales grid has rows. The
    ''' direction follows the selected row: if it is marked, all rows are unmarked, and otherwise
    ''' all are marked.
    ''' </summary>
    Private Sub F6Button_Click(sender As System.Object, e As System.EventArgs) Handles F6Button.Click
        Dim i As New Integer
        Dim Marcado As New String("")

        Try
            If F6Button.Enabled = True Then
                F6Button.Select()
                F6Button.Enabled = False

                If vendaDataGridView.RowCount > 0 Then
                    DefaultObjectGrid()
                    If oFocused.GetType Is vendaDataGridView.GetType Then
                        F6Button.Enabled = False

                        If oFocused Is vendaDataGridView Then
                            Marcado = "MARCAR"
                        ElseIf oFocused Is produtoDataGridView Then
                            Marcado = "MARCARPRD"
                        End If

                        ' The cell value is read into a String, and Not converts it to Boolean.
                        ' For example, "False" becomes True, which is written back to every row.
                        ' With no selected row, SelectedRows(0) throws and the error is shown in
                        ' the message box.
                        Dim blnValor As String = oFocused.SelectedRows(0).Cells(Marcado).Value
                        If Not (blnValor) Then
                            blnValor = True
                        Else
                            blnValor = False
                        End If
                        If oFocused IsNot Nothing Then
                            For i = 0 To oFocused.Rows.Count - 1
                                If oFocused Is vendaDataGridView Then
                                    oFocused.Rows(i).Cells(Marcado).Value = blnValor
                                Else
                                    oFocused.Rows(i).Cells(Marcado).Value = blnValor
                                End If
                            Next
                        End If
                        ' When every row has been unmarked, the surcharge and discount fields are
                        ' reset to zero, written with a comma decimal separator.
                        If Not (blnValor) Then
                            AcrescimoTextBox.Text = "0,00"
                            DescontoTextBox.Text = "0,00"
                        End If
                        oFocused.focus()
                    End If
                End If
                AtualizaValores(False)
                F6Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F6Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Opens formRelatorio modally with the sales grid and optional date bounds, then acts on what
    ''' the dialog reports back.
    ''' </summary>
    Private Sub F7Button_Click(sender As System.Object, e As System.EventArgs) Handles F7Button.Click
        Dim outfor As New formRelatorio()
        Dim sDt As New [String](New [Char]() {})
        Try
            If F7Button.Enabled = True Then
                F7Button.Select()
                F7Button.Enabled = False
                outfor.vendaDataGridView = vendaDataGridView
                ' A bound is passed only when it is not the default Date and is after 1900-01-01.
                ' The start gets 00:00:00 and the end gets 23:59:59, so both end days are covered
                ' in full.
                If publica.dateDe <> New Date() AndAlso publica.dateDe > Convert.ToDateTime("1900/01/01") Then
                    sDt = oData.DToS(publica.dateDe) & " 00:00:00"
                    outfor._sDtInicio = sDt
                End If
                If publica.dateAte <> New Date() AndAlso publica.dateAte > Convert.ToDateTime("1900/01/01") Then
                    sDt = oData.DToS(publica.dateAte) & " 23:59:59"
                    outfor._sDtFinal = sDt
                End If
                outfor.ShowDialog(Me)

                ' bSair is checked first and closes this form through the F9 handler. Only when it
                ' is not set does _bNota trigger PNota.
                If outfor.bSair = True Then
                    F9Button_Click(sender, New System.EventArgs())
                ElseIf outfor._bNota = True Then
                    PNota()
                End If
                F7Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F7Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F7Button.Enabled = True
        Finally
            ' The dialog is disposed on both the normal path and the error path.
            outfor.Dispose()
        End Try
    End Sub

    Private Sub F9Button_Click(sender As System.Object, e As System.EventArgs) Handles F9Button.Click
        Try
            If F9Button.Enabled = True Then
                F9Button.Select()
                F9Button.Enabled = False
                Me.Close()
                F9Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F9Button.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Runs Pagamento, and if bCheckOut is still False afterwards, sets the shared
    ''' Publicas.Quitacao flag.
    ''' </summary>
    Private Sub f12Button_Click(sender As System.Object, e As System.EventArgs) Handles f12Button.Click
        Try
            If f12Button.Enabled = True Then
                f12Button.Select()
                f12Button.Focus()
                f12Button.Enabled = False
                Pagamento()
                If bCheckOut = False Then
                    Publicas.Quitacao = True
                End If
                f12Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub


    ''' <summary>
    ''' Any click calls MarcaProduto here, including header clicks. The sales grid handler below
    ''' filters out the header row, whose RowIndex is -1.
    ''' </summary>
    Private Sub produtoDataGridView_CellClick(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles produtoDataGridView.CellClick
        Try
            MarcaProduto()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ProdutoDataGridView_CellClick", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub vendaDataGridView_CellClick(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles vendaDataGridView.CellClick
        Try
            If e.RowIndex >= 0 Then
                MarcaVenda()
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro VendaDataGridView_CellClick", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Clears dtaPgtTextBox as a side effect, then returns dataInicial plus qtdDias formatted by
    ''' oData.DToC. For example, 30 days from the 1st of a 31-day month gives the 31st, and a
    ''' negative count goes back in time. Errors are rethrown with the method name prefixed.
    ''' </summary>
    Private Function AcrescentarDiasAData(dataInicial As Date, qtdDias As Integer) As String
        Try
            dtaPgtTextBox.Text = String.Empty
            Dim dataCalculada As Date = dataInicial.AddDays(qtdDias)
            Return oData.DToC(dataCalculada)
        Catch ex As Exception
            Throw New Exception("AcrecentarDiasADat" & vbCrLf & ex.Message())
        End Try
    End Function

End Class
