''' <summary>
''' Pick list over the rows of a table: Enter or a double click chooses the current row, Escape
''' leaves with none. Every column of the table is shown, whatever the kind of search.
''' </summary>
Public Class browseForm
    Inherits System.Windows.Forms.Form

    Private WithEvents dgvBrowse As New DataGridView
    Private _iIndex As Integer = -1

    Public Sub New()
        dgvBrowse.Dock = DockStyle.Fill
        dgvBrowse.ReadOnly = True
        dgvBrowse.AllowUserToAddRows = False
        dgvBrowse.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        dgvBrowse.MultiSelect = False
        Me.Controls.Add(dgvBrowse)
        Me.ClientSize = New Size(640, 300)
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.KeyPreview = True
        Me.ShowInTaskbar = False
    End Sub

    ''' <summary>Shows the rows of dtTabela and returns the index of the one chosen, or -1.</summary>
    Public Function BrowseTable(ByVal oTela As IWin32Window, ByVal dtTabela As DataTable, ByVal sTitulo As String, ByVal cTipo As Char) As Integer
        _iIndex = -1
        Me.Text = sTitulo
        dgvBrowse.DataSource = dtTabela
        Me.ShowDialog(oTela)
        Return _iIndex
    End Function

    Private Sub Escolher()
        If dgvBrowse.CurrentRow IsNot Nothing Then _iIndex = dgvBrowse.CurrentRow.Index
        Me.Close()
    End Sub

    Private Sub dgvBrowse_CellDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles dgvBrowse.CellDoubleClick
        If e.RowIndex >= 0 Then Escolher()
    End Sub

    Private Sub browseForm_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.Enter
                e.Handled = True
                Escolher()
            Case Keys.Escape
                Me.Close()
        End Select
    End Sub

End Class
