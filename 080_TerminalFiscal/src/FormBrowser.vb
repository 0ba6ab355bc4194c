Imports Conexao
Imports Conexao.ADOSeven
Imports Almevik

''' <summary>
''' Terminal picker of the terminal screen (F3). It lists the store's terminals with the columns
''' FormImp001 fills its screen from; Enter on a row leaves that row in _drPesquisa, which stays
''' Nothing when the window closes with F9 or Esc.
''' </summary>
Public Class FormBrowser

    Private _oComando As New GenericCommand
    Private _oAdo As New GenericSql
    Private _dtTerminal As New DataTable
    Public _drPesquisa As DataRow = Nothing

    Private Sub FormBrowser_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            _oComando.Connection = GenericCommand.GenericConnection
            _oComando.CommandText = ClassComando.Terminal(ProPublicas.sCodLoja, String.Empty)
            If _oAdo.GenericReadSql(_dtTerminal, _oComando, "Terminal", Nothing, True) AndAlso _dtTerminal.Rows.Count > 0 Then
                For Each drTerminal As DataRow In _dtTerminal.Rows
                    TerminalDataGridView.Rows(TerminalDataGridView.Rows.Add(drTerminal("COD_TERMINAL").ToString, drTerminal("DSC_TERMINAL").ToString)).Tag = drTerminal
                Next
            Else
                MessageBox.Show(Me, "Não Existe Terminal Cadastrado.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Close()
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormBrowser_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>Each grid row carries its terminal row in Tag, so a sorted grid still picks the right one.</summary>
    Private Sub TerminalDataGridView_KeyDown(sender As Object, e As KeyEventArgs) Handles TerminalDataGridView.KeyDown
        Try
            If e.KeyCode = Keys.Enter AndAlso TerminalDataGridView.CurrentRow IsNot Nothing Then
                e.Handled = True
                _drPesquisa = CType(TerminalDataGridView.CurrentRow.Tag, DataRow)
                Close()
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro TerminalDataGridView_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FormBrowser_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.F9 OrElse e.KeyCode = Keys.Escape Then
            Close()
        End If
    End Sub

End Class
