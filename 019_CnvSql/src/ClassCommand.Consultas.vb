' Builds SQL Server command text as strings, and each Shared function returns its text for the
' caller to run; nothing here opens a connection or runs a query. Arguments are joined into the
' text as quoted literals, and EscapeQuotes is applied only to product codes, bank names and
' observation text. Sales figures in Linha and the three-argument Produto come from TB_VENDAS
' joined to TB_ITENS_MOVIMENTACAO over a half-open date range. The record-based builders take
' structures from ClassEstrutura. Builders that use Try either return String.Empty or rethrow with
' the method name at the start of the message, so callers must check for empty text or catch.
Imports CnvSql.ClassEstrutura

Partial Public Class ClassCommand
    ''' <summary>
    ''' Returns one row per product line among active stock rows of the store, with quantity and net
    ''' value sold from sDtInicio up to, but not including, sDtFinal. To cover a whole last day, the
    ''' caller passes the day after it. Products with a NULL or empty line code fall into one group
    ''' with code '' and description 'INDETERMINADA'.
    ''' </summary>
    Public Shared Function Linha(sLoja As String, sDtInicio As String, sDtFinal As String) As String
        Dim sSql As String

        sSql = " SELECT " & vbCrLf
        sSql += " ISNULL(PB.COD_LINHA_PRODUTO,'') AS COD_LINHA_PRODUTO, " & vbCrLf
        sSql += " ISNULL(LP.DSC_LINHA_PRODUTO,'INDETERMINADA') AS DSC_LINHA_PRODUTO, " & vbCrLf
        ' Correlated sum over sale items of the row's line. Only items with movement flag 'V'
        ' count, from sales whose status is not 'C' and whose STS_DEVOLUCAO is NULL or empty. The
        ' outer ISNULL turns a line with no matching sales into 0 instead of NULL.
        sSql += " ISNULL((SELECT SUM(QTD_PEDIDO)  " & vbCrLf
        sSql += " " & vbTab & vbTab & "FROM TB_VENDAS V  " & vbCrLf
        ' Items are matched to sales on timestamp, store and sale number. The WHERE tests columns
        ' of I, so sales without an item row drop out and this outer join behaves as an inner
        ' join.
        sSql += " " & vbTab & vbTab & "LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO I ON " & vbCrLf
        sSql += " " & vbTab & vbTab & "I.DTA_MOVIMENTACAO = V.DTA_HRA_VENDA AND " & vbCrLf
        sSql += " " & vbTab & vbTab & "I.COD_LOJA = V.COD_LOJA AND " & vbCrLf
        sSql += " " & vbTab & vbTab & "I.NRO_MOVIMENTACAO = V.NRO_VENDA " & vbCrLf
        sSql += " " & vbTab & vbTab & "WHERE  " & vbCrLf
        ' Start date is inclusive and end date exclusive. Both go into the text as plain string
        ' literals, so their format must be one SQL Server converts to the column's date type.
        sSql += " " & vbTab & vbTab & "I.DTA_MOVIMENTACAO >= '" & sDtInicio & "' AND  " & vbCrLf
        sSql += " " & vbTab & vbTab & "I.DTA_MOVIMENTACAO < '" & sDtFinal & "' AND  " & vbCrLf
        sSql += " " & vbTab & vbTab & "I.FLG_MOVIMENTACAO = 'V' AND  " & vbCrLf
        sSql += " " & vbTab & vbTab & "I.COD_LOJA = '" & sLoja & "' AND  " & vbCrLf
        sSql += " " & vbTab & vbTab & "V.STS_VENDA <> 'C' AND " & vbCrLf
        sSql += " " & vbTab & vbTab & "(V.STS_DEVOLUCAO IS NULL OR V.STS_DEVOLUCAO = '') AND " & vbCrLf
        ' Links items to the group's line through the product table. Both sides are wrapped in
        ' ISNULL(...,''), so a NULL line code and '' count as the same line.
        sSql += " " & vbTab & vbTab & "I.COD_PRODUTO IN (SELECT COD_PRODUTO  " & vbCrLf
        sSql += " " & StrDup(5, vbTab) & "    FROM TB_PRODUTO_BASICO  " & vbCrLf
        sSql += " " & StrDup(6, vbTab) & "WHERE  " & vbCrLf
        sSql += " " & StrDup(6, vbTab) & "ISNULL(COD_LINHA_PRODUTO,'') = ISNULL(PB.COD_LINHA_PRODUTO,''))),0) AS QTD_VENDIDO, " & vbCrLf
        ' Same filters as QTD_VENDIDO but summing VLR_LIQUIDO. A change to the conditions of one
        ' subquery must be copied to the other, or quantity and value would count different sales.
        sSql += " ISNULL((SELECT SUM(VLR_LIQUIDO)  " & vbCrLf
        sSql += " " & vbTab & vbTab & "FROM TB_VENDAS V  " & vbCrLf
        sSql += " " & vbTab & vbTab & "LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO I ON " & vbCrLf
        sSql += " " & vbTab & vbTab & "I.DTA_MOVIMENTACAO = V.DTA_HRA_VENDA AND " & vbCrLf
        sSql += " " & vbTab & vbTab & "I.COD_LOJA = V.COD_LOJA AND " & vbCrLf
        sSql += " " & vbTab & vbTab & "I.NRO_MOVIMENTACAO = V.NRO_VENDA " & vbCrLf
        sSql += " " & vbTab & vbTab & "WHERE  " & vbCrLf
        sSql += " " & vbTab & vbTab & "I.DTA_MOVIMENTACAO >= '" & sDtInicio & "' AND  " & vbCrLf
        sSql += " " & vbTab & vbTab & "I.DTA_MOVIMENTACAO < '" & sDtFinal & "' AND  " & vbCrLf
        sSql += " " & vbTab & vbTab & "I.FLG_MOVIMENTACAO = 'V' AND  " & vbCrLf
        sSql += " " & vbTab & vbTab & "I.COD_LOJA = '" & sLoja & "' AND  " & vbCrLf
        sSql += " " & vbTab & vbTab & "(V.STS_DEVOLUCAO IS NULL OR V.STS_DEVOLUCAO = '') AND " & vbCrLf
        sSql += " " & vbTab & vbTab & "V.STS_VENDA <> 'C' AND " & vbCrLf
        sSql += " " & vbTab & vbTab & "I.COD_PRODUTO IN (SELECT COD_PRODUTO  " & vbCrLf
        sSql += " " & StrDup(5, vbTab) & "      FROM TB_PRODUTO_BASICO  " & vbCrLf
        sSql += " " & StrDup(6, vbTab) & "  WHERE  " & vbCrLf
        sSql += " " & StrDup(6, vbTab) & "  ISNULL(COD_LINHA_PRODUTO,'') = ISNULL(PB.COD_LINHA_PRODUTO,''))),0) AS VLR_VENDIDO " & vbCrLf
        ' Base rows are products joined to their stock row and to their line description. The
        ' WHERE on PE keeps only products with an 'A' status row in this store, so this outer join
        ' also acts as an inner join.
        sSql += " FROM TB_PRODUTO_BASICO PB " & vbCrLf
        sSql += " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE PE ON " & vbCrLf
        sSql += " PE.COD_PRODUTO = PB.COD_PRODUTO " & vbCrLf
        sSql += " LEFT OUTER JOIN TB_LINHA_PRODUTO LP ON " & vbCrLf
        sSql += " LP.COD_LINHA_PRODUTO = PB.COD_LINHA_PRODUTO " & vbCrLf
        sSql += " WHERE " & vbCrLf
        sSql += " PE.STATUS_PRODUTO = 'A' AND " & vbCrLf
        sSql += " PE.COD_LOJA = '" & sLoja & "' " & vbCrLf
        ' Grouping uses the same ISNULL expressions as the SELECT, so the subqueries, which depend
        ' only on the line code, give one value per group. For example, two products with a NULL
        ' line and one with '' form a single group with code ''.
        sSql += " GROUP BY ISNULL(PB.COD_LINHA_PRODUTO,''), ISNULL(LP.DSC_LINHA_PRODUTO,'INDETERMINADA') " & vbCrLf
        sSql += " ORDER BY ISNULL(LP.DSC_LINHA_PRODUTO,'INDETERMINADA') " & vbCrLf

        Return sSql

    End Function
    ''' <summary>
    ''' Returns the non-null, non-empty COD_INTERNO of every TB_FABRICANTE row whose type is 'O'.
    ''' </summary>
    Public Shared Function Medico() As String

        Dim sSql As String

        sSql = " SELECT " &
       " COD_INTERNO " &
       " FROM TB_FABRICANTE " &
       " WHERE " &
       " COD_TIPO_FABRICANTE = 'O' AND " &
       " COD_INTERNO <> '' AND " &
       " COD_INTERNO IS NOT NULL"

        Return sSql

    End Function
    ''' <summary>
    ''' Returns the next inventory number for a store, computed as the highest stored number plus
    ''' one, or 1 when the store has none (ISNULL gives 0, then +1). GETDATE() returns the database
    ''' server's current time with it.
    ''' </summary>
    Public Shared Function NroInventario(sCodLoja As String) As String

        Dim sCmdSql As String

        Try

            sCmdSql = " SELECT" & vbCrLf
            ' NRO_INVENTARIO is cast to INT before MAX, so numbers compare numerically ('10' above
            ' '9'). The query fails when run if a stored value cannot convert.
            sCmdSql += " (ISNULL(MAX(CAST(NRO_INVENTARIO AS INT)),0)+1) AS NRO_INVENTARIO, " & vbCrLf
            sCmdSql += " GETDATE() AS DATA " & vbCrLf
            sCmdSql += " FROM TB_INVENTARIO (NOLOCK) " & vbCrLf
            sCmdSql += " WHERE" & vbCrLf
            sCmdSql += " COD_LOJA = '" & sCodLoja & "' "

        Catch ex As Exception
            ' Any exception during building yields an empty string, so callers must check for
            ' String.Empty before executing.
            sCmdSql = String.Empty
        End Try

        Return sCmdSql

    End Function
    ''' <summary>
    ''' Returns the batch number of one item movement, identified by product, movement number,
    ''' store, fiscal sequence and day.
    ''' </summary>
    Public Shared Function PegaLote(sCodProduto As String, sNroMovimentaca As String, sCodloja As String, iDeseqfis As Integer, sDtMovimentacao As String) As String

        Dim sCmdSql As String

        Try

            sCmdSql = " SELECT " & vbCrLf
            sCmdSql += " NRO_LOTE " &
                       " FROM TB_ITENS_MOVIMENTACAO (NOLOCK) " & vbCrLf
            ' The day is compared as CONVERT style 112 (yyyymmdd) against the first 8 characters
            ' of sDtMovimentacao. The argument must therefore start with the date in that form and
            ' be at least 8 characters long. If it is shorter, Substring throws and the Catch
            ' returns an empty string.
            sCmdSql += " WHERE " &
                       " COD_PRODUTO = '" & sCodProduto & "' AND " & vbCrLf &
                       " NRO_MOVIMENTACAO = '" & sNroMovimentaca & "' AND " & vbCrLf &
                       " COD_LOJA = '" & sCodloja & "' AND " & vbCrLf &
                       " IDE_SEQFIS = " & iDeseqfis & " AND " &
                       " CONVERT(VARCHAR,DTA_MOVIMENTACAO,112) = '" & sDtMovimentacao.Substring(0, 8) & "'"

        Catch ex As Exception
            sCmdSql = String.Empty
        End Try

        Return sCmdSql

    End Function
    ''' <summary>
    ''' Returns the highest numeric financial title number for a service flag, or 0 when there is
    ''' none. Rows whose number ISNUMERIC rejects are skipped, and the rest are converted to BIGINT
    ''' so that, for example, '100' ranks above '99'.
    ''' </summary>
    Public Shared Function PegaTitulo(sFlgServico As String) As String

        Dim sCmdSql As String

        Try

            sCmdSql = " SELECT ISNULL(MAX(CONVERT(BIGINT,NRO_TITULO_FINANCEIRO)), 0) AS NRO_TITULO_FINANCEIRO " &
                      " FROM TB_TITULO_FINANCEIRO (NOLOCK) " &
                      " WHERE " &
                      " FLG_SERVICO = '" & sFlgServico & "' AND " &
                      " ISNUMERIC(NRO_TITULO_FINANCEIRO) = 1"

        Catch ex As Exception
            sCmdSql = String.Empty
        End Try

        Return sCmdSql

    End Function
    ''' <summary>
    ''' Lists the products that have a stock row in the store with status 'A' or NULL, each with one
    ''' alternative code for that store and product, or '' when there is none.
    ''' </summary>
    Public Shared Function Produto(sCodLoja As String) As String

        Dim sSql As String

        ' The alternative code subquery uses TOP 1 with no ORDER BY. When several codes exist for
        ' the same store and product, which one is returned is not fixed.
        sSql = " SELECT " & vbCrLf &
       " PB.COD_PRODUTO, " & vbCrLf &
       " PB.DSC_PRODUTO, " & vbCrLf &
       " ISNULL((SELECT TOP 1 COD_ALTERNATIVO FROM TB_CODIGO_ALTERNATIVO  " & vbCrLf &
       StrDup(9, vbTab) & " WHERE  " & vbCrLf &
       StrDup(9, vbTab) & " COD_LOJA = PE.COD_LOJA AND  " & vbCrLf &
       StrDup(9, vbTab) & " COD_PRODUTO = PE.COD_PRODUTO),'') AS COD_ALTERNATIVO " & vbCrLf &
       " FROM TB_PRODUTO_BASICO PB " & vbCrLf &
       " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE PE ON " & vbCrLf &
       " PE.COD_PRODUTO = PB.COD_PRODUTO  " & vbCrLf &
       " WHERE  " & vbCrLf &
       " PE.COD_LOJA = '" & sCodLoja & "' AND " & vbCrLf &
       " (PE.STATUS_PRODUTO IS NULL OR PE.STATUS_PRODUTO ='A') " & vbCrLf

        Return sSql

    End Function
    ''' <summary>
    ''' Returns one row per product stocked in the store, with quantity and net value sold in the
    ''' half-open date range. Rows are ordered by line and then by quantity sold, descending, so
    ''' each line's best sellers come first. Unlike Linha, product status is not filtered here.
    ''' </summary>
    Public Shared Function Produto(sLoja As String, sDtInicio As String, sDtFinal As String) As String

        Dim sSql As String

        ' The subqueries correlate on the row's store and product instead of a line. The store is
        ' fixed to sLoja only through the outer WHERE on PE.COD_LOJA. Returned sales, cancelled
        ' sales and non-'V' movements are excluded as in Linha, and ISNULL turns no sales into 0.
        sSql = " SELECT " & vbCrLf &
            " COD_LOJA, " & vbCrLf &
            " ISNULL(COD_LINHA_PRODUTO,'') AS COD_LINHA_PRODUTO, " & vbCrLf &
            " PE.COD_PRODUTO, " & vbCrLf &
            " ISNULL((SELECT SUM(QTD_PEDIDO) " &
            " FROM TB_VENDAS V  " & vbCrLf &
            " LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO I ON  " & vbCrLf &
            " I.DTA_MOVIMENTACAO = V.DTA_HRA_VENDA AND  " & vbCrLf &
            " I.COD_LOJA = V.COD_LOJA AND  " & vbCrLf &
            " I.NRO_MOVIMENTACAO = V.NRO_VENDA  " & vbCrLf &
            " WHERE " &
            " V.COD_LOJA = PE.COD_LOJA AND " &
            " (V.STS_DEVOLUCAO IS NULL OR V.STS_DEVOLUCAO = '') AND " &
            " I.COD_PRODUTO = PE.COD_PRODUTO AND " &
            " I.FLG_MOVIMENTACAO = 'V' AND " &
            " I.DTA_MOVIMENTACAO >= '" & sDtInicio & "' AND " &
            " I.DTA_MOVIMENTACAO < '" & sDtFinal & "' AND " &
            " V.STS_VENDA <> 'C'),0) AS QTD_VENDIDO, " & vbCrLf &
            " ISNULL((SELECT SUM(VLR_LIQUIDO) " &
            " FROM TB_VENDAS V  " & vbCrLf &
            " LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO I ON  " & vbCrLf &
            " I.DTA_MOVIMENTACAO = V.DTA_HRA_VENDA AND  " & vbCrLf &
            " I.COD_LOJA = V.COD_LOJA AND  " & vbCrLf &
            " I.NRO_MOVIMENTACAO = V.NRO_VENDA  " & vbCrLf &
            " WHERE " &
            " V.COD_LOJA = PE.COD_LOJA AND " &
            " (V.STS_DEVOLUCAO IS NULL OR V.STS_DEVOLUCAO = '') AND " &
            " I.COD_PRODUTO = PE.COD_PRODUTO AND " &
            " I.FLG_MOVIMENTACAO = 'V' AND " &
            " I.DTA_MOVIMENTACAO >= '" & sDtInicio & "' AND " &
            " I.DTA_MOVIMENTACAO < '" & sDtFinal & "' AND " &
            " V.STS_VENDA <> 'C'),0) AS VLR_VENDIDO " & vbCrLf &
            " FROM TB_PRODUTO_BASICO PB " & vbCrLf &
            " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE PE ON " & vbCrLf &
            " PE.COD_PRODUTO = PB.COD_PRODUTO " & vbCrLf &
            " WHERE " & vbCrLf &
            " PE.COD_LOJA = '" & sLoja & "' " & vbCrLf &
            " GROUP BY COD_LOJA,COD_LINHA_PRODUTO, PE.COD_PRODUTO " & vbCrLf &
            " ORDER BY COD_LINHA_PRODUTO ASC , QTD_VENDIDO DESC " & vbCrLf

        Return sSql

    End Function
    ''' <summary>
    ''' Maps product and stock columns of one store to short lowercase column names. Some of them
    ''' are constants ('', 0, '0', '1'), so the result always has the same column set. cd_prd,
    ''' cd_eanpr and cd_endpr all carry COD_PRODUTO.
    ''' </summary>
    Public Shared Function ProdSql(sLoja As String) As String

        Dim sSql As String

        ' The fragments have no leading spaces, so the vbCrLf at the end of each one is what
        ' separates tokens. Removing one would join words, for example "cd_linpr" followed by
        ' "FROM" becoming cd_linprFROM.
        sSql = "SELECT" & vbCrLf &
                "PB.COD_PRODUTO AS cd_prd," & vbCrLf &
                "PB.COD_PRODUTO AS cd_eanpr," & vbCrLf &
                "PB.DSC_PRODUTO AS ds_prd," & vbCrLf &
                "PE.STATUS_PRODUTO AS st_reg," & vbCrLf &
                "ISNULL(PE.VALOR_COMPRA,0) AS vl_cpa," & vbCrLf &
                "PB.COD_UNIDADE AS cd_unva," & vbCrLf &
                "ISNULL(PE.VALOR_VENDA,0) AS vl_prcat," & vbCrLf &
                "PB.COD_PRODUTO AS cd_endpr," & vbCrLf &
                "'' AS cd_sittrib," & vbCrLf &
                "'' AS cd_clasfis," & vbCrLf &
                "0 AS gr_fis," & vbCrLf &
                "ISNULL(PE.QTA_ESTOQUE,0) AS qt_est," & vbCrLf &
                "ISNULL(PE.QTA_PENDENTE,0) AS qt_pend," & vbCrLf &
                "PE.VALOR_IPI AS vl_ipi," & vbCrLf &
                "'' AS cd_secao," & vbCrLf &
                "'0' AS cd_orig," & vbCrLf &
                "ISNULL(PE.VALOR_PMU,0) AS vl_pmu," & vbCrLf &
                "'1' AS pc_cnvcp," & vbCrLf &
                "'' AS id_kit," & vbCrLf &
                "'' AS cd_mva," & vbCrLf &
                "PE.QTA_DEMANDA_CALCULADA AS qt_demc," & vbCrLf &
                "PE.QTA_DEMANDA_INFORMADA AS qt_demf," & vbCrLf &
                "PE.CURVA_ABCQ AS cl_abcq," & vbCrLf &
                "PE.CURVA_ABCV AS cl_abcv," & vbCrLf &
                "PE.CURVA_RANKQ AS cl_rankq," & vbCrLf &
                "PE.CURVA_RANKV AS cl_rankv," & vbCrLf &
                "PE.QTA_EMBALAGEM AS pc_mark," & vbCrLf &
                "PB.COD_LINHA_PRODUTO AS cd_linpr" & vbCrLf &
                "FROM TB_PRODUTO_BASICO PB " & vbCrLf &
                "LEFT OUTER JOIN TB_PRODUTO_ESTOQUE PE ON" & vbCrLf &
                "PE.COD_PRODUTO = PB.COD_PRODUTO " & vbCrLf &
                "WHERE" & vbCrLf &
                "PE.COD_LOJA = '" & sLoja & "'"

        Return sSql

    End Function
    ''' <summary>
    ''' Returns one product's details for a store: unit (default 'UN'), manufacturer code (default
    ''' '0'), line code and description (default 'INDETERMINADO'), manufacturer trade name, stock,
    ''' minimum stock, price and status. The trade name has no ISNULL and is NULL when no
    ''' manufacturer row matches. The WHERE on PE.COD_LOJA drops the product when it has no stock
    ''' row in that store.
    ''' </summary>
    Public Shared Function PsqProduto(sCodLoja As String, sCodProd As String) As String

        Dim sCmd As String

        sCmd = " SELECT " & vbCrLf &
               " PB.COD_PRODUTO, " & vbCrLf &
               " PB.DSC_PRODUTO, " & vbCrLf &
               " ISNULL(PB.COD_UNIDADE,'UN') AS COD_UNIDADE, " & vbCrLf &
               " ISNULL(PB.COD_FABRICANTE,'0') AS COD_FABRICANTE, " & vbCrLf &
               " ISNULL(PB.COD_LINHA_PRODUTO,'') AS COD_LINHA_PRODUTO, " & vbCrLf &
               " ISNULL(L.DSC_LINHA_PRODUTO,'INDETERMINADO') AS DSC_LINHA_PRODUTO, " & vbCrLf &
               " F.DSC_FANTASIA, " & vbCrLf &
               " ISNULL(PE.QTA_ESTOQUE,0) AS QTA_ESTOQUE, " & vbCrLf &
               " ISNULL(PE.QTA_ESTOQUE_MINIMO,0) AS QTA_ESTOQUE_MINIMO, " & vbCrLf &
               " ISNULL(PE.VALOR_VENDA,0) AS VALOR_VENDA, " & vbCrLf &
               " ISNULL(PE.STATUS_PRODUTO,'') AS STATUS_PRODUTO " & vbCrLf &
               " FROM TB_PRODUTO_BASICO PB " & vbCrLf &
               " LEFT OUTER JOIN TB_LINHA_PRODUTO L ON " & vbCrLf &
               " L.COD_LINHA_PRODUTO = ISNULL(PB.COD_LINHA_PRODUTO,'') " & vbCrLf &
               " LEFT OUTER JOIN TB_FABRICANTE F ON " & vbCrLf &
               " F.COD_FABRICANTE = ISNULL(PB.COD_FABRICANTE,'') " & vbCrLf &
               " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE PE ON " & vbCrLf &
               " PE.COD_PRODUTO = PB.COD_PRODUTO " & vbCrLf &
               " WHERE " & vbCrLf &
               " PB.COD_PRODUTO = '" & EscapeQuotes(sCodProd) & "' AND " & vbCrLf &
               " PE.COD_LOJA = '" & sCodLoja & "' " & vbCrLf

        Return sCmd

    End Function
    ''' <summary>
    ''' Builds one batch that updates a financial title when its number, flag and related code
    ''' already exist and inserts it otherwise. The key triple appears in both the EXISTS test and
    ''' the UPDATE's WHERE, so both must be changed together.
    ''' </summary>
    Public Shared Function Quitacao(strTit As TB_TITULO_FINANCEIRO) As String

        Dim sCmdSql As String

        Try

            sCmdSql = " IF EXISTS(SELECT NRO_TITULO_FINANCEIRO FROM TB_TITULO_FINANCEIRO (NOLOCK) " & vbCrLf &
                      " WHERE " & vbCrLf &
                      " NRO_TITULO_FINANCEIRO = '" & strTit.sNRO_TITULO_FINANCEIRO & "' AND " & vbCrLf &
                      " FLG_TITULO_FINANCEIRO = '" & strTit.sFLG_TITULO_FINANCEIRO & "' AND " & vbCrLf &
                      " COD_RELACIONADO = '" & strTit.sCOD_RELACIONADO & "') " & vbCrLf &
                      " BEGIN " & vbCrLf

            ' The update branch changes only the payment date, status and observation. Values and
            ' the store stay as they were.
            sCmdSql += " UPDATE TB_TITULO_FINANCEIRO SET " & vbCrLf &
                       " DTA_PAGAMENTO = '" & strTit.sDTA_PAGAMENTO & "', " & vbCrLf &
                       " STS_TITULO_FINANCEIRO = '" & strTit.sSTS_TITULO_FINANCEIRO & "', " & vbCrLf &
                       " DSC_OBSERVACAO = '" & EscapeQuotes(strTit.sDSC_OBSERVACAO) & "' " & vbCrLf &
                       " WHERE " & vbCrLf &
                       " NRO_TITULO_FINANCEIRO = '" & strTit.sNRO_TITULO_FINANCEIRO & "' AND " & vbCrLf &
                       " FLG_TITULO_FINANCEIRO = '" & strTit.sFLG_TITULO_FINANCEIRO & "' AND " & vbCrLf &
                       " COD_RELACIONADO = '" & strTit.sCOD_RELACIONADO & "' " & vbCrLf

            sCmdSql += " END " & vbCrLf

            sCmdSql += " ELSE " & vbCrLf &
                       " BEGIN " & vbCrLf

            ' On insert, the title date is the server's GETDATE(), VLR_PAGAMENTO fills both
            ' VLR_PAGAMENTO and VLR_TITULO, and NRO_PARCELA_ATUAL is 0. Only this branch appends "
            ' ** " to the observation.
            sCmdSql += " INSERT INTO TB_TITULO_FINANCEIRO( " & vbCrLf &
                       " COD_LOJA, " & vbCrLf &
                       " DTA_TITULO_FINANCEIRO, " & vbCrLf &
                       " DTA_PAGAMENTO , " & vbCrLf &
                       " NRO_TITULO_FINANCEIRO, " & vbCrLf &
                       " FLG_TITULO_FINANCEIRO, " & vbCrLf &
                       " COD_RELACIONADO, " & vbCrLf &
                       " STS_TITULO_FINANCEIRO, " & vbCrLf &
                       " DSC_OBSERVACAO, " & vbCrLf &
                       " VLR_PAGAMENTO, " & vbCrLf &
                       " VLR_TITULO, " & vbCrLf &
                       " NRO_PARCELA_ATUAL) " & vbCrLf &
                       " VALUES( " & vbCrLf &
                       "'" & strTit.sCOD_LOJA & "', " & vbCrLf &
                       "GETDATE(), " & vbCrLf &
                       "'" & strTit.sDTA_PAGAMENTO & "', " & vbCrLf &
                       "'" & strTit.sNRO_TITULO_FINANCEIRO & "', " & vbCrLf &
                       "'" & strTit.sFLG_TITULO_FINANCEIRO & "', " & vbCrLf &
                       "'" & strTit.sCOD_RELACIONADO & "' ," & vbCrLf &
                       "'" & strTit.sSTS_TITULO_FINANCEIRO & "', " & vbCrLf &
                       "'" & EscapeQuotes(strTit.sDSC_OBSERVACAO) & " ** ', " & strTit.dVLR_PAGAMENTO.ToString.Replace(",", ".") & ", " & vbCrLf &
                       "" & strTit.dVLR_PAGAMENTO.ToString.Replace(",", ".") & ", " & vbCrLf &
                       "0) " & vbCrLf

            sCmdSql += " END " & vbCrLf

        Catch ex As Exception
            sCmdSql = String.Empty
        End Try

        Return sCmdSql

    End Function
    ''' <summary>
    ''' Lists every client that has a responsible user, paired with the store's commission
    ''' percentage for each product line of that user's commission group. Only percentages above 0
    ''' are kept. The WHERE on G turns both outer joins into inner joins. No return type is
    ''' declared, so the function returns Object holding the built string.
    ''' </summary>
    Public Shared Function Responsavel(sCodLoja As String)

        Dim sCmdSql As String

        sCmdSql = " SELECT " & vbCrLf &
                  " C.COD_CLIENTE, " & vbCrLf &
                  " ISNULL(G.COD_LINHA_PRODUTO,'') AS COD_LINHA_PRODUTO, " & vbCrLf &
                  " C.COD_RESPONSAVEL, " & vbCrLf &
                  " ISNULL(G.VL_PERC_COMISSAO,0) AS VL_PERC_COMISSAO " & vbCrLf &
                  " FROM TB_CLIENTE C (NOLOCK) " & vbCrLf &
                  " LEFT OUTER JOIN TB_USUARIO_SISTEMA U ON " & vbCrLf &
                  " U.COD_USUARIO_SISTEMA = C.COD_RESPONSAVEL " & vbCrLf &
                  " LEFT OUTER JOIN TB_GRUPO_COMISSAO_LINHA G ON " & vbCrLf &
                  " G.COD_GRUPO_COMISSAO = U.COD_GRUPO_COMISSAO " & vbCrLf &
                  " WHERE " & vbCrLf &
                  " ISNULL(C.COD_RESPONSAVEL,'') <> '' AND " & vbCrLf &
                  " G.COD_LOJA = '" & sCodLoja & "' AND " & vbCrLf &
                  " ISNULL(G.VL_PERC_COMISSAO,0) > 0 "

        Return sCmdSql

    End Function
    ''' <summary>
    ''' Returns the responsible user and commission percentage for one client, store and product
    ''' line. Unlike the one-argument overload, a percentage of 0 is not filtered out. A client with
    ''' no responsible user or no matching group row gives no rows.
    ''' </summary>
    Public Shared Function Responsavel(sCodloja As String, sCodcliente As String, sCodLinha As String)

        Dim sCmdSql As String

        sCmdSql = " SELECT " & vbCrLf &
                  " C.COD_RESPONSAVEL, " & vbCrLf &
                  " ISNULL(G.VL_PERC_COMISSAO,0) AS VL_PERC_COMISSAO " & vbCrLf &
                  " FROM TB_CLIENTE C (NOLOCK) " & vbCrLf &
                  " LEFT OUTER JOIN TB_USUARIO_SISTEMA U ON " & vbCrLf &
                  " U.COD_USUARIO_SISTEMA = C.COD_RESPONSAVEL " & vbCrLf &
                  " LEFT OUTER JOIN TB_GRUPO_COMISSAO_LINHA G ON " & vbCrLf &
                  " G.COD_GRUPO_COMISSAO = U.COD_GRUPO_COMISSAO " & vbCrLf &
                  " WHERE " & vbCrLf &
                  " C.COD_CLIENTE = '" & sCodcliente & "' AND  " & vbCrLf &
                  " G.COD_LOJA = '" & sCodloja & "' AND " & vbCrLf &
                  " G.COD_LINHA_PRODUTO = '" & sCodLinha & "' " & vbCrLf

        Return sCmdSql

    End Function
    ''' <summary>
    ''' sTipo, upper-cased so lower case also works, picks one of five TB_BANCO queries. An
    ''' unmatched value leaves the String.Empty set just below, so the function returns empty text.
    ''' </summary>
    Public Shared Function SelectCartao(sCartao As String, sTipo As String) As String

        Dim sCmdSql As String

        Try

            sCmdSql = String.Empty

            Select Case sTipo.ToUpper
                ' Looks up the first type 'A' bank by its description, which is passed through
                ' EscapeQuotes.
                Case "A"

                    sCmdSql = " SELECT " &
                              " TOP 1" &
                              " COD_BANCO, " &
                              " DSC_BANCO " &
                              " FROM TB_BANCO (NOLOCK) " &
                              " WHERE " &
                              " FLG_TIPO = 'A' AND " &
                              " DSC_BANCO = '" & EscapeQuotes(sCartao) & "' " & vbCrLf

                ' Looks up the first type 'A' bank by its code.
                Case "B"

                    sCmdSql = " SELECT " &
                              " TOP 1" &
                              " COD_BANCO, " &
                              " DSC_BANCO " &
                              " FROM TB_BANCO (NOLOCK) " &
                              " WHERE " &
                              " FLG_TIPO = 'A' AND " &
                              " COD_BANCO = '" & sCartao & "' " & vbCrLf

                ' Next numeric bank code: the highest numeric COD_BANCO across all rows, of any
                ' FLG_TIPO, plus one, or 1 when the table has no numeric code.
                Case "C"

                    sCmdSql = " SELECT " &
                              " (ISNULL(MAX(CONVERT(BIGINT,COD_BANCO)),0) + 1) AS NOVO " &
                              " FROM TB_BANCO (NOLOCK) " &
                              " WHERE " &
                              " ISNUMERIC(COD_BANCO) = 1"

                ' Returns NRO_DIAS (0 when NULL) of the first type 'A' bank with that description.
                ' No row at all comes back when the description is not found.
                Case "D"

                    sCmdSql = " SELECT " & vbCrLf &
                              " TOP 1 " & vbCrLf &
                              " ISNULL(NRO_DIAS,0) AS NRO_DIAS " & vbCrLf &
                              " FROM TB_BANCO B (NOLOCK) " & vbCrLf &
                              " WHERE " & vbCrLf &
                              " B.FLG_TIPO = 'A' AND " & vbCrLf &
                              " B.DSC_BANCO = '" & sCartao & "' " & vbCrLf


                ' Lists every type 'A' bank.
                Case "E"

                    sCmdSql = " SELECT " &
                              " COD_BANCO, " &
                              " DSC_BANCO " &
                              " FROM TB_BANCO (NOLOCK) " &
                              " WHERE " &
                              " FLG_TIPO = 'A'" & vbCrLf

            End Select

        Catch ex As Exception
            ' Any error, including a Nothing sTipo reaching ToUpper, is rethrown as a plain
            ' Exception whose message begins with the method name.
            Throw New Exception("SelectCartao - " & vbCrLf & ex.Message)
        End Try

        Return sCmdSql

    End Function
    ''' <summary>
    ''' Returns the first secondary consumer of a client, with its principal's mileage flag, the
    ''' client type (default 1) and the client's own mileage flag. The main WHERE ends in AND, and
    ''' every branch below appends the condition that completes it.
    ''' </summary>
    Public Shared Function SelectConsu(sCodCli As String, sCodDep As String, sCodDepDep As String) As String

        Dim sCmdSql As String

        Try

            sCmdSql = " SELECT " &
                          " TOP 1 " &
                          " SEC.COD_CONSUMIDOR, " &
                          " SEC.COD_CONSUMIDOR_RELAC, " &
                         " (SELECT TOP 1 FLAG_MILHAGEM FROM TB_CONSUMIDOR_PRINC (NOLOCK) " &
                         " WHERE " &
                         " COD_CLIENTE = SEC.COD_CLIENTE AND " &
                         " COD_CONSUMIDOR = SEC.COD_CONSUMIDOR_RELAC) AS FLAG_MILHAGEM, " &
                         " ISNULL((SELECT TOP 1 COD_TIPO_CLIENTE FROM TB_CLIENTE (NOLOCK) " &
                         " WHERE " &
                         " COD_CLIENTE = SEC.COD_CLIENTE),1) AS COD_TIPO_CLIENTE, " &
                         " (SELECT TOP 1 FLAG_MILHAGEM FROM TB_CLIENTE (NOLOCK) " &
                         " WHERE " &
                         " COD_CLIENTE = SEC.COD_CLIENTE) AS FLAG_CLIENTE " &
                         " FROM TB_CONSUMIDOR_SEC SEC (NOLOCK) " & vbCrLf &
                         " WHERE " & vbCrLf &
                         " SEC.COD_CLIENTE = '" & sCodCli & "' AND " & vbCrLf

            ' With a second-level dependent given, it selects that dependent's consumer, which
            ' must not be related to itself and must be related to the self-related consumer of
            ' dependent sCodDep. A Nothing sCodDepDep makes Trim throw, and the Catch then returns
            ' an empty string.
            If sCodDepDep.Trim <> String.Empty Then
                sCmdSql += " SEC.COD_DEPENDENTE = '" & sCodDepDep & "' AND " & vbCrLf &
                           " SEC.COD_CONSUMIDOR <> SEC.COD_CONSUMIDOR_RELAC AND " & vbCrLf &
                           " SEC.COD_CONSUMIDOR_RELAC = (SELECT TOP 1 COD_CONSUMIDOR FROM TB_CONSUMIDOR_SEC " &
                           " WHERE " &
                           " COD_CLIENTE = '" & sCodCli & "' AND " &
                           " COD_DEPENDENTE = '" & sCodDep & "' AND " &
                           " COD_CONSUMIDOR = COD_CONSUMIDOR_RELAC) " & vbCrLf
            Else
                ' Otherwise it selects a self-related consumer, narrowed to dependent sCodDep when
                ' one is given. This test does not trim, so a value of only spaces still counts as
                ' given.
                If sCodDep <> String.Empty Then
                    sCmdSql += " SEC.COD_DEPENDENTE = '" & sCodDep & "' AND " & vbCrLf
                End If
                sCmdSql += " SEC.COD_CONSUMIDOR = SEC.COD_CONSUMIDOR_RELAC " & vbCrLf
            End If

        Catch ex As Exception
            sCmdSql = String.Empty
        End Try

        Return sCmdSql

    End Function
    ''' <summary>
    ''' Turns each key field into an SQL literal: quoted text, or the word NULL when the field is
    ''' Nothing or empty. It then builds a query for the matching commission item. No return type is
    ''' declared, so it returns Object.
    ''' </summary>
    Public Shared Function SelecionaComissao(strComissao As TB_ITENS_COMISSAO)

        Dim sCmdSql As String

        Try

            ' These assignments rewrite the parameter's fields. Whether the caller sees the quoted
            ' values depends on whether TB_ITENS_COMISSAO is a value type or a reference type.
            If strComissao.sCOD_LOJA Is Nothing OrElse strComissao.sCOD_LOJA = String.Empty Then
                strComissao.sCOD_LOJA = "NULL"
            Else
                strComissao.sCOD_LOJA = "'" & strComissao.sCOD_LOJA & "'"
            End If

            If strComissao.sCOD_PRODUTO Is Nothing OrElse strComissao.sCOD_PRODUTO = String.Empty Then
                strComissao.sCOD_PRODUTO = "NULL"
            Else
                strComissao.sCOD_PRODUTO = "'" & strComissao.sCOD_PRODUTO & "'"
            End If

            If strComissao.sCOD_RESPONSAVEL Is Nothing OrElse strComissao.sCOD_RESPONSAVEL = String.Empty Then
                strComissao.sCOD_RESPONSAVEL = "NULL"
            Else
                strComissao.sCOD_RESPONSAVEL = "'" & strComissao.sCOD_RESPONSAVEL & "'"
            End If

            ' Only the first 8 characters of the movement date are kept, to compare against the
            ' style 112 (yyyymmdd) conversion. A non-empty date shorter than 8 characters makes
            ' Substring throw, and the error is rethrown with the method name.
            If strComissao.sDTA_MOVIMENTACAO Is Nothing OrElse strComissao.sDTA_MOVIMENTACAO = String.Empty Then
                strComissao.sDTA_MOVIMENTACAO = "NULL"
            Else
                strComissao.sDTA_MOVIMENTACAO = "'" & strComissao.sDTA_MOVIMENTACAO.Substring(0, 8) & "'"
            End If

            If strComissao.sFLG_MOVIMENTACAO Is Nothing OrElse strComissao.sFLG_MOVIMENTACAO = String.Empty Then
                strComissao.sFLG_MOVIMENTACAO = "NULL"
            Else
                strComissao.sFLG_MOVIMENTACAO = "'" & strComissao.sFLG_MOVIMENTACAO & "'"
            End If

            If strComissao.sNRO_MOVIMENTACAO Is Nothing OrElse strComissao.sNRO_MOVIMENTACAO = String.Empty Then
                strComissao.sNRO_MOVIMENTACAO = "NULL"
            Else
                strComissao.sNRO_MOVIMENTACAO = "'" & strComissao.sNRO_MOVIMENTACAO & "'"
            End If


            ' When a field became NULL, its test reads "= NULL". Under SQL Server's default
            ' ANSI_NULLS setting that matches no row, so an empty key field gives an empty result.
            ' IDE_SEQFIS is placed unquoted.
            sCmdSql = " SELECT " & vbCrLf &
                      " NRO_MOVIMENTACAO " & vbCrLf &
                      " FROM TB_ITENS_COMISSAO " & vbCrLf &
                      " WHERE  " & vbCrLf &
                      " COD_PRODUTO = " & strComissao.sCOD_PRODUTO & " AND  " & vbCrLf &
                      " COD_LOJA = " & strComissao.sCOD_LOJA & " AND  " & vbCrLf &
                      " NRO_MOVIMENTACAO = " & strComissao.sNRO_MOVIMENTACAO & " AND  " & vbCrLf &
                      " FLG_MOVIMENTACAO = " & strComissao.sFLG_MOVIMENTACAO & " AND  " & vbCrLf &
                      " IDE_SEQFIS = " & strComissao.iIDE_SEQFIS & " AND  " & vbCrLf &
                      " CONVERT(VARCHAR,DTA_MOVIMENTACAO,112) = " & strComissao.sDTA_MOVIMENTACAO & vbCrLf

        Catch ex As Exception
            Throw New Exception("SelecionaComissao - " & vbCrLf & ex.Message)
        End Try

        Return sCmdSql

    End Function
    ''' <summary>
    ''' Returns a batch of two SELECTs that the caller reads as two result sets, in order. The first
    ''' reads TB_DADOS_VENDAS by sale number, day, store and flag. The second reads TB_VENDAS by
    ''' sale number, day and store.
    ''' </summary>
    Public Shared Function SelecionaDadosVenda(strDados As TB_DADOS_VENDAS) As String

        Dim sCmdSql As String

        Try

            If strDados.sCOD_CLIENTE Is Nothing OrElse strDados.sCOD_CLIENTE = String.Empty Then
                strDados.sCOD_CLIENTE = "NULL"
            Else
                strDados.sCOD_CLIENTE = "'" & strDados.sCOD_CLIENTE & "'"
            End If

            If strDados.sCOD_CONSUMIDOR Is Nothing OrElse strDados.sCOD_CONSUMIDOR = String.Empty Then
                strDados.sCOD_CONSUMIDOR = "NULL"
            Else
                strDados.sCOD_CONSUMIDOR = "'" & strDados.sCOD_CONSUMIDOR & "' "
            End If

            ' Fields that are Nothing become empty strings, so the later concatenation and
            ' Substring calls have a string to work on.
            If strDados.sCOD_LOJA Is Nothing Then
                strDados.sCOD_LOJA = String.Empty
            End If

            If strDados.sDTA_HRA_VENDA Is Nothing Then
                strDados.sDTA_HRA_VENDA = String.Empty
            End If

            If strDados.sFLG_DADOS_VENDAS Is Nothing Then
                strDados.sFLG_DADOS_VENDAS = String.Empty
            End If

            If strDados.sNRO_CGCPF Is Nothing Then
                strDados.sNRO_CGCPF = String.Empty
            End If

            If strDados.sNRO_VENDA Is Nothing Then
                strDados.sNRO_VENDA = String.Empty
            End If

            If strDados.sSTS_VENDA Is Nothing Then
                strDados.sSTS_VENDA = String.Empty
            End If


            ' An empty sale date still makes Substring(0, 8) throw, and the Catch rethrows with
            ' "SelecionaDadosVendas - " at the start of the message.
            sCmdSql = " SELECT " &
                      " NRO_VENDA, " &
                      " STS_VENDA " & vbCrLf &
                      " FROM TB_DADOS_VENDAS " & vbCrLf &
                      " WHERE  " & vbCrLf &
                      vbTab & "NRO_VENDA = '" & strDados.sNRO_VENDA & "' AND " & vbCrLf &
                      vbTab & "CONVERT(VARCHAR,DTA_HRA_VENDA,112) = '" & strDados.sDTA_HRA_VENDA.Substring(0, 8) & "' AND " & vbCrLf &
                      vbTab & "COD_LOJA = '" & strDados.sCOD_LOJA & "' AND  " & vbCrLf &
                      vbTab & "FLG_DADOS_VENDAS = '" & strDados.sFLG_DADOS_VENDAS & "' " & vbCrLf

            ' Appended straight after the first statement, separated only by whitespace, so both
            ' SELECTs run in one batch.
            sCmdSql += " SELECT " & vbCrLf &
                       " NRO_VENDA, " &
                       " STS_VENDA " & vbCrLf &
                       " FROM TB_VENDAS " & vbCrLf &
                       " WHERE  " & vbCrLf &
                       " NRO_VENDA = '" & strDados.sNRO_VENDA & "' AND  " & vbCrLf &
                       " CONVERT(VARCHAR,DTA_HRA_VENDA,112) = '" & strDados.sDTA_HRA_VENDA.Substring(0, 8) & "' AND  " & vbCrLf &
                       " COD_LOJA = '" & strDados.sCOD_LOJA & "' " & vbCrLf

        Catch ex As Exception
            Throw New Exception("SelecionaDadosVendas - " & vbCrLf & ex.Message)
        End Try

        Return sCmdSql

    End Function
    ''' <summary>
    ''' Returns the cash movement numbers for a store, timestamp and movement type. Unlike the
    ''' day-based builders above, DTA_HRA_MOVCAIXA is compared for exact equality, so the caller
    ''' must pass the full stored date and time.
    ''' </summary>
    Public Shared Function SelecionaMovCaixa(sCodLoja As String, sDtaMovCaixa As String, sTipoMovCaixa As String) As String

        Dim sCmdSql As String

        sCmdSql = " SELECT NRO_MOVCAIXA FROM TB_CAIXA (NOLOCK) " & vbCrLf &
                  StrDup(8, vbTab) & "  WHERE " & vbCrLf &
                  StrDup(8, vbTab) & "  COD_LOJA = '" & sCodLoja & "' AND  " & vbCrLf &
                  StrDup(8, vbTab) & "  DTA_HRA_MOVCAIXA = '" & sDtaMovCaixa & "' AND " & vbCrLf &
                  StrDup(8, vbTab) & "  TIPO_MOVCAIXA = '" & sTipoMovCaixa & "' "

        Return sCmdSql

    End Function

End Class
