' Builds SQL Server statement text for stock, sales, lot, billing and TB_IXROVEL tables and
' returns it as a string; nothing here opens a connection or executes anything. Each shared
' function places its arguments inside quoted literals, so callers must pass codes and dates
' already in a text form the server converts. Decimal arguments go through ToString with any comma
' turned into a dot, so the number parses under a comma-decimal culture. Statements end with
' vbNewLine, which lets callers join several into one batch, as the monthly ranking does with
' UpdateCurvaLinha. The functions wrapped in Try return an empty string when building throws.
Imports System.Data.SqlClient
Imports Conexao.Conexao
Imports ImpressoraFiscal.ClassEstrutura
Imports Almevik.RegrasNegocio
Partial Public Class ClassCommand
    ''' <summary>
    ''' Sets both ABC classes and both ranks on every active stock row (STATUS_PRODUTO 'A') of the
    ''' store whose product belongs to line sLinha. The ranks are written as quoted text. The
    ''' monthly ranking passes rank 999999 and the default classes for lines that sold nothing.
    ''' </summary>
    Public Shared Function UpdateCurvaLinha(ByVal sABCQ As String, ByVal sRANKQ As String, ByVal sABCV As String, ByVal sRANKV As String,
        ByVal sLinha As String, ByVal sLoja As String) As String
        Dim sSql As String
        ' ISNULL turns a null product line into an empty string, so products without a line match
        ' only when sLinha is empty. The subquery reads TB_PRODUTO_BASICO with NOLOCK, so it does
        ' not wait on locks held by other writers.
        sSql = " UPDATE TB_PRODUTO_ESTOQUE SET " & vbNewLine &
            " CURVA_ABCQ = '" & sABCQ & "', " & vbNewLine &
            " CURVA_ABCV = '" & sABCV & "', " & vbNewLine &
            " CURVA_RANKQ = '" & sRANKQ & "', " & vbNewLine &
            " CURVA_RANKV = '" & sRANKV & "' " & vbNewLine &
            " WHERE " & vbNewLine &
             " COD_LOJA = '" & sLoja & "' AND " & vbNewLine &
             " STATUS_PRODUTO = 'A' AND " & vbNewLine &
        " COD_PRODUTO IN (SELECT  " & vbNewLine &
         " COD_PRODUTO  " & vbNewLine &
            " FROM TB_PRODUTO_BASICO (NOLOCK) " & vbNewLine &
            " WHERE " & vbNewLine &
            " ISNULL(COD_LINHA_PRODUTO,'') = '" & sLinha & "') " & vbNewLine
        Return sSql
    End Function
    ''' <summary>
    ''' Overwrites the calculated demand of one product in one store. Callers should treat an empty
    ''' return as nothing built.
    ''' </summary>
    Public Shared Function UpdateDemanda(ByVal sLoja As String, ByVal sCodProduto As String, ByVal dDemanda As Decimal) As String
        Dim sSql As String
        Try
            ' The demand is written unquoted. Under a comma culture, 12,5 becomes the literal
            ' 12.5.
            sSql = " UPDATE TB_PRODUTO_ESTOQUE SET " & vbNewLine &
                " QTA_DEMANDA_CALCULADA=" & dDemanda.ToString.Replace(",", ".") & vbNewLine &
                " WHERE " & vbNewLine &
                " COD_PRODUTO ='" & sCodProduto & "' AND " & vbNewLine &
                " COD_LOJA='" & sLoja & "'" & vbNewLine
        Catch ex As Exception
            sSql = String.Empty
        End Try
        Return sSql
    End Function
    ''' <summary>
    ''' Adds dFalta to the stored shortage instead of replacing it, so running the same text twice
    ''' counts the amount twice, and a negative value lowers it. DTA_ULT_ALTERACAO takes the server
    ''' clock, not the client's.
    ''' </summary>
    Public Shared Function UpdateFalta(ByVal sCodLoja As String, ByVal sCodProduto As String, ByVal dFalta As Decimal) As String
        Dim sSql = " UPDATE TB_PRODUTO_ESTOQUE SET " & vbNewLine &
             " QTA_FALTA = QTA_FALTA + " & dFalta.ToString.Replace(",", ".") & ", " & vbNewLine &
             " DTA_ULT_ALTERACAO = GETDATE() " & vbNewLine &
             " WHERE  " & vbNewLine &
             " COD_LOJA = '" & sCodLoja & "' AND " & vbNewLine &
             " COD_PRODUTO = '" & sCodProduto & "' " & vbNewLine
        Return sSql
    End Function
    ''' <summary>
    ''' Changes only DTA_UP of the order matched by client, product, store and order date from the
    ''' TB_ENCOMENDA structure; no quantity is touched. sDTA_ENCOMENDA is compared as a literal, so
    ''' it must convert to exactly the stored date.
    ''' </summary>
    Public Shared Function UpdateFaltaLocal(ByVal strEncomenda As TB_ENCOMENDA) As String
        Dim sSql = "	UPDATE TB_ENCOMENDAS SET " & vbNewLine &
            "	DTA_UP = GETDATE() " & vbNewLine &
            "	WHERE  " & vbNewLine &
            "	COD_CLIENTE = '" & strEncomenda.sCOD_CLIENTE & "' And " & vbNewLine &
            "	COD_PRODUTO = '" & strEncomenda.sCOD_PRODUTO & "' AND  " & vbNewLine &
            "	COD_LOJA = '" & strEncomenda.sCOD_LOJA & "' AND  " & vbNewLine &
            "	DTA_ENCOMENDA = '" & strEncomenda.sDTA_ENCOMENDA & "' " & vbNewLine
        Return sSql
    End Function
    ''' <summary>
    ''' Sets the store's billing date in TB_EMPRESAS.
    ''' </summary>
    Public Shared Function UpdateFaturamento(ByVal sCodLoja As String, ByVal sDtFatat As String, ByVal sDtFatatn As String) As String
        Dim sSql As String
        Try
            sSql = " UPDATE TB_EMPRESAS SET " &
                " DTA_FATURAMENTO = '" & sDtFatat & "' "
            ' An empty previous date leaves DTA_FATURAMENTO_ANTERIOR as it is rather than clearing
            ' it. The comma joins this assignment to the first one.
            If sDtFatatn <> String.Empty Then
                sSql &= ", DTA_FATURAMENTO_ANTERIOR = '" & sDtFatatn & "' "
            End If
            sSql &= " WHERE " &
                " COD_LOJA = '" & sCodLoja & "' "
        Catch ex As Exception
            sSql = String.Empty
        End Try
        Return sSql
    End Function
    ''' <summary>
    ''' Moves dQtaMov into or out of a lot and can change its status in the same statement. Only
    ''' rows whose NRO_MOVIMENTACAO matches the one picked by the subquery are updated, namely the
    ''' most recently altered row with the same store, product, lot number and dates.
    ''' </summary>
    Public Shared Function UpdateLote(ByVal bSoma As Boolean, ByVal dQtaMov As Decimal, ByVal sCodLoja As String, ByVal sCodProd As String,
                                 ByVal sNroLote As String, ByVal sStsLote As String, ByVal sDtFab As String, ByVal sDtVenc As String,
                                      ByVal sStsAnt As String) As String
        Dim sSql As String
        Try
            ' Store, product, lot number and both dates pass through SqlTexto before use. sStsLote
            ' and sStsAnt are inserted as given.
            sCodLoja = SqlTexto(sCodLoja)
            sCodProd = SqlTexto(sCodProd)
            sNroLote = SqlTexto(sNroLote)
            sDtFab = SqlTexto(sDtFab)
            sDtVenc = SqlTexto(sDtVenc)
            sSql = " UPDATE TB_LOTE SET " & vbNewLine
            ' A missing quantity counts as 0. For example, bSoma False with 3,5 gives QTA_LOTE =
            ' ISNULL(QTA_LOTE,0) - 3.5.
            If bSoma Then
                sSql &= " QTA_LOTE = ISNULL(QTA_LOTE,0) + " & dQtaMov.ToString.Replace(",", ".") & vbNewLine
            Else
                sSql &= " QTA_LOTE = ISNULL(QTA_LOTE,0) - " & dQtaMov.ToString.Replace(",", ".") & vbNewLine
            End If
            ' An empty sStsLote keeps the current status. The leading comma attaches STATUS_LOTE
            ' to the quantity assignment.
            If sStsLote <> String.Empty Then
                sSql &= ", STATUS_LOTE = '" & sStsLote & "' " & vbNewLine
            End If
            sSql &= " WHERE " & vbNewLine &
                 " COD_LOJA = '" & sCodLoja & "' AND " & vbNewLine &
                " COD_PRODUTO = '" & sCodProd & "' AND " & vbNewLine &
                " NRO_LOTE = '" & sNroLote & "' AND " & vbNewLine &
                " DTA_VENCIMENTO = '" & sDtVenc & "' AND " & vbNewLine &
                " DTA_FABRICACAO = '" & sDtFab & "' AND " & vbNewLine &
                " NRO_MOVIMENTACAO =  (SELECT TOP 1 NRO_MOVIMENTACAO FROM TB_LOTE " & vbNewLine &
                " WHERE " &
                " COD_LOJA = '" & sCodLoja & "' AND " &
                " NRO_LOTE = '" & sNroLote & "' AND " &
                " COD_PRODUTO = '" & sCodProd & "' AND " & vbNewLine &
                " DTA_VENCIMENTO = '" & sDtVenc & "' AND " &
                " DTA_FABRICACAO= '" & sDtFab & "' "
            ' With a previous status, the subquery looks only at rows that still carry it.
            If sStsAnt <> String.Empty Then
                sSql &= " AND STATUS_LOTE = '" & sStsAnt & "'"
            End If
            ' TOP 1 with ORDER BY DTA_ULT_ALTERACAO DESC picks the latest alteration. When the
            ' subquery finds no row it yields NULL, the equality then matches nothing, and no row
            ' changes.
            sSql &= " ORDER BY DTA_ULT_ALTERACAO DESC)" & vbNewLine
            ' The same status condition is added again outside the closing parenthesis, so it also
            ' filters the rows of the outer UPDATE.
            If sStsAnt <> String.Empty Then
                sSql &= " AND STATUS_LOTE = '" & sStsAnt & "'"
            End If
        Catch ex As Exception
            sSql = String.Empty
        End Try
        Return sSql
    End Function
    ''' <summary>
    ''' Marks one sale as 'Q' in four tables within one batch: payments, sale items with
    ''' FLG_MOVIMENTACAO 'V', sale details and the sale header. The same number, date and store key
    ''' each table under its own column names. The statements are separated only by line breaks, so
    ''' whether they run as one unit depends on how the caller executes the text.
    ''' </summary>
    Public Shared Function UpdateSTS(ByVal sNroVda As String, ByVal sDtVda As String, ByVal sCodLoja As String, ByVal sNroTit As String,
                                ByVal sDtaPgto As String) As String
        Dim sSql As String
        sSql = " UPDATE TB_PAGAMENTOS SET " & vbNewLine &
            " STS_PAGAMENTO = 'Q' " & vbNewLine &
            " WHERE " & vbNewLine &
            " NRO_PAGAMENTO = '" & sNroVda & "' AND " & vbNewLine &
            " DTA_HRA_MOVIMENTACAO = '" & sDtVda & "' AND " & vbNewLine &
            " COD_LOJA = '" & sCodLoja & "' " & vbNewLine
        sSql &= " UPDATE TB_ITENS_MOVIMENTACAO SET " & vbNewLine &
            " STS_ITEM_MOVIMENTACAO = 'Q' " & vbNewLine &
            " WHERE " & vbNewLine &
            " FLG_MOVIMENTACAO = 'V' AND " & vbNewLine &
            " NRO_MOVIMENTACAO = '" & sNroVda & "' AND " & vbNewLine &
            " DTA_MOVIMENTACAO = '" & sDtVda & "' AND " & vbNewLine &
            " COD_LOJA = '" & sCodLoja & "' " & vbNewLine
        sSql &= " UPDATE TB_DADOS_VENDAS SET " & vbNewLine &
            " STS_VENDA = 'Q' " & vbNewLine &
            " WHERE " & vbNewLine &
            " NRO_VENDA = '" & sNroVda & "' AND " & vbNewLine &
            " COD_LOJA = '" & sCodLoja & "' AND " & vbNewLine &
            " DTA_HRA_VENDA = '" & sDtVda & "' " & vbNewLine
        ' The header update is built last because its SET list can grow before the WHERE is added.
        sSql &= " UPDATE TB_VENDAS SET " & vbNewLine &
            " STS_VENDA = 'Q' " & vbNewLine
        ' The title number and payment date go onto the header only when sNroTit is given.
        ' sDtaPgto is then written even if it is empty.
        If sNroTit <> String.Empty Then
            sSql &= ", NRO_TITULO = '" & sNroTit & "' " & vbNewLine &
                ", DTA_PAGAMENTO = '" & sDtaPgto & "' " & vbNewLine
        End If
        sSql &= " WHERE " & vbNewLine &
            " NRO_VENDA = '" & sNroVda & "' AND " & vbNewLine &
            " COD_LOJA = '" & sCodLoja & "' AND " & vbNewLine &
            " DTA_HRA_VENDA = '" & sDtVda & "' " & vbNewLine
        Return sSql
    End Function
    ''' <summary>
    ''' Builds a T-SQL script that follows the financial titles generated from sNroTit for client
    ''' sCodCli. For each title it finds that has a matching TB_TITULO_VENDA row, the script returns
    ''' one result set. Titles are queued in the temp table #TITULO plus sLoja and numbered by
    ''' IDE_SEQFIS, and the loop walks that numbering. sColletion is the collation applied to
    ''' NRO_TITULO, so comparisons with the permanent tables use it.
    ''' </summary>
    Public Shared Function VdaTit(sNroTit As String, sCodCli As String, sDtaTit As String, sLoja As String, sColletion As String) As String
        Dim sSql As String
        sSql = " DECLARE @NROTITULO VARCHAR(15),   " & vbNewLine &
            " @CODRELACIONADO VARCHAR(15),  " & vbNewLine &
            " @NROGERADO VARCHAR(15), " & vbNewLine &
            " @COUNT INT, " & vbNewLine &
            " @TABELA INT, " & vbNewLine &
            " @DTATIT DATETIME " & vbNewLine
        ' The starting title and client are loaded into variables, and @COUNT starts at entry 1.
        sSql &= "  SELECT @NROTITULO = '" & sNroTit & "',    " & vbNewLine &
            " @CODRELACIONADO = '" & sCodCli & "',  " & vbNewLine &
            " @NROGERADO = '" & sNroTit & "' , " & vbNewLine &
            " @COUNT = 1, " & vbNewLine &
            " @DTATIT = '" & sDtaTit & "' " & vbNewLine
        ' The table name includes sLoja, so each store gets its own temp table on a shared
        ' session. CREATE TABLE needs that name free on the session, and the DROP at the end frees
        ' it for the next script.
        sSql &= "  CREATE TABLE #TITULO" & sLoja & "( " & vbNewLine &
            " NRO_TITULO VARCHAR(15) collate " & sColletion & " ,  " & vbNewLine &
            " DTA_TITULO DATETIME, " & vbNewLine &
            " IDE_SEQFIS INT) " & vbNewLine
        ' The starting title is seeded as entry 1, with sDtaTit as its date.
        sSql &= "  INSERT INTO #TITULO" & sLoja & " ( " & vbNewLine &
            " NRO_TITULO,  " & vbNewLine &
            " DTA_TITULO,  " & vbNewLine &
            " IDE_SEQFIS) " & vbNewLine &
            " VALUES( " & vbNewLine &
            " @NROTITULO, " & vbNewLine &
            " @DTATIT, " & vbNewLine &
            " 1) " & vbNewLine
        ' The count bound is evaluated again on each pass, so entries appended during a pass
        ' extend the loop. For entry N, the script first checks whether the first title generated
        ' from it for the client (lowest number, then date) is already queued. If not, it appends
        ' all titles generated from it, numbered after the current count from the highest title
        ' number down. With 1 entry and three generated titles, these become entries 2, 3 and 4.
        sSql &= "  WHILE @COUNT <= (SELECT COUNT(*) FROM #TITULO" & sLoja & ") " & vbNewLine &
            "  BEGIN " & vbNewLine &
            "  " & vbNewLine &
            " 	  " & vbNewLine &
            " 	SELECT @NROTITULO = (SELECT NRO_TITULO  " & vbNewLine &
            " 						 FROM #TITULO" & sLoja & "  " & vbNewLine &
            " 						 WHERE  " & vbNewLine &
            " 						 IDE_SEQFIS = @COUNT),  " & vbNewLine &
            " 			@TABELA = (SELECT COUNT(*) FROM #TITULO" & sLoja & ") " & vbNewLine &
            " " & vbNewLine &
            "    IF NOT EXISTS (SELECT TOP 1 NRO_TITULO FROM #TITULO" & sLoja & "  " & vbNewLine &
            "                                           WHERE  " & vbNewLine &
            "                                           NRO_TITULO = (SELECT TOP 1 NRO_TITULO_FINANCEIRO FROM TB_TITULO_FINANCEIRO (NOLOCK)  " & vbNewLine &
            " 				                                                                               WHERE  " & vbNewLine &
            "                                                                                            NRO_TITULO_GERADO = @NROTITULO AND  " & vbNewLine &
            "                                                                                            COD_RELACIONADO = @CODRELACIONADO  " & vbNewLine &
            "                                                                                            ORDER BY NRO_TITULO_FINANCEIRO, DTA_TITULO_FINANCEIRO) AND  " & vbNewLine &
            "                                           DTA_TITULO = (SELECT TOP 1 DTA_TITULO_FINANCEIRO FROM TB_TITULO_FINANCEIRO (NOLOCK)  " & vbNewLine &
            " 				                                                                               WHERE  " & vbNewLine &
            "                                                                                            NRO_TITULO_GERADO = @NROTITULO AND  " & vbNewLine &
            "                                                                                            COD_RELACIONADO = @CODRELACIONADO  " & vbNewLine &
            "                                                                                            ORDER BY NRO_TITULO_FINANCEIRO, DTA_TITULO_FINANCEIRO)) " & vbNewLine &
            "    BEGIN " & vbNewLine &
            " 	     INSERT INTO #TITULO" & sLoja & "( " & vbNewLine &
            " 	     NRO_TITULO, " & vbNewLine &
            " 	     DTA_TITULO, " & vbNewLine &
            " 	     IDE_SEQFIS) " & vbNewLine &
            " 	     (( SELECT " & vbNewLine &
            " 	        NRO_TITULO_FINANCEIRO, " & vbNewLine &
            " 	        DTA_TITULO_FINANCEIRO, " & vbNewLine &
            " 	        ROW_NUMBER() OVER (ORDER BY NRO_TITULO_FINANCEIRO DESC) + @TABELA " & vbNewLine &
            " 	        FROM TB_TITULO_FINANCEIRO (NOLOCK)  " & vbNewLine &
            " 	        WHERE " & vbNewLine &
            " 	        NRO_TITULO_GERADO = @NROTITULO AND " & vbNewLine &
            " 	        COD_RELACIONADO = @CODRELACIONADO )) " & vbNewLine &
            "    END " & vbNewLine &
            "  " & vbNewLine &
            " 	IF EXISTS(SELECT TV.NRO_TITULO FROM #TITULO" & sLoja & " T " & vbNewLine &
            " 								   LEFT OUTER JOIN TB_TITULO_VENDA TV (NOLOCK) ON " & vbNewLine &
            " 									TV.NRO_TITULO = T.NRO_TITULO AND " & vbNewLine &
            " 									TV.DTA_GERACAO_TITULO = T.DTA_TITULO " & vbNewLine &
            " 									WHERE " & vbNewLine &
            " 									TV.NRO_TITULO IS NOT NULL AND " & vbNewLine &
            " 									T.IDE_SEQFIS = @COUNT) " & vbNewLine &
            " 	BEGIN " & vbNewLine &
            " 			SELECT " & vbNewLine &
            " 			TV.* " & vbNewLine &
            " 			FROM #TITULO" & sLoja & " T " & vbNewLine &
            " 			LEFT OUTER JOIN TB_TITULO_VENDA TV (NOLOCK) ON " & vbNewLine &
            " 			TV.NRO_TITULO = T.NRO_TITULO AND " & vbNewLine &
            " 			TV.DTA_GERACAO_TITULO = T.DTA_TITULO " & vbNewLine &
            " 			WHERE " & vbNewLine &
            " 			TV.NRO_TITULO IS NOT NULL AND " & vbNewLine &
            " 			T.IDE_SEQFIS = @COUNT " & vbNewLine &
            " 	END " & vbNewLine &
            " 	SELECT @COUNT = @COUNT + 1 " & vbNewLine &
            "  END  " & vbNewLine
        ' The temp table is dropped after the loop so the session keeps no leftover table of that
        ' name.
        sSql &= "  DROP TABLE #TITULO" & sLoja & " " & vbNewLine
        Return sSql
    End Function
    ''' <summary>
    ''' Lists the store's sales and its cash movements of type 'Q' between two dates as one grid.
    ''' The cash half fills unused columns with placeholders so both halves of the UNION ALL line
    ''' up. The date bounds are inclusive; a date-only sDtFinal means midnight, so it leaves out
    ''' sales later on that final day.
    ''' </summary>
    Public Shared Function Venda(ByVal sdtInicio As String, ByVal sDtFinal As String, ByVal sCodLoja As String) As String
        Dim sSql As String
        Try
            ' The LEFT joins keep sales that have no detail row, with client fields then NULL. The
            ' detail row must match the sale's status and have FLG_DADOS_VENDAS 'I'. Dates come
            ' out as text in style 103 plus 108, and the outer ORDER BY converts them back with
            ' style 103 so rows sort by time rather than alphabetically. A budget date equal to
            ' the base value 19000101 is shown as NULL.
            sSql = " SELECT * FROM ( SELECT " & vbNewLine &
                " TB_VENDAS.NRO_VENDA, " & vbNewLine &
                " CONVERT(VARCHAR,TB_VENDAS.DTA_HRA_VENDA,103) + ' ' + CONVERT(VARCHAR,TB_VENDAS.DTA_HRA_VENDA,108) AS DTA_HRA_VENDA," & vbNewLine &
                " TB_VENDAS.COD_LOJA, " & vbNewLine &
                " TB_VENDAS.STS_VENDA, " & vbNewLine &
                " TB_VENDAS.VLR_VENDA, " & vbNewLine &
                " TB_VENDAS.COD_CAIXA, " & vbNewLine &
                " TB_VENDAS.FLG_COMISSAO, " & vbNewLine &
                " TB_VENDAS.FLG_NOTA, " & vbNewLine &
                " TB_VENDAS.FLG_TIPO, " & vbNewLine &
                " TB_VENDAS.COO, " & vbNewLine &
                " TB_VENDAS.CCF, " & vbNewLine &
                " TB_VENDAS.PER_FATURA, " & vbNewLine &
                " TB_VENDAS.PER_DSC_CAIXA, " & vbNewLine &
                " TB_VENDAS.NRO_ORCAMENTO, " & vbNewLine &
                " CASE WHEN TB_VENDAS.DTA_ORCAMENTO = '19000101' THEN NULL ELSE TB_VENDAS.DTA_ORCAMENTO END AS DTA_ORCAMENTO, " & vbNewLine &
                " TB_DADOS_VENDAS.FLG_DADOS_VENDAS, " & vbNewLine &
                " TB_DADOS_VENDAS.COD_CLIENTE, " & vbNewLine &
                " TB_DADOS_VENDAS.COD_CONSUMIDOR, " & vbNewLine &
                " TB_CLIENTE.NOME_FANTASIA, " & vbNewLine &
                " TB_CONSUMIDOR_SEC.NOME_CONSUMIDOR, " & vbNewLine &
                " 'NÃO' AS FLG_SITUACAO, " & vbNewLine &
                " '' AS PAGAMENTO " & vbNewLine &
                " FROM TB_VENDAS (NOLOCK) " & vbNewLine &
                " LEFT OUTER JOIN TB_DADOS_VENDAS (NOLOCK) ON " & vbNewLine &
                " TB_DADOS_VENDAS.NRO_VENDA = TB_VENDAS.NRO_VENDA AND " & vbNewLine &
                " TB_DADOS_VENDAS.DTA_HRA_VENDA = TB_VENDAS.DTA_HRA_VENDA AND " & vbNewLine &
                " TB_DADOS_VENDAS.COD_LOJA = TB_VENDAS.COD_LOJA AND " & vbNewLine &
                " TB_DADOS_VENDAS.STS_VENDA = TB_VENDAS.STS_VENDA AND " & vbNewLine &
                " TB_DADOS_VENDAS.FLG_DADOS_VENDAS = 'I' " & vbNewLine &
                " LEFT OUTER JOIN TB_CLIENTE (NOLOCK) ON " & vbNewLine &
                " TB_CLIENTE.COD_CLIENTE = TB_DADOS_VENDAS.COD_CLIENTE " & vbNewLine &
                " LEFT OUTER JOIN TB_CONSUMIDOR_SEC (NOLOCK) ON " & vbNewLine &
                " TB_CONSUMIDOR_SEC.COD_CLIENTE = TB_CLIENTE.COD_CLIENTE AND " & vbNewLine &
                " TB_CONSUMIDOR_SEC.COD_CONSUMIDOR = TB_DADOS_VENDAS.COD_CONSUMIDOR " & vbNewLine &
                " WHERE " & vbNewLine &
                " TB_VENDAS.DTA_HRA_VENDA >= '" & sdtInicio & "' AND " & vbNewLine &
                " TB_VENDAS.DTA_HRA_VENDA <= '" & sDtFinal & "'  AND " & vbNewLine &
                " TB_VENDAS.COD_LOJA = '" & sCodLoja & "' " & vbNewLine &
                " UNION ALL" & vbNewLine &
                "SELECT" & vbNewLine &
                "NRO_MOVCAIXA AS NRO_VENDA, " & vbNewLine &
                "CONVERT(VARCHAR,DTA_HRA_VENDA,103) + ' ' + CONVERT(VARCHAR,DTA_HRA_VENDA,108) AS DTA_HRA_VENDA," & vbNewLine &
                "C.COD_LOJA, " & vbNewLine &
                "TIPO_MOVCAIXA AS STS_VENDA, " & vbNewLine &
                "VLR_MOVCAIXA AS VLR_VENDA, " & vbNewLine &
                "COD_CAIXA, " & vbNewLine &
                "'' AS FLG_COMISSAO, " & vbNewLine &
                "'Q' AS FLG_NOTA, " & vbNewLine &
                "'' AS FLG_TIPO, " & vbNewLine &
                "0 AS COO, " & vbNewLine &
                "0 AS CCF, " & vbNewLine &
                "0 AS PER_FATURA, " & vbNewLine &
                "0 AS PER_DSC_CAIXA, " & vbNewLine &
                "'' AS NRO_ORCAMENTO, " & vbNewLine &
                "'' DTA_ORCAMENTO, " & vbNewLine &
                "'' AS FLG_DADOS_VENDAS, " & vbNewLine &
                "C.COD_CLIENTE, " & vbNewLine &
                "'' AS COD_CONSUMIDOR, " & vbNewLine &
                "CL.NOME_FANTASIA, " & vbNewLine &
                "'' AS NOME_CONSUMIDOR, " & vbNewLine &
                "'NÃO' AS FLG_SITUACAO, " & vbNewLine &
                "'' AS PAGAMENTO " & vbNewLine &
                "FROM TB_CAIXA C (NOLOCK)" & vbNewLine &
                "LEFT OUTER JOIN TB_CLIENTE CL (NOLOCK) ON " & vbNewLine &
                "CL.COD_CLIENTE = C.COD_CLIENTE " & vbNewLine &
                "WHERE" & vbNewLine &
                "C.TIPO_MOVCAIXA = 'Q' AND" & vbNewLine &
                "C.DTA_HRA_VENDA >= '" & sdtInicio & "' AND " & vbNewLine &
                "C.DTA_HRA_VENDA <= '" & sDtFinal & "'  AND " & vbNewLine &
                "C.COD_LOJA = '" & sCodLoja & "'" & vbNewLine &
                ") V ORDER BY CONVERT(DATETIME, V.DTA_HRA_VENDA, 103), V.NRO_VENDA, V.COD_CAIXA" & vbNewLine
        Catch ex As Exception
            sSql = String.Empty
        End Try
        Return sSql
    End Function
    ''' <summary>
    ''' Returns one row per register that sold in the store on sData. Style 112 turns the timestamp
    ''' into yyyymmdd text, so sData must be in that form, and every time of that day matches.
    ''' </summary>
    Public Shared Function VerificaCaixa(ByVal sCodloja As String, ByVal sData As String) As String
        Dim sSql As String
        sSql = " SELECT " & vbNewLine &
                " COD_LOJA, " & vbNewLine &
                " COD_CAIXA AS CAIXA " & vbNewLine &
                " FROM TB_VENDAS (NOLOCK) " & vbNewLine &
                " WHERE " & vbNewLine &
                " COD_LOJA = '" & sCodloja & "' AND " & vbNewLine &
                " CONVERT(VARCHAR,DTA_HRA_VENDA,112) = '" & sData & "' " & vbNewLine &
                " GROUP BY COD_LOJA,COD_CAIXA " & vbNewLine &
                " ORDER BY COD_CAIXA " & vbNewLine
        Return sSql
    End Function
    ''' <summary>
    ''' For the store's rows with flag sFlgIxrovel, bInicio True stamps DTA_INICIO with the server
    ''' time, and False sets it back to NULL.
    ''' </summary>
    Public Shared Function AtualizaIxrovel(ByVal sCodLoja As String, ByVal sFlgIxrovel As String, ByVal bInicio As Boolean) As String
        Dim sSql = " UPDATE TB_IXROVEL SET " & vbNewLine
        If bInicio Then
            sSql &= " DTA_INICIO = GETDATE() " & vbNewLine
        Else
            sSql &= " DTA_INICIO = NULL " & vbNewLine
        End If
        sSql &= " WHERE  " & vbNewLine &
            " COD_LOJA = '" & sCodLoja & "' AND  " & vbNewLine &
            " FLG_IXROVEL = '" & sFlgIxrovel & "' " & vbNewLine

        Return sSql
    End Function
    ''' <summary>
    ''' Removes every row with that store and flag, not just the oldest one.
    ''' </summary>
    Public Shared Function DeleteIxrovel(ByVal sCodLoja As String, ByVal sFlgIxrovel As String) As String
        Dim sSql = " DELETE TB_IXROVEL  " & vbNewLine &
            " WHERE  " & vbNewLine &
            " COD_LOJA = '" & sCodLoja & "' AND  " & vbNewLine &
            " FLG_IXROVEL = '" & sFlgIxrovel & "' " & vbNewLine
        Return sSql
    End Function
    ''' <summary>
    ''' Adds a request with DTA_SOLICITACAO set and DTA_INICIO left unset. InsertIxrovelInicio below
    ''' fills both columns from GETDATE() in a single insert.
    ''' </summary>
    Public Shared Function InsertIxrovel(ByVal sCodLoja As String, ByVal sFlgIxrovel As String) As String
        Dim sSql As String
        sSql = " INSERT INTO TB_IXROVEL( " & vbNewLine &
            " COD_LOJA, " & vbNewLine &
            " FLG_IXROVEL, " & vbNewLine &
            " DTA_SOLICITACAO) " & vbNewLine &
            " VALUES( " & vbNewLine &
            " '" & sCodLoja & "', " & vbNewLine &
            " '" & sFlgIxrovel & "', " & vbNewLine &
            " GETDATE()) " & vbNewLine

        Return sSql
    End Function
    Public Shared Function InsertIxrovelInicio(ByVal sCodLoja As String, ByVal sFlgIxrovel As String) As String
        Dim sSql As String
        sSql = " INSERT INTO TB_IXROVEL( " & vbNewLine &
            " COD_LOJA, " & vbNewLine &
            " FLG_IXROVEL, " & vbNewLine &
            " DTA_SOLICITACAO, " & vbNewLine &
            " DTA_INICIO) " & vbNewLine &
            " VALUES( " & vbNewLine &
            " '" & sCodLoja & "', " & vbNewLine &
            " '" & sFlgIxrovel & "', " & vbNewLine &
            " GETDATE(), " & vbNewLine &
            " GETDATE()) " & vbNewLine

        Return sSql
    End Function
    ''' <summary>
    ''' Lists the rows of every store for one flag, in request order. TEMPOS is the minutes since
    ''' the request. TEMPO is the minutes since the start, and it stays 0 while DTA_INICIO is NULL
    ''' because ISNULL substitutes the current time. A row requested 30 minutes ago and not yet
    ''' started gives TEMPOS 30 and TEMPO 0. IDE_SEQFIS numbers the rows from 1 in the same order.
    ''' </summary>
    Public Shared Function SelecionaIxrovel(ByVal sFlgIxrovel As String) As String
        Dim sSql As String
        sSql = " SELECT  " & vbNewLine &
            " COD_LOJA, " & vbNewLine &
            " FLG_IXROVEL, " & vbNewLine &
            " DTA_SOLICITACAO, " & vbNewLine &
            " DTA_INICIO, " & vbNewLine &
            " DATEDIFF(MINUTE,DTA_SOLICITACAO,GETDATE()) AS TEMPOS, " & vbNewLine &
            " DATEDIFF(MINUTE,ISNULL(DTA_INICIO,GETDATE()),GETDATE()) AS TEMPO, " & vbNewLine &
            " ROW_NUMBER() OVER(ORDER BY DTA_SOLICITACAO) AS IDE_SEQFIS " & vbNewLine &
            " FROM TB_IXROVEL (NOLOCK)" & vbNewLine &
            " WHERE " & vbNewLine &
            " FLG_IXROVEL = '" & sFlgIxrovel & "' " & vbNewLine &
            " ORDER BY DTA_SOLICITACAO " & vbNewLine
        Return sSql
    End Function
End Class
