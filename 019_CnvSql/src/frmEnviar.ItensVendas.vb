' Copies sales, sale items, financial titles and store-transfer items from staging tables into
' their destination tables through a shared command object (oComando) and adapter (_sqlAdapter),
' setting oComando.CommandText before each call. Every copy is an INSERT ... SELECT that skips
' source rows already matched in the target by a correlated subquery that yields NULL when no
' match exists, so running a method again adds only rows not yet copied. Before copying, the sale
' and sale-item methods first create any missing store rows in TB_EMPRESAS. The sale-item method
' also creates missing products and per-store stock rows, batching the generated SQL. Each method
' reports success as a Boolean and shows any exception in a message box instead of propagating it.
Imports System.Text
Partial Public Class frmEnviar
    Inherits Form

    ''' <summary>
    ''' Copies sale items into TB_ITENS_MOVIMENTACAO after making sure every store and product they
    ''' reference exists. The steps run in a fixed order: missing stores are inserted, the full
    ''' store list is read, missing products get product and per-store stock rows in batches, and
    ''' only then are the item rows copied. Returns False if the last product batch fails or any
    ''' exception is raised.
    ''' </summary>
    Private Function TB_ITENS_VENDAS() As Boolean
        Dim tbEmpresa As New DataTable
        Dim tbProduto As New DataTable
        Dim tbItem As New DataTable
        Dim tbLoja As New DataTable
        ' Decides, per product, whether the looked-up data is used to write the product and its
        ' stock; it is reset to False for every product.
        Dim Acao As Boolean = False
        ' Accumulates the generated product and stock SQL across loop iterations; it is sent every
        ' 100 products and once more at the end, and replaced with a new builder only after a
        ' successful send.
        Dim str As New Text.StringBuilder
        Try
            tbEmpresa = New DataTable
            ' Finds store codes used by sale items that have no TB_EMPRESAS row. The scalar
            ' subquery must return at most one row per store, or SQL Server raises an error that
            ' ends up in the Catch.
            oComando.CommandText = " SELECT " &
                                   " DISTINCT COD_LOJA " &
                                   " FROM TB_ITENS_VENDAS " &
                                   " WHERE " &
                                   " (SELECT " &
                                   " COD_LOJA " &
                                   " FROM TB_EMPRESAS " &
                                   " WHERE " &
                                   " COD_LOJA = TB_ITENS_VENDAS.COD_LOJA) IS NULL"

            ' Nothing is inserted when the read fails or finds no missing store.
            If _sqlAdapter.GenericReadSql(tbEmpresa, oComando, "Itens", Nothing, False) AndAlso tbEmpresa.Rows.Count > 0 Then
                oComando.CommandText = String.Empty
                ' Builds one command holding an INSERT per missing store, with single quotes
                ' doubled so a code like O'B becomes 'O''B' inside the literal.
                For x = 0 To tbEmpresa.Rows.Count - 1
                    oComando.CommandText &= "INSERT INTO TB_EMPRESAS ( " &
                                            " COD_LOJA " &
                                            " ) VALUES ( '" & tbEmpresa.Rows(x)("COD_LOJA").ToString.Replace("'", "''") & "' )"
                Next
                ' The outcome of this insert is not checked; the method continues to the product
                ' step regardless.
                _sqlAdapter.GenericExecSqlNonQuery(oComando, True, False, True, True)
            End If

            ' Read after the store inserts, so the per-store stock rows built below also cover
            ' stores that were just added.
            oComando.CommandText = "SELECT COD_LOJA FROM TB_EMPRESAS"
            _sqlAdapter.GenericReadSql(tbLoja, oComando, "Loja", Nothing, True)

            tbEmpresa = New DataTable
            ' Selects each product code, with its description, that is used by sale items but
            ' absent from TB_PRODUTO_BASICO. Because DISTINCT covers both columns, one code with
            ' two descriptions gives two rows; the generated IF EXISTS and IF NOT EXISTS guards
            ' keep that from inserting the product twice.
            oComando.CommandText = " SELECT " &
                                   " DISTINCT COD_PRODUTO, " &
                                   " DSC_PRODUTO " &
                                   " FROM TB_ITENS_VENDAS " &
                                   " WHERE " &
                                   " (SELECT " &
                                   " COD_PRODUTO " &
                                   " FROM TB_PRODUTO_BASICO " &
                                   " WHERE " &
                                   " COD_PRODUTO = TB_ITENS_VENDAS.COD_PRODUTO) IS NULL"

            ' Nothing is generated when the read fails or finds no missing product, and the item
            ' copy at the end still runs.
            If _sqlAdapter.GenericReadSql(tbEmpresa, oComando, "Itens", Nothing, False) AndAlso tbEmpresa.Rows.Count > 0 Then
                For x = 0 To tbEmpresa.Rows.Count - 1
                    tbProduto = New DataTable
                    Acao = False
                    ' Only row 0 of the lookup result is used, and an empty result sends the
                    ' product down the fallback branch further below.
                    tbProduto = ClassDbf.PesquisaProduto(CStr(tbEmpresa.Rows(x)("COD_PRODUTO")), True)


                    ' When a row is found, CD_PRD and CD_EANPR are compared after trimming to
                    ' choose whether the product is written under CD_EANPR.
                    If tbProduto.Rows.Count > 0 Then ''tbProduto.Rows.Count>0 = ean antigo
                        ' Codes differ: the product is written under CD_EANPR only if that code is
                        ' not yet in TB_PRODUTO_BASICO. Otherwise Acao stays False and nothing at
                        ' all is appended for this item.
                        If Trim(tbProduto.Rows(0)("CD_PRD")) <> Trim(tbProduto.Rows(0)("CD_EANPR")) Then
                            'somente trocou o codigo do produto
                            oComando.CommandText = " SELECT " &
                                                   " COD_PRODUTO " &
                                                   " FROM TB_PRODUTO_BASICO " &
                                                   " WHERE " &
                                                   " COD_PRODUTO = '" & Trim(tbProduto.Rows(0)("CD_EANPR")).Replace("'", "''") & "'"
                            tbItem = New DataTable
                            ' Acao becomes True only when the read succeeds and finds no row; a
                            ' failed read leaves it False.
                            If _sqlAdapter.GenericReadSql(tbItem, oComando, "ITEM", Nothing, True) AndAlso tbItem.Rows.Count = 0 Then
                                Acao = True
                            End If
                        ElseIf Trim(tbProduto.Rows(0)("CD_PRD")) = Trim(tbProduto.Rows(0)("CD_EANPR")) Then
                            ' Codes match, so no existence check is made here; the generated IF
                            ' EXISTS decides between update and insert.
                            Acao = True
                        End If
                    End If

                    If Acao = True Then
                        ' Generates an upsert keyed on CD_EANPR that updates the description when
                        ' the product exists and inserts it otherwise. Descriptions have their
                        ' quotes removed rather than doubled, so a name like A'B is stored as AB.
                        str.Append(" IF EXISTS( SELECT COD_PRODUTO FROM TB_PRODUTO_BASICO WHERE COD_PRODUTO = '" & Trim(tbProduto.Rows(0)("cd_eanpr")).Replace("'", "''") & "' )" & vbCrLf &
                                    " BEGIN " & vbCrLf &
                                    "        UPDATE TB_PRODUTO_BASICO SET " & vbCrLf &
                                    "           DSC_PRODUTO = '" & Trim(tbProduto.Rows(0)("DS_PRD")).ToString.Replace("'", "") & "'" & vbCrLf &
                                    "        WHERE " & vbCrLf &
                                    "        COD_PRODUTO = '" & Trim(tbProduto.Rows(0)("cd_eanpr")).Replace("'", "''") & "' " & vbCrLf &
                                    " END " & vbCrLf &
                                    " ELSE " & vbCrLf &
                                    " BEGIN " & vbCrLf)

                        ' Insert half of the upsert, inside the ELSE BEGIN opened above; the same
                        ' description fills both DSC_PRODUTO and DSC_TECNICO, and both dates come
                        ' from the server clock.
                        str.Append(" INSERT INTO TB_PRODUTO_BASICO( " & vbCrLf &
                                   " COD_PRODUTO, " & vbCrLf &
                                   " DSC_PRODUTO, " & vbCrLf &
                                   " DSC_TECNICO, " & vbCrLf &
                                   " DTA_ULT_ALTERACAO, " & vbCrLf &
                                   " FLAG_ARREDONDAMENTO, " & vbCrLf &
                                   " FLAG_PROPRIO, " & vbCrLf &
                                   " DTA_INCLUSAO ) " & vbCrLf &
                                   " VALUES ( " & vbCrLf &
                                   " '" & Trim(tbProduto.Rows(0)("cd_eanpr")).Replace("'", "''") & "', " & vbCrLf &
                                   " '" & Trim(tbProduto.Rows(0)("ds_prd")).ToString.Replace("'", "") & "', " & vbCrLf &
                                   " '" & Trim(tbProduto.Rows(0)("ds_prd")).ToString.Replace("'", "") & "', " & vbCrLf &
                                   " GETDATE(), " & vbCrLf &
                                   " 'N', " & vbCrLf &
                                   " 'N', " & vbCrLf &
                                   " GETDATE()) " & vbCrLf)
                        ' Closes the ELSE block; every IF/BEGIN/END must stay balanced or the
                        ' whole batch fails to parse.
                        str.Append(" END " & vbCrLf)

                        ' One stock upsert per store read into tbLoja; with 3 stores and 100
                        ' products this adds 300 IF blocks to the batch.
                        For a = 0 To tbLoja.Rows.Count - 1

                            ' Prices are written as bare numeric literals, with commas turned into
                            ' dots so a value formatted as 12,50 becomes 12.50 in the SQL.
                            str.Append(" IF EXISTS( SELECT COD_PRODUTO FROM TB_PRODUTO_ESTOQUE WHERE " &
                                        " COD_PRODUTO = '" & Trim(tbProduto.Rows(0)("cd_eanpr")).Replace("'", "''") & "' AND " &
                                        " COD_LOJA = '" & tbLoja.Rows(a)("COD_LOJA").ToString.Replace("'", "''") & "' )" & vbCrLf &
                                        " BEGIN " & vbCrLf &
                                        "           UPDATE TB_PRODUTO_ESTOQUE SET " & vbCrLf &
                                        "              VALOR_COMPRA = " & tbProduto.Rows(0)("VL_CPA").ToString.Replace(",", ".") & ", " & vbCrLf &
                                        "              VALOR_VENDA = " & tbProduto.Rows(0)("VL_PRCAT").ToString.Replace(",", ".") & " " & vbCrLf &
                                        "           WHERE " & vbCrLf &
                                        "           COD_PRODUTO = '" & Trim(tbProduto.Rows(0)("CD_EANPR")).Replace("'", "''") & "' AND " & vbCrLf &
                                        "           COD_LOJA = '" & tbLoja.Rows(a)("COD_LOJA").ToString.Replace("'", "''") & "' " & vbCrLf &
                                        " END " & vbCrLf &
                                        " ELSE " & vbCrLf &
                                        " BEGIN " & vbCrLf)

                            ' New stock rows get STATUS_PRODUTO 'E' and FLAG_KIT 'N', and take
                            ' QTA_EMBALAGEM from PC_CNVCP.
                            str.Append(" INSERT INTO TB_PRODUTO_ESTOQUE( " & vbCrLf &
                                       " COD_PRODUTO, " & vbCrLf &
                                       " COD_LOJA, " & vbCrLf &
                                       " VALOR_COMPRA, " & vbCrLf &
                                       " VALOR_VENDA,  STATUS_PRODUTO,  FLAG_KIT, " & vbCrLf &
                                       " QTA_EMBALAGEM) " & vbCrLf &
                                       " VALUES ( " & vbCrLf &
                                       "'" & Trim(tbProduto.Rows(0)("CD_EANPR")).Replace("'", "''") & "', " & vbCrLf &
                                       "'" & tbLoja.Rows(a)("COD_LOJA").ToString.Replace("'", "''") & "', " & vbCrLf &
                                       "" & tbProduto.Rows(0)("VL_CPA").ToString.Replace(",", ".") & ", " & vbCrLf &
                                       "" & tbProduto.Rows(0)("VL_PRCAT").ToString.Replace(",", ".") & ", " & vbCrLf &
                                       "'E'," &
                                       "'N'," &
                                       "" & tbProduto.Rows(0)("PC_CNVCP").ToString.Replace(",", ".") & ") " & vbCrLf)
                            str.Append(" END " & vbCrLf)
                        Next
                    ElseIf Acao = False AndAlso tbProduto.Rows.Count = 0 Then

                        ' Fallback when the lookup returned no row: the product is created from
                        ' the sale item's own code and description, and only if it does not exist
                        ' yet.
                        str.Append(" IF NOT EXISTS( SELECT COD_PRODUTO FROM TB_PRODUTO_BASICO WHERE COD_PRODUTO = '" & tbEmpresa.Rows(x)("COD_PRODUTO").ToString.Replace("'", "''") & "' )" & vbCrLf &
                                    " BEGIN " & vbCrLf)

                        ' Minimal product record with just code, description and inclusion date.
                        str.Append(" INSERT INTO TB_PRODUTO_BASICO( " & vbCrLf &
                                   " COD_PRODUTO, " & vbCrLf &
                                   " DSC_PRODUTO, " & vbCrLf &
                                   " DTA_INCLUSAO ) " & vbCrLf &
                                   " VALUES ( " & vbCrLf &
                                   " '" & tbEmpresa.Rows(x)("COD_PRODUTO").ToString.Replace("'", "''") & "', " & vbCrLf &
                                   " '" & tbEmpresa.Rows(x)("DSC_PRODUTO").ToString.Replace("'", "") & "', " & vbCrLf &
                                   " GETDATE() ) " & vbCrLf)
                        str.Append(" END " & vbCrLf)

                        ' Stock rows for a fallback product are only created where missing for
                        ' each store and never updated, unlike in the found-product branch.
                        For a = 0 To tbLoja.Rows.Count - 1
                            str.Append(" IF NOT EXISTS( SELECT COD_PRODUTO FROM TB_PRODUTO_ESTOQUE WHERE " &
                                    " COD_PRODUTO = '" & tbEmpresa.Rows(x)("COD_PRODUTO").ToString.Replace("'", "''") & "' AND " &
                                    " COD_LOJA = '" & tbLoja.Rows(a)("COD_LOJA").ToString.Replace("'", "''") & "' )" & vbCrLf &
                                    " BEGIN " & vbCrLf)

                            ' Purchase and sale prices start at 0, status at 'E' and packaging
                            ' quantity at 1.
                            str.Append(" INSERT INTO TB_PRODUTO_ESTOQUE( " &
                                      " COD_PRODUTO, " &
                                      " COD_LOJA, " &
                                      " VALOR_COMPRA, " &
                                      " VALOR_VENDA, " &
                                      " STATUS_PRODUTO, " &
                                      " QTA_EMBALAGEM) " &
                                      " VALUES ( '" & tbEmpresa.Rows(x)("COD_PRODUTO").ToString.Replace("'", "''") & "', " &
                                      "'" & tbLoja.Rows(a)("COD_LOJA").ToString.Replace("'", "''") & "', " &
                                      "0, " & vbCrLf &
                                      "0, " & vbCrLf &
                                      "'E'," &
                                      "1) ")
                            str.Append(" END " & vbCrLf)

                        Next
                    End If

                    ' Every 100th product (x = 100, 200, ...) updates the progress text and sends
                    ' the batch. With 250 products the label reads Enviando 100 De 249, then
                    ' Enviando 200 De 249, and the last 49 products go out after the loop.
                    If x <> 0 AndAlso x Mod 100 = 0 Then
                        oMsg.lblMSG.Text = "Enviando " & x & " De " & CInt(tbEmpresa.Rows.Count - 1)
                        ' Repaints the label and message form immediately while the loop is still
                        ' running.
                        oMsg.lblMSG.Refresh()
                        oMsg.Refresh()

                        If str.ToString <> String.Empty Then
                            oComando.CommandText = str.ToString
                            ' If the send fails, the builder is kept, so those statements are sent
                            ' again together with the next batch.
                            If _sqlAdapter.GenericExecSqlNonQuery(oComando, True, False, False, True) Then
                                str = New Text.StringBuilder
                                oMsg.lblMSG.Text = "Verificando TB_ITENS_VENDAS"
                                oMsg.lblMSG.Refresh()
                                oMsg.Refresh()
                            End If
                        End If
                    End If
                Next
                ' Sends whatever remains after the loop; a failure here stops the method before
                ' the item copy.
                If str.ToString <> String.Empty Then
                    oComando.CommandText = str.ToString
                    If Not _sqlAdapter.GenericExecSqlNonQuery(oComando, True, False, False, True) Then
                        TB_ITENS_VENDAS = False
                        Exit Function
                    End If
                End If
            End If


            ' Copies sale items into movements, mapping NRO_VENDA, DTA_HRA_VENDA and NS_ITEM to
            ' NRO_MOVIMENTACAO, DTA_MOVIMENTACAO and IDE_SEQFIS, and ID_MARQ to IDE_MAQUINA.
            ' VLR_ITEM fills both VLR_ITEM and VLR_PMU, and every row gets FLG_MOVIMENTACAO 'V'
            ' and FLG_OPERACAO 'S'. An item is skipped when a movement already matches it on
            ' number, date, store, product and sequence.
            oComando.CommandText = " INSERT INTO TB_ITENS_MOVIMENTACAO( " &
                                   " NRO_MOVIMENTACAO, " &
                                   " DTA_MOVIMENTACAO, " &
                                   " COD_LOJA, " &
                                   " IDE_SEQFIS, " &
                                   " COD_VENDEDOR, " &
                                   " COD_PRODUTO, " &
                                   " DSC_PRODUTO, " &
                                   " NRO_CRM, " &
                                   " VLR_DESC_CAIXA, " &
                                   " VLR_DESC_1, " &
                                   " VLR_DESC_2, " &
                                   " VLR_DESC_3, " &
                                   " QTD_PEDIDO, " &
                                   " VLR_ITEM, " &
                                   " IDE_MAQUINA, " &
                                   " STS_ITEM_MOVIMENTACAO, " &
                                    " DIA_DURACAO, " &
                                   " DTA_DURACAO, " &
                                   " VLR_PMU, " &
                                   " FLG_MOVIMENTACAO, " &
                                   " FLG_OPERACAO) " &
                                    " (" &
                                   "(SELECT  " &
                                   " NRO_VENDA, " &
                                   " DTA_HRA_VENDA, " &
                                   " COD_LOJA, " &
                                   " NS_ITEM, " &
                                   " COD_VENDEDOR, " &
                                   " COD_PRODUTO, " &
                                   " DSC_PRODUTO, " &
                                   " FLAG_CRM, " &
                                   " VLR_DESC_CAIXA, " &
                                   " VLR_DESC_1, " &
                                   " VLR_DESC_2, " &
                                   " VLR_DESC_3, " &
                                   " QTD_PEDIDO, " &
                                   " VLR_ITEM, " &
                                   " ID_MARQ, " &
                                   " STATUS_ITEM_VENDA, " &
                                     " DURACAO_PRODUTO, " &
                                   " DTA_DURACAO, " &
                                   " VLR_ITEM, " &
                                   " 'V', " &
                                   " 'S' " &
                                   " FROM TB_ITENS_VENDAS " &
                                   " WHERE " &
                                   " ( SELECT NRO_MOVIMENTACAO " &
                                    " FROM TB_ITENS_MOVIMENTACAO " &
                                    " WHERE " &
                                    " NRO_MOVIMENTACAO = TB_ITENS_VENDAS.NRO_VENDA AND " &
                                    " DTA_MOVIMENTACAO = TB_ITENS_VENDAS.DTA_HRA_VENDA AND " &
                                    " COD_LOJA = TB_ITENS_VENDAS.COD_LOJA AND " &
                                    " COD_PRODUTO = TB_ITENS_VENDAS.COD_PRODUTO AND " &
                                    " IDE_SEQFIS = TB_ITENS_VENDAS.NS_ITEM) IS NULL)) "
            ' The return value reflects only this final insert. Failures of the store batch
            ' above do not change it.
            TB_ITENS_VENDAS = _sqlAdapter.GenericExecSqlNonQuery(oComando, True, False, False, True)


        Catch ex As Exception
            ' Any exception in the steps above yields False and is shown in a modal message box
            ' owned by this form.
            TB_ITENS_VENDAS = False
            MessageBox.Show(Me, ex.Message, "Erro TB_ITENS_VENDAS", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function
    ''' <summary>
    ''' Copies titles from TB_TITULO into TB_TITULO_FINANCEIRO with a single INSERT ... SELECT,
    ''' skipping titles already present.
    ''' </summary>
    Private Function TB_TITULO() As Boolean ''TB_TITULO_FINANCEIRO
        Try
            ' DTA_GERACAO_TITULO fills both DTA_TITULO_FINANCEIRO and DTA_EMISSAO, COD_CLIENTE
            ' becomes COD_RELACIONADO and COD_LOJA_GERACAO becomes COD_LOJA. Every new row gets
            ' FLG_TITULO_FINANCEIRO 'C' and NRO_PARCELA_ATUAL 1. A title is skipped when a
            ' financial title already matches it on number, date, store, due date and client.
            TB_TITULO = False
            ''TITULO
            oComando.CommandText = " INSERT INTO TB_TITULO_FINANCEIRO( " &
                                   " NRO_TITULO_FINANCEIRO, " &
                                   " DTA_TITULO_FINANCEIRO, " &
                                   " DTA_EMISSAO, " &
                                   " DTA_VENCIMENTO, " &
                                   " DTA_PAGAMENTO, " &
                                   " VLR_TITULO, " &
                                   " COD_RELACIONADO, " &
                                   " VLR_PAGAMENTO, " &
                                   " VLR_ENCARGOS, " &
                                   " VLR_ACRESCIMO, " &
                                   " VLR_DESCONTO, " &
                                   " DSC_OBSERVACAO, " &
                                   " COD_ESTADO_TITULO, " &
                                   " COD_LOJA, " &
                                   " STS_TITULO_FINANCEIRO, " &
                                   " NRO_TITULO_GERADO, " &
                                   " VLR_JUROS, " &
                                   " COD_CAIXA, " &
                                   " FLG_TITULO_FINANCEIRO, " &
                                   " NRO_PARCELA_ATUAL) " &
                                   " (( SELECT  " &
                                   " NRO_TITULO, " &
                                   " DTA_GERACAO_TITULO, " &
                                   " DTA_GERACAO_TITULO, " &
                                   " DTA_VENCIMENTO, " &
                                   " DTA_PAGAMENTO, " &
                                   " VALOR_TOTAL, " &
                                   " COD_CLIENTE, " &
                                   " VALOR_PAGAMENTO, " &
                                   " VALOR_ENCARGOS, " &
                                   " VALOR_ACRESCIMO, " &
                                   " VALOR_DESCONTO, " &
                                   " OBSERVACAO, " &
                                   " COD_ESTADO_TITULO, " &
                                   " COD_LOJA_GERACAO, " &
                                   " STATUS_TITULO, " &
                                   " NRO_TITULO_GERADO, " &
                                   " VALOR_JUROS, " &
                                   " COD_CAIXA, " &
                                   " 'C', " &
                                   " 1 " &
                                   " FROM TB_TITULO " &
                                   " WHERE " &
                                   " (SELECT NRO_TITULO_FINANCEIRO FROM TB_TITULO_FINANCEIRO WHERE " &
                                   " NRO_TITULO_FINANCEIRO = TB_TITULO.NRO_TITULO AND " &
                                   " DTA_TITULO_FINANCEIRO = TB_TITULO.DTA_GERACAO_TITULO AND  " &
                                   " COD_LOJA = TB_TITULO.COD_LOJA_GERACAO AND " &
                                   " DTA_VENCIMENTO = TB_TITULO.DTA_VENCIMENTO AND " &
                                   " COD_RELACIONADO = TB_TITULO.COD_CLIENTE) IS NULL" &
                                   ")) " & vbCrLf
            ' CInt of a Boolean gives -1 for True and 0 for False, so comparing with 0 turns the
            ' adapter's result back into True or False.
            TB_TITULO = CInt(_sqlAdapter.GenericExecSqlNonQuery(oComando, True, False, True, True)) <> 0

        Catch ex As Exception
            TB_TITULO = False
            MessageBox.Show(Me, ex.Message, "Erro TB_TITULO", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function
    ''' <summary>
    ''' Copies store-transfer product lines into TB_ITENS_MOVIMENTACAO with FLG_MOVIMENTACAO 'T',
    ''' skipping lines already copied.
    ''' </summary>
    Private Function TB_TRANSLOJA_PRODUTO() As Boolean
        Try

            ' ROW_NUMBER fills IDE_SEQFIS with 1, 2, 3 ... within each NRO_TRANSLOJA, counting
            ' only rows that pass the WHERE. For a transfer with 3 lines of which 2 were already
            ' copied, the remaining line gets 1. Because the numbering orders by the partition
            ' column itself, the server decides which line gets which number. VLR_VENDA is stored
            ' as VLR_ITEM.
            oComando.CommandText = " INSERT INTO TB_ITENS_MOVIMENTACAO( " &
                                   " NRO_MOVIMENTACAO, " &
                                   " COD_PRODUTO, " &
                                   " QTD_ATENDIDO, " &
                                   " QTD_PEDIDO, " &
                                   " QTD_RECEBIDO, " &
                                   " VLR_COMPRA, " &
                                   " VLR_PMU, " &
                                   " VLR_ITEM, " &
                                   " FLG_MOVIMENTACAO, " &
                                   " IDE_SEQFIS) " &
                                   "(" &
                                   "(SELECT " &
                                   " NRO_TRANSLOJA, " &
                                   " COD_PRODUTO, " &
                                   " QTE_ATENDIDO, " &
                                   " QTE_PEDIDO, " &
                                   " QTE_RECEBIDO, " &
                                   " VLR_COMPRA, " &
                                   " VLR_PMU, " &
                                   " VLR_VENDA, " &
                                   " 'T', " &
                                   " ROW_NUMBER() OVER (PARTITION BY NRO_TRANSLOJA ORDER BY NRO_TRANSLOJA) AS SEQ " &
                                   " FROM TB_TRANSLOJA_PRODUTO " &
                                   " WHERE  " &
                                   " (SELECT NRO_MOVIMENTACAO FROM TB_ITENS_MOVIMENTACAO  " &
                                   " WHERE " &
                                   " NRO_MOVIMENTACAO = TB_TRANSLOJA_PRODUTO.NRO_TRANSLOJA AND " &
                                   " COD_PRODUTO = TB_TRANSLOJA_PRODUTO.COD_PRODUTO AND  " &
                                   " QTE_PEDIDO = TB_TRANSLOJA_PRODUTO.QTE_PEDIDO AND " &
                                   " VLR_VENDA = TB_TRANSLOJA_PRODUTO.VLR_VENDA) IS NULL)) "
            ' The result of this single insert is the method's return value.
            TB_TRANSLOJA_PRODUTO = _sqlAdapter.GenericExecSqlNonQuery(oComando, True, False, False, True)

        Catch ex As Exception
            ' Any exception returns False after its message is shown to the user.
            TB_TRANSLOJA_PRODUTO = False
            MessageBox.Show(Me, ex.Message, "Erro TB_TRANSLOJA_PRODUTO", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try
    End Function
    ''' <summary>
    ''' Copies sale headers into TB_VENDAS and TB_DADOS_VENDAS, first adding any store codes from
    ''' TB_VENDA that are missing in TB_EMPRESAS, the same way the sale-item copy does.
    ''' </summary>
    Private Function TB_VENDA() As Boolean
        Dim tbEmpresa As New DataTable
        Try
            tbEmpresa = New DataTable
            oComando.CommandText = " SELECT " &
                                   " DISTINCT COD_LOJA " &
                                   " FROM TB_VENDA " &
                                   " WHERE " &
                                   " (SELECT " &
                                   " COD_LOJA " &
                                   " FROM TB_EMPRESAS " &
                                   " WHERE " &
                                   " COD_LOJA = TB_VENDA.COD_LOJA) IS NULL"

            ' Store rows are inserted only when the read succeeds and finds missing codes.
            If _sqlAdapter.GenericReadSql(tbEmpresa, oComando, "Itens", Nothing, False) AndAlso tbEmpresa.Rows.Count > 0 Then
                oComando.CommandText = String.Empty
                For x = 0 To tbEmpresa.Rows.Count - 1
                    oComando.CommandText &= "INSERT INTO TB_EMPRESAS ( " &
                                            " COD_LOJA " &
                                            " ) VALUES ( '" & tbEmpresa.Rows(x)("COD_LOJA").ToString.Replace("'", "''") & "' )"
                Next
                ' The insert's outcome is not checked, so the sale copy runs either way.
                _sqlAdapter.GenericExecSqlNonQuery(oComando, True, False, True, True)
            End If

            ' Sales are matched on number, date-time and store; PER_DSC_CAIXA is set to 0 for each
            ' new row.
            oComando.CommandText = " INSERT INTO TB_VENDAS( " &
                                   " NRO_VENDA, " &
                                   " DTA_HRA_VENDA, " &
                                   " COD_LOJA, " &
                                   " COD_CAIXA, " &
                                   " STS_VENDA, " &
                                   " FLG_COMISSAO, " &
                                   " COO, " &
                                   " CCF, " &
                                   " PER_FATURA, " &
                                   " PER_DSC_CAIXA, " &
                                   " VLR_VENDA) " &
                                   " (" &
                                   "(SELECT  " &
                                   " NRO_VENDA, " &
                                   " DTA_HRA_VENDA, " &
                                   " COD_LOJA, " &
                                   " COD_CAIXA, " &
                                   " STATUS_VENDA, " &
                                   " FLAG_COMISSAO, " &
                                   " COO, " &
                                   " CCF, " &
                                   " PERC_FATURA, " &
                                   " 0, " &
                                   " VLR_VENDA " &
                                   " FROM TB_VENDA WHERE" &
                                   " (SELECT NRO_VENDA FROM TB_VENDAS " &
                                   " WHERE " &
                                   " NRO_VENDA = TB_VENDA.NRO_VENDA AND" &
                                   " DTA_HRA_VENDA = TB_VENDA.DTA_HRA_VENDA AND" &
                                   " COD_LOJA = TB_VENDA.COD_LOJA) IS NULL" &
                                   ")) " & vbCrLf


            ' Appended to the same command, so both inserts run in one call. The TB_DADOS_VENDAS
            ' check also requires FLG_DADOS_VENDAS 'I', so rows with another flag for the same
            ' sale do not prevent the insert.
            oComando.CommandText &= " INSERT INTO TB_DADOS_VENDAS( " &
                               " NRO_VENDA, " &
                               " DTA_HRA_VENDA, " &
                               " COD_LOJA, " &
                               " FLG_DADOS_VENDAS, " &
                               " COD_CLIENTE, " &
                               " COD_CONSUMIDOR, " &
                               " STS_VENDA " &
                               ") " &
                               " (" &
                               "(SELECT  " &
                               " NRO_VENDA, " &
                               " DTA_HRA_VENDA, " &
                               " COD_LOJA, " &
                               " 'I', " &
                               " COD_CLIENTE, " &
                               " COD_CONSUMIDOR, " &
                               " STATUS_VENDA " &
                               " FROM TB_VENDA " &
                               " WHERE " &
                               " (SELECT NRO_VENDA FROM TB_DADOS_VENDAS " &
                               " WHERE " &
                               "  NRO_VENDA = TB_VENDA.NRO_VENDA AND " &
                               " DTA_HRA_VENDA = TB_VENDA.DTA_HRA_VENDA AND " &
                               " COD_LOJA = TB_VENDA.COD_LOJA AND " &
                               " FLG_DADOS_VENDAS = 'I') IS NULL" &
                               ")) " & vbCrLf

            ' A single result covers both inserts together.
            TB_VENDA = _sqlAdapter.GenericExecSqlNonQuery(oComando, True, False, False, True)

        Catch ex As Exception
            TB_VENDA = False
            MessageBox.Show(Me, ex.Message, "Erro TB_VENDA", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try
    End Function
End Class
