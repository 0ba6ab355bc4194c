' Fills the commission discount, address and margin grids from a configuration table, loading each
' grid from the rows RetornaRow returns for its category label.
Imports EvteVik.Conexao
Imports EvteVik.AlmeVik
Imports EvteVik.ZenreRa
Partial Public Class FormSistema
    Inherits System.Windows.Forms.Form

    Private Sub VerificaComissao(dtConfig As DataTable)
        ' Any exception ends the method silently, so grids not yet reached keep their previous
        ' rows.
        Try
            ' Each grid is cleared before it is filled, so a repeated call replaces its rows
            ' instead of appending to them.
            DescontoDataGridView.Rows.Clear()
            Dim rowItem As DataRow() = RetornaRow(dtConfig, "COMISSAO - DESCONTO", CStr(9), String.Empty)
            If rowItem.Length > 0 Then
                For i As Integer = 0 To rowItem.Length - 1
                    ' Each grid row holds the category label, then the DSC_CHAVE and DSC_VALOR
                    ' columns, so two returned rows give two grid rows.
                    DescontoDataGridView.Rows.Add("COMISSAO - DESCONTO", rowItem(i)("DSC_CHAVE"), rowItem(i)("DSC_VALOR"))
                Next
            Else
                DescontoDataGridView.Rows.Clear()
            End If
            EnderecoDataGridView.Rows.Clear()
            rowItem = RetornaRow(dtConfig, "COMISSAO - ENDERECO", CStr(9), String.Empty)
            If rowItem.Length > 0 Then
                For i As Integer = 0 To rowItem.Length - 1
                    EnderecoDataGridView.Rows.Add("COMISSAO - ENDERECO", rowItem(i)("DSC_CHAVE"), rowItem(i)("DSC_VALOR"))
                Next
            Else
                EnderecoDataGridView.Rows.Clear()
            End If
            MargemDataGridView.Rows.Clear()
            rowItem = RetornaRow(dtConfig, "COMISSAO - MARGEM", CStr(9), String.Empty)
            If rowItem.Length > 0 Then
                For i As Integer = 0 To rowItem.Length - 1
                    MargemDataGridView.Rows.Add("COMISSAO - MARGEM", rowItem(i)("DSC_CHAVE"), rowItem(i)("DSC_VALOR"))
                Next
            Else
                MargemDataGridView.Rows.Clear()
            End If
        Catch ex As Exception

        End Try

    End Sub
End Class
