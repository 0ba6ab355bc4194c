' These shared functions build SQL Server batches as text and return them to the caller to run.
' Some batches read named parameters such as @CODPRODUTO, @CODLOJA or @CODLOJANOVA, which the
' caller must bind before running them; others embed their arguments as literals after doubling
' single quotes. The batches cover monthly purchase and sales totals for one product in one store,
' index maintenance, copying one store's stock setup to another store, and insert-or-update writes
' for classifications, receipts, FCP rates, order items and credit plans. The functions wrapped in
' Try return String.Empty on an exception, so callers should check for an empty result before
' running it.
Imports System.Data.SqlClient

Partial Public Class StringConexao

#Region "Análise de Compra"

    Public Shared Function Historico_Compras(ByVal sMes As String) As String
        Try
            Historico_Compras = " SELECT 
 MONTH(v.DTA_MOVIMENTACAO) AS MES, 
 year(v.DTA_MOVIMENTACAO) as ano, 
 ISNULL((SELECT SUM(QTD_PEDIDO)   
				FROM TB_ITENS_MOVIMENTACAO 
				WHERE   
				DTA_MOVIMENTACAO >=  SUBSTRING(CONVERT(VARCHAR,V.DTA_MOVIMENTACAO,112),1,6) + '01 00:00:00' AND  
				DTA_MOVIMENTACAO <= DATEADD(D,-1,DATEADD(M,1, 
 CONVERT(DATETIME, SUBSTRING( 
 CONVERT(VARCHAR,V.DTA_MOVIMENTACAO,112),1,6) + '01 23:59:59')))  AND   
				COD_PRODUTO = @CODPRODUTO AND  
				COD_LOJA = @CODLOJA AND  
				FLG_MOVIMENTACAO = 'R'),0) AS QTA_COMPRA , 
 (ISNULL((SELECT SUM(QTD_PEDIDO)   
				FROM TB_ITENS_MOVIMENTACAO 
				WHERE   
				DTA_MOVIMENTACAO >=  SUBSTRING(CONVERT(VARCHAR,V.DTA_MOVIMENTACAO,112),1,6) + '01 00:00:00' AND  
				DTA_MOVIMENTACAO <= DATEADD(D,-1,DATEADD(M,1, 
 CONVERT(DATETIME, SUBSTRING( 
 CONVERT(VARCHAR,V.DTA_MOVIMENTACAO,112),1,6) + '01 23:59:59')))  AND   
				COD_PRODUTO = @CODPRODUTO AND  
				COD_LOJA = @CODLOJA AND  
				FLG_MOVIMENTACAO = 'V'  AND STS_ITEM_MOVIMENTACAO  NOT IN ('C','D')),0) - 
            ISNULL((SELECT SUM(QTD_PEDIDO)   
				FROM TB_ITENS_MOVIMENTACAO 
				WHERE   
				DTA_MOVIMENTACAO >=  SUBSTRING(CONVERT(VARCHAR,V.DTA_MOVIMENTACAO,112),1,6) + '01 00:00:00' AND  
				DTA_MOVIMENTACAO <= DATEADD(D,-1,DATEADD(M,1, 
 CONVERT(DATETIME, SUBSTRING( 
 CONVERT(VARCHAR,V.DTA_MOVIMENTACAO,112),1,6) + '01 23:59:59')))  AND   
				COD_PRODUTO = @CODPRODUTO AND  
				COD_LOJA = @CODLOJA AND  
				FLG_MOVIMENTACAO = 'V'  AND STS_ITEM_MOVIMENTACAO = 'D'),0))   AS QTA_VENDA  
 FROM TB_ITENS_MOVIMENTACAO  v 
 WHERE   
 v.DTA_MOVIMENTACAO >=  @DTAINICIAL AND   
 v.DTA_MOVIMENTACAO <= @DTAFINAL AND   
 v.COD_PRODUTO = @CODPRODUTO AND  
 v.COD_LOJA = @CODLOJA  AND 
 v.FLG_MOVIMENTACAO IN ('V','R') 
"
            ' The Like pattern matches any string that holds a character other than a digit, comma
            ' or space, so only lists such as "1, 2,3" reach the IN clause. Any other input, for
            ' example "1;2", silently drops the month filter, and every month in the range is
            ' returned. In VB a Nothing string compares equal to String.Empty, so passing Nothing
            ' also leaves the filter out.
            If sMes <> String.Empty AndAlso Not sMes Like "*[!0-9, ]*" Then
                Historico_Compras &= " AND MONTH(v.DTA_MOVIMENTACAO) in (" & sMes & ")"
            End If

            ' This is appended after the optional month filter because the filter belongs to the
            ' WHERE clause, which must come before GROUP BY. ORDER BY MES sorts by month number
            ' only, so when the range spans years, the same month from different years ends up
            ' next to each other.
            Historico_Compras &= " GROUP BY 
 year(v.DTA_MOVIMENTACAO), 
 MONTH(v.DTA_MOVIMENTACAO), 
 SUBSTRING(CONVERT(VARCHAR,V.DTA_MOVIMENTACAO,112),1,6) 
 ORDER BY MES  
"

        Catch ex As Exception
            ' The caller gets an empty string instead of an exception and must not run it.
            Historico_Compras = String.Empty
        End Try
    End Function

    Public Shared Function Historico_Cpa(ByVal iData As Integer, ByVal sDtaInicial As String, ByVal sDtaFinal As String) As String
        ' The dates are placed inside quoted SQL literals, so each single quote is doubled to keep
        ' it inside the literal.
        sDtaInicial = Replace(sDtaInicial, "'", "''")
        sDtaFinal = Replace(sDtaFinal, "'", "''")

        Historico_Cpa = " SELECT 
 SUBSTRING('" & sDtaInicial & "',5,2) AS MES, 
 SUBSTRING('" & sDtaInicial & "',1,4) AS ANO, 
 ISNULL(SUM(CASE WHEN I.FLG_MOVIMENTACAO = 'R' THEN ISNULL(I.QTD_PEDIDO,0) *  CASE WHEN ISNULL(QTD_EMBALAGEM,0) = 0 THEN PE.QTA_EMBALAGEM ELSE ISNULL(QTD_EMBALAGEM,0) END ELSE 0 END),0) AS QTA_COMPRA, 
 ISNULL(SUM(CASE WHEN I.FLG_MOVIMENTACAO = 'V' AND STS_ITEM_MOVIMENTACAO NOT IN ('C','D') THEN ISNULL(I.QTD_PEDIDO,0) WHEN I.FLG_MOVIMENTACAO = 'V' AND STS_ITEM_MOVIMENTACAO = 'D' THEN ISNULL(I.QTD_PEDIDO,0) * -1 ELSE 0 END),0) AS QTA_VENDA 
 FROM TB_ITENS_MOVIMENTACAO I  
 LEFT OUTER JOIN TB_PRODUTO_ESTOQUE PE ON 
 PE.COD_PRODUTO = I.COD_PRODUTO AND 
 PE.COD_LOJA = I.COD_LOJA 
 LEFT OUTER JOIN TB_NOTA N ON 
 N.NRO_NOTA = I.NRO_MOVIMENTACAO AND 
 N.DTA_HRA_NOTA = I.DTA_MOVIMENTACAO AND 
 N.COD_LOJA = I.COD_LOJA 
 WHERE    
 ((I.DTA_MOVIMENTACAO >=  '" & sDtaInicial & " 00:00:00' AND   
   I.DTA_MOVIMENTACAO <=  '" & sDtaFinal & " 23:59:59'  AND    
   I.FLG_MOVIMENTACAO = 'V') OR 
  (I.DTA_MOVIMENTACAO >=  '" & sDtaInicial & " 00:00:00' AND   
   I.DTA_MOVIMENTACAO <=  '" & sDtaFinal & " 23:59:59'  AND    
   I.FLG_MOVIMENTACAO = 'R')) AND 
 I.COD_PRODUTO = @CODPRODUTO And   
 I.COD_LOJA = @CODLOJA   
"

    End Function

#End Region

    ''' <summary>
    ''' Produces a batch that numbers every table in the current database 1..N into #TESTE through
    ''' ROW_NUMBER. A WHILE counter running from 1 to N then visits each table exactly once and
    ''' rebuilds all of its indexes with FILLFACTOR 99, in tempdb, with automatic statistics
    ''' recompute turned off. Each rebuild runs in its own transaction. The table is found in
    ''' sys.tables by name alone, and that name is concatenated without brackets into the dynamic
    ''' ALTER INDEX. #TESTE is dropped first when it is left over from an earlier run in the same
    ''' session, so CREATE TABLE does not fail.
    ''' </summary>
    Public Shared Function Index(ByVal sBanco As String) As String
        ' sBanco goes inside a quoted literal in the sys.databases lookup, so single quotes are
        ' doubled.
        sBanco = Replace(sBanco, "'", "''")

        Index = " DECLARE @ID INT, 
         @OBJID INT, 
		   @PERMOV INT, 
		   @DSCARQ AS VARCHAR(100), 
		   @CONTADOR AS INT, 
		   @TOTAL AS INT,
		   @TABELA AS VARCHAR(100)

 IF OBJECT_ID('tempdb..#TESTE') IS NOT NULL
 BEGIN
	 DROP TABLE #TESTE
 END

 CREATE TABLE #TESTE(NOME VARCHAR(100), CONTADOR INT)

 INSERT INTO #TESTE (NOME,CONTADOR)((SELECT NAME, ROW_NUMBER() OVER(ORDER BY NAME)  FROM SYS.TABLES))

 SELECT @TOTAL = (SELECT COUNT(*) FROM #TESTE), @CONTADOR = 0

 WHILE @CONTADOR < @TOTAL
 BEGIN

 SELECT @CONTADOR = @CONTADOR + 1

 SELECT @TABELA = (SELECT NOME FROM #TESTE WHERE CONTADOR = @CONTADOR)
 
 SELECT @ID = (SELECT DATABASE_ID FROM SYS.DATABASES WHERE NAME = '" & sBanco & "'),
	   @OBJID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = @TABELA),
	   @DSCARQ = (SELECT NAME FROM SYS.SYSFILES WHERE GROUPID = 0)

 begin transaction 
 EXEC ('ALTER INDEX ALL ON ' + @TABELA + '
	   REBUILD WITH (FILLFACTOR = 99, SORT_IN_TEMPDB = ON,
              STATISTICS_NORECOMPUTE = ON);')
 commit 

 END

 DROP TABLE #TESTE
"

    End Function

    ''' <summary>
    ''' Produces a cursor batch over the named indexes of the current database that have more than
    ''' 5% fragmentation and more than 10 pages. The cursor visits the largest indexes first, then
    ''' the most fragmented. An index at 5–30% inclusive is reorganized, for example 12.5%. An index
    ''' above 30% is rebuilt, for example 45%. RAISERROR with severity 0 and NOWAIT runs after each
    ''' index so that pending messages reach the client during a long run rather than only at the
    ''' end. The batch needs no parameters.
    ''' </summary>
    Public Shared Function IndexTabela() As String
        IndexTabela = "DECLARE @tableName nvarchar(500) 
DECLARE @indexName nvarchar(500) 
DECLARE @percentFragment decimal(11,2) 
DECLARE @page_count int
DECLARE FragmentedTableList cursor for 


SELECT  dbtables.[name] AS 'Table',
    dbindexes.[name] AS 'Index',
    indexstats.avg_fragmentation_in_percent,
    indexstats.page_count
FROM sys.dm_db_index_physical_stats (DB_ID(), NULL, NULL, NULL, NULL) AS indexstats
INNER JOIN sys.tables dbtables 
  ON dbtables.[object_id] = indexstats.[object_id]
INNER JOIN sys.schemas dbschemas 
  ON dbtables.[schema_id] = dbschemas.[schema_id]
INNER JOIN sys.indexes dbindexes 
  ON dbindexes.[object_id] = indexstats.[object_id]
  AND indexstats.index_id = dbindexes.index_id
  AND dbindexes.[name] IS NOT NULL
WHERE indexstats.database_id = DB_ID()
    AND indexstats.avg_fragmentation_in_percent > 05
    AND indexstats.page_count  > 10 
ORDER BY indexstats.page_count DESC, indexstats.avg_fragmentation_in_percent DESC
 
OPEN FragmentedTableList 
FETCH NEXT FROM FragmentedTableList  
INTO @tableName, @indexName, @percentFragment, @page_count
 
WHILE @@FETCH_STATUS = 0 
  BEGIN 
    --PRINT 'Processando ' + @indexName + ' na tabela ' + @tableName + ' com ' + CAST(@percentFragment AS NVARCHAR(50)) + '% fragmentado' 

    IF(@percentFragment BETWEEN 05 AND 30) 
      BEGIN 
        
        EXEC( 'ALTER INDEX ' +  @indexName + ' ON ' + @tableName + ' REORGANIZE;') 
       -- PRINT 'Concluindo a reorganização do índice ' + @indexName + ' da tabela ' + @tableName 
		--WAITFOR DELAY '00:00:00.100' 
      END 
    ELSE IF (@percentFragment > 30)
      BEGIN 
        EXEC( 'ALTER INDEX ' +  @indexName + ' ON ' + @tableName + ' REBUILD; ') 
        --PRINT 'Concluindo a recriação do índice ' + @indexName + ' da tabela ' + @tableName 
		--WAITFOR DELAY '00:00:00.100' 
    END  
	ELSE 
	begin
	   print @tablename + ' OK'
		--WAITFOR DELAY '00:00:00.100' 
	end
    --raiserror ('Processando %s na tabela %s com %s', 0, 1, @indexName, @tableName, @percentFragment) with nowait;
	raiserror (N'', 0, 1) with nowait;

    FETCH NEXT FROM FragmentedTableList  
    INTO @tableName, @indexName, @percentFragment,@page_count
  END 
CLOSE FragmentedTableList 
DEALLOCATE FragmentedTableList
--print '[FIM]'
"

    End Function

    Public Shared Function Inicial(ByVal bOperacao As Boolean, ByVal bControlado As Boolean) As String
        Try
            Inicial = " delete from tb_produto_estoque where cod_loja = @codlojanova 
 insert into tb_produto_estoque( 
 COD_PRODUTO, 
 COD_LOJA, 
 DTA_COMPRA, 
 DTA_ATUAL, 
 DTA_VALIDADE, 
 FLAG_MAXIMO, 
 PORCENTO_DESCONTO, 
 DESCONTO_MAXIMO, 
 VALOR_PRECO_ANTERIOR, 
 VALOR_VENDA, 
 VALOR_DESCONTO_1, 
 VALOR_COMPRA, 
 COD_ENDERECO_PRODUTO, 
 CURVA_ABCQ, 
 CURVA_ABCv, 
 CURVA_RANKQ, 
 CURVA_RANKV, 
 DTA_ESTOQUE_ZERADO, 
 DTA_ULTIMA_COMPRA, 
 DTA_ULTIMA_ENTRADA, 
 DTA_ULTIMA_VENDA, 
 FLAG_ENDERECO, 
 QTA_DEMANDA_CALCULADA, 
 QTA_DEMANDA_INFORMADA, 
 QTA_EMPE, 
 QTA_FALTA, 
 QTA_ESTOQUE, 
 QTA_ESTOQUE_MINIMO, 
 QTA_PENDENTE, 
 VALOR_PMU, 
 COD_LOTE, 
 FLAG_ETIQUETA, 
 FLAG_CONTROLE, 
 DTA_ALTERACAO_VALOR, 
 DTA_ULT_ALTERACAO, 
 QTA_EMBALAGEM, 
 PER_MARGEM, 
 PER_CONVERSOR, 
 STATUS_PRODUTO, 
 FLG_MARGEM)(( 
 select  
 COD_PRODUTO, 
 @CODLOJANOVA, 
 @DATA, 
 @DATA, 
 DTA_VALIDADE, 
 FLAG_MAXIMO, 
 PORCENTO_DESCONTO, 
 DESCONTO_MAXIMO, 
 VALOR_PRECO_ANTERIOR, 
 VALOR_VENDA, 
 VALOR_DESCONTO_1, 
 VALOR_COMPRA, 
 COD_ENDERECO_PRODUTO, 
 'D', 
 'D', 
 'D', 
 'D', 
 @DATA, 
 @DATA, 
 @DATA, 
 @DATA, 
 FLAG_ENDERECO, 
 0, 
 0, 
 0, 
 0, 
 0, 
 0, 
 0, 
 0, 
 COD_LOTE, 
 FLAG_ETIQUETA, 
 FLAG_CONTROLE, 
 DTA_ALTERACAO_VALOR, 
 GETDATE(), 
 QTA_EMBALAGEM, 
 PER_MARGEM, 
 PER_CONVERSOR, 
 STATUS_PRODUTO, 
 FLG_MARGEM 
 from tb_produto_estoque where cod_loja = @CODLOJA))
"
            ' Fiscal operations are copied the same way, delete and then insert, but only if
            ' TB_OPERACAO_FISCAL exists in the database.
            If bOperacao = True Then
                Inicial = Inicial & " IF EXISTS ( SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_OPERACAO_FISCAL') 
 BEGIN 
       delete from tb_OPERACAO_FISCAL where cod_loja = @codlojanova 
       INSERT INTO TB_OPERACAO_FISCAL( 
     COD_CLASSIFICACAO, 
		IDE_CFOP, 
		COD_TRIBUTACAO, 
		COD_SITUACAO, 
		FLG_TIPO_OPERACAO, 
		FLG_OPERACAO, 
		COD_ORIGEM, 
		COD_MVA, 
		PER_TRIBUTACAO, 
		PER_SITUACAO, 
		FLG_CGCPF, 
		FLG_PRINCIPAL, 
		FLG_ESTADO, 
		VLR_IPI, 
		DSC_OPERACAO, 
		FLG_DEFAULT, 
		COD_PIS, 
		COD_COFINS,
		COD_LOJA, 
		DTA_ULT_ALTERACAO) 
     ((SELECT  
     COD_CLASSIFICACAO, 
		IDE_CFOP, 
		COD_TRIBUTACAO, 
		COD_SITUACAO, 
		FLG_TIPO_OPERACAO, 
		FLG_OPERACAO, 
		COD_ORIGEM, 
		COD_MVA, 
		PER_TRIBUTACAO, 
		PER_SITUACAO, 
		FLG_CGCPF, 
		FLG_PRINCIPAL, 
		FLG_ESTADO, 
		VLR_IPI, 
		DSC_OPERACAO, 
		FLG_DEFAULT, 
		COD_PIS, 
		COD_COFINS,
		@CODLOJANOVA, 
	   GETDATE() 
     FROM TB_OPERACAO_FISCAL WHERE COD_LOJA = @CODLOJA)) 
 END 
"

            End If
            ' Controlled-product rows are copied only when requested and when TB_CONTROLADO
            ' exists. The IF block is opened here and closed after the INSERT is appended.
            If bControlado = True Then
                Inicial = Inicial & " IF EXISTS ( SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_CONTROLADO') 
 BEGIN 
       delete from tb_CONTROLADO where cod_loja = @codlojanova 
"
                Inicial = Inicial & "INSERT INTO TB_CONTROLADO ( 
COD_PRODUTO, 
COD_MS, 
COD_DCB, 
DSC_APRESENTACAO, 
DSC_SUBSTANCIA, 
COD_RECEITUARIO, 
COD_TIPO_LIVRO, 
DSC_LISTA, 
FLG_BMPO, 
FLG_MENSAL, 
STS_CONTROLADO, 
QTD_PADRAO, 
FLG_SNGPC, 
DTA_ULT_ALTERACAO, 
COD_LOJA) 
(( 
SELECT 
COD_PRODUTO, 
COD_MS, 
COD_DCB, 
DSC_APRESENTACAO, 
DSC_SUBSTANCIA, 
COD_RECEITUARIO, 
COD_TIPO_LIVRO, 
DSC_LISTA, 
FLG_BMPO, 
FLG_MENSAL, 
STS_CONTROLADO, 
QTD_PADRAO, 
FLG_SNGPC, 
GETDATE(), 
@CODLOJANOVA 
FROM TB_CONTROLADO 
WHERE 
COD_LOJA = @CODLOJA 
)) 
"
                ' This END closes the BEGIN opened by the IF EXISTS above, and it has to come
                ' after the INSERT text.
                Inicial = Inicial & " END 
"
            End If
        Catch ex As Exception
            Inicial = String.Empty
        End Try
    End Function

    Public Shared Function InserirClassificacao() As String
        Try
            InserirClassificacao = " DECLARE @CODAUX VARCHAR(2) 
 SELECT @CODAUX = (SELECT TOP 1 COD_CLASSIFICACAO FROM TB_CLASSIFICACAO WHERE DSC_CLASSIFICACAO = @DSCCLASSIFICACAO)
 IF @CODAUX IS NULL 
 BEGIN 
   IF NOT EXISTS(SELECT COD_CLASSIFICACAO FROM TB_CLASSIFICACAO WHERE COD_CLASSIFICACAO = @CODCLASSIFICACAO) 
   BEGIN 
      INSERT INTO TB_CLASSIFICACAO (
         COD_CLASSIFICACAO, 
         DSC_CLASSIFICACAO, 
         DTA_ULT_ALTERACAO) 
      VALUES (
         @CODCLASSIFICACAO, 
         @DSCCLASSIFICACAO, 
         GETDATE()) 
    END 
 END
 ELSE
 BEGIN
   UPDATE TB_CLASSIFICACAO SET
      DTA_ULT_ALTERACAO=GETDATE()
   WHERE COD_CLASSIFICACAO = @CODAUX 
 END
"

        Catch ex As Exception
            InserirClassificacao = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Inserts or updates one TB_CUPOM row keyed by store, terminal, issue date and receipt type.
    ''' On the update path every non-key column is overwritten. All text arguments are embedded as
    ''' quoted literals after doubling single quotes. Integers go in unquoted. Decimals are
    ''' formatted in the current culture and any comma is turned into a dot, so 12,50 from a comma
    ''' culture becomes 12.50, which SQL Server reads as a number.
    ''' </summary>
    Public Shared Function InsertCupom(ByVal sCOD_LOJA As String, ByVal sCOD_TERMINAL As String, ByVal sDTA_EMISSAO As String, ByVal sFLG_TIPO_CUPOM As String, ByVal sDSC_CUPOM As String, ByVal sNRO_MOVIMENTACAO As String, ByVal sDTA_MOVIMENTACAO As String, ByVal iCOO As Integer, ByVal iCCF As Integer, ByVal iCDC As Integer, ByVal iGRG As Integer, ByVal iGNF As Integer, ByVal sFLG_ESTORNO As String, ByVal dVLR_ESTORNO As Decimal, ByVal dVLR_PAGAMENTO As Decimal) As String
        ' FUNÇÃO PARA INSERÇÃO DO CUPOM FISCAL
        sCOD_LOJA = Replace(sCOD_LOJA, "'", "''")
        sCOD_TERMINAL = Replace(sCOD_TERMINAL, "'", "''")
        sDTA_EMISSAO = Replace(sDTA_EMISSAO, "'", "''")
        sFLG_TIPO_CUPOM = Replace(sFLG_TIPO_CUPOM, "'", "''")
        sDSC_CUPOM = Replace(sDSC_CUPOM, "'", "''")
        sNRO_MOVIMENTACAO = Replace(sNRO_MOVIMENTACAO, "'", "''")
        sDTA_MOVIMENTACAO = Replace(sDTA_MOVIMENTACAO, "'", "''")
        sFLG_ESTORNO = Replace(sFLG_ESTORNO, "'", "''")

        InsertCupom = "IF NOT EXISTS(SELECT COD_TERMINAL FROM TB_CUPOM  
										WHERE 
										COD_LOJA = '" & sCOD_LOJA & "' AND 
										COD_TERMINAL = '" & sCOD_TERMINAL & "' AND 
										DTA_EMISSAO = '" & sDTA_EMISSAO & "'AND 
										FLG_TIPO_CUPOM ='" & sFLG_TIPO_CUPOM & "') 
BEGIN 
		INSERT INTO TB_CUPOM( 
					COD_LOJA, 
				    COD_TERMINAL, 
				    DTA_EMISSAO, 
				    FLG_TIPO_CUPOM, 
					DSC_CUPOM, 
				    NRO_MOVIMENTACAO, 
				    DTA_MOVIMENTACAO, 
				    COO, 
				    CCF, 
				    CDC, 
				    GRG, 
				    GNF, 
				    FLG_ESTORNO, 
				    VLR_ESTORNO, 
               VLR_PAGAMENTO) 
					VALUES( 
					'" & sCOD_LOJA & "', 
				    '" & sCOD_TERMINAL & "', 
				    '" & sDTA_EMISSAO & "', 
				    '" & sFLG_TIPO_CUPOM & "', 
					'" & sDSC_CUPOM & "', 
				    '" & sNRO_MOVIMENTACAO & "', 
				    '" & sDTA_MOVIMENTACAO & "', 
" & iCOO & ", 
" & iCCF & ", 
" & iCDC & ", 
" & iGRG & ", 
" & iGNF & ", 
                '" & sFLG_ESTORNO & "', 
" & dVLR_ESTORNO.ToString.Replace(",", ".") & ", 
" & dVLR_PAGAMENTO.ToString.Replace(",", ".") & ") 
END 
ELSE 
BEGIN 
		UPDATE TB_CUPOM SET 
				DSC_CUPOM = '" & sDSC_CUPOM & "' , 
				NRO_MOVIMENTACAO = '" & sNRO_MOVIMENTACAO & "' , 
				DTA_MOVIMENTACAO = '" & sDTA_MOVIMENTACAO & "' , 
				COO = " & iCOO & " , 
				CCF = " & iCCF & " , 
				CDC = " & iCDC & " , 
				GRG = " & iGRG & " , 
				GNF = " & iGNF & " , 
				FLG_ESTORNO = '" & sFLG_ESTORNO & "' , 
				VLR_ESTORNO = " & dVLR_ESTORNO.ToString.Replace(",", ".") & ",  
				VLR_PAGAMENTO = " & dVLR_PAGAMENTO.ToString.Replace(",", ".") & "  
				WHERE 
				COD_LOJA = '" & sCOD_LOJA & "' AND 
				COD_TERMINAL = '" & sCOD_TERMINAL & "' AND 
				DTA_EMISSAO = '" & sDTA_EMISSAO & "'AND 
				FLG_TIPO_CUPOM ='" & sFLG_TIPO_CUPOM & "' 
END 
"
    End Function

    ''' <summary>
    ''' The function declares no return type, so it returns the built string typed as Object. The
    ''' whole batch runs only if the product exists in TB_PRODUTO_BASICO; otherwise nothing is
    ''' written. Inside that check it inserts or updates the TB_FCP_UF row for the product and UF
    ''' pair, setting PER_FCP and DTA_ULT_ALTERACAO.
    ''' </summary>
    Public Shared Function InsertFCP(ByVal sCodProd As String, ByVal sUF As String, ByVal dPerFcp As Decimal)
        sCodProd = Replace(sCodProd, "'", "''")
        sUF = Replace(sUF, "'", "''")

        InsertFCP = " IF EXISTS (SELECT COD_PRODUTO FROM TB_PRODUTO_BASICO WHERE COD_PRODUTO = '" & sCodProd & "') 
 BEGIN 
"
        ' The fragments that follow must be appended in this order. Their BEGIN and END pairs only
        ' balance once the final fragment closes both the inner IF/ELSE and the outer IF EXISTS.
        InsertFCP &= " IF NOT EXISTS(SELECT UF FROM TB_FCP_UF WHERE COD_PRODUTO = '" & sCodProd & "' AND UF = '" & sUF & "')
 BEGIN 
"
        InsertFCP &= " INSERT INTO TB_FCP_UF(
 COD_PRODUTO,
 UF, 
 PER_FCP, 
 DTA_ULT_ALTERACAO) 
 VALUES (
'" & sCodProd & "', 
'" & sUF & "', 
" & dPerFcp.ToString.Replace(",", ".") & ", 
 GETDATE())
"

        InsertFCP &= " END 
 ELSE 
 BEGIN 
"
        InsertFCP &= " UPDATE TB_FCP_UF SET 
 DTA_ULT_ALTERACAO = GETDATE(), 
 PER_FCP = " & dPerFcp.ToString.Replace(",", ".") & "
 WHERE 
 COD_PRODUTO = '" & sCodProd & "' AND 
 UF = '" & sUF & "' 
"
        InsertFCP &= " END 
 END 
"
    End Function

    ''' <summary>
    ''' Builds a plain INSERT into TB_PEDIDO_PRODUTO with every value embedded as a literal. The
    ''' batch itself does no existence check, so each call adds another row. iIdePed is written
    ''' inside quotes and left to SQL Server to convert. Decimal quantities and values get the same
    ''' comma-to-dot change as the other builders.
    ''' </summary>
    Public Shared Function InserirPedidoProduto(ByVal sCodLoja As String, ByVal sDscProd As String, ByVal sNroLindt As String, ByVal dQtaAten As Decimal, ByVal dQtaEmb As Decimal, ByVal dQtaped As Decimal, ByVal dQtaPend As Decimal, ByVal sStatus As String, ByVal dVlrDesc1 As Decimal, ByVal dVlrDesc2 As Decimal, ByVal dVlrDesc3 As Decimal, ByVal dVenda As Decimal, ByVal sCodProd As String, ByVal iIdePed As Integer, ByVal sNroPed As String, ByVal sNroCfop As String) As String
        sCodLoja = Replace(sCodLoja, "'", "''")
        sDscProd = Replace(sDscProd, "'", "''")
        sNroLindt = Replace(sNroLindt, "'", "''")
        sStatus = Replace(sStatus, "'", "''")
        sCodProd = Replace(sCodProd, "'", "''")
        sNroPed = Replace(sNroPed, "'", "''")
        sNroCfop = Replace(sNroCfop, "'", "''")

        InserirPedidoProduto = " INSERT INTO TB_PEDIDO_PRODUTO (
 COD_PRODUTO, 
 DSC_PRODUTO, 
 NRO_LINDT, 
 IDE_PEDIDO, 
 QTA_ATENDIDA, 
 QTA_EMBALAGEM, 
 QTA_PEDIDA, 
 QTA_PENDENTE, 
 STATUS_PEDIDO_PRODUTO, 
 VLR_DESC1, 
 VLR_DESC2, 
 VLR_DESC3, 
 VLR_VENDA, 
 NRO_PEDIDO, 
 COD_LOJA, 
 NRO_CFOP) 
 VALUES ( 
 '" & sCodProd & "', 
 '" & sDscProd & "', 
 '" & sNroLindt & "', 
 '" & iIdePed & "', 
 " & dQtaAten.ToString.Replace(",", ".") & " , 
 " & dQtaEmb.ToString.Replace(",", ".") & ", 
 " & dQtaped.ToString.Replace(",", ".") & ", 
 " & dQtaPend.ToString.Replace(",", ".") & ", 
 '" & sStatus & "', 
 " & dVlrDesc1.ToString.Replace(",", ".") & ", 
 " & dVlrDesc2.ToString.Replace(",", ".") & ", 
 " & dVlrDesc3.ToString.Replace(",", ".") & ", 
 " & dVenda.ToString.Replace(",", ".") & ", 
 '" & sNroPed & "', 
 '" & sCodLoja & "', 
 '" & sNroCfop & "') 
"
    End Function
    Public Shared Function InsertCrediario() As String
        Try
            InsertCrediario = "DECLARE @CODCREDIARIO INT
 SELECT @CODCREDIARIO=
 (SELECT ISNULL(MAX(COD_CREDIARIO),0)+1
 FROM TB_CREDIARIO WHERE COD_LOJA=@CODLOJA) 
"
            InsertCrediario &= "INSERT
 INTO TB_CREDIARIO
 (
 COD_CREDIARIO,
 QTD_PARCELAS,
 QTD_PERIODO,
 NRO_INICIAL,
 PER_JUROS,
 VLR_MINIMO,
 COD_LOJA,
 DTA_ULT_ALTERACAO,
 COD_USUARIO
 ) VALUES (
 @CODCREDIARIO,
 @QTDPARCELAS,
 @QTDPERIODO,
 @NROINICIAL,
 @PERJUROS,
 @VLRMINIMO,
 @CODLOJA,
 GETDATE(),
 @CODUSUARIO)"

        Catch ex As Exception
            InsertCrediario = String.Empty
        End Try
    End Function

End Class
