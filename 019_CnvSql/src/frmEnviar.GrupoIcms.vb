' Copies lookup rows from the DBF division table into SQL Server, one lookup kind per method: TEF
' managers, product groups, commission groups, and entry and exit ICMS rates. Each method reads
' its rows with ClassDbf.BuscaTabdiv, then handles them one at a time: it checks whether the row
' already exists, runs an update or an insert, and reports progress through MostrarNatela. All of
' them share the form's oComando and _sqlAdapter, so parameters are cleared before every
' statement. They also read drEmpresa, and sCodLoja for ICMS, so both must be set and a connection
' open before any of them is called. GravaLog is separate and writes the accumulated _sErro text
' to a file in the current directory.
Imports System.IO
Imports Auxiliares.Publicas
Imports Conexao
Imports Almevik.StringConexao
Imports Almevik
Imports Almevik.ProPublicas

Partial Public Class frmEnviar
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Upserts each "cd_tef" row into the TEF manager table for the current store and returns the
    ''' last row's write result; if there are no rows it returns False, the Boolean default.
    ''' </summary>
    Private Function GerenciadorTef() As Boolean
        Dim dtEmp As New DataTable
        Dim dtGerTef As New DataTable
        Dim Loop1 As Integer
        Try
            ' Shows the step with zero total and zero position before the DBF read, so the counter
            ' starts clean even if the read returns nothing.
            MostrarNatela("Gerenciador Tef", 0, 0)
            ' Columns read later from each row: tp_tab is the code, ds_tab the description, and
            ' cd_aux1 and cd_aux2 the status and extra description.
            dtEmp = ClassDbf.BuscaTabdiv("cd_tef", "")

            ' Blanked before the loop so no command text from an earlier step lingers in the
            ' shared command.
            oComando.CommandText = ""

            For Loop1 = 0 To dtEmp.Rows.Count - 1
                MostrarNatela("Gerenciador Tef", dtEmp.Rows.Count - 1, Loop1)
                Try
                    ' A new table per row makes the Rows.Count test below reflect only this row's
                    ' lookup, not rows piled up from earlier iterations.
                    dtGerTef = New DataTable
                    ' The existence check filters by both the TEF code and the store code, so the
                    ' same TEF code can exist once per store.
                    oComando.CommandText = SelectGerenciadorTEF()
                    With oComando.Parameters
                        .Clear()
                        .AddWithValue("@CODTEF", Trim(dtEmp.Rows(Loop1)("tp_tab")))
                        .AddWithValue("@CODLOJA", drEmpresa("COD_LOJA").trim)
                    End With
                    ' Updates only when the read reports success and finds at least one row; a
                    ' read returning False falls through to the insert.
                    If _sqlAdapter.GenericReadSql(dtGerTef, oComando, "GerenciadorTef") AndAlso dtGerTef.Rows.Count > 0 Then
                        oComando.CommandText = GerenciadorTEFUpdate()
                    Else
                        oComando.CommandText = GerenciadorTEFInsert()
                    End If

                    ' Parameters are rebuilt because the write statement needs more values than
                    ' the select; CODTEF and CODLOJA are added again after Clear.
                    With oComando.Parameters
                        .Clear()
                        .AddWithValue("@CODTEF", Trim(dtEmp.Rows(Loop1)("tp_tab")))
                        .AddWithValue("@DSCTEF", Trim(dtEmp.Rows(Loop1)("ds_tab")))
                        .AddWithValue("@STATUSTEF", Trim(dtEmp.Rows(Loop1)("cd_aux1")))
                        .AddWithValue("@DSCDESCRICAO", Trim(dtEmp.Rows(Loop1)("cd_aux2")))
                        ' The change date is the company's billing date from drEmpresa, not the
                        ' machine clock.
                        .AddWithValue("@DTAULTALTERACAO", drEmpresa("DTA_FATURAMENTO"))
                        .AddWithValue("@CODLOJA", drEmpresa("COD_LOJA").trim)
                    End With

                    ' Assigning to the function name stores the result without leaving the loop,
                    ' so the final return value is whatever the last successful write returned.
                    GerenciadorTef = _sqlAdapter.GenericExecSqlNonQuery(oComando, True)
                Catch sqlex As SqlClient.SqlException
                    ' Connection failures retry the same row, duplicate-key errors are dropped
                    ' silently, and every other SQL error is reported and skipped.
                    Select Case sqlex.Number
                        Case -1 'caiu a conexão com o servidor
                            Mensagem("GERENCIADOR TEF -->" & vbNewLine &
                                     "Cod_Tef = " & Trim(dtEmp.Rows(Loop1)("tp_tab")) & vbNewLine &
                                     "Mensagem : " & vbNewLine &
                                     Me._sMsgQueda & vbNewLine, True)
                            ' Decrementing the counter makes Next bring it back to the same index,
                            ' so this row is retried; for example, a failure at index 3 sets it to
                            ' 2, and Next moves it to 3 again.
                            Loop1 = Loop1 - 1
                        Case 0, -2 'time-out expirado ou deu erro de rede
                            ' A failed reconnect abandons the rest of the rows; the function then
                            ' returns the last stored write result.
                            If Conectar("GERENCIADOR TEF") = False Then
                                Exit For
                            Else
                                Loop1 = Loop1 - 1
                            End If
                        ' Error 2627 has no body, so the row is skipped with no message and the
                        ' loop moves on.
                        Case 2627 'deu erro pq ja existe aquele indice
                        Case Else
                            Mensagem("GERENCIADOR TEF -->" & vbNewLine &
                                     "Cod_Tef = " & Trim(dtEmp.Rows(Loop1)("tp_tab")) & vbNewLine &
                                     "Mensagem : " & vbNewLine & sqlex.Message & _
                                     vbNewLine & "Numero: " & sqlex.Number, False)
                    End Select
                Catch ex As Exception
                    ' Non-SQL errors on one row, such as a missing column or a null drEmpresa, are
                    ' reported with False and the loop continues to the next row.
                    Mensagem("GERENCIADOR TEF -->" & vbNewLine &
                             "Cod_Tef = " & Trim(dtEmp.Rows(Loop1)("tp_tab")) & vbNewLine &
                             "Mensagem : " & vbNewLine & ex.Message & vbNewLine, False)
                End Try
            Next
        Catch ex As Exception
            ' Reached only for failures outside the per-row Try, such as the BuscaTabdiv read or
            ' the first MostrarNatela call.
            Mensagem("ERRO GERENCIADOR TEF -->" & vbNewLine &
                     "Mensagem : " & vbNewLine & ex.Message & vbNewLine, False)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Appends the pending error text in _sErro to a log file named CNVSQL.&lt;suffix&gt; in the
    ''' current directory.
    ''' </summary>
    Private Sub GravaLog()
        Dim sw As System.IO.StreamWriter = Nothing
        Dim strNome As String = String.Empty
        Try
            ' Does nothing when no error text has been collected, so no empty log file is created.
            If _sErro = String.Empty Then Exit Sub
            ' The suffix comes from formatting today's date through oData; an empty result or one
            ' longer than three characters is replaced by LOG.
            strNome = oData.DToS(Date.Now)
            strNome = oData.ConvData(strNome, "T"c)
            If strNome = String.Empty OrElse strNome.Length > 3 Then
                strNome = "LOG"
            End If
            strNome = "\CNVSQL." & strNome
            ' An existing file is opened for appending so earlier runs' entries are kept;
            ' otherwise OpenOrCreate creates the file.
            If System.IO.File.Exists(CurDir() & strNome) Then
                sw = New System.IO.StreamWriter( _
                     New System.IO.FileStream(CurDir() & strNome, IO.FileMode.Append))
            Else
                sw = New System.IO.StreamWriter( _
                     New System.IO.FileStream(CurDir() & strNome, IO.FileMode.OpenOrCreate))
            End If
            sw.WriteLine(_sErro)
            ' Closing again in Finally is harmless after this first close, and it also releases
            ' the file when WriteLine throws.
            If sw IsNot Nothing Then sw.Close()
        Catch ex As Exception
            ' Callers get a new exception carrying the attempted file name plus the original
            ' message, so a failed log write surfaces to them.
            Throw New Exception("Erro GravaLog (" & strNome & ")" & vbNewLine & ex.Message)
        Finally
            If sw IsNot Nothing Then sw.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Upserts each "cd_uncp" row as a product group and returns the last row's write result,
    ''' following the same retry pattern as GerenciadorTef.
    ''' </summary>
    Private Function Grupo() As Boolean
        Dim dtGrupo As New DataTable
        Dim dtProdGrupo As New DataTable
        Dim Loop1 As Integer
        Try
            dtGrupo = New DataTable
            MostrarNatela("Grupo Produto", 0, 0)
            ' Only tp_tab and ds_tab are used from these rows.
            dtGrupo = ClassDbf.BuscaTabdiv("cd_uncp", "")
            For Loop1 = 0 To dtGrupo.Rows.Count - 1
                MostrarNatela("Grupo Produto", dtGrupo.Rows.Count - 1, Loop1)
                Try
                    dtProdGrupo = New DataTable
                    ' The existence check keys on the group code alone, with no store filter,
                    ' unlike the TEF and ICMS lookups.
                    oComando.CommandText = SelectUncp()
                    With oComando.Parameters
                        .Clear()
                        .AddWithValue("@CODGRUPOPRODUTO", Trim(dtGrupo.Rows(Loop1)("tp_tab")))
                    End With
                    ' Update when a matching group was read back; otherwise insert the group as
                    ' new.
                    If _sqlAdapter.GenericReadSql(dtProdGrupo, oComando, "ENDPR") AndAlso dtProdGrupo.Rows.Count > 0 Then
                        oComando.CommandText = CommandCnvsql.UpdateUncp()
                    Else
                        oComando.CommandText = CommandCnvsql.InsertUncp()
                    End If

                    With oComando.Parameters
                        .Clear()
                        .AddWithValue("@CODGRUPOPRODUTO", Trim(dtGrupo.Rows(Loop1)("tp_tab")))
                        .AddWithValue("@DSCGRUPOPRODUTO", Trim(dtGrupo.Rows(Loop1)("ds_tab")))
                        ' The billing date from drEmpresa is recorded as the last change date, as
                        ' in the other methods.
                        .AddWithValue("@DTAULTALTERACAO", drEmpresa("DTA_FATURAMENTO"))
                    End With

                    ' A write result is stored only on rows that reach this line; rows skipped
                    ' through the Catch blocks leave the earlier value in place.
                    Grupo = _sqlAdapter.GenericExecSqlNonQuery(oComando, True)
                Catch sqlex As SqlClient.SqlException
                    Select Case sqlex.Number
                        Case -1 'caiu a conexão com o servidor
                            Mensagem("GRUPO -->" & vbNewLine &
                                     "Cod_Grupo = " & Trim(dtGrupo.Rows(Loop1)("tp_tab")) & vbNewLine &
                                     "Mensagem : " & vbNewLine &
                                     Me._sMsgQueda & vbNewLine, True)
                            ' Retries the same group code; the index is incremented back by Next.
                            Loop1 = Loop1 - 1
                        Case 0, -2 'time-out expirado ou deu erro de rede
                            If Conectar("GRUPO") = False Then
                                Exit For
                            Else
                                Loop1 = Loop1 - 1
                            End If
                        ' Duplicate-key errors are ignored so an existing group does not stop the
                        ' transfer.
                        Case 2627 'deu erro pq ja existe aquele indice
                        Case Else
                            Mensagem("GRUPO -->" & vbNewLine &
                                     "Cod_Grupo = " & Trim(dtGrupo.Rows(Loop1)("tp_tab")) & vbNewLine &
                                     "Mensagem : " & vbNewLine & sqlex.Message & _
                                     vbNewLine & "Numero: " & sqlex.Number, False)
                    End Select
                Catch ex As Exception
                    Mensagem("GRUPO -->" & vbNewLine &
                             "Cod_Grupo = " & Trim(dtGrupo.Rows(Loop1)("tp_tab")) & vbNewLine &
                             "Mensagem : " & vbNewLine & ex.Message & vbNewLine, False)
                End Try
            Next
        Catch ex As Exception
            ' Whole-step failures return False explicitly, overriding any earlier write result.
            Mensagem("ERRO GRUPO -->" & vbNewLine &
                     "Mensagem : " & vbNewLine & ex.Message & vbNewLine, False)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Upserts each "gr_com" row as a commission group keyed by its code, with the same
    ''' select-then-write and retry handling as the other methods.
    ''' </summary>
    Private Function GrupoComissao() As Boolean
        Dim dtGrupoClien As New DataTable
        Dim dtProdGrupoComissao As New DataTable
        Dim Loop1 As Integer
        Try
            MostrarNatela("Grupo Comissão", 0, 0)
            ' Rows come from the "gr_com" key; tp_tab becomes the commission group code and ds_tab
            ' its description.
            dtGrupoClien = ClassDbf.BuscaTabdiv("gr_com", "")
            oComando.CommandText = ""
            For Loop1 = 0 To dtGrupoClien.Rows.Count - 1
                MostrarNatela("Grupo Comissão", dtGrupoClien.Rows.Count - 1, Loop1)
                Try
                    dtProdGrupoComissao = New DataTable
                    ' Like Grupo, the lookup uses only the commission group code.
                    oComando.CommandText = SelectGrupoComissao()
                    With oComando.Parameters
                        .Clear()
                        .AddWithValue("@CODGRUPOCOMISSAO", Trim(dtGrupoClien.Rows(Loop1)("tp_tab")))
                    End With
                    ' Update when the group already exists, insert otherwise.
                    If _sqlAdapter.GenericReadSql(dtProdGrupoComissao, oComando, "Grupo Comissão") AndAlso dtProdGrupoComissao.Rows.Count > 0 Then
                        oComando.CommandText = GrupoComissaoUpdate()
                    Else
                        oComando.CommandText = GrupoComissaoInsert()
                    End If

                    With oComando.Parameters
                        .Clear()
                        .AddWithValue("@CODGRUPOCOMISSAO", Trim(dtGrupoClien.Rows(Loop1)("tp_tab")))
                        .AddWithValue("@DSCGRUPOCOMISSAO", Trim(dtGrupoClien.Rows(Loop1)("ds_tab")))
                        .AddWithValue("@DTAULTALTERACAO", drEmpresa("DTA_FATURAMENTO"))
                    End With

                    ' The returned value reflects only the last row written.
                    GrupoComissao = _sqlAdapter.GenericExecSqlNonQuery(oComando, True)
                Catch sqlex As SqlClient.SqlException
                    Select Case sqlex.Number
                        Case -1 'caiu a conexão com o servidor
                            Mensagem("GRUPO COMISSÃO -->" & vbNewLine &
                                     "Cod_Grupo_Comissao = " & Trim(dtGrupoClien.Rows(Loop1)("tp_tab")) & vbNewLine &
                                     "Mensagem : " & vbNewLine &
                                     Me._sMsgQueda & vbNewLine, True)
                            ' The decrement lets the loop retry this commission group after the
                            ' message.
                            Loop1 = Loop1 - 1
                        Case 0, -2 'time-out expirado ou deu erro de rede
                            If Conectar("GRUPO COMISSAO") = False Then
                                Exit For
                            Else
                                Loop1 = Loop1 - 1
                            End If
                        Case 2627 'deu erro pq ja existe aquele indice
                        Case Else
                            Mensagem("GRUPO COMISSÃO -->" & vbNewLine &
                                     "Cod_Grupo_Comissao = " & Trim(dtGrupoClien.Rows(Loop1)("tp_tab")) & vbNewLine &
                                     "Mensagem : " & vbNewLine & sqlex.Message & _
                                     vbNewLine & "Numero: " & sqlex.Number, False)
                    End Select
                Catch ex As Exception
                    Mensagem("GRUPO COMISSÃO -->" & vbNewLine &
                             "Cod_Grupo_Comissao = " & Trim(dtGrupoClien.Rows(Loop1)("tp_tab")) & vbNewLine &
                             "Mensagem : " & vbNewLine & ex.Message & vbNewLine, False)
                End Try
            Next
        Catch ex As Exception
            Mensagem("ERRO GRUPO COMISSÃO -->" & vbNewLine &
                     "Mensagem : " & vbNewLine & ex.Message & vbNewLine, False)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Upserts entry ICMS rates ("icms_ent") for the current store, storing each row's rate scaled
    ''' down by 100 with the flag "E".
    ''' </summary>
    Private Function Icms_Entrada() As Boolean
        Dim dtIcmsEnt As New DataTable
        Dim dtProdIcmsEnt As New DataTable
        Dim Loop1 As Integer
        Try
            dtIcmsEnt = New DataTable
            MostrarNatela("ICMS de Entrada", 0, 0)
            ' The rows provide the interstate code in tp_tab, its description in ds_tab and the
            ' rate text in cd_aux1.
            dtIcmsEnt = ClassDbf.BuscaTabdiv("icms_ent", "")
            For Loop1 = 0 To dtIcmsEnt.Rows.Count - 1
                MostrarNatela("ICMS de Entrada", dtIcmsEnt.Rows.Count - 1, Loop1)
                Try
                    dtProdIcmsEnt = New DataTable
                    ' Entry and exit rates share the same insert and update statements; the flag
                    ' and store code passed here keep the two sets apart.
                    oComando.CommandText = CommandCnvsql.SelectIcms()
                    With oComando.Parameters
                        .Clear()
                        .AddWithValue("@CODINTERESTADUAL", Trim(dtIcmsEnt.Rows(Loop1)("tp_tab")))
                        ' "E" marks entry rates; Icms_Saida writes the same code with "S".
                        .AddWithValue("@FLAGINTERESTADUAL", "E")
                        .AddWithValue("@CODLOJA", Trim(sCodLoja))
                    End With
                    ' An existing code, flag and store combination is updated; anything else is
                    ' inserted.
                    If _sqlAdapter.GenericReadSql(dtProdIcmsEnt, oComando, "ICMSENT") AndAlso dtProdIcmsEnt.Rows.Count > 0 Then
                        oComando.CommandText = CommandCnvsql.UpdateIcms()
                    Else
                        oComando.CommandText = CommandCnvsql.InsertIcms()
                    End If

                    With oComando.Parameters
                        .Clear()
                        .AddWithValue("@CODINTERESTADUAL", Trim(dtIcmsEnt.Rows(Loop1)("tp_tab")))
                        .AddWithValue("@DSCINTERESTADUAL", Trim(dtIcmsEnt.Rows(Loop1)("ds_tab")))
                        ' Val reads leading digits, skips blanks and stops at the first other
                        ' character, so "1800" gives 18, "18" gives 0.18, "12,5" gives 0.12 and
                        ' non-numeric text gives 0.
                        .AddWithValue("@PERALIQUOTA", Val(dtIcmsEnt.Rows(Loop1)("cd_aux1")) / 100)
                        .AddWithValue("@FLAGINTERESTADUAL", "E")
                        ' The store code is trimmed before being written, matching the trimmed
                        ' value used in the lookup above.
                        .AddWithValue("@CODLOJA", Trim(sCodLoja))
                        .AddWithValue("@DTAULTALTERACAO", drEmpresa("DTA_FATURAMENTO"))
                    End With
                    Icms_Entrada = _sqlAdapter.GenericExecSqlNonQuery(oComando, True)
                Catch sqlex As SqlClient.SqlException
                    Select Case sqlex.Number
                        Case -1 'caiu a conexão com o servidor
                            Mensagem("ICMSENT -->" & vbNewLine &
                                     "Cod_Inter_Estadual = " & Trim(dtIcmsEnt.Rows(Loop1)("tp_tab")) & vbNewLine &
                                     "Cod_Loja = " & sCodLoja & vbNewLine &
                                     "Mensagem : " & vbNewLine &
                                     Me._sMsgQueda & vbNewLine, True)
                            ' Same-row retry, as in the other methods.
                            Loop1 = Loop1 - 1
                        Case 0, -2 'time-out expirado ou deu erro de rede
                            If Conectar("ICMSENT") = False Then
                                Exit For
                            Else
                                Loop1 = Loop1 - 1
                            End If
                        Case 2627 'deu erro pq ja existe aquele indice
                        Case Else
                            Mensagem("ICMSENT -->" & vbNewLine &
                                     "Cod_Inter_Estadual = " & Trim(dtIcmsEnt.Rows(Loop1)("tp_tab")) & vbNewLine &
                                     "Cod_Loja = " & sCodLoja & vbNewLine &
                                     "Mensagem : " & vbNewLine & sqlex.Message & _
                                     vbNewLine & "Numero: " & sqlex.Number, False)
                    End Select
                Catch ex As Exception
                    Mensagem("ICMSENT -->" & vbNewLine &
                             "Cod_Inter_Estadual = " & Trim(dtIcmsEnt.Rows(Loop1)("tp_tab")) & vbNewLine &
                             "Cod_Loja = " & sCodLoja & vbNewLine &
                             "Mensagem : " & vbNewLine & ex.Message & vbNewLine, False)
                End Try
            Next
        Catch ex As Exception
            ' A failure reading "icms_ent" or outside the row loop ends up here and returns False.
            Mensagem("ERRO ICMSENT -->" & vbNewLine &
                     "Mensagem : " & vbNewLine & ex.Message & vbNewLine, False)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Upserts exit ICMS rates ("icms_sai") for the current store with the flag "S", mirroring
    ''' Icms_Entrada.
    ''' </summary>
    Private Function Icms_Saida() As Boolean
        Dim dtIcmsEnt As New DataTable
        Dim dtProdIcmsEnt As New DataTable
        Dim Loop1 As Integer
        Try
            dtIcmsEnt = New DataTable
            MostrarNatela("ICMS Saida", 0, 0)
            ' The variable names match Icms_Entrada, but these rows come from the "icms_sai" key.
            dtIcmsEnt = ClassDbf.BuscaTabdiv("icms_sai", "")
            For Loop1 = 0 To dtIcmsEnt.Rows.Count - 1
                MostrarNatela("ICMS Saida", dtIcmsEnt.Rows.Count - 1, Loop1)
                Try
                    dtProdIcmsEnt = New DataTable
                    ' The lookup text is taken from StringConexao.SelectIcms, while the writes
                    ' below use the CommandCnvsql statements.
                    oComando.CommandText = StringConexao.SelectIcms()
                    With oComando.Parameters
                        .Clear()
                        .AddWithValue("@CODINTERESTADUAL", Trim(dtIcmsEnt.Rows(Loop1)("tp_tab")))
                        ' "S" separates exit rates from entry rates that share the same interstate
                        ' code and store.
                        .AddWithValue("@FLAGINTERESTADUAL", "S")
                        .AddWithValue("@CODLOJA", sCodLoja)
                    End With
                    If _sqlAdapter.GenericReadSql(dtProdIcmsEnt, oComando, "ICMSSAI") AndAlso dtProdIcmsEnt.Rows.Count > 0 Then
                        oComando.CommandText = CommandCnvsql.UpdateIcms()
                    Else
                        oComando.CommandText = CommandCnvsql.InsertIcms()
                    End If

                    With oComando.Parameters
                        .Clear()
                        .AddWithValue("@CODINTERESTADUAL", Trim(dtIcmsEnt.Rows(Loop1)("tp_tab")))
                        .AddWithValue("@DSCINTERESTADUAL", Trim(dtIcmsEnt.Rows(Loop1)("ds_tab")))
                        ' Scaled the same way as entry rates: the text "1200" gives 12 and "12"
                        ' gives 0.12.
                        .AddWithValue("@PERALIQUOTA", Val(dtIcmsEnt.Rows(Loop1)("cd_aux1")) / 100)
                        .AddWithValue("@FLAGINTERESTADUAL", "S")
                        .AddWithValue("@CODLOJA", sCodLoja)
                        .AddWithValue("@DTAULTALTERACAO", drEmpresa("DTA_FATURAMENTO"))
                    End With
                    ' Returns the outcome of the last exit-rate row written.
                    Icms_Saida = _sqlAdapter.GenericExecSqlNonQuery(oComando, True)
                Catch sqlex As SqlClient.SqlException
                    Select Case sqlex.Number
                        Case -1 'caiu a conexão com o servidor
                            Mensagem("ICMSSAI -->" & vbNewLine &
                                     "Cod_Inter_Estadual = " & Trim(dtIcmsEnt.Rows(Loop1)("tp_tab")) & vbNewLine &
                                     "Cod_Loja = " & sCodLoja & vbNewLine &
                                     "Mensagem : " & vbNewLine &
                                     Me._sMsgQueda & vbNewLine, True)
                            Loop1 = Loop1 - 1
                        Case 0, -2 'time-out expirado ou deu erro de rede
                            ' If reconnecting fails, the remaining exit rates are not sent and the
                            ' loop ends.
                            If Conectar("ICMSSAI") = False Then
                                Exit For
                            Else
                                Loop1 = Loop1 - 1
                            End If
                        Case 2627 'deu erro pq ja existe aquele indice
                        Case Else
                            Mensagem("ICMSSAI -->" & vbNewLine &
                                     "Cod_Inter_Estadual = " & Trim(dtIcmsEnt.Rows(Loop1)("tp_tab")) & vbNewLine &
                                     "Cod_Loja = " & sCodLoja & vbNewLine &
                                     "Mensagem : " & vbNewLine & sqlex.Message & _
                                     vbNewLine & "Numero: " & sqlex.Number, False)
                    End Select
                Catch ex As Exception
                    Mensagem("ICMSSAI -->" & vbNewLine &
                             "Cod_Inter_Estadual = " & Trim(dtIcmsEnt.Rows(Loop1)("tp_tab")) & vbNewLine &
                             "Cod_Loja = " & sCodLoja & vbNewLine &
                             "Mensagem : " & vbNewLine & ex.Message & vbNewLine, False)
                End Try
            Next
        Catch ex As Exception
            ' Reached for errors outside the per-row handling; the step then reports failure with
            ' False.
            Mensagem("ERRO ICMSSAI -->" & vbNewLine &
                     "Mensagem : " & vbNewLine & ex.Message & vbNewLine, False)
            Return False
        End Try
    End Function

End Class
