' Loads the delivery records of one sale into the sale's data structure. Entrega builds a query
' from the sale's store code, quote number and quote date, reads the result into a DataTable
' through the form's _oComando command and _adoSql reader, and appends one TB_ENTREGAS per row to
' strVda.strEntrega. Any exception raised along the way is rethrown with the method name prefixed
' to its message.
Imports ClassEstrutura
Imports ClassFuncoes

Partial Public Class FormVALNEVIK
    Inherits System.Windows.Forms.Form

    Private Function Entrega(ByRef strVda As ClassEstrutura.Dados) As Boolean
        Dim dt As New DataTable
        Dim strEntrega As TB_ENTREGAS = New TB_ENTREGAS()
        Dim oData As New Auxiliares.Data
        Try
            Entrega = False
            ' The list is created only when missing, so entries already in it are kept and new
            ' rows are appended after them.
            If strVda.strEntrega Is Nothing Then
                strVda.strEntrega = New List(Of TB_ENTREGAS)
            End If
            _oComando.CommandText = ClassCommand.BuscaEntrega(strVda.strVenda.sCOD_LOJA, strVda.strVenda.sNRO_ORCAMENTO, strVda.strVenda.sDTA_ORCAMENTO)
            ' When the read reports failure or returns no rows, the list is left exactly as it
            ' was.
            If _adoSql.GenericReadSql(dt, _oComando, "Entrega") Then
                If dt.Rows.Count > 0 Then
                    For i As Integer = 0 To dt.Rows.Count - 1
                        strEntrega = New TB_ENTREGAS()
                        strEntrega.sCOD_LOJA = dt.Rows(i)("COD_LOJA").ToString()
                        strEntrega.sCOD_MEIO_PAGTO = dt.Rows(i)("COD_MEIO_PAGTO").ToString()
                        strEntrega.sDSC_BAIRRO = dt.Rows(i)("DSC_BAIRRO").ToString()
                        strEntrega.sDSC_BANDEIRA = dt.Rows(i)("DSC_BANDEIRA").ToString()
                        strEntrega.sDSC_COMPLEMENTO = dt.Rows(i)("DSC_COMPLEMENTO").ToString()
                        strEntrega.sDSC_ENDERECO = dt.Rows(i)("DSC_ENDERECO").ToString()
                        strEntrega.sDSC_MUNICIPIO = dt.Rows(i)("DSC_MUNICIPIO").ToString()
                        strEntrega.sDSC_REFERENCIA = dt.Rows(i)("DSC_REFERENCIA").ToString()
                        strEntrega.sDSC_VEICULO = dt.Rows(i)("DSC_VEICULO").ToString()
                        ' The quote date is formatted with the form-level _oData helper through
                        ' DToST, while the delivery date below uses the local oData with DToS.
                        strEntrega.sDTA_ORCAMENTO = _oData.DToST(CType(dt.Rows(i)("DTA_ORCAMENTO"), Date))
                        strEntrega.sNRO_CELULAR = dt.Rows(i)("NRO_CELULAR").ToString()
                        strEntrega.sNRO_CEP = dt.Rows(i)("NRO_CEP").ToString()
                        strEntrega.sNRO_DDD = dt.Rows(i)("NRO_DDD").ToString()
                        strEntrega.sNRO_IMOVEL = dt.Rows(i)("NRO_IMOVEL").ToString()
                        strEntrega.sNRO_ORCAMENTO = dt.Rows(i)("NRO_ORCAMENTO").ToString()
                        strEntrega.sNRO_TELEFONE = dt.Rows(i)("NRO_TELEFONE").ToString()
                        strEntrega.sUF = dt.Rows(i)("UF").ToString()
                        ' A null delivery date leaves sDTA_ENTREGA at whatever a new TB_ENTREGAS
                        ' holds.
                        If dt.Rows(i)("DTA_ENTREGA") IsNot DBNull.Value Then
                            strEntrega.sDTA_ENTREGA = oData.DToS(CType(dt.Rows(i)("DTA_ENTREGA"), Date))
                        End If
                        strVda.strEntrega.Add(strEntrega)
                    Next
                End If
            End If

        Catch ex As Exception
            ' Only the message is passed on; the original exception type and stack trace are not
            ' carried into the new exception.
            Throw New Exception("Entrega" & vbNewLine & ex.Message)
        End Try
    End Function

End Class
