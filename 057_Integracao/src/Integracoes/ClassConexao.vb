' Shared helpers that run SQL on a connection opened by Almevik.ProPublicas.VerDadosInicial for
' the given connection type. GetDadosBD binds named parameters and reads the result into a
' DataTable, returning Nothing when no rows come back. PutDadosBD executes a single statement
' without parameters. Both close the connection in their Finally block through DesconectarBase and
' store the possibly replaced connection object back on the command.
Namespace Integracoes
    Public Class ClassConexao

        ''' <summary>
        ''' Any exception from the disconnect is swallowed and reported as False, so cleanup in the
        ''' callers' Finally blocks never throws from here.
        ''' </summary>
        Public Shared Function DesconectarBase(ByRef oConexao As Object) As Boolean

            Dim sqlq As New Conexao.ADOSeven.GenericSql

            Try
                Return sqlq.GenericDisconnect(oConexao)
            Catch ex As Exception
                Return False
            End Try

        End Function

        Public Shared Function GetDadosBD(sSql As String, lstParamName As List(Of String), lstParamValue As List(Of Object), tpConexao As Auxiliares.Auxiliar.TipoConexao) As DataTable

            Dim oParam As New Conexao.GenericCommand
            Dim sqlq As New Conexao.ADOSeven.GenericSql
            Dim srvr As Conexao.Util.Server = Nothing
            Dim rDT As DataTable = Nothing

            Try
                With oParam
                    ' VerDadosInicial fills .Connection. If it returns False, the exception raised
                    ' here is caught below, logged and wrapped like any other failure.
                    If Not Almevik.ProPublicas.VerDadosInicial(Nothing, srvr, .Connection, False, False, Almevik.ProPublicas.sCodLoja, False, False, False, tpConexao, False) Then
                        Throw New Exception("Não foi Possível Conectar com o Banco de Dados !")
                    End If
                    .CommandText = sSql
                    .Parameters.Clear()
                    If Not lstParamName Is Nothing Then
                        ' lstParamValue is read by the same index, so it must be at least as long
                        ' as lstParamName. A shorter list raises an index error, which is wrapped
                        ' below.
                        For i As Integer = 0 To lstParamName.Count - 1
                            ' The name match ignores case. For example, "@CODLOJA" with a value of
                            ' Nothing or "  " gets sCodLoja, and that value is also written into
                            ' the caller's list.
                            If String.Compare(lstParamName(i), "@codloja", True) = 0 Then
                                If If(lstParamValue(i), "").ToString.Trim = "" Then
                                    lstParamValue(i) = Almevik.ProPublicas.sCodLoja
                                End If
                            End If
                            .Parameters.AddWithValue(lstParamName(i), lstParamValue(i))
                        Next
                    End If
                    sqlq.THGenericReadSql(rDT, oParam, "TB_DADOS", Nothing, True)

                    ' An empty table becomes Nothing, so callers only need to test for Nothing.
                    If Not rDT Is Nothing AndAlso rDT.Rows.Count < 1 Then
                        rDT = Nothing
                    End If
                End With

            Catch ex As Exception
                rDT = Nothing
                ' The log file is written to the current directory and overwritten each time. Only
                ' the message is rethrown, so the full stack trace exists only in the file.
                System.IO.File.WriteAllText("valnevik_err.txt", "ClassConexao_GetDadosBD: " & vbNewLine & ex.ToString & vbNewLine & If(oParam.CommandText <> String.Empty, oParam.CommandText, "") & vbNewLine)
                Throw New Exception("ClassConexao.GetDadosBD: " & vbNewLine & ex.Message)
            Finally
                With oParam
                    ' The connection is copied into a local so the ByRef update from
                    ' DesconectarBase can be assigned back to the command.
                    Dim objConx = .Connection
                    DesconectarBase(objConx)
                    .Connection = objConx
                End With
            End Try

            Return rDT

        End Function

        Public Shared Function PutDadosBD(ByVal sSQL As String, tpConexao As Auxiliares.Auxiliar.TipoConexao) As Boolean

            Dim retorno As Boolean = False
            Dim oParam As New Conexao.GenericCommand
            Dim srvr As Conexao.Util.Server = Nothing

            Try
                ' Nothing is treated like an empty string. Empty SQL never connects and returns
                ' False.
                sSQL = If(sSQL, "")
                If sSQL <> String.Empty Then

                    With oParam
                        If Not Almevik.ProPublicas.VerDadosInicial(Nothing, srvr, .Connection, False, False, Almevik.ProPublicas.sCodLoja, False, False, False, tpConexao, False) Then
                            Throw New Exception("Não foi Possível Conectar com o Banco de Dados !")
                        End If

                        Dim sqlq As New Conexao.ADOSeven.GenericSql

                        oParam.Parameters.Clear()
                        .CommandText = sSQL
                        retorno = sqlq.THGenericExecSqlNonQuery(oParam, False, False, True, True)
                    End With
                End If

            Catch ex As Exception
                retorno = False
                ' The original exception is rethrown unchanged and not logged, unlike in
                ' GetDadosBD. The Finally block still disconnects.
                Throw
            Finally
                With oParam
                    Dim objConx = .Connection
                    DesconectarBase(objConx)
                    .Connection = objConx
                End With
            End Try

            Return retorno
        End Function

    End Class

End Namespace
