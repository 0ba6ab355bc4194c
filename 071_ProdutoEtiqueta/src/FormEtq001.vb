' Partial form class whose function-key buttons act on the product grid: F6 passes True to Marcar
' only when the grid holds rows, and F9 calls sair only after SMessages.MsgDefault("F9") returns
' Yes; each handler catches any exception and shows it in an error message box instead of letting
' it escape.
Imports System.Drawing.Printing
Imports ClassBarra.BarCode
Imports Conexao
Imports Conexao.ADOSeven
Imports Sel001
Imports Auxiliares
Partial Public Class FormEtq001
    Public _sSelecao As String = New String(String.Empty)
    Public _bExterno As Boolean = False
    Public _bPromo As Boolean = False
    Public _bIndiv As Boolean = False
    Public arrEtiquetas() As String
    Public arrProdutos() As String
    Public arrSeq() As String
    Public arrPromo() As String
    Public _dtProdEtq As New DataTable()
    Dim _oComando As GenericCommand = New GenericCommand()
    Dim _oAdo As GenericSql = New GenericSql()
    Dim _dsProd As New DataSet()
    Dim _bTrocou As Boolean = True
    Dim _bResult As Boolean
    Dim _iPos As Integer = 0
    Dim _oMsg As FrmShowAlert = New FrmShowAlert()
    Dim _txAux As TextBox = New TextBox()
    Dim _iSel As Integer
    Dim _drEtiqueta As DataRow = Nothing

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub F6Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F6Button.Click
		Try

            ' With an empty grid the click does nothing, so Marcar is never called when there are
            ' no rows.
            If ProdutoDataGridView.RowCount > 0 Then

                Marcar(True)

            End If

        Catch ex As Exception
            MessageBox.Show("F6Button_Click: " & vbNewLine & ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
		End Try
    End Sub
    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try
            ' Any result other than Yes leaves sair uncalled and the form open.
            If SMessages.MsgDefault("F9") = DialogResult.Yes Then
                sair()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
