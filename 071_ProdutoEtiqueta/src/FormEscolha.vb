''' <summary>
''' A dialog that lists three report choices in a grid and records which one is picked. Load fills
''' the grid, and Enter or F12 reads the selected row through VerificaRel. For the first two rows,
''' VerificaRel stores a keyword in the public sResult and closes the form. Escape or F9 closes it
''' without setting anything. Each handler shows its own exception in a message box instead of
''' letting it propagate.
''' </summary>
Public Class FormEscolha

    ''' <summary>
    ''' Each value equals the grid row index that Desenhar gives its item, so VerificaRel can
    ''' compare CurrentCell.RowIndex against these values directly.
    ''' </summary>
    Public Enum Relatorios
        ETIQUETA_INDIVIDUAL = 0
        ETIQUETA_SELECAO = 1
        RELATORIO_VENCIMENTO = 2
    End Enum

    Dim oData As New Auxiliares.Data
    Public dgProduto As New DataGridView
    Dim oMsg As New Auxiliares.FrmShowAlert
    Dim oComando As New Conexao.GenericCommand
    Dim oAdo As New Conexao.ADOSeven.GenericSql
    Public drPedido As DataRow

    Private Sub Desenhar()
        Try

            ' Clearing first keeps a repeated call from adding a second column and three more
            ' rows.
            If RelDataGridView.Rows.Count > 0 Then
                RelDataGridView.Columns.Clear()
                RelDataGridView.Rows.Clear()
            End If

            With RelDataGridView
                .Columns.Add("Relatorio", "RELATORIO")

                .Columns("Relatorio").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter

                .Columns("Relatorio").Width = 265

                ' The row order must match the Relatorios numbering, so row 0 is individual, row 1
                ' is selection and row 2 is expiry.
                .Rows.Add("ETIQUETA INDIVIDUAL")
                .Rows.Add("ETIQUETA SELEÇÃO")
                .Rows.Add("RELATÓRIO VENCIMENTO")

            End With
        Catch ex As Exception
            MessageBox.Show(ex.Message(), "Erro Desenhar", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private _oMsg As New Auxiliares.FrmShowAlert

    Private Sub FormEscolha_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            Select Case e.KeyValue
                Case Keys.F9
                    Sair()
                Case Keys.Escape
                    Sair()
                Case Keys.Enter
                    VerificaRel()
                Case Keys.F12
                    VerificaRel()
            End Select
        Catch ex As Exception
            MessageBox.Show(ex.Message(), "Erro Keydown", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub FormEscolha_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            Desenhar()
        Catch ex As Exception
            MessageBox.Show(ex.Message(), "Erro Load", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

    End Sub

    Private Sub Sair()
        Try
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message(), "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Stays Nothing unless VerificaRel matched a row before the form closed, as happens when it is
    ''' closed with Escape or F9.
    ''' </summary>
    Public sResult As String

    Private Sub VerificaRel()
        Try
            ' If no cell is selected, CurrentCell is Nothing and the resulting exception is shown
            ' by the Catch below. Row 2 matches no case, so sResult is unchanged and the form
            ' stays open.
            Select Case RelDataGridView.CurrentCell.RowIndex
                Case Relatorios.ETIQUETA_INDIVIDUAL
                    sResult = "Individual"
                    Sair()
                Case Relatorios.ETIQUETA_SELECAO
                    sResult = "Selecao"
                    Sair()
            End Select
        Catch ex As Exception
            MessageBox.Show(ex.Message(), "Erro VerificaRel", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

End Class
