' Copies promotion headers, promotion items, supplier types and book types from tables returned by
' ClassDbf into SQL tables, one row at a time, using the shared oComando and _sqlAdapter. For each
' row the code runs a select on the row's key and then picks an insert or an update command, so
' repeated runs update rows that are already there. Every write stamps DTA_FATURAMENTO from
' drEmpresa and reports progress through MostrarNatela. SQL errors are handled per row: the loop
' either retries the same row, reconnects, ignores the error or shows a message and moves on, so
' one bad row does not stop the batch. oComando's text and parameters are rebuilt at each step, so
' these methods must not run at the same time.
Imports System.Data.SqlClient
Imports Conexao.ADOSeven
Imports CnvSql.Publicas
Imports Auxiliares
Imports Almevik
Imports Almevik.ClassProFornecedor
Imports Almevik.ClassProduto
Imports Almevik.StringConexao
Imports Conexao
Imports System.Data.DataRowExtensions

Partial Public Class frmEnviar
    Inherits System.Windows.Forms.Form

#Region " Atributos "

#End Region


#Region " Promocoes e Cadastro "

    ''' <summary>
    ''' Runs in two passes: promotion headers first, then promotion items. The second pass depends
    ''' on the first because it reads each item's promotion type (tp_tab) from the dtPromo table
    ''' loaded here. The return value is whatever the last executed write returned, False if nothing
    ''' was written, and False after an unexpected error outside the per-row handlers.
    ''' </summary>
    Private Function Promocao() As Boolean

        Dim dtPromo As DataTable
        Dim dtPromoProduto As DataTable
        Dim dtResultado As DataTable

        Dim drCondicao() As DataRow

        Dim bResult As Boolean
        Dim bRetorno As Boolean

        Dim iQtdeCompre As Integer
        Dim iQtdePague As Integer

        Dim iCont As Integer

        Dim sTipoPromocao As String

        dtPromo = New DataTable
        dtPromoProduto = New DataTable
        dtResultado = New DataTable

        bResult = False

        bRetorno = False

        sTipoPromocao = String.Empty

        ' Shared working value for both discount formulas below; it is set to zero before each
        ' use, so no value carries over from one item to the next.
        Dim lVlrDesconto As Decimal = 0

        Try

            ' Promoção
            dtPromo = New DataTable
            MostrarNatela("Promoção", 0, 0)
            ' dtPromo stays loaded for the whole method, because the item pass looks up tp_tab in
            ' it twice for every item.
            dtPromo = ClassDbf.BuscaPrdprcpb()

            For iCont = 0 To dtPromo.Rows.Count - 1


                MostrarNatela("Promocao", dtPromo.Rows.Count - 1, iCont)
                Try
                    dtResultado = New DataTable
                    ' Looks for rows that already exist for this promotion code; only the select
                    ' uses the trimmed code, while the write below sends cd_prm unchanged.
                    oComando.CommandText = CommandCnvsql.SelectPrdprdcpb(False)

                    With oComando.Parameters
                        .Clear()
                        .AddWithValue("@CODPROMOCAO", Trim(dtPromo.Rows(iCont)("cd_prm")))
                    End With

                    bResult = _sqlAdapter.GenericReadSql(dtResultado, oComando, "PROMO", Nothing, True)

                    ' bRetorno starts True and is cleared when any returned row belongs to the
                    ' current store (sCodLoja), so it ends True only when the promotion exists but
                    ' not yet for this store.
                    If bResult AndAlso dtResultado.Rows.Count > 0 Then

                        bRetorno = True

                        For iCont2 As Integer = 0 To dtResultado.Rows.Count - 1

                            If dtResultado.Rows(iCont2).Item("cod_loja").ToString = Almevik.ProPublicas.sCodLoja Then
                                bRetorno = False
                            End If
                        Next

                        oComando.CommandText = String.Empty

                        ' When the store row is missing, the store insert and the general update
                        ' are sent as one command text separated by a line break, so both run in a
                        ' single call with the same parameter set.
                        If bRetorno Then
                            oComando.CommandText = CommandCnvsql.InsertPrdprcpbloja + vbCrLf
                        Else
                            oComando.CommandText = String.Empty
                        End If

                        oComando.CommandText += CommandCnvsql.UpdatePrdprdcpb()

                    Else
                        ' A failed read or an empty result both lead to a plain insert of the
                        ' promotion.
                        oComando.CommandText = CommandCnvsql.InsertPrdprdcpb

                        bRetorno = True

                    End If


                    ' Parameters are cleared because the select only needed @CODPROMOCAO, while
                    ' insert and update need the full set; every command text chosen above
                    ' receives this same list.
                    With oComando.Parameters
                        .Clear()
                        .AddWithValue("@CODPROMOCAO", dtPromo.Rows(iCont)("cd_prm"))
                        .AddWithValue("@DSCPROMOCAO", dtPromo.Rows(iCont)("ds_prm"))
                        ' Blank dates become DBNull so the column is stored as NULL rather than as
                        ' an empty string; the start date on the next line follows the same rule.
                        .AddWithValue("@DTAFIMVAL", IIf(dtPromo.Rows(iCont)("dt_fimvl") = String.Empty, DBNull.Value, dtPromo.Rows(iCont)("dt_fimvl")))
                        .AddWithValue("@DTAINIVAL", IIf(dtPromo.Rows(iCont)("dt_inval") = String.Empty, DBNull.Value, dtPromo.Rows(iCont)("dt_inval")))
                        .AddWithValue("@STATUSPROMOCAO", dtPromo.Rows(iCont)("st_reg"))
                        .AddWithValue("@FLAGTABELA", dtPromo.Rows(iCont)("tp_tab"))
                        ' Normalises the flag to exactly S or N: for example " s " trims and
                        ' uppercases to "S", while "X" or a blank both give "N".
                        .AddWithValue("@FLAGIDENTIFICA", IIf(dtPromo.Rows(iCont)("id_prm").ToString.Trim.ToUpper <> "S", "N", "S"))
                        .AddWithValue("@FLAGCRM", dtPromo.Rows(iCont)("id_crm"))
                        .AddWithValue("@FLAGCLI", dtPromo.Rows(iCont)("id_cli"))
                        ' FLAGPROMOCAO, FLAGSHARE and PERINDICE are fixed values for every
                        ' promotion copied here; they are not read from the source row.
                        .AddWithValue("@FLAGPROMOCAO", "D")
                        .AddWithValue("@FLAGSHARE", "L")
                        .AddWithValue("@PERINDICE", 0)
                        .AddWithValue("@CODLOJA", Almevik.ProPublicas.sCodLoja)
                        ' The change date is the company billing date from drEmpresa, not the
                        ' clock, and every method in this file uses that same value.
                        .AddWithValue("@DTAULTALTERACAO", drEmpresa("DTA_FATURAMENTO"))
                    End With

                    ' Overwritten on each row, so this result reflects only the latest write.
                    Promocao = _sqlAdapter.GenericExecSqlNonQuery(oComando, True, False, True, True)

                Catch ex As SqlException

                    ' Cases -1, 0 and -2 step iCont back by one, so the For loop handles the same
                    ' promotion again instead of skipping it.
                    Select Case ex.Number

                        Case -1
                            Mensagem("PROMOÇÃO -->" & vbCrLf & _
                                 "Cod_Promoção = " & Trim(dtPromo.Rows(iCont)("cd_prm")) & vbCrLf & _
                                 "Cod_Loja = " & Almevik.ProPublicas.sCodLoja & vbCrLf & _
                                 "Mensagem : " & vbCrLf & _sMsgQueda & vbCrLf, True)
                            ' Shows the connection-drop text held in _sMsgQueda and then retries
                            ' this row.
                            iCont -= 1
                        Case 0, -2
                            ' Leaves the whole method if reconnecting fails; otherwise the row is
                            ' retried on the new connection.
                            If Not Conectar("PROMOCAO") Then Exit Function
                            iCont -= 1

                        ' Number 2627 is SQL Server's duplicate-key error; the row is skipped with
                        ' no message.
                        Case 2627
                        Case Else


                            Mensagem("PROMOÇÃO -->" & vbCrLf & _
                                         "Cod_Promoção = " & Trim(dtPromo.Rows(iCont)("cd_prm")) & vbCrLf & _
                                         "Cod_Loja = " & Almevik.ProPublicas.sCodLoja & vbCrLf & _
                                         "Mensagem : " & vbCrLf & ex.Message & vbCrLf & _
                                         "Numero: " & ex.Number, False)
                    End Select
                Catch ex As Exception

                    Mensagem("PROMOÇÃO -->" & vbCrLf & _
                                 "Cod_Promoção = " & Trim(dtPromo.Rows(iCont)("cd_prm")) & vbCrLf & _
                                 "Cod_Loja = " & Almevik.ProPublicas.sCodLoja & vbCrLf & _
                                 "Mensagem : " & vbCrLf & ex.Message & vbCrLf, False)
                End Try
            Next


            dtPromoProduto = New DataTable
            ' Item rows carry cd_prm, which links each item to a header in dtPromo loaded above.
            dtPromoProduto = ClassDbf.BuscaPrdprcp()

            MostrarNatela("Promoção Produto", 0, 0)
            For iCont = 0 To dtPromoProduto.Rows.Count - 1

                MostrarNatela("Promocao Produto", dtPromoProduto.Rows.Count - 1, iCont)

                sTipoPromocao = String.Empty

                ' Linear search for the item's header. If no header matches, sTipoPromocao stays
                ' empty and the item is treated as a product item in the Else branch below.
                For iCont2 As Integer = 0 To dtPromo.Rows.Count - 1
                    If dtPromo.Rows(iCont2).Item("cd_prm") = dtPromoProduto.Rows(iCont).Item("cd_prm") Then
                        sTipoPromocao = dtPromo.Rows(iCont2).Item("tp_tab")
                        Exit For
                    End If

                Next

                MostrarNatela("Promoção Produto", dtPromoProduto.Rows.Count - 1, iCont)
                Try

                    ' For type L, cd_prd is sent as @CODLINHAPRODUTO and the line-level select,
                    ' insert and update commands are used.
                    If sTipoPromocao = "L" Then
                        dtResultado = New DataTable
                        oComando.CommandText = CommandCnvsql.SelectPrdprcpLinha()
                        With oComando.Parameters
                            .Clear()
                            .AddWithValue("@CODPROMOCAO", Trim(dtPromoProduto.Rows(iCont)("cd_prm")))
                            .AddWithValue("@CODLINHAPRODUTO", Trim(dtPromoProduto.Rows(iCont)("cd_prd")))
                        End With

                        bResult = _sqlAdapter.GenericReadSql(dtResultado, oComando, "PROMOPROD", Nothing, True)

                        If bResult AndAlso dtResultado.Rows.Count > 0 Then
                            oComando.CommandText = CommandCnvsql.UpdatePrdprcpLinha()

                        Else
                            oComando.CommandText = CommandCnvsql.InsertPrdprcpLinha

                        End If
                    Else

                        ' In this branch the key parameters are set before the command text is
                        ' assigned; the order does not matter because the command runs only at the
                        ' read below.
                        With oComando.Parameters
                            .Clear()
                            .AddWithValue("@CODPROMOCAO", Trim(dtPromoProduto.Rows(iCont)("cd_prm")))
                            .AddWithValue("@CODPRODUTO", Trim(dtPromoProduto.Rows(iCont)("cd_prd")))
                        End With

                        dtResultado = New DataTable
                        oComando.CommandText = CommandCnvsql.SelectPrdprcp()

                        bResult = _sqlAdapter.GenericReadSql(dtResultado, oComando, "PROMOPROD", Nothing, True)


                        If bResult AndAlso dtResultado.Rows.Count > 0 Then

                            oComando.CommandText = CommandCnvsql.UpdatePrdprcp

                        Else

                            oComando.CommandText = CommandCnvsql.InsertPrdprcp()
                        End If


                    End If


                    ' Parameters are not cleared here, so the key parameters added for the select
                    ' stay in the list and are reused by the insert or update.
                    With oComando.Parameters

                        ' For type F, pc_dsc is treated as the final price, and the discount
                        ' percentage is derived from it and vl_prcat.
                        If sTipoPromocao = "F" Then
                            ' Values above 10000 are not accepted as a final price; both the final
                            ' value and the discount are sent as zero.
                            If Val(dtPromoProduto.Rows(iCont).Item("pc_dsc")) > 10000 Then
                                .AddWithValue("@VLRFINAL", 0)
                                .AddWithValue("@NRODESCONTO", 0)
                            Else
                                .AddWithValue("@VLRFINAL", Convert.ToDecimal(dtPromoProduto.Rows(iCont).Item("pc_dsc")))

                                If Val(dtPromoProduto.Rows(iCont).Item("vl_prcat")) > 0 Then
                                    lVlrDesconto = 0

                                    ' Example: pc_dsc 80 and vl_prcat 100 give 100 * 80 / 100 =
                                    ' 80, then 100 - 80 = 20, so 80 is sent as the final value and
                                    ' 20 as the discount.
                                    lVlrDesconto = (100 * Convert.ToDecimal(dtPromoProduto.Rows(iCont).Item("pc_dsc"))) / Convert.ToDecimal(dtPromoProduto.Rows(iCont).Item("vl_prcat"))
                                    lVlrDesconto = 100 - lVlrDesconto

                                    .AddWithValue("@NRODESCONTO", lVlrDesconto)
                                Else
                                    .AddWithValue("@NRODESCONTO", 0)
                                End If
                            End If

                        Else

                            ' pc_dsc above 10000 is scaled down: 150000 becomes 150000 / 10000 =
                            ' 15. A value of 15 or less is sent unchanged.
                            If Val(dtPromoProduto.Rows(iCont).Item("pc_dsc")) > 10000 Then

                                .AddWithValue("@NRODESCONTO", Val(dtPromoProduto.Rows(iCont).Item("pc_dsc")) / 10000)
                            Else
                                .AddWithValue("@NRODESCONTO", Val(dtPromoProduto.Rows(iCont).Item("pc_dsc")))
                            End If

                            ' Both prices must be positive so the division cannot fail. Example:
                            ' vl_prcat 120 and vl_cpa 100 give 120 * 100 / 100 - 100 = 20, which
                            ' is sent as @VLRFINAL.
                            If Val(dtPromoProduto.Rows(iCont).Item("vl_prcat")) > 0 AndAlso Val(dtPromoProduto.Rows(iCont).Item("vl_cpa")) > 0 Then
                                lVlrDesconto = 0

                                lVlrDesconto = Val(dtPromoProduto.Rows(iCont).Item("vl_prcat")) * 100
                                lVlrDesconto = lVlrDesconto / Val(dtPromoProduto.Rows(iCont).Item("vl_cpa"))
                                lVlrDesconto = lVlrDesconto - 100

                                .AddWithValue("@VLRFINAL", lVlrDesconto)
                            Else
                                .AddWithValue("@VLRFINAL", 0)
                            End If

                        End If
                        .AddWithValue("@STATUSPRODUTO", Trim(dtPromoProduto.Rows(iCont)("st_reg")))
                        .AddWithValue("@DTAULTALTERACAO", drEmpresa("DTA_FATURAMENTO"))

                        ' Looks up the header again, this time with DataTable.Select, to decide
                        ' whether the buy/pay quantities apply; only the first match is used.
                        drCondicao = dtPromo.Select("cd_prm = '" & Trim(dtPromoProduto.Rows(iCont)("cd_prm")) & "'")

                        ' Only type Q promotions carry real quantities; every other type sends 0
                        ' for both.
                        If Not drCondicao Is Nothing AndAlso drCondicao.Count > 0 AndAlso drCondicao(0).Item("tp_tab") = "Q" Then

                            ' A blank buy quantity defaults to 1, and the pay quantity below
                            ' follows the same rule, so "buy blank, pay blank" becomes buy 1 pay
                            ' 1.
                            If dtPromoProduto.Rows(iCont).Item("qt_nives").ToString.Trim <> String.Empty Then
                                iQtdeCompre = dtPromoProduto.Rows(iCont)("qt_nives")
                            Else
                                iQtdeCompre = 1
                            End If

                            If dtPromoProduto.Rows(iCont).Item("cd_cpg").ToString.Trim <> String.Empty Then
                                iQtdePague = dtPromoProduto.Rows(iCont)("cd_cpg")
                            Else
                                iQtdePague = 1
                            End If

                            .AddWithValue("@QTDCOMPRE", iQtdeCompre)
                            .AddWithValue("@QTDPAGUE", iQtdePague)
                        Else

                            .AddWithValue("@QTDCOMPRE", 0)
                            .AddWithValue("@QTDPAGUE", 0)

                        End If

                    End With

                    ' The method's result becomes the result of this latest item write.
                    Promocao = _sqlAdapter.GenericExecSqlNonQuery(oComando, True, False, True, True)

                Catch ex As SqlException

                    Select Case ex.Number

                        Case -1
                            Mensagem("PRODUTO PROMOÇÃO -->" & vbCrLf & _
                                 "Cod_Promoção = " & Trim(dtPromoProduto.Rows(iCont)("cd_prm")) & vbCrLf & _
                                 "Cod_Produto = " & Trim(dtPromoProduto.Rows(iCont)("cd_prd")) & vbCrLf & _
                                 "Mensagem : " & vbCrLf & _sMsgQueda & vbCrLf, True)
                            iCont -= 1
                        Case 0, -2
                            If Not Conectar("PRODUTO PROMOCAO") Then Exit Function
                            iCont -= 1

                        ' Duplicate keys (2627) are ignored silently. Number 547 is SQL Server's
                        ' constraint-conflict error, which is reported here as a missing product
                        ' or promotion.
                        Case 2627
                        Case 547

                            Mensagem("PRODUTO PROMOÇÃO -->" & vbCrLf & _
                                         "Cod_Promoção = " & Trim(dtPromoProduto.Rows(iCont)("cd_prm")) & vbCrLf & _
                                         "Cod_Produto = " & Trim(dtPromoProduto.Rows(iCont)("cd_prd")) & vbCrLf & _
                                         "Mensagem : " & vbCrLf & "Produto ou Promoção Não Cadastrado." & vbCrLf, False)

                        Case Else


                            Mensagem("PRODUTO PROMOÇÃO -->" & vbCrLf & _
                                         "Cod_Promoção = " & Trim(dtPromoProduto.Rows(iCont)("cd_prm")) & vbCrLf & _
                                         "Cod_Produto = " & Trim(dtPromoProduto.Rows(iCont)("cd_prd")) & vbCrLf & _
                                         "Mensagem : " & vbCrLf & ex.Message & vbCrLf & _
                                         "Numero: " & ex.Number, False)
                    End Select
                Catch ex As Exception

                    Mensagem("PRODUTO PROMOÇÃO -->" & vbCrLf & _
                                 "Cod_Promoção = " & Trim(dtPromoProduto.Rows(iCont)("cd_prm")) & vbCrLf & _
                                 "Cod_Produto = " & Trim(dtPromoProduto.Rows(iCont)("cd_prd")) & vbCrLf & _
                                 "Mensagem : " & vbCrLf & ex.Message & vbCrLf, False)

                End Try

            Next

        Catch ex As Exception

            Mensagem("ERRO PROMOÇÃO -->" & vbCrLf & _
                           "Mensagem : " & vbCrLf & ex.Message & vbCrLf, False)
            Return False
        End Try

    End Function


    ''' <summary>
    ''' Copies supplier types from the tp_for table using the same select-then-insert-or-update
    ''' pattern and the same per-row error handling as Promocao. The return value is the result of
    ''' the last executed write.
    ''' </summary>
    Private Function Tipo_Fornecedor() As Boolean

        Dim dtTipoFor As DataTable
        Dim dtResultado As DataTable

        dtTipoFor = New DataTable

        Try
            dtTipoFor = New DataTable
            MostrarNatela("Tipo Fornecedor", 0, 0)
            ' The second argument is an empty filter string passed to BuscaTabdiv.
            dtTipoFor = ClassDbf.BuscaTabdiv("tp_for", String.Empty)

            For iCont As Integer = 0 To dtTipoFor.Rows.Count - 1
                ' Rows with a blank tp_tab are skipped entirely: they are neither shown as
                ' progress nor written.
                If Trim(dtTipoFor.Rows(iCont)("tp_tab")) <> String.Empty Then
                    MostrarNatela("Tipo Fornecedor", dtTipoFor.Rows.Count - 1, iCont)
                    Try
                        dtResultado = New DataTable
                        oComando.CommandText = CommandCnvsql.SelectTpfor()
                        With oComando.Parameters
                            .Clear()
                            .AddWithValue("@CODTIPOFABRICANTE", Trim(dtTipoFor.Rows(iCont)("tp_tab")))
                        End With

                        ' A failed read is treated the same as an empty result, so the row is
                        ' inserted.
                        If _sqlAdapter.GenericReadSql(dtResultado, oComando, "TIPOFABRICANTE", Nothing, True) AndAlso dtResultado.Rows.Count > 0 Then

                            oComando.CommandText = CommandCnvsql.UpdateTpfor

                        Else
                            oComando.CommandText = CommandCnvsql.InsertTpfor

                        End If

                        With oComando.Parameters
                            .Clear()
                            .AddWithValue("@CODTIPOFABRICANTE", Trim(dtTipoFor.Rows(iCont)("tp_tab")))
                            .AddWithValue("@DSCTIPOFABRICANTE", Trim(dtTipoFor.Rows(iCont)("ds_tab")))
                            .AddWithValue("@DTAULTALTERACAO", drEmpresa("DTA_FATURAMENTO"))
                        End With

                        ' Assigned only when a write runs; the value from the latest write is
                        ' returned.
                        Tipo_Fornecedor = _sqlAdapter.GenericExecSqlNonQuery(oComando, True, False, True, True)

                    Catch ex As SqlException

                        Select Case ex.Number

                            Case -1
                                Mensagem("TPFOR -->" & vbCrLf & _
                                     "Cod_Tipo_Fornecedor = " & Trim(dtTipoFor.Rows(iCont)("tp_tab")) & vbCrLf & _
                                     "Mensagem : " & vbCrLf & _sMsgQueda & vbCrLf, True)
                                iCont -= 1
                            Case 0, -2
                                If Not Conectar("TPFOR") Then Exit Function
                                iCont -= 1

                            Case 2627
                            Case Else
                                Mensagem("TPFOR -->" & vbCrLf & _
                                             "Cod_Tipo_Fornecedor = " & Trim(dtTipoFor.Rows(iCont)("tp_tab")) & vbCrLf & _
                                             "Mensagem : " & vbCrLf & ex.Message & vbCrLf & _
                                             "Numero: " & ex.Number, False)
                        End Select
                    Catch ex As Exception

                        Mensagem("TPFOR -->" & vbCrLf & _
                                     "Cod_Tipo_Fornecedor = " & Trim(dtTipoFor.Rows(iCont)("tp_tab")) & vbCrLf & _
                                     "Mensagem : " & vbCrLf & ex.Message & vbCrLf, False)

                    End Try
                End If
            Next
        Catch ex As Exception

            Mensagem("ERRO TPFOR -->" & vbCrLf & _
                           "Mensagem : " & vbCrLf & ex.Message & vbCrLf, False)
            Return False

        End Try
    End Function

    ''' <summary>
    ''' Copies book types from the cd_livro table using the same upsert pattern as Tipo_Fornecedor.
    ''' Unlike that method, rows with a blank tp_tab are not filtered out, and the SQL text comes
    ''' from Almevik.StringConexao instead of CommandCnvsql.
    ''' </summary>
    Private Function TipoLivro() As Boolean

        Dim dtTipoLivro As DataTable
        Dim dtResultado As DataTable

        Try

            MostrarNatela("Tipo Livro", 0, 0)
            dtTipoLivro = ClassDbf.BuscaTabdiv("cd_livro", String.Empty)
            oComando.CommandText = String.Empty
            For iCont As Integer = 0 To dtTipoLivro.Rows.Count - 1
                MostrarNatela("Tipo Livro", dtTipoLivro.Rows.Count - 1, iCont)
                Try
                    dtResultado = New DataTable
                    ' Parameters are cleared before both the read and the write, so no key
                    ' parameter from a previous row remains in the list.
                    oComando.CommandText = Almevik.StringConexao.SelectTipoLivro
                    With oComando.Parameters
                        .Clear()
                        .AddWithValue("@CODTIPOLIVRO", Trim(dtTipoLivro.Rows(iCont)("tp_tab")))
                    End With

                    If _sqlAdapter.GenericReadSql(dtResultado, oComando, "TipoLivro", Nothing, True) AndAlso dtResultado.Rows.Count > 0 Then

                        oComando.CommandText = Almevik.StringConexao.TipoLivroUpdate

                    Else
                        oComando.CommandText = Almevik.StringConexao.TipoLivroInsert

                    End If


                    With oComando.Parameters
                        .Clear()
                        .AddWithValue("@CODTIPOLIVRO", Trim(dtTipoLivro.Rows(iCont)("tp_tab")))
                        .AddWithValue("@DSCTIPOLIVRO", Trim(dtTipoLivro.Rows(iCont)("ds_tab")))
                        .AddWithValue("@DTAULTALTERACAO", drEmpresa("DTA_FATURAMENTO"))
                    End With

                    TipoLivro = _sqlAdapter.GenericExecSqlNonQuery(oComando, True, False, True, True)


                Catch ex As SqlException

                    Select Case ex.Number

                        Case -1
                            Mensagem("TIPO DE LIVRO -->" & vbCrLf & _
                                 "Cod_Tipo_Livro = " & Trim(dtTipoLivro.Rows(iCont)("tp_tab")) & vbCrLf & _
                                 "Mensagem : " & vbCrLf & _sMsgQueda & vbCrLf, True)
                            iCont -= 1

                        Case 0, -2
                            If Not Conectar("TIPO DE LIVRO") Then Exit Function
                            iCont -= 1

                        Case 2627
                        Case Else
                            Mensagem("TIPO DE LIVRO-->" & vbCrLf & _
                                         "Cod_Tipo_Livro = " & Trim(dtTipoLivro.Rows(iCont)("tp_tab")) & vbCrLf & _
                                         "Mensagem : " & vbCrLf & ex.Message & vbCrLf & _
                                         "Numero: " & ex.Number, False)
                    End Select
                Catch ex As Exception

                    Mensagem("TIPO DE LIVRO -->" & vbCrLf & _
                                 "Cod_Tipo_Livro = " & Trim(dtTipoLivro.Rows(iCont)("tp_tab")) & vbCrLf & _
                                 "Mensagem : " & vbCrLf & ex.Message & vbCrLf, False)
                End Try
            Next
        Catch ex As Exception

            Mensagem("ERRO TIPO DE LIVRO -->" & vbCrLf & _
                           "Mensagem : " & vbCrLf & ex.Message & vbCrLf, False)
            Return False
        End Try
    End Function

#End Region


End Class
