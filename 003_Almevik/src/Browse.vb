''' <summary>
''' Shows a DataTable in a grid as a modal picker: Enter stores the chosen table row index in
''' ObjIndex and closes with OK, while Escape sets it to -1 and closes with Cancel. Callers can fill
''' OTable, Coluna and Campos before showing the form, and Load then labels the columns through
''' DrawGrid. Alternatively, Pesquisa binds the table itself and sets bPesquisa, which makes Load
''' skip DrawGrid. It then shows the form and returns ObjIndex.
''' </summary>
Public Class Browse
    Public OTable As DataTable
    Public Coluna As List(Of String)
    Public Campos As List(Of String) = New List(Of String)
    Public ObjIndex As Integer = 0
    Dim objaux As New Auxiliares.Auxiliar
    ''' <summary>
    ''' When this is True, Pesquisa bound the grid, so Load skips DrawGrid and KeyDown matches rows
    ''' by column 0 instead of Campos(0).
    ''' </summary>
    Private bPesquisa As Boolean = False
    Private Sub BrowseTable_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If Not bPesquisa Then DrawGrid(Me.PesquisaDataGridView, OTable, Coluna, Campos)
    End Sub


    Private Sub DrawGrid(ByRef oGrid As DataGridView, oTable As DataTable, Coluna As List(Of String), Campos As List(Of String))
        Dim MyFont As Font = New Font(PesquisaDataGridView.Font, FontStyle.Bold)
        oGrid.Font = MyFont
        oGrid.DataSource = oTable
        With oGrid
            Dim iIndice As Integer = 0
            ' Coluna and Campos pair up by position: Coluna(i) becomes the header of the grid
            ' column named Campos(i). Campos must hold at least as many entries as Coluna.
            For Each colName As String In Coluna
                .Columns(Campos(iIndice)).HeaderText = colName   'Header Text
                If colName.ToUpper = "CEP" Then
                    .Columns(Campos(iIndice)).Width = 200
                End If
                iIndice += 1
            Next
        End With
    End Sub

    Private Sub DataGrid_KeyDown(sender As Object, e As KeyEventArgs) Handles PesquisaDataGridView.KeyDown
        Select Case e.KeyData
            Case Keys.Enter
                Dim i As Integer = 0
                ObjIndex = PesquisaDataGridView.CurrentRow.Index
                ' The grid row position can differ from the table row, for example after sorting.
                ' The loops below look for the table row whose key value equals the current grid
                ' row's. If none matches, the grid position is kept.
                If ObjIndex >= OTable.Rows.Count Then
                    ObjIndex = OTable.Rows.Count - 1
                ElseIf ObjIndex >= 0 AndAlso ObjIndex < OTable.Rows.Count Then
                    If Not bPesquisa Then
                        For i = 0 To OTable.Rows.Count - 1
                            If PesquisaDataGridView.Rows(ObjIndex).Cells(Campos(0)).Value = OTable.Rows(i)(Campos(0)) Then
                                ObjIndex = i
                                Exit For
                            End If
                        Next
                    Else
                        For i = 0 To OTable.Rows.Count - 1
                            If PesquisaDataGridView.Rows(ObjIndex).Cells(0).Value = OTable.Rows(i)(0) Then
                                ObjIndex = i
                                Exit For
                            End If
                        Next
                    End If
                End If

                Me.DialogResult = Windows.Forms.DialogResult.OK
                Me.Close()

            Case Keys.Escape

                ' A value of -1 tells the caller that no row was chosen.
                ObjIndex = -1
                Me.DialogResult = Windows.Forms.DialogResult.Cancel
                Me.Close()
        End Select
    End Sub

    Private Sub BrowseTable_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        'Timer para definir o foco no browse
        Me.Timer1.Enabled = True
    End Sub

    Public Function Pesquisa(dtPesquisa As DataTable) As Integer
        Try
            PesquisaDataGridView.DataSource = dtPesquisa
            OTable = dtPesquisa
            bPesquisa = True
            ' With more than two columns, every column is hidden and only column 0 is shown again
            ' below. With two or fewer columns, the second one stays visible.
            If PesquisaDataGridView.ColumnCount > 2 Then
                For i As Integer = 0 To PesquisaDataGridView.ColumnCount - 1
                    PesquisaDataGridView.Columns(i).Visible = False
                Next
            End If
            PesquisaDataGridView.Columns(0).Width = 200
            PesquisaDataGridView.Columns(0).HeaderText = "CEP"
            PesquisaDataGridView.Columns(0).Visible = True

            ' Any result other than OK, such as closing the window, returns -1.
            If Me.ShowDialog() <> Windows.Forms.DialogResult.OK Then ObjIndex = -1
            Return ObjIndex
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Function
End Class
