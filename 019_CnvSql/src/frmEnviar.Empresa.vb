' Copies product details, product-to-detail relationships, product addresses and the store record
' from the tables read by ClassDbf into SQL Server, as methods of the partial frmEnviar form. Each
' method uses the same upsert pattern on the shared oComando and _sqlAdapter: look up the key,
' choose an update or insert command from CommandCnvsql by whether a row came back, rebind the
' parameters and execute. Written rows are stamped with drEmpresa's DTA_FATURAMENTO, so drEmpresa,
' drDados and sCodLoja must be loaded before these run. SQL error numbers pick the recovery: -1
' shows the _sMsgQueda message, 0 and -2 reconnect through Conectar and redo the work, 2627
' (duplicate key) is skipped, and any other number is reported.
Imports System.Data.SqlClient
Imports Conexao.ADOSeven
Imports Auxiliares
Imports System.IO
Imports Conexao
Imports System.Math
Imports Almevik

Partial Public Class frmEnviar
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Upserts every detail with a non-blank code, then every relationship row with a non-blank
    ''' product code. The result is whatever the last GenericExecSqlNonQuery returned across both
    ''' loops. If nothing is written it keeps the Boolean default False. An error outside the
    ''' per-row handlers also returns False.
    ''' </summary>
    Private Function Detalhe() As Boolean

        Dim oTable As New DataTable
        Dim oTableRel As New DataTable
        Dim trDetalhes As New DataTable

        Try

            oTable = New DataTable

            MostrarNatela("Detalhe Do Produto", 0, 0)

            ' Source rows must carry cd_det, ds_det, st_reg and ds_obs1 to ds_obs3.
            oTable = ClassDbf.BuscaPrdDet()

            ' Lets the form handle pending messages after the read and before the row loop starts.
            Application.DoEvents()

            For nCont As Integer = 0 To oTable.Rows.Count - 1

                Dim dDetalhe As String
                dDetalhe = Trim(oTable.Rows(nCont).Item("cd_det"))

                ' Rows whose trimmed code is empty are skipped without any message.
                If dDetalhe <> String.Empty Then

                    Try

                        ' Progress is passed as the last index and the current index. For example,
                        ' the fourth of ten rows gives (9, 3).
                        MostrarNatela("Detalhe Do Produto", (oTable.Rows.Count - 1), nCont)

                        trDetalhes = New DataTable

                        ' The existence check uses StringConexao's select, while the writes use
                        ' CommandCnvsql. Both share oComando, so the parameters are cleared before
                        ' each rebind.
                        oComando.CommandText = StringConexao.SelectPrdDet

                        With oComando.Parameters
                            .Clear()
                            .AddWithValue("@CODDETALHE", Trim(oTable.Rows(nCont)("cd_det")))
                        End With

                        ' If the read reports False, the row is neither inserted nor updated, and
                        ' the loop moves on silently.
                        If _sqlAdapter.GenericReadSql(trDetalhes, oComando, "PRDDET") = True Then

                            If trDetalhes.Rows.Count > 0 Then

                                ' Atualiza Cadastro de Detalhe

                                oComando.CommandText = CommandCnvsql.UpdatePrdDet()

                            Else

                                ' Cria um Novo Cadastro de Detalhe

                                oComando.CommandText = CommandCnvsql.InsertPrdDet()

                            End If

                            ' The update and the insert both receive this same parameter set.
                            With oComando.Parameters
                                .Clear()
                                .AddWithValue("@CODDETALHE", Trim(oTable.Rows(nCont)("cd_det")))
                                .AddWithValue("@DSCDETALHE", Trim(oTable.Rows(nCont)("ds_det")))
                                .AddWithValue("@STATUSDETALHE", Trim(oTable.Rows(nCont)("st_reg")))
                                ' The three observation fields are trimmed and joined with no
                                ' separator into one value. For example, "ABC ", " DEF" and ""
                                ' become "ABCDEF".
                                .AddWithValue("@DSCOBS1", (Trim(oTable.Rows(nCont)("ds_obs1")) & Trim(oTable.Rows(nCont)("ds_obs2")) & Trim(oTable.Rows(nCont)("ds_obs3"))))
                                ' The change date is the billing date held in drEmpresa, not the
                                ' current clock.
                                .AddWithValue("@DTAULTALTERACAO", drEmpresa("DTA_FATURAMENTO"))
                            End With

                            Detalhe = _sqlAdapter.GenericExecSqlNonQuery(oComando)

                        End If

                    Catch ex As SqlException

                        Select Case ex.Number

                            Case -1

                                Mensagem("DETALHE -->" & vbNewLine _
                                        & "Cod_DETALHE = " & Trim(oTable.Rows(nCont)("cd_det")) & vbNewLine _
                                        & "Mensagem : " & vbNewLine _
                                        & _sMsgQueda & vbNewLine,
                                         True)

                                ' Decrementing the For counter makes Next land on the same index
                                ' again, so the row is retried. For example, a failure at nCont =
                                ' 5 runs row 5 again. This repeats for as long as the same error
                                ' comes back.
                                nCont -= 1

                            Case 0, -2

                                ' A failed reconnect abandons the whole method with False. A
                                ' successful one retries the row by the same decrement.
                                If Conectar("DETALHE") = False Then Return False

                                nCont -= 1

                            Case 2627
                                ' Não Faz Nada, Ignora Cadastro Duplicado

                            Case Else

                                Mensagem("DETALHE -->" & vbNewLine _
                                     & "Cod_Detalhe = " & Trim(oTable.Rows(nCont)("cd_det")) & vbNewLine _
                                     & "Mensagem : " & vbNewLine _
                                     & ex.Message & vbNewLine _
                                     & "Numero: " & ex.Number,
                                         False)

                        End Select

                    Catch ex As Exception
                        ' Non-SQL errors for one row are reported, and the loop continues with the
                        ' next row.
                        Mensagem("DETALHE -->" & vbNewLine _
                                 & "Cod_Detalhe = " & Trim(oTable.Rows(nCont)("cd_det")) & vbNewLine _
                                 & "Mensagem : " & vbNewLine _
                                 & ex.Message & vbNewLine,
                                 False)
                    End Try

                End If

            Next

            ' Inclui Relacionamento Entre Detalhe e Produto

            oTableRel = New DataTable

            ' Relationship rows carry cd_prd, cd_det, tp_prd and qt_prd, and cd_det may be blank.
            oTableRel = ClassDbf.BuscaPrdRel

            Application.DoEvents()

            For nCont As Integer = 0 To oTableRel.Rows.Count - 1

                Dim dRegistro As String
                Dim dDetalhe As String

                dDetalhe = Trim(oTableRel.Rows(nCont)("cd_det"))
                dRegistro = Trim(oTableRel.Rows(nCont)("cd_prd"))

                ' Only the product code is required. A blank detail code is still sent, as a
                ' database null.
                If dRegistro <> String.Empty Then

                    Try

                        MostrarNatela("Relacionamento De Produto", (oTableRel.Rows.Count - 1), nCont)

                        trDetalhes = New DataTable

                        ' SelectPrdRel receives True when the detail code is blank. This is the
                        ' same condition that binds @CODDETALHE to DBNull below.
                        oComando.CommandText = CommandCnvsql.SelectPrdRel(dDetalhe = String.Empty)

                        With oComando.Parameters
                            .Clear()

                            .AddWithValue("@CODPRODUTO", Trim(oTableRel.Rows(nCont)("cd_prd")))

                            If dDetalhe <> String.Empty Then

                                .AddWithValue("@CODDETALHE", Trim(oTableRel.Rows(nCont)("cd_det")))

                            Else

                                .AddWithValue("@CODDETALHE", DBNull.Value)

                            End If

                        End With

                        ' Existence is checked for the product and detail pair. A read that
                        ' reports False skips the row.
                        If _sqlAdapter.GenericReadSql(trDetalhes, oComando, "PRDDET") = True Then

                            If trDetalhes.Rows.Count > 0 Then
                                ' Atualiza Relacionamento de Prduto
                                oComando.CommandText = CommandCnvsql.UpdatePrdRel()
                            Else
                                ' Incluir Nova Relacionamento de Produto
                                oComando.CommandText = CommandCnvsql.InsertPrdRel()
                            End If

                            With oComando.Parameters
                                .Clear()

                                If dDetalhe <> String.Empty Then
                                    .AddWithValue("@CODDETALHE", Trim(oTableRel.Rows(nCont)("cd_det")))
                                Else
                                    ' A blank detail is stored as a database null rather than an
                                    ' empty string.
                                    .AddWithValue("@CODDETALHE", DBNull.Value)
                                End If

                                .AddWithValue("@CODPRODUTO", Trim(oTableRel.Rows(nCont)("cd_prd")))
                                .AddWithValue("@FLAGDETALHE", Trim(oTableRel.Rows(nCont)("tp_prd")))
                                ' The quantity is passed as the source value itself, without Trim,
                                ' so it keeps its own type.
                                .AddWithValue("@QTADETALHE", oTableRel.Rows(nCont)("qt_prd"))
                                ' The last-detail date is sent as null for both update and insert.
                                .AddWithValue("@DTAULTDETALHE", DBNull.Value)
                                .AddWithValue("@DTAULTALTERACAO", drEmpresa("DTA_FATURAMENTO"))
                            End With

                            Detalhe = _sqlAdapter.GenericExecSqlNonQuery(oComando)

                        End If

                    Catch ex As SqlException

                        Select Case ex.Number

                            Case -1

                                Mensagem("RELACIONA -->" & vbNewLine _
                                        & "Cod_Produto = " & Trim(oTableRel.Rows(nCont)("cd_prd")) & vbNewLine _
                                        & "Cod_DETALHE = " & Trim(oTableRel.Rows(nCont)("cd_det")) & vbNewLine _
                                        & "Mensagem : " & vbNewLine _
                                        & _sMsgQueda & vbNewLine,
                                         True)

                                ' Retries the same relationship row, as in the detail loop.
                                nCont -= 1

                            Case 0, -2

                                ' A failed reconnect ends the method with False. Otherwise the row
                                ' is retried.
                                If Conectar("RELACIONA") = False Then Return False

                                nCont -= 1

                            Case 2627
                                ' Não Faz Nada, Ignora Cadastro Duplicado

                            Case Else

                                Mensagem("RELACIONA -->" & vbNewLine _
                                     & "Cod_Produto = " & Trim(oTableRel.Rows(nCont)("cd_prd")) & vbNewLine _
                                     & "Cod_DETALHE = " & Trim(oTableRel.Rows(nCont)("cd_det")) & vbNewLine _
                                     & "Mensagem : " & vbNewLine _
                                     & ex.Message & vbNewLine _
                                     & "Numero: " & ex.Number,
                                         False)

                        End Select

                    Catch ex As Exception
                        Mensagem("RELACIONA -->" & vbNewLine _
                                 & "Cod_Produto = " & Trim(oTableRel.Rows(nCont)("cd_prd")) & vbNewLine _
                                 & "Cod_DETALHE = " & Trim(oTableRel.Rows(nCont)("cd_det")) & vbNewLine _
                                 & "Mensagem : " & vbNewLine _
                                 & ex.Message & vbNewLine,
                                 False)
                    End Try

                End If

            Next

        Catch ex As Exception

            ' Anything thrown outside the per-row handlers ends the method with False. This
            ' includes errors while loading oTable or oTableRel.
            Mensagem("ERRO RELACIONA -->" & vbNewLine _
                     & "Mensagem : " & vbNewLine _
                     & ex.Message & vbNewLine,
                     False)
            Return False

        End Try

    End Function

    ''' <summary>
    ''' Creates the store row for sCodLoja if it does not exist yet. Company data comes from
    ''' drDados, and the configuration columns get fixed defaults. An existing store is left
    ''' untouched, and the function returns the False set at the start. True is returned only when
    ''' the insert reports success.
    ''' </summary>
    Private Function Empresa() As Boolean
        Dim oTable As New DataTable
        Dim oTemp As New DataTable
        Dim bMatriz As Boolean

        Try

            MostrarNatela("Empresa", 0, 0)

            Empresa = False

            ' A blank store code is reported, nothing is queried, and the result stays False.
            If sCodLoja.Trim = String.Empty Then

                Mensagem("Código de Empresa em Branco.", False)

            Else

                With oComando
                    .CommandText = CommandCnvsql.SelectLoja

                    With .Parameters
                        .Clear()
                        .AddWithValue("@CODLOJA", sCodLoja)
                    End With
                End With

                ' bMatriz decides between flag "M" and "L" below. It is True only when drEmpresa's
                ' COD_LOJA is "0" and matriz.exe exists in the current working directory. For
                ' example, COD_LOJA "0" without the file gives "L".
                bMatriz = (drEmpresa("COD_LOJA") = "0" AndAlso File.Exists(CurDir() & "\matriz.exe"))

                ' The empty Then branch covers an existing store. A failed read or zero rows both
                ' lead to the insert.
                If _sqlAdapter.GenericReadSql(oTemp, oComando) AndAlso oTemp.Rows.Count > 0 Then
                Else
                    With oComando
                        .CommandText = CommandCnvsql.InsertLojaSimples

                        With .Parameters

                            .Clear()

                            .AddWithValue("@CODLOJA", sCodLoja)
                            ' DS_FANTA fills both the store name and the fantasia column.
                            .AddWithValue("@DSCLOJA", Trim(drDados.Item("DS_FANTA")))

                            If bMatriz Then
                                .AddWithValue("@FLAGEMPRESA", "M")
                            Else
                                .AddWithValue("@FLAGEMPRESA", "L")
                            End If

                            .AddWithValue("@DSCRAZAOSOCIAL", Trim(drDados.Item("DS_RAZSC")))
                            .AddWithValue("@NROCNPJ", Trim(drDados.Item("NR_CGCPF")))
                            .AddWithValue("@DSCBAIRRO", Trim(drDados.Item("DS_BAIR")))
                            .AddWithValue("@DSCFANTASIA", Trim(drDados.Item("DS_FANTA")))
                            .AddWithValue("@DTAULTALTERACAO", drEmpresa("DTA_FATURAMENTO"))

                            ' From here on the values are fixed defaults passed as strings,
                            ' identical for every newly created store.
                            .AddWithValue("@CODDESCONTOVENDEDOR", "3")

                            .AddWithValue("@FLGACRESCIMO", "N")
                            .AddWithValue("@FLGARREDONDAMENTO", "N")
                            .AddWithValue("@FLGCADASTROPRODUTO", "S")
                            .AddWithValue("@FLGCODIGOCLIENTE", "S")
                            .AddWithValue("@FLGCODIGOFORNECEDOR", "S")
                            .AddWithValue("@FLGCODIGOPRODUTO", "N")
                            .AddWithValue("@FLGCODIGOORCAMENTO", "S")
                            .AddWithValue("@FLGCODIGODEPENDENTE", "U")
                            .AddWithValue("@FLGCOMISSAO", "N")
                            .AddWithValue("@FLGCOMPRACLIENTE", "N")
                            .AddWithValue("@FLGCONFIRMAORCAMENTO", "S")
                            .AddWithValue("@FLGESTOQUE", "S")
                            .AddWithValue("@FLGQUANTIDADE", "N")
                            .AddWithValue("@FLGMARGEMFIXO", "S")
                            .AddWithValue("@FLGSEMESTOQUE", "S")
                            .AddWithValue("@FLGSOBREDESCONTO", "N")
                            .AddWithValue("@FLGSOMAQUANTIDADE", "S")
                            .AddWithValue("@FLGTROCO", "D")
                            .AddWithValue("@IDECASASQUANTIDADE", "0")
                            .AddWithValue("@IDECASASVALOR", "2")
                            .AddWithValue("@NRODIASBACKUP", "35")
                            .AddWithValue("@NRODIASORCAMENTO", "0")
                            .AddWithValue("@PERMAXIMOPRECO", "50.00")

                            .AddWithValue("@DTAFATURAMENTO", drEmpresa("DTA_FATURAMENTO"))
                            ' Both billing dates come from drEmpresa, so the new store starts with
                            ' the same current and previous billing dates.
                            .AddWithValue("@DTAFATURAMENTOANTERIOR", drEmpresa("DTA_FATURAMENTO_ANTERIOR"))

                        End With

                        Empresa = _sqlAdapter.GenericExecSqlNonQuery(oComando)

                    End With

                End If

            End If

        Catch ex As SqlException

            Select Case ex.Number

                ' Here -1 only reports the message. There is no retry, and the result stays False.
                Case -1

                    Mensagem("EMPRESA SQL -->" & vbNewLine _
                             & "Mensagem : " & vbNewLine _
                             & _sMsgQueda & vbNewLine,
                              True)

                Case 0, -2

                    If Conectar("EMPRESA") = False Then Return False

                    ' After reconnecting, the whole method is called again from the top, so the
                    ' existence check runs again. Each further connection error recurses one level
                    ' deeper.
                    Return Empresa()

                Case 2627
                    ' Não Faz Nada, Ignora Cadastro Duplicado

                Case Else

                    Mensagem("EMPRESA SQL -->" & vbNewLine _
                             & "Mensagem : " & vbNewLine _
                             & ex.Message & vbNewLine,
                             False)


            End Select

        Catch ex As Exception
            ' Any other error is reported, and the function returns False.
            Mensagem("EMPRESA -->" & vbNewLine _
                    & "Mensagem : " & vbNewLine _
                    & ex.Message & vbNewLine,
                    False)
        End Try
    End Function
    ''' <summary>
    ''' Upserts each product address from BuscaTabdiv's cd_endpr rows, keyed by tp_tab with ds_tab
    ''' as the description. Unlike Detalhe there is no blank-key check, so every source row is sent.
    ''' The result is the last write's outcome. It is False if no write ran or an outer error
    ''' occurred.
    ''' </summary>
    Private Function Endereco() As Boolean
        Dim oTable As New DataTable
        Dim oTemp As New DataTable

        Try

            oTable = New DataTable

            MostrarNatela("Endereço De Produto", 0, 0)

            oTable = ClassDbf.BuscaTabdiv("cd_endpr", String.Empty)

            Application.DoEvents()

            For nCont As Integer = 0 To oTable.Rows.Count - 1

                ' Progress uses the last index and the current index, as in Detalhe.
                MostrarNatela("Endereço De Produto", (oTable.Rows.Count - 1), nCont)

                Try

                    oTemp = New DataTable

                    oComando.CommandText = StringConexao.SelectEndpr

                    With oComando.Parameters
                        .Clear()
                        .AddWithValue("@CODENDERECOPRODUTO", Trim(oTable.Rows(nCont)("tp_tab")))
                    End With

                    ' A read that reports False skips this address without any message.
                    If _sqlAdapter.GenericReadSql(oTemp, oComando, "ENDPR") = True Then

                        ' Any returned row means the code exists, so it is updated; otherwise it
                        ' is inserted with the same three parameters.
                        If oTemp.Rows.Count > 0 Then

                            oComando.CommandText = CommandCnvsql.UpdateEndpr()

                        Else

                            oComando.CommandText = CommandCnvsql.InsertEndpr()

                        End If

                        With oComando.Parameters

                            .Clear()

                            .AddWithValue("@CODENDERECOPRODUTO", Trim(oTable.Rows(nCont)("tp_tab")))
                            .AddWithValue("@DSCENDERECOPRODUTO", Trim(oTable.Rows(nCont)("ds_tab")))
                            .AddWithValue("@DTAULTALTERACAO", drEmpresa("DTA_FATURAMENTO"))

                        End With

                        ' Each write overwrites the result, so only the final row's outcome is
                        ' returned.
                        Endereco = _sqlAdapter.GenericExecSqlNonQuery(oComando)

                    End If

                Catch ex As SqlException

                    Select Case ex.Number

                        Case -1

                            Mensagem("ENDERECO -->" & vbNewLine _
                                    & "Cod_Endereco = " & Trim(oTable.Rows(nCont)("tp_tab")) & vbNewLine _
                                    & "Mensagem : " & vbNewLine _
                                    & _sMsgQueda & vbNewLine,
                                     True)

                            ' Decrementing the counter makes Next repeat this address.
                            nCont -= 1

                        Case 0, -2

                            ' A failed reconnect ends the method with False. Otherwise the address
                            ' is retried.
                            If Conectar("ENDERECO") = False Then Return False

                            nCont -= 1

                        Case 2627
                            ' Não Faz Nada, Ignora Cadastro Duplicado

                        Case Else

                            Mensagem("ENDERECO -->" & vbNewLine _
                                 & "Cod_Endereco = " & Trim(oTable.Rows(nCont)("tp_tab")) & vbNewLine _
                                 & "Mensagem : " & vbNewLine _
                                 & ex.Message & vbNewLine _
                                 & "Numero: " & ex.Number,
                                     False)

                    End Select

                Catch ex As Exception
                    ' Non-SQL errors are reported per address, and the loop continues.
                    Mensagem("ENDERECO -->" & vbNewLine _
                             & "Cod_Endereco = " & Trim(oTable.Rows(nCont)("tp_tab")) & vbNewLine _
                             & "Mensagem : " & vbNewLine _
                             & ex.Message & vbNewLine,
                             False)
                End Try

            Next

        Catch ex As Exception

            ' Failures outside the row loop, including in BuscaTabdiv, return False.
            Mensagem("ERRO ENDERECO -->" & vbNewLine _
                     & "Mensagem : " & vbNewLine _
                     & ex.Message & vbNewLine,
                     False)
            Return False

        End Try

    End Function
End Class
