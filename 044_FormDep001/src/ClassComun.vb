Imports TorneRia
Imports Conexao

''' <summary>
''' Debit of a customer's credit account, or of one consumer on it: open sales, less their
''' discounts, plus the customer's open titles.
''' </summary>
Public Class ClassComun

    ''' <summary>The parts of one debit: sales (dSaldo), discounts (dEncargo) and open titles (dTitulo).</summary>
    Public Structure VlrStruct
        Dim dSaldo As Decimal,
            dEncargo As Decimal,
            dTitulo As Decimal
    End Structure

    ''' <summary>
    ''' sValor gets the debit with 2 decimals. bDependente takes the sales of consumer sCodConsumidor
    ''' of the customer (ComandoTxt.Saldo_Dependente); otherwise those of the whole customer and its
    ''' open titles (ComandoTxt.Atualiza_Valores "A").
    ''' </summary>
    Public Shared Sub AtualizaValores(ByRef sValor As String, ByRef oValores As VlrStruct, ByVal sCodCliente As String, ByVal sCodConsumidor As String, ByVal bDependente As Boolean)
        Dim oAdo As New ADOSeven.GenericSql
        Dim oComando As New GenericCommand
        Dim dt As New DataTable

        Try
            oComando.Connection = GenericCommand.GenericConnection
            If bDependente Then
                oComando.CommandText = ComandoTxt.Saldo_Dependente("B", sCodCliente, sCodConsumidor)
                If oAdo.GenericReadSql(dt, oComando, "Valor", Nothing, True) Then
                    oValores.dSaldo = Diversos.GetValueDBNull(dt.Rows(0)("VALOR"), 0)
                End If
                dt = New DataTable
                oComando.CommandText = ComandoTxt.Saldo_Dependente("A", sCodCliente, sCodConsumidor)
                If oAdo.GenericReadSql(dt, oComando, "Desconto", Nothing, True) Then
                    oValores.dEncargo = Diversos.GetValueDBNull(dt.Rows(0)("CAIXA"), 0) + Diversos.GetValueDBNull(dt.Rows(0)("DESC1"), 0) +
                                        Diversos.GetValueDBNull(dt.Rows(0)("DESC2"), 0) + Diversos.GetValueDBNull(dt.Rows(0)("DESC3"), 0)
                End If
            Else
                oComando.CommandText = ComandoTxt.Atualiza_Valores("A")
                oComando.Parameters.AddWithValue("@CODCLIENTE", sCodCliente)
                If oAdo.GenericReadSql(dt, oComando, "Cliente", Nothing, True) Then
                    oValores.dSaldo = Diversos.GetValueDBNull(dt.Rows(0)("VALOR"), 0)
                    oValores.dEncargo = Diversos.GetValueDBNull(dt.Rows(0)("DESCONTO"), 0)
                    oValores.dTitulo = Diversos.GetValueDBNull(dt.Rows(0)("TITULO"), 0)
                End If
            End If

            sValor = Auxiliares.Publicas.objAUX.FormatDec(Str(oValores.dSaldo + oValores.dTitulo - oValores.dEncargo), 2, True)
        Catch ex As Exception
            Throw New Exception("AtualizaValores" & vbNewLine & ex.Message)
        End Try
    End Sub

End Class
