' Copies the client rows returned by ClassDbf.VerificaCliente into the SQL database, one row at a
' time, through the shared oComando and _sqlAdapter. For each row it looks up a consumer code,
' then searches for an existing client with the same DS_FANTA and NR_CGCPF. A match goes through
' ComandoCliente with True under the matched code; no match goes through ComandoCliente with
' False. Either path then calls VerDados. After each row, the row's code is saved under
' Cliente/Codigo in cnvsql.ini so an interrupted run can resume there, and the key is deleted once
' the loop finishes. On some SqlException numbers the loop counter is decremented so the same row
' is tried again.
Imports TorneRia
Imports Auxiliares.Publicas

Partial Public Class frmEnviar
    Inherits System.Windows.Forms.Form

    'Classe e Comando de Acesso ao Banco de Dados

    Private Function Cliente() As Boolean

        Dim oDs As New DataTable
        Dim oDs2 As New DataTable
        Dim oDt2 As New DataTable

        Dim sCodClientes As New String(String.Empty)
        Dim sCodClientesAntes As New String(String.Empty)
        Dim sVendedora As New String(String.Empty)
        Dim sRepresentante As New String(String.Empty)
        Dim sCodCliExist As New String(String.Empty)
        ' Holds the resume code read from cnvsql.ini; while it is empty every row is processed.
        Dim sCodCliIni As New String(String.Empty)

        ' Set by the existing-client lookup for each row and read only by the If that follows that
        ' lookup.
        Dim bCliExist As Boolean = False

        Try
            Call MostrarNatela("Cliente", 0, 0)
            ' The three checkbox states are passed as filters, and the whole loop works on this
            ' one table.
            oDs = ClassDbf.VerificaCliente(AtivoCheckBox.Checked, InativoCheckBox.Checked, CnpjCheckBox.Checked)

            ' Lets the form repaint and handle pending messages after the read, which may take a
            ' while.
            Application.DoEvents()

            ' With no rows, the INI file is neither read nor cleared.
            If oDs.Rows.Count > 0 Then

                objINI.VarInis("Cliente", "Codigo", sCodCliIni, CurDir() & "\cnvsql.ini", "R")

                ' Linha is decremented inside the loop to retry a row. Visual Basic allows a For
                ' counter to be changed in its body, and the Next that follows adds one back.
                For Linha As Integer = 0 To oDs.Rows.Count - 1

                    Call MostrarNatela("Cliente " & Linha + 1 & " De " & oDs.Rows.Count, oDs.Rows.Count - 1, Linha)

                    ' Resume rule: rows are skipped until one matches the saved code. That row and
                    ' all later ones are then processed, because the saved code is cleared again
                    ' further down.
                    If sCodCliIni = String.Empty OrElse sCodCliIni = Trim(oDs.Rows(Linha).Item("CD_CLI")) Then

                        If Trim(oDs.Rows(Linha).Item("CD_CLI")) <> String.Empty Then
                            ' Captured before the row's CD_CLI can be overwritten by the lookup in
                            ' the new-client branch, so the INI file records the code as it came
                            ' from the source.
                            Dim sCodCliLocal As String = Trim(oDs.Rows(Linha).Item("CD_CLI"))

                            'Codigo Consumidor
                            oComando.CommandText = ComandoTxt.Codigo_Consumidor
                            ' A fresh table keeps a previous row's result from being read as this
                            ' row's consumer code.
                            oDt2 = New DataTable
                            ' Reset for each row, so a failed or empty lookup leaves it empty and
                            ' triggers the message further down.
                            sVendedora = String.Empty

                            Try

                                ' oComando is shared by every statement in the loop, so parameters
                                ' left by earlier commands are removed first.
                                oComando.Parameters.Clear()
                                ' Only the first returned row is used. Any further rows are
                                ' ignored.
                                If _sqlAdapter.GenericReadSql(oDt2, oComando, "Cons", Nothing, False) Then

                                    If oDt2.Rows.Count > 0 Then
                                        sVendedora = oDt2.Rows(0).Item("CODIGO")
                                    End If

                                End If

                            Catch ex As Data.SqlClient.SqlException

                                ' Retry example: with Linha = 5, the decrement gives 4 and
                                ' Continue For raises it back to 5, so the same row is attempted
                                ' again.
                                If ex.Number = -1 Then

                                    Call Mensagem("CLIENTE Consumidor--> " & vbCrLf &
                                                  "cod_Cliente = " & Trim(oDs.Rows(Linha).Item("cd_CLI")) & vbCrLf &
                                                  "Mensagem : " & vbCrLf &
                                                  _sMsgQueda & vbCrLf, True)
                                    Linha -= 1

                                ElseIf ex.Number = 0 OrElse ex.Number = -2 Then

                                    ' If reconnecting fails, the function ends. The INI key is
                                    ' left in place, so the next run resumes at the last code
                                    ' saved.
                                    If Not Conectar("CLIENTE CONSUMIDOR") Then
                                        Exit Function
                                    End If

                                    'Volta Cliente
                                    Linha -= 1

                                Else
                                    ' Number 2627 is skipped silently, with no message.
                                    If ex.Number <> 2627 Then
                                        Call Mensagem("CLIENTE Consumidor--> " & vbCrLf &
                                                      "cod_Cliente = " & Trim(oDs.Rows(Linha).Item("cd_cli")) & vbCrLf &
                                                      "Mensagem : " & vbCrLf &
                                                      ex.Message & vbCrLf &
                                                      "Numero: " & ex.Number, False)
                                    End If
                                End If
                                ' Every SqlException branch ends here. After a decrement, this
                                ' makes the row run again; otherwise the row is abandoned without
                                ' reaching the INI update.
                                Continue For
                            Catch ex As Exception
                                Call Mensagem("CLIENTE Consumidor--> " & vbCrLf &
                                              "cod_cliente = " & Trim(oDs.Rows(Linha).Item("cd_cli")) & vbCrLf &
                                              "Mensagem : " & vbCrLf &
                                              ex.Message & vbCrLf, False)
                                Continue For
                            End Try

                            ' The row is reported and not sent to SQL, but the INI code still
                            ' advances past it below.
                            If sVendedora = String.Empty Then
                                Call Mensagem("Não Foi Possivel Encontrar Código Consumidor Para o Cliente  " & Trim(oDs.Rows(Linha).Item("CD_CLI")), False)
                            Else

                                'Cliente Existente
                                Try

                                    ' Single quotes are stripped from both search values, so a
                                    ' name such as "D'Avila" is searched as "DAvila".
                                    oComando.CommandText = CommandCnvsql.SelectCliente(Trim(oDs.Rows(Linha).Item("DS_FANTA")).Replace("'", ""), Trim(oDs.Rows(Linha).Item("NR_CGCPF")).Replace("'", ""))
                                    oDt2 = New DataTable

                                    ' If SelectCliente produces no text, the search is skipped and
                                    ' the row is treated as a new client.
                                    If oComando.CommandText <> String.Empty Then
                                        If _sqlAdapter.GenericReadSql(oDt2, oComando, "Cliente", Nothing, False) Then
                                            If oDt2.Rows.Count > 0 Then
                                                bCliExist = True
                                                ' Exit Try jumps past the reset below, so the True
                                                ' value survives.
                                                Exit Try
                                            End If
                                        End If
                                    End If

                                    ' Reached when the read failed or returned no rows.
                                    bCliExist = False

                                Catch ex As Data.SqlClient.SqlException

                                    ' After the message and decrement, control falls to the
                                    ' Continue For after this If, so the row is retried.
                                    If ex.Number = -1 Then

                                        Call Mensagem("CLIENTE Pesquisa SQL--> " & vbCrLf &
                                                      "cod_cliente = " & Trim(oDs.Rows(Linha).Item("cd_cli")) & vbCrLf &
                                                      "Mensagem : " & vbCrLf &
                                                      _sMsgQueda & vbCrLf, True)
                                        Linha -= 1

                                    ElseIf ex.Number = 0 OrElse ex.Number = -2 Then

                                        If Not Conectar("CLIENTE PESQUISA") Then
                                            Exit Function
                                        End If

                                        Linha -= 1
                                        Continue For

                                    Else
                                        ' Unlike the other handlers, this one reports every
                                        ' remaining number, 2627 included.
                                        Call Mensagem("CLIENTE Pesquisa SQL--> " & vbCrLf &
                                                      "cod_cliente = " & Trim(oDs.Rows(Linha).Item("cd_cli")) & vbCrLf &
                                                      "Mensagem : " & vbCrLf &
                                                      ex.Message & vbCrLf &
                                                      "Numero: " & ex.Number, False)
                                    End If
                                    Continue For
                                Catch ex As Exception
                                    Call Mensagem("CLIENTE Pesquisa--> " & vbCrLf &
                                                  "cod_cliente = " & Trim(oDs.Rows(Linha).Item("cd_cli")) & vbCrLf &
                                                  "Mensagem : " & vbCrLf &
                                                  ex.Message & vbCrLf, False)
                                    Continue For
                                End Try

                                If bCliExist Then

                                    Try
                                        ' The first matching row decides which code the existing
                                        ' client keeps.
                                        sCodClientes = oDt2.Rows(0).Item("COD_CLIENTE").ToString
                                        ' The source code already equals the stored one, so the
                                        ' row is sent as it is.
                                        If Trim(oDs.Rows(Linha).Item("CD_CLI")) = sCodClientes Then
                                            Call Mensagem("Cliente Já Cadastrado " & Trim(oDs.Rows(Linha).Item("CD_CLI")) & " - " & Trim(oDs.Rows(Linha).Item("DS_FANTA")) & " - " & Trim(oDs.Rows(Linha).Item("NR_CGCPF")) & " Para " & sCodClientes, False)
                                            Call ComandoCliente(oDs.Rows(Linha), sVendedora, True)
                                            _sqlAdapter.GenericExecSqlNonQuery(oComando, True, False, True, True)
                                        Else

                                            Call Mensagem("Cliente Já Cadastrado " & Trim(oDs.Rows(Linha).Item("CD_CLI")) & " - " & Trim(oDs.Rows(Linha).Item("DS_FANTA")) & " - " & Trim(oDs.Rows(Linha).Item("NR_CGCPF")) & " Para " & sCodClientes, False)
                                            ' The original code is kept so it can be restored
                                            ' below and shown in the message.
                                            sCodClientesAntes = oDs.Rows(Linha).Item("CD_CLI")

                                            ' The row is rewritten with the stored code so
                                            ' ComandoCliente works with the existing client's
                                            ' code. For example, source 123 matched to stored 045
                                            ' is sent as 045.
                                            oDs.Rows(Linha).Item("CD_CLI") = sCodClientes

                                            Try
                                                Call ComandoCliente(oDs.Rows(Linha), sVendedora, True)

                                                If _sqlAdapter.GenericExecSqlNonQuery(oComando, True, False, True, True) Then
                                                    Call Mensagem("Cliente Atualizado " & Trim(sCodClientesAntes) & " - " & Trim(oDs.Rows(Linha).Item("DS_FANTA")) & " - " & Trim(oDs.Rows(Linha).Item("NR_CGCPF")) & " Para " & sCodClientes, False)
                                                End If

                                            Finally
                                                ' Finally restores the source code even if the
                                                ' execution throws. The catch messages and VerDados
                                                ' below therefore see the original code.
                                                oDs.Rows(Linha).Item("CD_CLI") = sCodClientesAntes
                                            End Try

                                        End If

                                        ' VerDados gets the stored code first and the source code
                                        ' last, which links the source client's data to the
                                        ' existing record.
                                        If Not VerDados(sCodClientes, Trim(oDs.Rows(Linha).Item("TP_CLI")), Trim(oDs.Rows(Linha).Item("CD_CLI"))) Then
                                            Call Mensagem("Não Foi Possível Cadastrar Dados Do Cliente " & Trim(oDs.Rows(Linha).Item("CD_CLI")), False)
                                        End If

                                    Catch ex As Data.SqlClient.SqlException
                                        ' This branch has no Continue For. Control passes the INI
                                        ' update before Next undoes the decrement, so the row is
                                        ' still retried.
                                        If ex.Number = -1 Then
                                            Call Mensagem("CLIENTE EXISTE--> " & vbCrLf &
                                                          "cod_Cliente = " & Trim(oDs.Rows(Linha).Item("cd_CLI")) & vbCrLf &
                                                          "Mensagem : " & vbCrLf &
                                                          _sMsgQueda & vbCrLf, True)
                                            Linha -= 1

                                        ElseIf ex.Number = 0 OrElse ex.Number = -2 Then
                                            ' The row is retried after reconnecting.
                                            If Not Conectar("CLIENTE") Then
                                                Exit Function
                                            End If

                                            Linha -= 1
                                            Continue For

                                        Else
                                            If ex.Number <> 2627 Then
                                                Call Mensagem("CLIENTE EXISTE--> " & vbCrLf &
                                                              "cod_Cliente = " & Trim(oDs.Rows(Linha).Item("cd_cli")) & vbCrLf &
                                                              "Mensagem : " & vbCrLf &
                                                              ex.Message & vbCrLf &
                                                              "Numero: " & ex.Number, False)
                                            End If
                                        End If
                                    Catch ex As Exception
                                        Call Mensagem("CLIENTE EXISTE--> " & vbCrLf &
                                                      "cod_cliente = " & Trim(oDs.Rows(Linha).Item("cd_cli")) & vbCrLf &
                                                      "Mensagem : " & vbCrLf &
                                                      ex.Message & vbCrLf, False)
                                    End Try
                                Else
                                    Try

                                        oDt2 = New DataTable

                                        ' Second lookup, this time by source code only, for a
                                        ' client the name and document search did not find.
                                        oComando.CommandText = CommandCnvsql.VerificaCliente(Trim(oDs.Rows(Linha).Item("CD_CLI")))
                                        If _sqlAdapter.GenericReadSql(oDt2, oComando, "cliente", Nothing, False) Then

                                            If oDt2.Rows.Count > 0 Then
                                                If Trim(oDs.Rows(Linha).Item("CD_CLI")) <> oDt2.Rows(0).Item("COD_CLIENTE") Then
                                                    ' This overwrite is not undone. ComandoCliente,
                                                    ' VerDados and the messages below all use the code
                                                    ' found in SQL.
                                                    oDs.Rows(Linha).Item("CD_CLI") = oDt2.Rows(0).Item("COD_CLIENTE")
                                                End If
                                            End If

                                        End If

                                        ' ComandoCliente runs before every GenericExecSqlNonQuery
                                        ' on the shared oComando.
                                        Call ComandoCliente(oDs.Rows(Linha), sVendedora, False)

                                        ' VerDados is called only when the execution reports
                                        ' success, and here gets an empty third argument.
                                        If _sqlAdapter.GenericExecSqlNonQuery(oComando, True, False, True, True) Then
                                            If Not VerDados(Trim(oDs.Rows(Linha).Item("CD_CLI")), Trim(oDs.Rows(Linha).Item("TP_CLI")), String.Empty) Then
                                                Call Mensagem("Não Existe Dados Do Cliente " & Trim(oDs.Rows(Linha).Item("CD_CLI")), False)
                                            End If
                                        Else
                                            Call Mensagem("Não Foi Possível Cadastrar Cliente " & Trim(oDs.Rows(Linha).Item("CD_CLI")), False)
                                        End If

                                    Catch ex As Data.SqlClient.SqlException
                                        If ex.Number = -1 Then
                                            Call Mensagem("CLIENTE --> " & vbCrLf &
                                                          "cod_Cliente = " & Trim(oDs.Rows(Linha).Item("cd_CLI")) & vbCrLf &
                                                          "Mensagem : " & vbCrLf &
                                                          _sMsgQueda & vbCrLf, True)
                                            Linha -= 1

                                        ElseIf ex.Number = 0 OrElse ex.Number = -2 Then
                                            ' A failed reconnect ends the whole function and
                                            ' leaves the resume key in place.
                                            If Not Conectar("cliente") Then
                                                Exit Function
                                            End If

                                            ' There is no Continue For here, so the INI update
                                            ' below runs before the same row is retried.
                                            Linha -= 1

                                        Else
                                            If ex.Number <> 2627 Then
                                                Call Mensagem("CLIENTE--> " & vbCrLf &
                                                              "cod_Cliente = " & Trim(oDs.Rows(Linha).Item("cd_cli")) & vbCrLf &
                                                              "Mensagem : " & vbCrLf &
                                                              ex.Message & vbCrLf &
                                                              "Numero: " & ex.Number, False)
                                            End If
                                        End If
                                    Catch ex As Exception
                                        Call Mensagem("CLIENTE--> " & vbCrLf &
                                                      "cod_cliente = " & Trim(oDs.Rows(Linha).Item("cd_cli")) & vbCrLf &
                                                      "Mensagem : " & vbCrLf &
                                                      ex.Message & vbCrLf, False)
                                    End Try
                                End If
                            End If

                            ' The saved code is written after each row that reaches this point,
                            ' whether it succeeded or not. It is then cleared so the filter at the
                            ' top of the loop lets all later rows through.
                            sCodCliIni = sCodCliLocal
                            objINI.VarInis("Cliente", "Codigo", sCodCliIni, CurDir() & "\cnvsql.ini", "W")
                            sCodCliIni = String.Empty

                        Else
                            Call Mensagem("Cliente Com Código em Branco. " & Trim(oDs.Rows(Linha).Item("ds_razsc")), False)
                        End If

                    End If

                Next

                ' Finishing the loop deletes the resume key, so the next run starts from the first
                ' row. An Exit Function skips this step.
                objINI.DelChave("Cliente", "Codigo", CurDir() & "\cnvsql.ini")

            End If

        Catch ex As Exception

            ' Catches errors outside the per-row handlers, such as from the initial read or the
            ' INI calls. Any rows not yet reached are left unprocessed.
            Call Mensagem("CLIENTE--> " & vbCrLf &
                          "Mensagem : " & vbCrLf &
                          ex.Message & vbCrLf, False)

        End Try

    End Function

End Class
