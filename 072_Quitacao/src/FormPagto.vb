''' <summary>
''' The payments of one sale (F1 on the sales grid): each means of payment and its value, read
''' from TB_PAGAMENTOS by the sale's customer, consumer, store, number and date-time in oDados.
''' </summary>
Public Class FormPagto
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The caller sets this before showing the form, because Load reads all its key fields; if it
    ''' is Nothing, the exception ends up in Load's message box.
    ''' </summary>
    Public oDados As TorneRia.Publicas.Venda
    ''' <summary>
    ''' The grid is read-only, fills the form and has no new-row line, so it only displays the
    ''' payments.
    ''' </summary>
    Friend WithEvents PagamentosDataGridView As New DataGridView With {.Name = "PagamentosDataGridView", .Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False}

    Public Sub New()
        Me.Controls.Add(PagamentosDataGridView)
        Me.ClientSize = New System.Drawing.Size(420, 220)
        Me.StartPosition = FormStartPosition.CenterParent
        ' KeyPreview lets FormPagto_KeyDown see Escape even while the grid has focus.
        Me.KeyPreview = True
        Me.Text = "Pagamentos"
    End Sub

    Private Sub FormPagto_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim dt As New DataTable
        Dim oComando As New Conexao.GenericCommand(ClassCommand.PagamentosVenda, Conexao.GenericCommand.GenericConnection)
        Try
            Me.Text = "Pagamentos da Venda " & oDados.sNroVenda
            oComando.Parameters.AddWithValue("@CODCLI", oDados.sCodCliente)
            oComando.Parameters.AddWithValue("@CODCONS", oDados.sCodConsumidor)
            oComando.Parameters.AddWithValue("@CODLOJA", oDados.sCodLoja)
            oComando.Parameters.AddWithValue("@NROVENDA", oDados.sNroVenda)
            oComando.Parameters.AddWithValue("@DTAVENDA", oDados.sDtaHraVenda)
            ' The grid is bound only when the read reports success, and otherwise stays empty.
            If New Conexao.ADOSeven.GenericSql().GenericReadSql(dt, oComando, "Pagamentos") Then PagamentosDataGridView.DataSource = dt
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormPagto_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FormPagto_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyData = Keys.Escape Then Me.Close()
    End Sub

End Class
