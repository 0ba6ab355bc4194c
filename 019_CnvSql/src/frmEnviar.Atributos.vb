' Copies several lookup tables from the local DBF source into SQL Server, one private function per
' table. All of them share the form's command object oComando, the adapter _sqlAdapter and the
' company row drEmpresa. Each function reads its rows through ClassDbf and reports progress with
' MostrarNatela. For each row it runs a select by key to choose between an update and an insert
' command, then executes the write. SQL errors numbered -1, 0 or -2 make the loop repeat the same
' row, duplicate-key errors (2627) are dropped without a message, and any other failure is
' reported through Mensagem before the loop moves on.
Imports Conexao

Imports Auxiliares.Publicas
Imports Conexao.ADOSeven
Imports Almevik.ProPublicas

Partial Public Class frmEnviar
    Inherits Form

#Region "Declaracoes"

#End Region

#Region "CarrDadosEnvio"

    'Envio de Dados para o SQL
#Region "AbernaTelas"
    ''' <summary>
    ''' Copies the cd_acomp rows from BuscaTabdiv into ACOMPPRODUTO. The return value is whatever
    ''' the last executed GenericExecSqlNonQuery returned. With zero source rows no write runs and
    ''' the Boolean default False comes back. A row that fails in the inner handler leaves the
    ''' previous row's result in place.
    ''' </summary>
    Private Function Acomp_Produto() As Boolean
        Try
            Dim drAcomp As New DataTable
            Dim drExiste As New DataTable

            drAcomp = New DataTable

            ' Resets the progress display before the DBF read. The DoEvents after the read lets
            ' the form repaint before the loop starts.
            MostrarNatela("Acompanhamento", 0, 0)
            ' One BuscaTabdiv source serves several tables, chosen by the type code: cd_acomp
            ' here, and cd_atrb1, cd_atrb2 and cd_atrb3 below. In every case tp_tab is the code
            ' and ds_tab the description.
            drAcomp = ClassDbf.BuscaTabdiv("cd_acomp", String.Empty)
            Application.DoEvents()

            ' The upper bound is evaluated once. When a handler decrements i, Next lands on the
            ' same row again, so a failed row is retried rather than skipped.
            For i As Integer = 0 To drAcomp.Rows.Count - 1

                ' The maximum is Count - 1 to match the zero-based index. For example, with 5 rows
                ' the display runs from 0 to 4 of 4.
                MostrarNatela("Acompanhamento", drAcomp.Rows.Count - 1, i)

                Try
                    ' A fresh table for each row, so a hit from the previous key cannot make this
                    ' row look as if it already exists.
                    drExiste = New DataTable

                    ' carrega uma datatable com os dados da ACongem enviada, caso exista.
                    oComando.CommandText = Almevik.StringConexao.SelectAcomp
                    ' The select and the write share oComando, so parameters are cleared before
                    ' each use. Otherwise a stale value from the previous row would stay attached.
                    oComando.Parameters.Clear()
                    oComando.Parameters.AddWithValue("@CODACOMPPRODUTO", Trim(drAcomp.Rows(i).Item("tp_tab")))
                    ' Only the existence of the code matters here, not the contents. An existing
                    ' code is therefore always updated, even when nothing changed. A False result
                    ' from GenericReadSql is handled like "no row found" and leads to an insert.
                    If _sqlAdapter.GenericReadSql(drExiste, oComando, "ACOMPPRODUTO", Nothing, False) AndAlso drExiste.Rows.Count > 0 Then
                        oComando.CommandText = CommandCnvsql.UpdateAcomp
                    Else
                        oComando.CommandText = CommandCnvsql.InsertAcomp
                    End If


                    ' The write needs a different parameter set, so the select's parameters are
                    ' dropped and the full set is rebuilt.
                    oComando.Parameters.Clear()
                    oComando.Parameters.AddWithValue("@CODACOMPPRODUTO", Trim(drAcomp.Rows(i).Item("tp_tab")))
                    oComando.Parameters.AddWithValue("@DSCACOMPPRODUTO", Trim(drAcomp.Rows(i).Item("ds_tab")))
                    ' Here cd_aux1 goes to the flag and cd_aux2 to the product group. APresentacao
                    ' uses cd_aux1 for the group instead.
                    oComando.Parameters.AddWithValue("@FLAGACOMP", Trim(drAcomp.Rows(i).Item("cd_aux1")))
                    oComando.Parameters.AddWithValue("@CODGRUPOPRODUTO", Trim(drAcomp.Rows(i).Item("cd_aux2")))
                    ' The last-change date comes from the company's billing date in drEmpresa, not
                    ' from the clock. Every row sent in one run therefore gets the same date.
                    oComando.Parameters.AddWithValue("@DTAULTALTERACAO", drEmpresa("DTA_FATURAMENTO"))
                    ' Assigning to the function name sets the return value without leaving the
                    ' function. The loop goes on, and only the last write's result survives.
                    Acomp_Produto = _sqlAdapter.GenericExecSqlNonQuery(oComando, True, False, True, True)

                Catch errSQL As SqlClient.SqlException
                    ' For number -1, the _sMsgQueda text is shown with True as the second
                    ' argument, and then i -= 1 retries this row.
                    If errSQL.Number = -1 Then
                        Mensagem("ACOMP_PRODUTO -->" & vbCrLf & _
                                 "Cod_Acom_Produto = " & Trim(drAcomp.Rows(i).Item("tp_tab")) & vbCrLf & _
                                 "Cod_Grupo = " & Trim(drAcomp.Rows(i).Item("cd_aux2")) & vbCrLf & _
                                 "Mensagem : " & vbCrLf & _
                                 _sMsgQueda & vbCrLf, True)
                        i -= 1
                    ElseIf errSQL.Number = 0 OrElse errSQL.Number = -2 Then
                        ' For numbers 0 and -2, the connection is reopened and the row is retried.
                        ' If Conectar fails, the function exits at once and returns whatever the
                        ' last write left.
                        If Not Conectar("ACOMP_PRODUTO") Then Exit Function
                        i -= 1
                    Else
                        ' 2627 is SQL Server's duplicate-key error. Such rows are dropped without
                        ' a message, and the loop moves on.
                        If errSQL.Number <> 2627 Then
                            Mensagem("ACOMP_PRODUTO -->" & vbCrLf & _
                                     "Cod_Acom_Produto = " & Trim(drAcomp.Rows(i).Item("tp_tab")) & vbCrLf & _
                                     "Cod_Grupo = " & Trim(drAcomp.Rows(i).Item("cd_aux2")) & vbCrLf & _
                                     "Mensagem : " & vbCrLf & _
                                     errSQL.Message & vbCrLf, False)
                        End If
                    End If
                Catch ex As Exception
                    ' A non-SQL error on a row, such as a missing column or a failed conversion,
                    ' is reported and the loop continues. The return value stays as it was.
                    Mensagem("ACOMP_PRODUTO -->" & vbCrLf & _
                                     "Cod_Acom_Produto = " & Trim(drAcomp.Rows(i).Item("tp_tab")) & vbCrLf & _
                                     "Cod_Grupo = " & Trim(drAcomp.Rows(i).Item("cd_aux2")) & vbCrLf & _
                                     "Mensagem : " & vbCrLf & _
                                     ex.Message & vbCrLf, False)
                End Try

            Next

        Catch ex As Exception
            ' Reached for errors outside the per-row handler, such as a failure in BuscaTabdiv or
            ' in the progress display before the loop. The function then returns False.
            Mensagem("ERRO ACOMP_PRODUTO -->" & vbCrLf & _
                     "Mensagem : " & _
                     ex.Message & vbCrLf, False)
            Acomp_Produto = False
        End Try

    End Function

    ''' <summary>
    ''' Copies alternative codes from BuscaCodAlternativo into PRDCOD for the store in sCodLoja.
    ''' Unlike the other functions, it compares the stored row with the source and writes only when
    ''' something differs. If every row already matches, no write runs and the function returns
    ''' False.
    ''' </summary>
    Private Function Alternativo() As Boolean
        Try
            Dim drAlternativo As New DataTable
            Dim drExiste As New DataTable
            ' Declared outside the loop, but both branches set it before it is tested. A value
            ' left from the previous row therefore never decides a write.
            Dim gravar As Boolean = False

            drAlternativo = New DataTable

            MostrarNatela("Código Alternativo", 0, 0)

            drAlternativo = ClassDbf.BuscaCodAlternativo()
            Application.DoEvents()

            For i As Integer = 0 To drAlternativo.Rows.Count - 1

                Try

                    MostrarNatela("Código Alternativo", drAlternativo.Rows.Count - 1, i)

                    drExiste = New DataTable
                    ' carrega uma datatable com os dados da Alternativo enviada, caso exista.
                    oComando.CommandText = CommandCnvsql.SelectPrdcod
                    oComando.Parameters.Clear()
                    oComando.Parameters.AddWithValue("@CODFABRICANTE", Trim(drAlternativo.Rows(i).Item("cd_for")))
                    oComando.Parameters.AddWithValue("@CODPRODUTO", Trim(drAlternativo.Rows(i).Item("cd_prd")))
                    ' The lookup key combines manufacturer, product, alternative code and store.
                    ' Only the first returned row is compared below.
                    oComando.Parameters.AddWithValue("@CODALTERNATIVO", Trim(drAlternativo.Rows(i).Item("cd_cod")))
                    oComando.Parameters.AddWithValue("@CODLOJA", sCodLoja)

                    If _sqlAdapter.GenericReadSql(drExiste, oComando, "PRDCOD", Nothing, False) AndAlso drExiste.Rows.Count > 0 Then
                        With drExiste.Rows(0)
                            ' The row is skipped only when all six columns equal the trimmed
                            ' source values. A difference in any one of them, for example a
                            ' changed ds_cod description or st_reg status, picks the update
                            ' command.
                            If .Item("COD_PRODUTO") = Trim(drAlternativo.Rows(i).Item("cd_prd")) AndAlso _
                               .Item("COD_ALTERNATIVO") = Trim(drAlternativo.Rows(i).Item("cd_cod")) AndAlso _
                               .Item("DSC_ALTERNATIVO") = Trim(drAlternativo.Rows(i).Item("ds_cod")) AndAlso _
                               .Item("COD_FABRICANTE") = Trim(drAlternativo.Rows(i).Item("cd_for")) AndAlso _
                               .Item("COD_LOJA") = sCodLoja AndAlso _
                               .Item("STATUS_ALTERNATIVO") = Trim(drAlternativo.Rows(i).Item("st_reg")) Then
                                gravar = False
                            Else
                                oComando.CommandText = CommandCnvsql.UpdatePrdcod
                                gravar = True
                            End If
                        End With
                    Else
                        ' No match for the four-part key, or a failed read, means an insert.
                        oComando.CommandText = CommandCnvsql.InsertPrdcod
                        gravar = True
                    End If

                    ' When gravar stays False, the command text still holds the select, and
                    ' nothing runs for this row.
                    If gravar = True Then
                        ' The select's four parameters are dropped. All seven needed by the write
                        ' are added, which adds description, status and date.
                        oComando.Parameters.Clear()
                        oComando.Parameters.AddWithValue("@CODFABRICANTE", Trim(drAlternativo.Rows(i).Item("cd_for")))
                        oComando.Parameters.AddWithValue("@CODPRODUTO", Trim(drAlternativo.Rows(i).Item("cd_prd")))
                        oComando.Parameters.AddWithValue("@CODLOJA", sCodLoja)
                        oComando.Parameters.AddWithValue("@CODALTERNATIVO", Trim(drAlternativo.Rows(i).Item("cd_cod")))
                        oComando.Parameters.AddWithValue("@DSCALTERNATIVO", Trim(drAlternativo.Rows(i).Item("ds_cod")))
                        oComando.Parameters.AddWithValue("@STATUSALTERNATIVO", Trim(drAlternativo.Rows(i).Item("st_reg")))
                        oComando.Parameters.AddWithValue("@DTAULTALTERACAO", drEmpresa("DTA_FATURAMENTO"))
                        Alternativo = _sqlAdapter.GenericExecSqlNonQuery(oComando, True, False, True, True)
                    End If

                Catch errSQL As SqlClient.SqlException
                    ' Same retry rule as in Acomp_Produto: -1 shows _sMsgQueda and repeats this
                    ' row.
                    If errSQL.Number = -1 Then
                        Mensagem("ALTERNATIVO -->" & vbCrLf & _
                                 "Cod_Produto = " & Trim(drAlternativo.Rows(i).Item("cd_prd")) & vbCrLf & _
                                 "Cod_Fabricante = " & Trim(drAlternativo.Rows(i).Item("cd_for")) & vbCrLf & _
                                 "Cod_Loja = " & sCodLoja & vbCrLf & _
                                 "Mensagem : " & vbCrLf & _
                                 _sMsgQueda & vbCrLf, True)
                        i -= 1
                    ElseIf errSQL.Number = 0 OrElse errSQL.Number = -2 Then
                        ' Reconnects and repeats the row. A failed reconnect ends the function
                        ' with the last write's result.
                        If Not Conectar("ALTERNATIVO") Then Exit Function
                        i -= 1
                    Else
                        If errSQL.Number <> 2627 Then
                            ' 547 is SQL Server's foreign-key conflict. It is reported as product
                            ' or supplier not registered, so rows whose cd_prd or cd_for are not
                            ' yet in SQL are logged and skipped. Those codes only land once the
                            ' product and supplier data are there.
                            If errSQL.Number = 547 Then
                                Mensagem("ALTERNATIVO -->" & vbCrLf & _
                                         "Cod_Produto = " & Trim(drAlternativo.Rows(i).Item("cd_prd")) & vbCrLf & _
                                         "Cod_Fabricante = " & Trim(drAlternativo.Rows(i).Item("cd_for")) & vbCrLf & _
                                         "Cod_Loja = " & sCodLoja & vbCrLf & _
                                         "Mensagem : " & vbCrLf & _
                                         "Produto ou Fornecedor Não Cadastrado." & vbCrLf, False)
                            Else
                                Mensagem("ALTERNATIVO -->" & vbCrLf & _
                                         "Cod_Produto = " & Trim(drAlternativo.Rows(i).Item("cd_prd")) & vbCrLf & _
                                         "Cod_Fabricante = " & Trim(drAlternativo.Rows(i).Item("cd_for")) & vbCrLf & _
                                         "Cod_Loja = " & sCodLoja & vbCrLf & _
                                         "Mensagem : " & vbCrLf & _
                                         errSQL.Message & vbCrLf, False)
                            End If


                        End If
                    End If
                Catch ex As Exception
                    ' Any other error is reported with the key columns, and the loop moves to the
                    ' next row.
                    Mensagem("ALTERNATIVO -->" & vbCrLf & _
                             "Cod_Produto = " & Trim(drAlternativo.Rows(i).Item("cd_prd")) & vbCrLf & _
                             "Cod_Fabricante = " & Trim(drAlternativo.Rows(i).Item("cd_for")) & vbCrLf & _
                             "Cod_Loja = " & sCodLoja & vbCrLf & _
                             "Mensagem : " & vbCrLf & _
                             ex.Message & vbCrLf, False)
                End Try

            Next

        Catch ex As Exception
            ' Errors outside the row loop, such as in BuscaCodAlternativo, end the function with
            ' False.
            Mensagem("ERRO ALTERNATIVO -->" & vbCrLf & _
                     ex.Message & vbCrLf, False)
            Alternativo = False
        End Try

    End Function

    ''' <summary>
    ''' Copies the cd_atrb1 rows into ATRIBUTO1. The flow is that of Acomp_Produto, with only code,
    ''' description and date as write parameters.
    ''' </summary>
    Private Function Atributo1() As Boolean
        Try
            Dim drAtributo1 As New DataTable
            Dim drExiste As New DataTable

            drAtributo1 = New DataTable

            MostrarNatela("Atributo 1", 0, 0)
            drAtributo1 = ClassDbf.BuscaTabdiv("cd_atrb1", String.Empty)
            Application.DoEvents()

            For i As Integer = 0 To drAtributo1.Rows.Count - 1

                ' Rows with a blank trimmed code are skipped. Because MostrarNatela sits inside
                ' this check, skipped rows also do not move the progress display.
                If Trim(drAtributo1.Rows(i).Item("tp_tab")) <> String.Empty Then

                    Try
                        ' Progress is updated inside the Try here, so a display error is caught
                        ' per row and the loop continues.
                        MostrarNatela("Atributo 1", drAtributo1.Rows.Count - 1, i)

                        drExiste = New DataTable

                        ' carrega uma datatable com os dados da Atributo1 enviada, caso exista.
                        oComando.CommandText = Almevik.StringConexao.SelectAtributo1
                        oComando.Parameters.Clear()
                        oComando.Parameters.AddWithValue("@CODATRIBUTO1", Trim(drAtributo1.Rows(i).Item("tp_tab")))

                        ' An existing code gets an update, otherwise an insert. The stored
                        ' description is not compared.
                        If _sqlAdapter.GenericReadSql(drExiste, oComando, "ATRIBUTO1", Nothing, False) AndAlso drExiste.Rows.Count > 0 Then
                            oComando.CommandText = CommandCnvsql.UpdateAtributo1
                        Else
                            oComando.CommandText = CommandCnvsql.InsertAtributo1
                        End If


                        oComando.Parameters.Clear()
                        oComando.Parameters.AddWithValue("@CODATRIBUTO1", Trim(drAtributo1.Rows(i).Item("tp_tab")))
                        oComando.Parameters.AddWithValue("@DSCATRIBUTO1", Trim(drAtributo1.Rows(i).Item("ds_tab")))
                        ' Same billing date from drEmpresa for every row of the run.
                        oComando.Parameters.AddWithValue("@DTAULTALTERACAO", drEmpresa("DTA_FATURAMENTO"))

                        ' Only the last executed write decides the return value.
                        Atributo1 = _sqlAdapter.GenericExecSqlNonQuery(oComando, True, False, True, True)

                    Catch errSQL As SqlClient.SqlException
                        ' -1 shows _sMsgQueda and the row is retried through i -= 1.
                        If errSQL.Number = -1 Then
                            Mensagem("ATRIBUTO1 -->" & vbCrLf & _
                                     "Cod_Atributo_1 = " & Trim(drAtributo1.Rows(i).Item("tp_tab")) & vbCrLf & _
                                     "Mensagem : " & vbCrLf & _
                                     _sMsgQueda & vbCrLf, True)
                            i -= 1
                        ElseIf errSQL.Number = 0 OrElse errSQL.Number = -2 Then
                            ' For 0 and -2, the row is retried after reconnecting. If Conectar
                            ' fails, the function exits immediately.
                            If Not Conectar("ATRIBUTO1") Then Exit Function
                            i -= 1
                        Else
                            ' Duplicate keys (2627) are ignored. Other SQL errors are reported
                            ' with errSQL.Number appended to the message.
                            If errSQL.Number <> 2627 Then
                                Mensagem("ATRIBUTO1 -->" & vbCrLf & _
                                         "Cod_Atributo_1 = " & Trim(drAtributo1.Rows(i).Item("tp_tab")) & vbCrLf & _
                                         "Mensagem : " & vbCrLf & _
                                         errSQL.Message & vbCrLf & "Numero: " & errSQL.Number, False)
                            End If
                        End If
                    Catch ex As Exception
                        ' Non-SQL errors are reported, and the loop continues with the next row.
                        Mensagem("ATRIBUTO1 -->" & vbCrLf & _
                                 "Cod_Atributo_1 = " & Trim(drAtributo1.Rows(i).Item("tp_tab")) & vbCrLf & _
                                 "Mensagem : " & vbCrLf & _
                                 ex.Message & vbCrLf, False)
                    End Try

                End If

            Next

        Catch ex As Exception
            Mensagem("ERRO ATRIBUTO1 -->" & vbCrLf & _
                     "Mensagem : " & vbCrLf & _
                     ex.Message & vbCrLf, False)
            ' Only failures outside the loop set the result to False explicitly.
            Atributo1 = False
        End Try

    End Function

    ''' <summary>
    ''' Copies the cd_atrb2 rows into ATRIBUTO2, skipping blank codes, with the same flow as
    ''' Atributo1.
    ''' </summary>
    Private Function Atributo2() As Boolean
        Try
            Dim drAtributo2 As New DataTable
            Dim drExiste As New DataTable

            drAtributo2 = New DataTable

            MostrarNatela("Atributo 2", 0, 0)
            drAtributo2 = ClassDbf.BuscaTabdiv("cd_atrb2", String.Empty)
            Application.DoEvents()

            For i As Integer = 0 To drAtributo2.Rows.Count - 1

                If Trim(drAtributo2.Rows(i).Item("tp_tab")) <> String.Empty Then

                    ' This call sits outside the Try, unlike in Atributo1. A display error
                    ' therefore reaches the outer handler and ends the whole function with False.
                    MostrarNatela("Atributo 2", drAtributo2.Rows.Count - 1, i)

                    Try
                        drExiste = New DataTable

                        ' carrega uma datatable com os dados da Atributo2 enviada, caso exista.
                        oComando.CommandText = Almevik.StringConexao.SelectAtributo2
                        oComando.Parameters.Clear()
                        oComando.Parameters.AddWithValue("@CODATRIBUTO2", Trim(drAtributo2.Rows(i).Item("tp_tab")))

                        ' Existence of the code alone picks update or insert.
                        If _sqlAdapter.GenericReadSql(drExiste, oComando, "ATRIBUTO2", Nothing, False) AndAlso drExiste.Rows.Count > 0 Then
                            oComando.CommandText = CommandCnvsql.UpdateAtributo2
                        Else
                            oComando.CommandText = CommandCnvsql.InsertAtributo2
                        End If


                        oComando.Parameters.Clear()
                        oComando.Parameters.AddWithValue("@CODATRIBUTO2", Trim(drAtributo2.Rows(i).Item("tp_tab")))
                        oComando.Parameters.AddWithValue("@DSCATRIBUTO2", Trim(drAtributo2.Rows(i).Item("ds_tab")))
                        oComando.Parameters.AddWithValue("@DTAULTALTERACAO", drEmpresa("DTA_FATURAMENTO"))

                        ' The result reflects the last write executed.
                        Atributo2 = _sqlAdapter.GenericExecSqlNonQuery(oComando, True, False, True, True)

                    Catch errSQL As SqlClient.SqlException
                        ' -1 repeats the row after showing _sMsgQueda.
                        If errSQL.Number = -1 Then
                            Mensagem("ATRIBUTO2 -->" & vbCrLf & _
                                     "Cod_Atributo_2 = " & Trim(drAtributo2.Rows(i).Item("tp_tab")) & vbCrLf & _
                                     "Mensagem : " & vbCrLf & _
                                     _sMsgQueda & vbCrLf, True)
                            i -= 1
                        ElseIf errSQL.Number = 0 OrElse errSQL.Number = -2 Then
                            ' Reconnects for 0 or -2 and retries. If the reconnect fails, the
                            ' function leaves immediately.
                            If Not Conectar("ATRIBUTO2") Then Exit Function
                            i -= 1
                        Else
                            ' 2627 is ignored. Any other number is shown together with the
                            ' message.
                            If errSQL.Number <> 2627 Then
                                Mensagem("ATRIBUTO2 -->" & vbCrLf & _
                                         "Cod_Atributo_2 = " & Trim(drAtributo2.Rows(i).Item("tp_tab")) & vbCrLf & _
                                         "Mensagem : " & vbCrLf & _
                                         errSQL.Message & vbCrLf & "Numero: " & errSQL.Number, False)
                            End If
                        End If
                    Catch ex As Exception
                        Mensagem("ATRIBUTO2 -->" & vbCrLf & _
                                 "Cod_Atributo_2 = " & Trim(drAtributo2.Rows(i).Item("tp_tab")) & vbCrLf & _
                                 "Mensagem : " & vbCrLf & _
                                 ex.Message & vbCrLf, False)
                    End Try

                End If

            Next

        Catch ex As Exception
            Mensagem("ERRO ATRIBUTO2 -->" & vbCrLf & _
                     "Mensagem : " & vbCrLf & _
                     ex.Message & vbCrLf, False)
            ' False only for errors caught outside the row loop.
            Atributo2 = False
        End Try

    End Function

    ''' <summary>
    ''' Fills APRESENTACAO from the cd_atrb3 rows of BuscaTabdiv, so this table is fed by the third
    ''' attribute type. Blank codes are not filtered here, unlike in the two Atributo functions.
    ''' </summary>
    Private Function APresentacao() As Boolean
        Try
            Dim drApresentacao As New DataTable
            Dim drExiste As New DataTable

            drApresentacao = New DataTable

            MostrarNatela("Apresentação", 0, 0)
            drApresentacao = ClassDbf.BuscaTabdiv("cd_atrb3", String.Empty)
            Application.DoEvents()

            For i As Integer = 0 To drApresentacao.Rows.Count - 1

                ' Outside the Try, so a display error ends the function through the outer handler.
                MostrarNatela("Apresentação", drApresentacao.Rows.Count - 1, i)

                Try
                    drExiste = New DataTable

                    ' carrega uma datatable com os dados da Apresentacao enviada, caso exista.
                    oComando.CommandText = Almevik.StringConexao.SelectApresentacao
                    oComando.Parameters.Clear()
                    oComando.Parameters.AddWithValue("@CODAPRESENTACAO", Trim(drApresentacao.Rows(i).Item("tp_tab")))
                    ' An existing code is updated. Otherwise the row is inserted.
                    If _sqlAdapter.GenericReadSql(drExiste, oComando, "APRESENTACAO", Nothing, False) AndAlso drExiste.Rows.Count > 0 Then
                        oComando.CommandText = CommandCnvsql.UpdateApresentacao
                    Else
                        oComando.CommandText = CommandCnvsql.InsertApresentacao
                    End If


                    oComando.Parameters.Clear()
                    oComando.Parameters.AddWithValue("@CODAPRESENTACAO", Trim(drApresentacao.Rows(i).Item("tp_tab")))
                    oComando.Parameters.AddWithValue("@DSCAPRESENTACAO", Trim(drApresentacao.Rows(i).Item("ds_tab")))
                    ' Here cd_aux1 carries the product group, while Acomp_Produto takes the group
                    ' from cd_aux2.
                    oComando.Parameters.AddWithValue("@CODGRUPOPRODUTO", Trim(drApresentacao.Rows(i).Item("cd_aux1")))
                    oComando.Parameters.AddWithValue("@DTAULTALTERACAO", drEmpresa("DTA_FATURAMENTO"))
                    ' The last write executed decides the return value.
                    APresentacao = _sqlAdapter.GenericExecSqlNonQuery(oComando, True, False, True, True)

                Catch errSQL As SqlClient.SqlException
                    ' -1 shows _sMsgQueda with True and repeats this row.
                    If errSQL.Number = -1 Then
                        Mensagem("APRESENTACAO -->" & vbCrLf & _
                                 "Cod_Apresentacao = " & Trim(drApresentacao.Rows(i).Item("tp_tab")) & vbCrLf & _
                                 "Cod_Grupo = " & Trim(drApresentacao.Rows(i).Item("cd_aux1")) & vbCrLf & _
                                 "Mensagem : " & vbCrLf & _
                                 _sMsgQueda & vbCrLf, True)
                        i -= 1
                    ElseIf errSQL.Number = 0 OrElse errSQL.Number = -2 Then
                        ' Reconnects for 0 or -2 and retries. A failed Conectar ends the function.
                        If Not Conectar("APRESENTACAO") Then Exit Function
                        i -= 1
                    Else
                        ' Duplicate keys are skipped without a message. Other errors are reported
                        ' with their number.
                        If errSQL.Number <> 2627 Then
                            Mensagem("APRESENTACAO -->" & vbCrLf & _
                                     "Cod_Apresentacao = " & Trim(drApresentacao.Rows(i).Item("tp_tab")) & vbCrLf & _
                                     "Cod_Grupo = " & Trim(drApresentacao.Rows(i).Item("cd_aux1")) & vbCrLf & _
                                     "Mensagem : " & vbCrLf & _
                                     errSQL.Message & vbCrLf & "Numero: " & errSQL.Number, False)
                        End If
                    End If
                Catch ex As Exception
                    ' Non-SQL errors on a row are reported, and the loop moves on.
                    Mensagem("APRESENTACAO -->" & vbCrLf & _
                             "Cod_Apresentacao = " & Trim(drApresentacao.Rows(i).Item("tp_tab")) & vbCrLf & _
                             "Cod_Grupo = " & Trim(drApresentacao.Rows(i).Item("cd_aux1")) & vbCrLf & _
                             "Mensagem : " & vbCrLf & _
                             ex.Message & vbCrLf, False)
                End Try

            Next

        Catch ex As Exception
            ' Errors outside the loop, such as in BuscaTabdiv, return False.
            Mensagem("ERRO APRESENTACAO -->" & vbCrLf & _
                     "Mensagem : " & vbCrLf & _
                     ex.Message & vbCrLf, False)
            APresentacao = False
        End Try

    End Function

#End Region

#End Region

End Class
