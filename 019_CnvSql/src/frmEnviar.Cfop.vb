' Copies CFOP codes from the "cd_cfop" rows returned by ClassDbf.BuscaTabdiv into the SQL
' database, one row at a time. For each usable row it looks up the code with SelectCfop, then runs
' an update if a match exists or an insert otherwise, reusing the shared oComando and _sqlAdapter
' for both steps. Progress goes to MostrarNatela. After a lost connection the same row is retried;
' other errors are reported and the loop continues.
Imports Auxiliares.Publicas
Imports TorneRia.Functions
Imports Almevik
Imports Conexao

Partial Public Class frmEnviar
    Inherits System.Windows.Forms.Form

    Private Function CFOP() As Boolean
        Dim dtTemp As New DataTable
        Dim dtTempCfopDes As New DataTable
        Try
            ' Shows the CFOP step at zero progress before the source rows are counted.
            dtTemp = New DataTable() : MostrarNatela("CFOP", 0, 0)
            dtTemp = ClassDbf.BuscaTabdiv("cd_cfop", String.Empty)
            ' Lets the form repaint after the source read, before the loop starts.
            Application.DoEvents()

            For lngX As Integer = 0 To dtTemp.Rows.Count - 1
                MostrarNatela("CFOP", dtTemp.Rows.Count - 1, lngX)
                ' Rows with a blank code or blank description are skipped and never written.
                If Not (Trim(dtTemp.Rows(lngX).Item("tp_tab")) = String.Empty) AndAlso
                   Not (Trim(dtTemp.Rows(lngX).Item("ds_tab")) = String.Empty) Then 'Nao trazer em branco

                    Try
                        dtTempCfopDes = New DataTable
                        oComando.CommandText = StringConexao.SelectCfop
                        With oComando.Parameters
                            .Clear()
                            .AddWithValue("@CODCFOP", Trim(dtTemp.Rows(lngX).Item("tp_tab")))
                        End With
                        ' If the lookup itself fails, the row is treated as new and inserted.
                        If _sqlAdapter.GenericReadSql(dtTempCfopDes, oComando, "CFOP", Nothing, False) Then
                            If dtTempCfopDes.Rows.Count > 0 Then
                                oComando.CommandText = StringConexao.UpdateCfop
                            Else
                                oComando.CommandText = CommandCnvsql.InsertCfop
                            End If
                        Else
                            oComando.CommandText = CommandCnvsql.InsertCfop
                        End If

                        With oComando.Parameters
                            .Clear()
                            .AddWithValue("@CODCFOP", Trim(dtTemp.Rows(lngX).Item("tp_tab")))
                            .AddWithValue("@DSCCFOP", Trim(dtTemp.Rows(lngX).Item("ds_tab")))
                            If Trim(dtTemp.Rows(lngX).Item("cd_aux1")) = String.Empty Then
                                .AddWithValue("@TIPCFOP", System.DBNull.Value)
                            Else
                                ' Only the first character of cd_aux1 is stored, so "ABC" is sent
                                ' as "A"; a blank value becomes DBNull.
                                .AddWithValue("@TIPCFOP", Trim(dtTemp.Rows(lngX).Item("cd_aux1")).Substring(0, 1))
                            End If
                            If Trim(dtTemp.Rows(lngX).Item("cd_aux2")) = String.Empty Then
                                .AddWithValue("@FLAGCFOP", System.DBNull.Value)
                            Else
                                .AddWithValue("@FLAGCFOP", Trim(dtTemp.Rows(lngX).Item("cd_aux2")).Substring(0, 1))
                            End If
                            ' The last-change date comes from the company row's DTA_FATURAMENTO,
                            ' not from the clock.
                            .AddWithValue("@DTAULTALTERACAO", drEmpresa("DTA_FATURAMENTO"))
                            ' For an update, the IDE_CFOP found by the lookup is added so the
                            ' update knows which record to change.
                            If oComando.CommandText.IndexOf("UPDATE TB_CFOP SET") > 0 Then
                                If dtTempCfopDes.Rows.Count > 0 Then
                                    .AddWithValue("@IDECFOP", dtTempCfopDes.Rows(0).Item("IDE_CFOP"))
                                End If
                            End If
                        End With
                        ' The function returns the outcome of the latest completed write. A later
                        ' row that throws leaves that value unchanged, and it stays False if
                        ' nothing is written.
                        CFOP = _sqlAdapter.GenericExecSqlNonQuery(oComando, True, False, True, True)

                    Catch ex As SqlClient.SqlException
                        If ex.Number = -1 Then
                            Mensagem(("CFOP --> " & vbNewLine & "Cod_Cfop = " & Trim(dtTemp.Rows(lngX).Item("tp_tab")) & vbNewLine & "Mensagem : " & vbNewLine & Me._sMsgQueda & vbNewLine), True)
                            ' Stepping lngX back makes Next repeat the same row after showing the
                            ' connection-drop message.
                            lngX = lngX - 1
                        ElseIf ex.Number = 0 OrElse ex.Number = -2 Then
                            ' Codes 0 and -2 trigger a reconnect. If that fails the whole step
                            ' returns False; otherwise the row is retried.
                            If Not Conectar(("CFOP")) Then Return False
                            lngX = lngX - 1
                        ElseIf ex.Number = 2627 Then  'Os dados ja existem no fox
                        Else
                            ' Any other SQL error number is reported and the row is skipped. Error
                            ' 2627, a duplicate key, is passed over without a message.
                            Mensagem(("CFOP --> " & vbNewLine & "Cod_Cfop = " & Trim(dtTemp.Rows(lngX).Item("tp_tab")) & vbNewLine & "Mensagem : " & vbNewLine & ex.Message & vbNewLine & "Numero: " & ex.Number), False)
                        End If

                    Catch exx As Exception
                        Mensagem(("CFOP --> " & vbNewLine & "Cod_Cfop = " & Trim(dtTemp.Rows(lngX).Item("tp_tab")) & vbNewLine & "Mensagem : " & vbNewLine & exx.Message & vbNewLine), False)
                    End Try
                End If
            Next

        Catch ex As Exception
            ' A failure outside the per-row handling, such as the source read, ends the step with
            ' False.
            Mensagem("ERRO CFOP  -->" & vbNewLine & "Mensagem : " & vbNewLine & ex.Message & vbNewLine, False)
            Return False
        End Try
    End Function

End Class
