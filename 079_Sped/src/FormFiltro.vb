''' <summary>
''' Lets the user choose among eight fixed register codes in a grid with a checkbox column, and
''' returns the choice through public fields. Load builds the master table, binds a copy to the
''' grid, appends the checkbox column and sets the first marks through F6; F5 and cell clicks toggle
''' one row, and F6 toggles all. F12 gathers the marked rows into _dtSel, or all rows when none are
''' marked, and closes; F9 closes and sets _bf9. Each handler rewraps errors with its own name, so a
''' failure in F6 during load reads "FormFiltro_Load -", newline, "F6_Click -", newline, then the
''' original message.
''' </summary>
Public Class FormFiltro

    ''' <summary>
    ''' Set to True only by Sair, so a caller can tell an F9 exit from an F12 confirmation, which
    ''' leaves it False.
    ''' </summary>
    Public _bf9 As Boolean = False
    ''' <summary>
    ''' Result for the caller; it stays Nothing until F12 runs.
    ''' </summary>
    Public _dtSel As DataTable
    ''' <summary>
    ''' Master list of registers; the grid never binds to it directly, and F12 clones its schema or
    ''' copies it whole.
    ''' </summary>
    Private _objData As New DataTable

    Private Sub DataGrid_CellMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGrid.CellMouseClick
        ' Index 2 is the checkbox column, appended after the two bound columns.
        Dim CNS_COLUNA As Integer = 2

        Try
            ' RowIndex -1 is the header row; because the checkbox column is read-only, this click
            ' path is how the mouse toggles a single mark.
            If e.ColumnIndex = CNS_COLUNA AndAlso e.RowIndex > -1 Then F5_Click(sender, New System.EventArgs)
        Catch ex As Exception
            Throw New Exception("DataGrid_CellMouseClick -" & vbCrLf & ex.Message)
        End Try

    End Sub

    Private Sub F5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles F5.Click
        Dim bMarcado As Boolean = False
        Dim nLin As Integer = -1

        Try
            ' Acts on the row holding the current cell, which a cell click has just moved to the
            ' clicked row.
            nLin = DataGrid.CurrentCell().RowIndex
            If DataGrid.Rows.Count > 0 Then
                bMarcado = Not DataGrid.Rows(nLin).Cells(2).Value
                DataGrid.Rows(nLin).Cells(2).Value = bMarcado
            End If
        Catch ex As Exception
            Throw New Exception("F5_Click -" & vbCrLf & ex.Message)
        End Try

    End Sub

    Private Sub F6_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles F6.Click
        Dim bMarcado As Boolean = False

        Try
            ' The first row decides the direction: if it is unmarked, every row becomes marked,
            ' otherwise every row is cleared; Rows(0) needs at least one row, which Preenche
            ' supplies.
            If DataGrid.Rows(0).Cells(2).Value = False Then bMarcado = True
            For nIndex As Integer = 0 To DataGrid.Rows.Count - 1
                DataGrid.Rows(nIndex).Cells(2).Value = bMarcado
            Next

        Catch ex As Exception
            Throw New Exception("F6_Click -" & vbCrLf & ex.Message)
        End Try

    End Sub

    Private Sub F9_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles F9.Click
        Try
            Sair()
        Catch ex As Exception
            Throw New Exception("F9_Click -" & vbCrLf & ex.Message)
        End Try
    End Sub

    Private Function DesenhaDataTable() As DataTable
        Dim objAux As DataTable

        Try
            ' Columns added by name alone are string-typed, so REGISTRO holds codes such as "50"
            ' as text.
            objAux = New DataTable
            With objAux.Columns
                .Add("DSC_REGISTRO")
                .Add("REGISTRO")
            End With

            Preenche(objAux)
        Catch ex As Exception
            Throw New Exception("DesenhaDataTable -" & vbCrLf & ex.Message)
        End Try

        Return objAux
    End Function

    Private Sub FormFiltro_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim oNgrid As Font = New Font(DataGrid.Font, FontStyle.Bold)
        Dim obCol As New DataGridViewCheckBoxColumn

        Try
            _objData = DesenhaDataTable()

            DataGrid.Font = oNgrid
            ' Clearing first leaves only the two bound columns, so the checkbox column added below
            ' lands at index 2.
            DataGrid.Columns.Clear()
            ' The grid shows a copy, and F12 takes each marked row from the grid's bound item, so
            ' grid row order need not match table order.
            DataGrid.DataSource = _objData.Copy

            With DataGrid
                .Columns("DSC_REGISTRO").HeaderText = "Descrição"
                .Columns("DSC_REGISTRO").Width = 280
                .Columns("DSC_REGISTRO").Visible = True
                .Columns("DSC_REGISTRO").DisplayIndex = 0
                .Columns("DSC_REGISTRO").DefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft

                .Columns("REGISTRO").HeaderText = "Registro"
                .Columns("REGISTRO").Width = 70
                .Columns("REGISTRO").Visible = True
                .Columns("REGISTRO").DisplayIndex = 1
                .Columns("REGISTRO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter
            End With

            ' Unbound column: its marks live only in the grid cells, not in any data table.
            DataGrid.Columns.Add(obCol)
            With DataGrid
                .Columns(2).Width = 45
                ' Marks change only through F5 and F6 writing Value; a click on the box itself edits nothing.
                .Columns(2).ReadOnly = True
                .Columns(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter
                .SelectionMode = DataGridViewSelectionMode.FullRowSelect
            End With

            ' Gives every row the same starting mark.
            F6_Click(sender, New System.EventArgs)

        Catch ex As Exception
            Throw New Exception("FormFiltro_Load -" & vbCrLf & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Appends the eight fixed rows that the grid, F6 and F12 depend on.
    ''' </summary>
    Private Sub Preenche(ByVal dtAux As DataTable)
        Try
            'Verifica se tabela existe
            If dtAux.Columns.Count > 0 Then
                '                                        DSC_REGISTRO     ,REGISTRO
                dtAux.Rows.Add(New Object() {"Total da Nota Fiscal-ICMS", "50"})
                dtAux.Rows.Add(New Object() {"Total da Nota Fiscal-IPI", "51"})
                dtAux.Rows.Add(New Object() {"Total da Nota Fiscal-Substituicao", "53"})
                dtAux.Rows.Add(New Object() {"Nota Fiscal-Mercadoria", "54"})
                dtAux.Rows.Add(New Object() {"ECF-Vendas", "60"})
                dtAux.Rows.Add(New Object() {"Registro de Inventário", "74"})
                dtAux.Rows.Add(New Object() {"Registro de Código de Mercadoria", "75"})
                dtAux.Rows.Add(New Object() {"Registro de Código EAN", "88"})
            End If

        Catch ex As Exception
            Throw New Exception("Preenche -" & vbCrLf & ex.Message)
        End Try
    End Sub

    Protected Sub Sair()
        Try
            Me.Close()
            ' Assigned after Close returns, so a caller reading it once the form has closed sees
            ' True.
            _bf9 = True
        Catch ex As Exception
            Throw New Exception("Sair -" & vbCrLf & ex.Message)
        End Try
    End Sub

    Private Sub FormFiltro_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            ' KeyData includes modifiers, so only the bare function key matches; F7 and F8 are
            ' accepted but do nothing.
            Select Case e.KeyData
                Case Keys.F5 : F5_Click(sender, New System.EventArgs)
                Case Keys.F6 : F6_Click(sender, New System.EventArgs)
                Case Keys.F7
                Case Keys.F8
                Case Keys.F12 : F12_Click(sender, New System.EventArgs)
                Case Keys.F9 : F9_Click(sender, New System.EventArgs)
            End Select
        Catch ex As Exception
            Throw New Exception("FormFiltro_KeyDown -" & vbCrLf & ex.Message)
        End Try
    End Sub

    Private Sub F12_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles F12.Click

        Try
            ' Clone copies only the schema, and marked rows are then imported from their bound items.
            _dtSel = _objData.Clone
            For nIndex As Integer = 0 To DataGrid.Rows.Count - 1
                If DataGrid.Rows(nIndex).Cells(2).Value = True Then
                    _dtSel.ImportRow(CType(DataGrid.Rows(nIndex).DataBoundItem, DataRowView).Row)
                End If
            Next

            ' No marks means no filter, so the caller receives all eight registers.
            If _dtSel.Rows.Count = 0 Then
                _dtSel = _objData.Copy
            End If

            ' Closing without setting _bf9 marks this exit as a confirmation.
            Me.Close()
        Catch ex As Exception
            Throw New Exception("F12_Click -" & vbCrLf & ex.Message)
        End Try

    End Sub


End Class
