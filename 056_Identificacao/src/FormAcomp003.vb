''' <summary>
''' Shows the rows of the DataTable it is given in a grid and reports which one the user picked
''' through the public iSel field. The caller sets dtTabela before ShowDialog. Load then builds the
''' grid columns and copies every row into the grid, with the date formatted for display. Enter maps
''' the current grid row back to its index in dtTabela by matching store, date and client values,
''' then closes; Escape closes and leaves iSel at -1.
''' </summary>
Public Class FormAcomp003

#Region "ATRIBUTOS"
    Public dtTabela As DataTable = New DataTable
    ''' <summary>
    ''' Stays -1 until Enter matches a row; the caller treats any non-negative value as an index
    ''' into dtTabela.
    ''' </summary>
    Public iSel As Integer = -1
    Dim oData As New Auxiliares.Data
#End Region

#Region "METODOS LOCAIS"

    Private Sub desenhar()
        Try
            Me.DataGrid.Columns.Clear()
            Me.DataGrid.Columns.Add("COD_LOJA", "Loja")
            Me.DataGrid.Columns("COD_LOJA").Visible = True
            Me.DataGrid.Columns("COD_LOJA").Width = 60
            Me.DataGrid.Columns.Add("DTA_ACOMPANHAMENTO", "Data de Acompanhamento")
            Me.DataGrid.Columns("DTA_ACOMPANHAMENTO").Visible = True
            Me.DataGrid.Columns("DTA_ACOMPANHAMENTO").Width = 450
            Me.DataGrid.Columns("DTA_ACOMPANHAMENTO").ReadOnly = True
            Me.DataGrid.Columns.Add("STATUS_ACOMPANHAMENTO", "Status")
            Me.DataGrid.Columns("STATUS_ACOMPANHAMENTO").Visible = True
            Me.DataGrid.Columns("STATUS_ACOMPANHAMENTO").Width = 86
            Me.DataGrid.Columns.Add("COD_CLIENTE", "Cliente")
            ' Hidden, but kept so that Enter can compare the client code when mapping a grid row
            ' back to dtTabela.
            Me.DataGrid.Columns("COD_CLIENTE").Visible = False
            Me.DataGrid.Columns("COD_CLIENTE").Width = 86
        Catch ex As Exception
        End Try
    End Sub

    Private Sub FormAcomp003_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Runs on every close, whichever key closed the dialog.
        oData.CultureChange("V"c)
    End Sub

    Private Sub FormAcomp003_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        Try
            ' Reset before filling so a reused instance does not report an earlier choice.
            Me.iSel = -1
            Call Me.desenhar()
            Call Me.Carregar()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub DataGrid_KeyDown(sender As Object, e As KeyEventArgs) Handles DataGrid.KeyDown
        Try
            Select Case e.KeyValue
                Case Keys.Enter
                    ' Matching by values rather than by grid position keeps iSel an index into
                    ' dtTabela. The date cell holds display text, so CToDT must turn it back into
                    ' the stored value for a match. With no match iSel stays -1, yet the dialog
                    ' still closes.
                    For ind As Integer = 0 To Me.dtTabela.Rows.Count - 1
                        If Me.dtTabela.Rows(ind)("cod_loja") = Me.DataGrid.CurrentRow.Cells("cod_loja").Value AndAlso Me.dtTabela.Rows(ind)("dta_acompanhamento") = oData.CToDT(DataGrid.CurrentRow.Cells("dta_acompanhamento").Value) AndAlso Me.dtTabela.Rows(ind)("cod_cliente") = Me.DataGrid.CurrentRow.Cells("cod_cliente").Value Then
                            Me.iSel = ind
                            Exit For
                        End If
                    Next
                    Me.Close()
                Case Keys.Escape
                    Me.Close()
            End Select
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "METODOS LOCAIS"
    Private Sub Carregar()
        Try
            Me.DataGrid.Rows.Clear()
            For ind As Integer = 0 To Me.dtTabela.Rows.Count - 1

                ' Rows are added in table order, with the date passed through DToCT for display; a
                ' null date makes the cast throw, and the empty Catch then stops filling at that
                ' row.
                DataGrid.Rows.Add(dtTabela.Rows(ind).Item("cod_loja"), oData.DToCT(CType(dtTabela.Rows(ind).Item("dta_acompanhamento"), Date)), dtTabela.Rows(ind).Item("status_acompanhamento"), dtTabela.Rows(ind).Item("cod_cliente"))
            Next
        Catch ex As Exception
        End Try
    End Sub
#End Region
End Class
