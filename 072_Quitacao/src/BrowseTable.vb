''' <summary>
''' Shows the form modally and returns the grid row chosen with Enter, or Nothing after Escape or
''' any other close, through the shared BrowseRow field that ShowBrowse clears before each showing.
''' </summary>
Public Class BrowseTable

    Public Shared BrowseRow As DataGridViewRow

    Public Sub ShowBrowse(ByRef oGridRow As DataGridViewRow)

        BrowseRow = Nothing
        Me.ShowDialog()
        oGridRow = BrowseRow

    End Sub
    Private Sub BrowseTable_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown

        Select Case e.KeyData
            Case Keys.Enter
                BrowseRow = Me.DataGrid.SelectedRows(0)
                Me.Close()
            Case Keys.Escape
                BrowseRow = Nothing
                Me.Close()
        End Select

    End Sub

End Class
