' Writes the sale item rows of table TB_ITENS into TB_ITENS_MOVIMENTACAO, after first creating the
' store and product rows those items use. TB_ITENS runs fixed steps in order: it inserts missing
' store codes into TB_EMPRESAS and reads the full store list. It then looks up EANs missing from
' TB_PRODUTO_BASICO through ClassDbf.PesquisaProduto and inserts them with one TB_PRODUTO_ESTOQUE
' row per store, and only then writes the movement rows. Item keys found once in TB_ITENS are
' copied by one INSERT ... SELECT; keys that repeat are read back and sent as insert-or-update
' blocks. Every step reuses the shared oComando, replacing its CommandText, and runs through
' _sqlAdapter.
Partial Public Class frmEnviar
    Inherits Form


#Region "Follow_Up_Venda"

    ''' <summary>
    ''' The return value comes from the last movement-table execution. That is the INSERT ... SELECT
    ''' result, replaced by the batch result when repeated keys exist. Results of the store and
    ''' product inserts are not kept, and any exception returns False after a message box.
    ''' </summary>
    Private Function TB_ITENS() As Boolean

        Dim oTable As New DataTable
        Dim oTablePro As New DataTable
        Dim oTableItem As New DataTable
        ' Holds every TB_EMPRESAS store code. It is read once, before the product loop, so that
        ' each new product gets one stock row per store, including stores added in the first step.
        Dim oTableLoja As New DataTable

        ' Collects the product and stock INSERTs of the whole EAN loop so they run as one command
        ' after it. It is also searched to avoid queueing the same product code twice.
        Dim sSql As String = String.Empty

        ' Set per EAN when the looked-up product row should be inserted under its CD_EANPR code.
        Dim bExist As Boolean = False

        Try

            oTable = New DataTable

            ' A scalar subquery with no matching row yields NULL, so IS NULL here means this
            ' item's store code has no TB_EMPRESAS row. Codes are trimmed before DISTINCT, so
            ' padded variants of one code give a single insert.
            oComando.CommandText = " SELECT  DISTINCT RTRIM(LTRIM(COD_LOJA)) AS COD_LOJA " & _
                                    " FROM TB_ITENS " & _
                                    " WHERE  (SELECT  COD_LOJA " & _
                                    " FROM TB_EMPRESAS " & _
                                    " WHERE  COD_LOJA = TB_ITENS.COD_LOJA) IS NULL"

            ' Runs only when the read succeeds and finds at least one missing store; otherwise
            ' TB_EMPRESAS is left unchanged.
            If _sqlAdapter.GenericReadSql(oTable, oComando, "Itens", Nothing, False) AndAlso oTable.Rows.Count > 0 Then
                ' Cleared so that the INSERTs below form one multi-statement batch instead of
                ' being appended to the SELECT text.
                oComando.CommandText = String.Empty
                For i As Integer = 0 To oTable.Rows.Count - 1
                    oComando.CommandText &= "INSERT INTO TB_EMPRESAS (  COD_LOJA  )" & _
                                            " VALUES ( '" & TextoSql(oTable.Rows(i)("COD_LOJA")) & "' )"
                Next

                ' One execution inserts every missing store. Only COD_LOJA is given, so the other
                ' TB_EMPRESAS columns take their defaults or NULL.
                _sqlAdapter.GenericExecSqlNonQuery(oComando, True, False, True, True)
            End If

            ' Read after the insert above, so the list already contains the stores just created.
            oComando.CommandText = "SELECT COD_LOJA FROM TB_EMPRESAS"
            _sqlAdapter.GenericReadSql(oTableLoja, oComando, "Loja", Nothing, True)

            ' A fresh table, so the EAN query does not add its rows to the store-code result.
            oTable = New DataTable


            ' Picks EANs whose trimmed value has no TB_PRODUTO_BASICO row with that code, using
            ' the same NULL-subquery test as the store query.
            oComando.CommandText = " SELECT  DISTINCT RTRIM(LTRIM(CD_EAN)) AS CD_EAN" & _
                                   " FROM TB_ITENS " & _
                                   " WHERE  (SELECT  COD_PRODUTO " & _
                                   " FROM TB_PRODUTO_BASICO " & _
                                   " WHERE  COD_PRODUTO = RTRIM(LTRIM(TB_ITENS.CD_EAN))) IS NULL"

            ' With no missing EAN the whole product step is skipped and sSql stays empty.
            If _sqlAdapter.GenericReadSql(oTable, oComando, "Itens", Nothing, False) AndAlso oTable.Rows.Count > 0 Then

                For i As Integer = 0 To oTable.Rows.Count - 1

                    oTablePro = New DataTable

                    ' Reset for each EAN so that a decision made for the previous EAN cannot carry
                    ' over.
                    bExist = False

                    ' Only the first returned row is used. Its CD_PRD and CD_EANPR fields decide
                    ' below which code, if any, is inserted.
                    oTablePro = ClassDbf.PesquisaProduto(oTable.Rows(i)("CD_EAN"), True)

                    If oTablePro.Rows.Count > 0 Then

                        ' When CD_PRD and CD_EANPR differ, the product is inserted under CD_EANPR,
                        ' not under the EAN taken from TB_ITENS. This happens only if that code is
                        ' neither stored nor already queued.
                        If Trim(oTablePro.Rows(0)("CD_PRD")) <> Trim(oTablePro.Rows(0)("CD_EANPR")) Then

                            ' This check sees rows already stored; inserts queued in sSql for
                            ' earlier EANs of this loop are checked in the condition below.
                            oComando.CommandText = " SELECT  COD_PRODUTO " & _
                                                   " FROM TB_PRODUTO_BASICO " & _
                                                   " WHERE  COD_PRODUTO = '" & TextoSql(Trim(oTablePro.Rows(0)("CD_EANPR"))) & "'"

                            oTableItem = New DataTable

                            ' If this read fails, bExist stays False. Because the lookup did
                            ' return a row, nothing is then queued for this EAN.
                            If _sqlAdapter.GenericReadSql(oTableItem, oComando, "ITEM", Nothing, True) Then

                                ' The searched text is exactly how the VALUES clauses below begin,
                                ' two spaces included, so it matches any queued product with this
                                ' code. Example: two EANs both give CD_EANPR 789. The first queues
                                ' "VALUES (  '789', " and the second finds that text and is
                                ' skipped.
                                If oTableItem.Rows.Count = 0 AndAlso Not sSql.Contains("VALUES (  '" & TextoSql(Trim(oTablePro.Rows(0)("CD_EANPR"))) & "', ") Then
                                    bExist = True
                                End If

                            End If

                        ElseIf Trim(oTablePro.Rows(0)("CD_PRD")) = Trim(oTablePro.Rows(0)("CD_EANPR")) Then
                            ' Equal codes are queued without the stored-or-queued check made in
                            ' the other branch.
                            bExist = True
                        End If

                    End If


                    ' There are three outcomes. The looked-up product is inserted, or a
                    ' placeholder is inserted when the lookup is empty. Nothing is inserted when
                    ' the lookup found a row but its CD_EANPR code is already stored or queued.
                    If bExist Then

                        ' The description fills both DSC_PRODUTO and DSC_TECNICO. The lowercase
                        ' column names still resolve, because DataRow lookup by name falls back to
                        ' a case-insensitive match.
                        sSql &= " INSERT INTO TB_PRODUTO_BASICO(  COD_PRODUTO,  DSC_PRODUTO, " & _
                                " DSC_TECNICO, " & _
                                " DTA_ULT_ALTERACAO, " & _
                                " FLAG_ARREDONDAMENTO, " & _
                                " FLAG_PROPRIO, " & vbNewLine & _
                                " DTA_INCLUSAO ) " & _
                                " VALUES (  '" & TextoSql(Trim(oTablePro.Rows(0)("cd_eanpr"))) & "', " & _
                                " '" & TextoSql(Trim(oTablePro.Rows(0)("ds_prd"))) & "', " & _
                                " '" & TextoSql(Trim(oTablePro.Rows(0)("ds_prd"))) & "', " & _
                                " GETDATE(), " & _
                                " 'N', " & _
                                " 'N', GETDATE()) "

                        ' Adds one TB_PRODUTO_ESTOQUE row per store in oTableLoja, all with the
                        ' same prices. Prices go in unquoted after a decimal comma is swapped for
                        ' a dot, e.g. a VL_CPA that prints as 12,50 is written as 12.50.
                        For j As Integer = 0 To oTableLoja.Rows.Count - 1

                            sSql &= " INSERT INTO TB_PRODUTO_ESTOQUE(  COD_PRODUTO,  COD_LOJA,  VALOR_COMPRA, " & _
                                    " VALOR_VENDA,  QTA_EMBALAGEM,  FLAG_KIT, " & _
                                    " STATUS_PRODUTO ) " & _
                                    " VALUES ( '" & TextoSql(Trim(oTablePro.Rows(0)("CD_EANPR"))) & "', '" & TextoSql(oTableLoja.Rows(j)("COD_LOJA")) & "', " & _
                                     "" & oTablePro.Rows(0)("VL_CPA").ToString.Replace(",", ".") & ", " & _
                                     "" & oTablePro.Rows(0)("VL_PRCAT").ToString.Replace(",", ".") & ", " & _
                                     "" & oTablePro.Rows(0)("PC_CNVCP").ToString.Replace(",", ".") & ", " & _
                                     "'N'," & _
                                     "'E') "
                        Next
                    ElseIf Not bExist AndAlso oTablePro.Rows.Count = 0 Then

                        ' Placeholder for an EAN the lookup does not know. The trimmed EAN from
                        ' TB_ITENS becomes the product code with a fixed description. Each store
                        ' gets prices 0, pack quantity 1 and status 'E'.
                        sSql &= " INSERT INTO TB_PRODUTO_BASICO(  COD_PRODUTO,  DSC_PRODUTO, " & vbNewLine & _
                                " DTA_INCLUSAO ) " & _
                                " VALUES (  '" & TextoSql(oTable.Rows(i)("CD_EAN")) & "', " & _
                                " 'PRODUTO NÃO ENCONTRADO', " & vbNewLine & _
                                " GETDATE()) "

                        For j As Integer = 0 To oTableLoja.Rows.Count - 1

                            sSql &= " INSERT INTO TB_PRODUTO_ESTOQUE(  COD_PRODUTO,  COD_LOJA,  VALOR_COMPRA, " & _
                                    " VALOR_VENDA,  QTA_EMBALAGEM, " & _
                                    " STATUS_PRODUTO) " & _
                                    " VALUES ( '" & TextoSql(oTable.Rows(i)("CD_EAN")) & "', " & _
                                    "'" & TextoSql(oTableLoja.Rows(j)("COD_LOJA")) & "', " & _
                                    "0, " & _
                                    "0, " & _
                                    "1, " & _
                                    "'E') "

                        Next
                    End If

                    ' Separates each EAN's statements and is appended even when nothing was queued
                    ' for that EAN.
                    sSql &= vbNewLine

                Next

                ' All queued product and stock INSERTs run here as one command, before any
                ' movement row is written.
                If sSql <> String.Empty Then
                    oComando.CommandText = sSql
                    _sqlAdapter.GenericExecSqlNonQuery(oComando, True, False, True, True)
                End If
            End If

            ' Copies each TB_ITENS row that meets three conditions: its key (store, sale date,
            ' sale number, EAN, ID_SEQFIS) has no 'V' movement yet, its sale number is not blank,
            ' and the key occurs exactly once in TB_ITENS. Flags are fixed to 'V' and 'S'.
            ' Repeating keys are left to the batch below, since a set-based INSERT would add such
            ' a key more than once.
            oComando.CommandText = " INSERT INTO TB_ITENS_MOVIMENTACAO(  COD_LOJA,  DTA_MOVIMENTACAO, " & _
                                   " NRO_MOVIMENTACAO, " & _
                                   " COD_PRODUTO, " & _
                                   " IDE_SEQFIS, " & _
                                   " FLG_MOVIMENTACAO, " & _
                                   " PER_DESC_1, " & _
                                   " PER_DESC_2, " & _
                                   " PER_DESC_3, " & _
                                   " QTD_PEDIDO, " & _
                                   " VLR_ITEM, " & _
                                   " COD_VENDEDOR, " & _
                                   " NRO_CRM, " & _
                                   " QTD_ESTOQUE, " & _
                                   " DSC_OPERACAO, " & _
                                   " COD_OCORRENCIA_ESTOQUE, " & _
                                   " QTD_ESTOQUE_ANTERIOR, " & _
                                   " VLR_LIQUIDO, " & _
                                   " VLR_DESC_1, " & _
                                   " VLR_DESC_2, " & _
                                   " VLR_DESC_3, " & _
                                   " VLR_DESC_TOTAL, " & _
                                   " VLR_DESC_CAIXA, " & _
                                   " NRO_CGCPF, " & _
                                   " FLG_PREMIO, " & _
                                   " FLG_OPERACAO)  " & _
                                   "(" & _
                                   "(SELECT  " & _
                                   " RTRIM(LTRIM(COD_LOJA)), " & _
                                   " DTA_HRA_VENDA, " & _
                                   " RTRIM(LTRIM(NRO_VENDA)), " & _
                                   " RTRIM(LTRIM(CD_EAN)), " & _
                                   " ID_SEQFIS, " & _
                                   " 'V', " & _
                                   " PC_DSC1, " & _
                                   " PC_DSC2, " & _
                                   " PC_DSC3, " & _
                                   " QTD_PEDIDO, " & _
                                   " VLR_ITEM, " & _
                                   " RTRIM(LTRIM(COD_VENDEDOR)), " & _
                                   " RTRIM(LTRIM(ID_CRM)), " & _
                                   " QT_EST, " & _
                                   " RTRIM(LTRIM(DS_MOVIMENTO)), " & _
                                   " CD_OCEST, " & _
                                   " QT_ESTANT, " & _
                                   " VL_LIQPRD, " & _
                                   " VL_DSC1, " & _
                                   " VL_DSC2, " & _
                                   " VL_DSC3, " & _
                                   " VL_DSCTV, " & _
                                   " VL_DSCCX, " & _
                                   " RTRIM(LTRIM(CGCPF_FOR)), " & _
                                   " RTRIM(LTRIM(ST_PREMIO)), " & _
                                   " 'S' " & _
                                   " FROM TB_ITENS I " & _
                                   " WHERE  " & _
                                   " (SELECT NRO_MOVIMENTACAO  " & _
                                   " FROM TB_ITENS_MOVIMENTACAO " & _
                                   " WHERE " & _
                                   " NRO_MOVIMENTACAO = RTRIM(LTRIM(I.NRO_VENDA))AND " & _
                                   " DTA_MOVIMENTACAO = I.DTA_HRA_VENDA AND " & _
                                   " COD_PRODUTO = RTRIM(LTRIM(I.CD_EAN)) AND  " & _
                                   " IDE_SEQFIS = I.ID_SEQFIS AND " & _
                                   " COD_LOJA = RTRIM(LTRIM(I.COD_LOJA)) AND " & _
                                   " FLG_MOVIMENTACAO = 'V') IS NULL AND  " & _
                                   " RTRIM(LTRIM(I.NRO_VENDA)) <> '' AND " & _
                                   " (SELECT COUNT(*)  " & _
                                   " FROM TB_ITENS " & _
                                   " WHERE " & _
                                   " NRO_VENDA = I.NRO_VENDA AND " & _
                                   " DTA_HRA_VENDA = I.DTA_HRA_VENDA AND " & _
                                   " CD_EAN = I.CD_EAN AND  " & _
                                   " ID_SEQFIS = I.ID_SEQFIS AND " & _
                                   " COD_LOJA = I.COD_LOJA ) = 1 )) "


            ' Sets the return value; it is overwritten further down only when repeated keys are
            ' found.
            TB_ITENS = _sqlAdapter.GenericExecSqlNonQuery(oComando, True, False, False, True)

            oTableItem = New DataTable
            ' Uses the same filter as the INSERT above but with COUNT > 1, so it returns rows of
            ' keys that repeat and still lack a 'V' movement. Columns are aliased to the names the
            ' loop reads, e.g. CD_EAN as COD_EAN.
            oComando.CommandText = " SELECT  " & _
                                   " RTRIM(LTRIM(COD_LOJA)) AS COD_LOJA, " & _
                                   " DTA_HRA_VENDA, " & _
                                   " RTRIM(LTRIM(NRO_VENDA)) AS NRO_VENDA , " & _
                                   " RTRIM(LTRIM(CD_EAN)) AS COD_EAN, " & _
                                   " ID_SEQFIS, " & _
                                   " 'V'AS FLG_MOVIMENTACAO, " & _
                                   " PC_DSC1, " & _
                                   " PC_DSC2, " & _
                                   " PC_DSC3, " & _
                                   " QTD_PEDIDO, " & _
                                   " VLR_ITEM, " & _
                                   " RTRIM(LTRIM(COD_VENDEDOR)) AS COD_VENDEDOR, " & _
                                   " RTRIM(LTRIM(ID_CRM)) AS ID_CRM, " & _
                                   " QT_EST, " & _
                                   " RTRIM(LTRIM(DS_MOVIMENTO)) AS DS_MOVIMENTACAO, " & _
                                   " CD_OCEST, " & _
                                   " QT_ESTANT, " & _
                                   " VL_LIQPRD, " & _
                                   " VL_DSC1, " & _
                                   " VL_DSC2, " & _
                                   " VL_DSC3, " & _
                                   " VL_DSCTV, " & _
                                   " VL_DSCCX, " & _
                                   " RTRIM(LTRIM(CGCPF_FOR)) AS CGCPF_FOR, " & _
                                   " RTRIM(LTRIM(ST_PREMIO)) AS ST_PREMIO, " & _
                                   " 'S' AS FLG_OPERACAO " & _
                                   " FROM TB_ITENS I " & _
                                   " WHERE  " & _
                                   " (SELECT NRO_MOVIMENTACAO  " & _
                                   " FROM TB_ITENS_MOVIMENTACAO " & _
                                   " WHERE " & _
                                   " NRO_MOVIMENTACAO = RTRIM(LTRIM(I.NRO_VENDA))AND " & _
                                   " DTA_MOVIMENTACAO = I.DTA_HRA_VENDA AND " & _
                                   " COD_PRODUTO = RTRIM(LTRIM(I.CD_EAN)) AND  " & _
                                   " IDE_SEQFIS = I.ID_SEQFIS AND " & _
                                   " COD_LOJA = RTRIM(LTRIM(I.COD_LOJA)) AND " & _
                                   " FLG_MOVIMENTACAO = 'V') IS NULL AND  " & _
                                   " RTRIM(LTRIM(I.NRO_VENDA)) <> '' AND " & _
                                   " (SELECT COUNT(*)  " & _
                                   " FROM TB_ITENS " & _
                                   " WHERE " & _
                                   " NRO_VENDA = I.NRO_VENDA AND " & _
                                   " DTA_HRA_VENDA = I.DTA_HRA_VENDA AND " & _
                                   " CD_EAN = I.CD_EAN AND  " & _
                                   " ID_SEQFIS = I.ID_SEQFIS AND " & _
                                   " COD_LOJA = I.COD_LOJA ) > 1 "
            ' No ORDER BY is given, so duplicate rows are applied in whatever order the server
            ' returns them.
            If _sqlAdapter.GenericReadSql(oTableItem, oComando, "ITENS", Nothing, True) AndAlso oTableItem.Rows.Count > 0 Then

                ' Cleared so that one block per row is appended into a single batch and executed
                ' together.
                oComando.CommandText = String.Empty

                ' Each block tests the table when it runs. The first row of a repeated key
                ' therefore inserts it and later rows with that key update it. Example: two rows
                ' of one key with VLR_ITEM 5 and 7, read in that order, leave one movement row
                ' with VLR_ITEM 7.
                For Each oitens As DataRow In oTableItem.Rows
                    ' Text values are sent as quoted strings; numeric columns are sent in invariant
                    ' format, or NULL, and SQL Server converts them to the column type. The IF test
                    ' matches on the five key columns and the 'V' movement flag.
                    oComando.CommandText &= " IF NOT EXISTS(SELECT NRO_VENDA FROM TB_ITENS_MOVIMENTACAO " & _
                                                              " WHERE " & _
                                                              " NRO_MOVIMENTACAO = '" & TextoSql(oitens.Item("NRO_VENDA")) & "' AND " & _
                                                              " DTA_MOVIMENTACAO = '" & oData.DToST(CDate(oitens.Item("DTA_HRA_VENDA")), False) & "' AND " & _
                                                              " COD_PRODUTO = '" & TextoSql(oitens.Item("COD_EAN")) & "' AND  " & _
                                                              " IDE_SEQFIS = '" & TextoSql(oitens.Item("ID_SEQFIS")) & "' AND " & _
                                                              " FLG_MOVIMENTACAO = 'V' AND " & _
                                                              " COD_LOJA = '" & TextoSql(oitens.Item("COD_LOJA")) & "') " & vbNewLine & _
                                                              " BEGIN " & vbNewLine & _
                                                              " INSERT INTO TB_ITENS_MOVIMENTACAO(  COD_LOJA,  DTA_MOVIMENTACAO, " & _
                                                               " NRO_MOVIMENTACAO, " & _
                                                               " COD_PRODUTO, " & _
                                                               " IDE_SEQFIS, " & _
                                                               " FLG_MOVIMENTACAO, " & _
                                                               " PER_DESC_1, " & _
                                                               " PER_DESC_2, " & _
                                                               " PER_DESC_3, " & _
                                                               " QTD_PEDIDO, " & _
                                                               " VLR_ITEM, " & _
                                                               " COD_VENDEDOR, " & _
                                                               " NRO_CRM, " & _
                                                               " QTD_ESTOQUE, " & _
                                                               " DSC_OPERACAO, " & _
                                                               " COD_OCORRENCIA_ESTOQUE, " & _
                                                               " QTD_ESTOQUE_ANTERIOR, " & _
                                                               " VLR_LIQUIDO, " & _
                                                               " VLR_DESC_1, " & _
                                                               " VLR_DESC_2, " & _
                                                               " VLR_DESC_3, " & _
                                                               " VLR_DESC_TOTAL, " & _
                                                               " VLR_DESC_CAIXA, " & _
                                                               " NRO_CGCPF, " & _
                                                               " FLG_PREMIO, " & _
                                                               " FLG_OPERACAO) " & _
                                                               " VALUES ( '" & TextoSql(oitens.Item("COD_LOJA")) & "', " & vbNewLine & _
                                                               "'" & oData.DToST(CDate(oitens.Item("DTA_HRA_VENDA")), False) & "', " & vbNewLine & _
                                                               "'" & TextoSql(oitens.Item("NRO_VENDA")) & "', " & vbNewLine & _
                                                               "'" & TextoSql(oitens.Item("COD_EAN")) & "', " & vbNewLine & _
                                                               "'" & TextoSql(oitens.Item("ID_SEQFIS")) & "', " & vbNewLine & _
                                                               "'" & TextoSql(oitens.Item("FLG_MOVIMENTACAO")) & "', " & vbNewLine & _
                                                               NumeroSql(oitens.Item("PC_DSC1")) & ", " & vbNewLine & _
                                                               NumeroSql(oitens.Item("PC_DSC2")) & ", " & vbNewLine & _
                                                               NumeroSql(oitens.Item("PC_DSC3")) & ", " & vbNewLine & _
                                                               NumeroSql(oitens.Item("QTD_PEDIDO")) & ", " & vbNewLine & _
                                                               NumeroSql(oitens.Item("VLR_ITEM")) & ", " & vbNewLine & _
                                                               "'" & TextoSql(oitens.Item("COD_VENDEDOR")) & "', " & vbNewLine & _
                                                               "'" & TextoSql(oitens.Item("ID_CRM")) & "', " & vbNewLine & _
                                                               NumeroSql(oitens.Item("QT_EST")) & ", " & vbNewLine & _
                                                               "'" & TextoSql(oitens.Item("DS_MOVIMENTACAO")) & "', " & vbNewLine & _
                                                               NumeroSql(oitens.Item("CD_OCEST")) & ", " & vbNewLine & _
                                                               NumeroSql(oitens.Item("QT_ESTANT")) & ", " & vbNewLine & _
                                                               NumeroSql(oitens.Item("VL_LIQPRD")) & ", " & vbNewLine & _
                                                               NumeroSql(oitens.Item("VL_DSC1")) & ", " & vbNewLine & _
                                                               NumeroSql(oitens.Item("VL_DSC2")) & ", " & vbNewLine & _
                                                               NumeroSql(oitens.Item("VL_DSC3")) & ", " & vbNewLine & _
                                                               NumeroSql(oitens.Item("VL_DSCTV")) & ", " & vbNewLine & _
                                                               NumeroSql(oitens.Item("VL_DSCCX")) & ", " & vbNewLine & _
                                                               "'" & TextoSql(oitens.Item("CGCPF_FOR")) & "', " & vbNewLine & _
                                                               "'" & TextoSql(oitens.Item("ST_PREMIO")) & "', " & vbNewLine & _
                                                               "'" & TextoSql(oitens.Item("FLG_OPERACAO")) & "') " & vbNewLine

                    ' Closes the insert branch; the ELSE branch updates the existing movement row
                    ' instead.
                    oComando.CommandText &= " END " & vbNewLine & _
                                            " ELSE " & vbNewLine & _
                                            " BEGIN " & vbNewLine

                    ' Sets every non-key column to the same values the INSERT would use. The WHERE
                    ' repeats the key test of the IF, so the update hits the row that test found.
                    oComando.CommandText &= " UPDATE TB_ITENS_MOVIMENTACAO SET " & _
                                            " PER_DESC_1 = " & NumeroSql(oitens.Item("PC_DSC1")) & ", " & vbNewLine & _
                                            " PER_DESC_2 = " & NumeroSql(oitens.Item("PC_DSC2")) & ", " & vbNewLine & _
                                            " PER_DESC_3 = " & NumeroSql(oitens.Item("PC_DSC3")) & ", " & vbNewLine & _
                                            " QTD_PEDIDO = " & NumeroSql(oitens.Item("QTD_PEDIDO")) & ", " & vbNewLine & _
                                            " VLR_ITEM = " & NumeroSql(oitens.Item("VLR_ITEM")) & ", " & vbNewLine & _
                                            " COD_VENDEDOR = '" & TextoSql(oitens.Item("COD_VENDEDOR")) & "', " & vbNewLine & _
                                            " NRO_CRM = '" & TextoSql(oitens.Item("ID_CRM")) & "', " & vbNewLine & _
                                            " QTD_ESTOQUE = " & NumeroSql(oitens.Item("QT_EST")) & ", " & vbNewLine & _
                                            " DSC_OPERACAO = '" & TextoSql(oitens.Item("DS_MOVIMENTACAO")) & "', " & vbNewLine & _
                                            " COD_OCORRENCIA_ESTOQUE = " & NumeroSql(oitens.Item("CD_OCEST")) & ", " & vbNewLine & _
                                            " QTD_ESTOQUE_ANTERIOR = " & NumeroSql(oitens.Item("QT_ESTANT")) & ", " & vbNewLine & _
                                            " VLR_LIQUIDO = " & NumeroSql(oitens.Item("VL_LIQPRD")) & ", " & vbNewLine & _
                                            " VLR_DESC_1 = " & NumeroSql(oitens.Item("VL_DSC1")) & ", " & vbNewLine & _
                                            " VLR_DESC_2 = " & NumeroSql(oitens.Item("VL_DSC2")) & ", " & vbNewLine & _
                                            " VLR_DESC_3 = " & NumeroSql(oitens.Item("VL_DSC3")) & ", " & vbNewLine & _
                                            " VLR_DESC_TOTAL = " & NumeroSql(oitens.Item("VL_DSCTV")) & ", " & vbNewLine & _
                                            " VLR_DESC_CAIXA = " & NumeroSql(oitens.Item("VL_DSCCX")) & ", " & vbNewLine & _
                                            " NRO_CGCPF = '" & TextoSql(oitens.Item("CGCPF_FOR")) & "', " & vbNewLine & _
                                            " FLG_PREMIO = '" & TextoSql(oitens.Item("ST_PREMIO")) & "', " & vbNewLine & _
                                            " FLG_OPERACAO = '" & TextoSql(oitens.Item("FLG_OPERACAO")) & "' " & vbNewLine & _
                                            " WHERE " & _
                                            " NRO_MOVIMENTACAO = '" & TextoSql(oitens.Item("NRO_VENDA")) & "' AND " & _
                                            " DTA_MOVIMENTACAO = '" & oData.DToST(CDate(oitens.Item("DTA_HRA_VENDA")), False) & "' AND " & _
                                            " COD_PRODUTO = '" & TextoSql(oitens.Item("COD_EAN")) & "' AND  " & _
                                            " IDE_SEQFIS = '" & TextoSql(oitens.Item("ID_SEQFIS")) & "' AND " & _
                                            " FLG_MOVIMENTACAO = 'V' AND " & _
                                            " COD_LOJA = '" & TextoSql(oitens.Item("COD_LOJA")) & "' " & vbNewLine


                    ' Each row's block ends here with no separator; the next block's IF follows
                    ' right after END.
                    oComando.CommandText &= " END "

                Next

                ' Replaces the earlier return value with the result of this batch.
                TB_ITENS = _sqlAdapter.GenericExecSqlNonQuery(oComando, True, False, False, True)

            End If


        Catch ex As Exception

            ' A failure at any step, including the product lookup or a CDate conversion, lands
            ' here. The remaining steps are skipped and the method returns False.
            TB_ITENS = False

            ' Passing the form as owner keeps the message in front of it.
            MessageBox.Show(Me, ex.Message, "Erro Itens", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Function

    ''' <summary>
    ''' Turns a value into the text of a quoted SQL literal, with the caller adding the quotes.
    ''' Nothing and DBNull give an empty string, so they are stored as '' rather than NULL. Each
    ''' single quote is doubled, e.g. D'AGUA becomes D''AGUA.
    ''' </summary>
    Private Shared Function TextoSql(ByVal valor As Object) As String
        If valor Is Nothing OrElse IsDBNull(valor) Then Return String.Empty
        ' CStr converts numbers and dates using the current culture.
        Return CStr(valor).Replace("'", "''")
    End Function

    ''' <summary>
    ''' Formats a numeric value for SQL: NULL for Nothing or DBNull, otherwise a quoted literal in
    ''' invariant culture.
    ''' </summary>
    Private Shared Function NumeroSql(ByVal valor As Object) As String
        ' Unlike TextoSql, a missing value stays NULL in both the INSERT and the UPDATE.
        If valor Is Nothing OrElse IsDBNull(valor) Then Return "NULL"
        ' Invariant culture keeps the dot as decimal separator, e.g. the decimal 1234.5 becomes
        ' '1234.5' even where the machine culture writes 1234,5.
        Return "'" & Convert.ToString(valor, System.Globalization.CultureInfo.InvariantCulture).Replace("'", "''") & "'"
    End Function
#End Region

End Class
