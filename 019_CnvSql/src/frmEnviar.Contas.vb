' Copies bank-account rows from a source table into SQL Server for the current store, one row at a
' time, through the shared command object oComando. For each row a lookup by bank, agency, account
' and store code decides whether the update or the insert statement is then run on the same
' command with a fresh parameter set. Connection-level SQL errors either retry the row or
' reconnect first, and progress is reported through MostrarNatela as the loop advances.
Imports Auxiliares.Publicas
Imports System.Data.SqlClient

Partial Public Class frmEnviar
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sends every row of dtconta: looks up each account by bank, agency, account and store, then
    ''' updates it if found or inserts it otherwise. Returns the result of the last row written, and
    ''' False on an unexpected error outside the row loop or when reconnecting fails.
    ''' </summary>
    Private Function Contas(ByVal dtconta) As Boolean

        ' Replaced with a new table for every row, so rows returned by one lookup never count
        ' toward the next row's update-or-insert decision.
        Dim dtDados As New DataTable

        ' Lengths of the right-trimmed phone and fax, computed once per row and used later to
        ' slice out the last eight characters.
        Dim iTam As Integer = 0
        Dim iTamFax As Integer = 0

        Dim sCodBanco As String = String.Empty

        Try
            Call MostrarNatela("Conta", 0, 0)
            ' The command is shared, so any statement left over from an earlier step is cleared
            ' before the loop reuses it.
            oComando.CommandText = String.Empty

            For i As Integer = 0 To dtconta.Rows.Count - 1

                ' Reports progress against the last index (count minus one), so the final row
                ' reports equal values.
                Call MostrarNatela("Conta", dtconta.Rows.Count - 1, i)

                iTam = Len(RTrim(dtconta.Rows(i).Item("nr_fone")))
                iTamFax = Len(RTrim(dtconta.Rows(i).Item("nr_fax")))

                ' A four-character bank code loses its first character, for example "0341" becomes
                ' "341"; any other length is sent as trimmed.
                If Len(dtconta.Rows(i).Item("cd_bco").ToString.Trim) = 4 Then
                    sCodBanco = dtconta.Rows(i).Item("cd_bco").ToString.Trim.Substring(1, 3)
                Else
                    sCodBanco = dtconta.Rows(i).Item("cd_bco").ToString.Trim
                End If

                Try
                    dtDados = New DataTable

                    ' The lookup is restricted by store code, so the same account under another
                    ' store does not turn this row into an update.
                    oComando.CommandText = CommandCnvsql.SelectConta
                    With oComando.Parameters
                        .Clear()
                        .AddWithValue("@CODBANCO", sCodBanco)
                        .AddWithValue("@NROAGENCIA", Trim(dtconta.Rows(i).Item("nr_agen")))

                        .AddWithValue("@NROCONTA", Trim(dtconta.Rows(i).Item("nr_cta")))

                        .AddWithValue("@CODLOJA", drEmpresa("COD_LOJA"))
                    End With

                    ' A failed read is treated like "not found", so the row falls through to an
                    ' insert.
                    If _sqlAdapter.GenericReadSql(dtDados, oComando, "Conta", Nothing, True) Then
                        If dtDados.Rows.Count > 0 Then
                            oComando.CommandText = CommandCnvsql.UpdateConta
                        Else
                            oComando.CommandText = CommandCnvsql.InsertConta
                        End If
                    Else
                        oComando.CommandText = CommandCnvsql.InsertConta
                    End If

                    With oComando.Parameters
                        ' The lookup parameters must be cleared because the write statement uses a
                        ' different, larger parameter set on the same command.
                        .Clear()

                        .AddWithValue("@CODBANCO", sCodBanco)

                        .AddWithValue("@NROAGENCIA", Trim(dtconta.Rows(i).Item("nr_agen")))
                        .AddWithValue("@DIGAGENCIA", Trim(dtconta.Rows(i).Item("dg_agen")))

                        .AddWithValue("@NROMODALIDADE", Trim(dtconta.Rows(i).Item("nr_moda")))

                        .AddWithValue("@NROCONTA", Trim(dtconta.Rows(i).Item("nr_cta")))
                        .AddWithValue("@DIGCONTA", Trim(dtconta.Rows(i).Item("dg_conta")))

                        .AddWithValue("@NROCARTEIRA", Trim(dtconta.Rows(i).Item("nr_cart")))

                        .AddWithValue("@CODUF", VerUf(Trim(dtconta.Rows(i).Item("cd_uf"))))

                        .AddWithValue("@DSCBAIRRO", Trim(dtconta.Rows(i).Item("cd_bair")))
                        .AddWithValue("@DSCCOMPLEMENTO", Trim(dtconta.Rows(i).Item("ds_compl")))

                        .AddWithValue("@DSCENDERECO", Trim(dtconta.Rows(i).Item("ds_end")))

                        .AddWithValue("@DSCMUNICIPIO", Trim(dtconta.Rows(i).Item("ds_munic")))
                        .AddWithValue("@NROCEP", Trim(dtconta.Rows(i).Item("nr_cep")))

                        ' A phone beginning with "0" has its first three characters sent as the
                        ' area code, for example "01134567890" gives "011"; a blank phone or one
                        ' not starting with "0" sends an empty area code.
                        If Trim(dtconta.Rows(i).Item("nr_fone")) = String.Empty Then
                            .AddWithValue("@NRODDD", "")
                        ElseIf Trim(dtconta.Rows(i).Item("nr_fone")).Substring(0, 1) = "0" Then
                            .AddWithValue("@NRODDD", Microsoft.VisualBasic.Left(Trim(dtconta.Rows(i).Item("nr_fone")), 3))
                        Else
                            .AddWithValue("@NRODDD", "")
                        End If

                        If Trim(dtconta.Rows(i).Item("nr_fax")) = String.Empty Then
                            .AddWithValue("@NRODDDFAX", "")
                        ElseIf Trim(dtconta.Rows(i).Item("nr_fax")).Substring(0, 1) = "0" Then
                            .AddWithValue("@NRODDDFAX", Microsoft.VisualBasic.Left(Trim(dtconta.Rows(i).Item("nr_fax")), 3))
                        Else
                            .AddWithValue("@NRODDDFAX", "")
                        End If

                        ' The number keeps only the last eight characters of the right-trimmed
                        ' value, for example "01134567890" (length 11) gives Substring(3, 8) =
                        ' "34567890"; eight characters or fewer are sent whole.
                        If iTam > 8 Then
                            .AddWithValue("@NROTELEFONE", Trim(dtconta.Rows(i).Item("nr_fone").substring(iTam - 8, 8)))
                        Else
                            .AddWithValue("@NROTELEFONE", Trim(dtconta.Rows(i).Item("nr_fone")))
                        End If

                        If iTamFax > 8 Then
                            .AddWithValue("@NROFAX", Trim(dtconta.Rows(i).Item("nr_fax").substring(iTamFax - 8, 8)))
                        Else
                            .AddWithValue("@NROFAX", Trim(dtconta.Rows(i).Item("nr_fax")))
                        End If

                        .AddWithValue("@STATUSDADOS", Trim(dtconta.Rows(i).Item("st_reg")))

                        .AddWithValue("@DSCEMAIL", Trim(dtconta.Rows(i).Item("ds_email")))
                        .AddWithValue("@DSCCONTATO", Trim(dtconta.Rows(i).Item("ds_contt")))

                        .AddWithValue("@VLRSALDO", Trim(dtconta.Rows(i).Item("vl_sld")))
                        .AddWithValue("@NRODIAS", Trim(dtconta.Rows(i).Item("nr_dias")))

                        .AddWithValue("@VLRINICIAL", Trim(dtconta.Rows(i).Item("vl_ini")))
                        ' The start date is sent as its string form rather than as a date value.
                        .AddWithValue("@DTAINICIAL", Trim(dtconta.Rows(i).Item("dt_ini").ToString))

                        .AddWithValue("@CODLOJA", drEmpresa("COD_LOJA"))

                        ' The last-change date is taken from the company row's billing date, not
                        ' from the source row.
                        .AddWithValue("@DTAULTALTERACAO", drEmpresa("DTA_FATURAMENTO"))
                    End With

                    Contas = _sqlAdapter.GenericExecSqlNonQuery(oComando, True, False, True, True)
                Catch oSqlConn As System.Data.SqlClient.SqlException
                    ' Decrementing i before Next increments it makes the loop process the same row
                    ' again after the message is shown.
                    If oSqlConn.Number = -1 Then
                        Call Mensagem("CONTA -->" & vbNewLine _
                                      & "Cod_Banco = " & Trim(dtconta.Rows(i).Item("cd_bco")) & vbNewLine _
                                          & "Mensagem : " & vbNewLine _
                                          & _sMsgQueda & vbNewLine, True)
                        i -= 1
                    ElseIf oSqlConn.Number = 0 OrElse oSqlConn.Number = -2 Then
                        ' For errors 0 and -2 the connection is re-established and the row
                        ' retried; if reconnecting fails the whole transfer stops and returns
                        ' False.
                        If Conectar("CONTA") = False Then Return False
                        i -= 1
                    Else
                        ' Error 2627 (SQL Server unique-key violation) is skipped silently; every
                        ' other SQL error is reported with its number and the loop moves on to the
                        ' next row.
                        If oSqlConn.Number <> 2627 Then
                            Call Mensagem("CONTA -->" & vbNewLine _
                                      & "Cod_Banco = " & Trim(dtconta.Rows(i).Item("cd_bco")) & vbNewLine _
                                      & "Mensagem : " & vbNewLine _
                                      & oSqlConn.Message & vbNewLine _
                                      & "Numero: " & oSqlConn.Number, False)
                        End If
                    End If
                Catch ex As Exception
                    Call Mensagem("BANCOS -->" & vbNewLine _
                                  & "Cod_Banco = " & Trim(dtconta.Rows(i).Item("cd_bco")) & vbNewLine _
                                  & "Mensagem : " & vbNewLine _
                                  & ex.Message & vbNewLine, False)
                End Try

            Next

        Catch ex As Exception
            ' Reached only for errors outside the per-row handler, such as a missing column name
            ' or a dtconta without Rows.
            Call Mensagem("ERRO CONTA -->" & vbNewLine _
                          & "Mensagem : " & vbNewLine _
                          & ex.Message & vbNewLine, False)
            Contas = False
        End Try

    End Function

End Class
