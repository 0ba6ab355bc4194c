''' <summary>
''' A product's sales and purchase history (F2 of the purchase order screens): the twelve months and
''' the four fortnights of sales and purchases, and the purchase notes behind them. The caller hands
''' in the rows of StringConexao.Historico it already read (_bVerificado); otherwise the screen reads
''' them itself for the product and store.
''' </summary>
Public Class FormVerCur

    Public sLoja As String = String.Empty
    Public sCodProduto As String = String.Empty
    Public _drVdaCpa As DataRow = Nothing
    Public _drCpa As DataRow() = Nothing
    Public _bVerificado As Boolean = False

    Private Sub FormVerCur_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim dtMeses As New DataTable
        Dim sMes As String
        Try
            If Not _bVerificado Then
                Dim oComando As New Conexao.GenericCommand
                Dim dsHist As New DataSet
                Dim sCodLojaHist As String = If(sLoja = String.Empty, ProPublicas.sCodLoja, sLoja)
                oComando.Connection = Conexao.GenericCommand.GenericConnection
                oComando.CommandText = StringConexao.Historico(sCodLojaHist, sCodProduto, String.Empty)
                If New Conexao.ADOSeven.GenericSql().GenericReadSql(dsHist, oComando, "Prod") Then
                    If dsHist.Tables.Count > 0 AndAlso dsHist.Tables(0).Rows.Count > 0 Then _drVdaCpa = dsHist.Tables(0).Rows(0)
                    If dsHist.Tables.Count > 1 Then _drCpa = dsHist.Tables(1).Select()
                End If
            End If

            dtMeses.Columns.Add("MES")
            dtMeses.Columns.Add("VENDA", GetType(Decimal))
            dtMeses.Columns.Add("COMPRA", GetType(Decimal))
            If _drVdaCpa IsNot Nothing Then
                For i As Integer = 1 To 12
                    sMes = i.ToString("00")
                    dtMeses.Rows.Add(sMes, _drVdaCpa("VDA" & sMes), _drVdaCpa("CPA" & sMes))
                Next
                For Each sQuinzena As String In {"PRIMEIRA", "SEGUNDA", "TERCEIRA", "QUARTA"}
                    dtMeses.Rows.Add("Q " & sQuinzena, _drVdaCpa(sQuinzena & "_VENDA"), _drVdaCpa(sQuinzena & "_COMPRA"))
                Next
            End If
            MesesDataGridView.DataSource = dtMeses

            If _drCpa IsNot Nothing AndAlso _drCpa.Length > 0 Then
                ComprasDataGridView.DataSource = _drCpa.CopyToDataTable()
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Histórico", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FormVerCur_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.F9 OrElse e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

End Class
