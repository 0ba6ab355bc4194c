' Builds, without running it, one T-SQL batch that drops the primary-key constraints of many
' tables, each drop behind an existence check so the text can be run again on a database where
' some keys are already gone. The private shared function only returns the text, and whoever calls
' it inside Script must execute it. A few blocks do more: they drop foreign keys first, remove a
' column, or rebuild one key with an extra column. If building the text throws, an empty string is
' returned instead of part of a script.
Imports System.Data, System.Data.SqlClient, System.Configuration, System.IO, System.Xml, Microsoft.VisualBasic.FileIO, System.Text, System.Text.RegularExpressions, Newtonsoft.Json

Partial Public Class Script

#Region "ALTERA PRIMARY KEY"

    ''' <summary>
    ''' Returns the text in a form SQL Server can run as one batch; it opens no connection and does
    ''' not touch the database itself.
    ''' </summary>
    Private Shared Function AltPrimaryKey() As String

        ' Each fragment is appended in order, and the order matters where one drop depends on
        ' another, as in the linha-produto and acessos blocks.
        Dim _query As String

        ' Each fragment ends with a line break, so the next IF starts on its own line and keywords
        ' such as END and IF never run together.
        Try

            ' The pattern repeated below looks the constraint name up in SYS.OBJECTS and drops it
            ' only when found, so a missing key is skipped rather than raising an error that would
            ' stop the batch.
            _query = " IF EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'PK_TB_CARTOES') 
 BEGIN 
       ALTER TABLE TB_CARTOES 
             DROP CONSTRAINT PK_TB_CARTOES 
 END  
"
            _query += " IF EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_ACESSOS_PK') 
 BEGIN 
       ALTER TABLE TB_ACESSOS 
             DROP CONSTRAINT TB_ACESSOS_PK 
 END  
"
            _query += " IF EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'PK_TB_MODULOS') 
 BEGIN 
       ALTER TABLE TB_MODULOS 
             DROP CONSTRAINT PK_TB_MODULOS 
 END  
"
            _query += " IF EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'PK_TB_MODULOS_IXROVEL') 
 BEGIN 
       ALTER TABLE TB_MODULOS_IXROVEL 
             DROP CONSTRAINT PK_TB_MODULOS_IXROVEL 
 END  
"
            ' Two possible key names for TB_USUARIO_SISTEMA are checked one after the other, so
            ' whichever of them exists is dropped, and both are dropped if both exist.
            _query += " IF EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'PK_TB_USUARIO_SISTEMA')  
 BEGIN  
        ALTER TABLE TB_USUARIO_SISTEMA  
           DROP CONSTRAINT PK_TB_USUARIO_SISTEMA  
 END 
"
            _query += " IF EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'PK_TB_USUARIO_SISTEMA_1')  
 BEGIN  
        ALTER TABLE TB_USUARIO_SISTEMA  
           DROP CONSTRAINT PK_TB_USUARIO_SISTEMA_1  
 END 
"
            _query += " IF EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'PK_TB_CONSUMIDOR_SEC_1')
 BEGIN 
      ALTER TABLE TB_CONSUMIDOR_SEC 
            DROP CONSTRAINT PK_TB_CONSUMIDOR_SEC_1
 END 
"
            _query += " IF EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'PK_TB_CONSUMIDOR_SEC_PK') 
 BEGIN 
       ALTER TABLE TB_CONSUMIDOR_SEC  
	           DROP CONSTRAINT PK_TB_CONSUMIDOR_SEC_PK 
 END 
"
            _query += " IF EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'PK_TB_DETALHE_FABRICANTE')
 BEGIN 
     ALTER TABLE TB_DETALHE_FABRICANTE 
        DROP CONSTRAINT PK_TB_DETALHE_FABRICANTE
 END 
"
            _query += " IF EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'PK_TB_FABRICANTE')
 BEGIN 
     ALTER TABLE TB_FABRICANTE 
        DROP CONSTRAINT PK_TB_FABRICANTE
 END 
"
            _query += " IF EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'PK_TB_GRUPO_COMISSAO') 
 BEGIN 
       ALTER TABLE TB_GRUPO_COMISSAO
          DROP CONSTRAINT PK_TB_GRUPO_COMISSAO 
 END
"
            _query += " IF EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'PK_TB_GRUPO_EMPRESA')
 BEGIN 
      ALTER TABLE TB_GRUPO_EMPRESA 
         DROP CONSTRAINT PK_TB_GRUPO_EMPRESA
 END 
"
            _query += " IF EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'PK_TB_ITENS') 
 BEGIN 
	      ALTER TABLE TB_ITENS 
	             DROP CONSTRAINT PK_TB_ITENS 
 END 
"
            _query += " IF EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'PK_TB_VDA_MOVCAIXA') 
 BEGIN 
	      ALTER TABLE TB_VDA_MOVCAIXA 
	          DROP CONSTRAINT PK_TB_VDA_MOVCAIXA
 END 
"
            _query += " IF EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'PK_TB_OCORRENCIA')
 BEGIN 
      ALTER TABLE TB_OCORRENCIA 
           DROP CONSTRAINT PK_TB_OCORRENCIA
 END 
"
            _query += " IF EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'PK_TB_PRODUTO_BASICO') 
 BEGIN 
     ALTER TABLE TB_PRODUTO_BASICO 
	      DROP CONSTRAINT PK_TB_PRODUTO_BASICO 
 END 
"
            _query += " IF EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'PK_TB_PRODUTO_FABRICANTE') 
 BEGIN 
    ALTER TABLE TB_PRODUTO_FORNECEDOR  
			DROP CONSTRAINT PK_TB_PRODUTO_FABRICANTE 
 END 
"
            _query += " IF EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'PK_TB_PROMO_LINHA_PK')
 BEGIN 
      ALTER TABLE TB_PROMO_LINHA 
           DROP CONSTRAINT PK_TB_PROMO_LINHA_PK
 END 
"
            _query += " IF EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'PK_TB_PROMO_PRODUTO_1') 
 BEGIN 
      ALTER TABLE TB_PROMO_PRODUTO  
	      DROP CONSTRAINT PK_TB_PROMO_PRODUTO_1 
 END 
"
            _query += " IF EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'PK_TB_TIPO_CONCILIACAO') 
 BEGIN 
	   ALTER TABLE TB_TIPO_CONCILIACAO 
     	 DROP CONSTRAINT PK_TB_TIPO_CONCILIACAO 
 END 
"
            _query += " IF EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'PK_TB_TIPO_MOVCAIXA') 
 BEGIN 
	     ALTER TABLE TB_TIPO_MOVCAIXA 
	        DROP CONSTRAINT PK_TB_TIPO_MOVCAIXA
 END 
"
            ' TB_TIPO_MOVCAIXA is checked for three key names in a row. Each test is independent,
            ' so a database carrying any one of them ends this part with none.
            _query += " IF EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_TP_MOVCAIXA_PK') 
 BEGIN 
	     ALTER TABLE TB_TIPO_MOVCAIXA 
	        DROP CONSTRAINT TB_TP_MOVCAIXA_PK
 END 
"
            _query += " IF EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'PK_TB_TP_MOVCAIXA') 
 BEGIN 
	     ALTER TABLE TB_TIPO_MOVCAIXA 
	        DROP CONSTRAINT PK_TB_TP_MOVCAIXA
 END 
"
            _query += " IF EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_PROMO_LOJA_PK1')
 BEGIN 
      ALTER TABLE TB_PROMO_LOJA 
           DROP CONSTRAINT TB_PROMO_LOJA_PK1
 END 
"
            ' SQL Server refuses to drop a primary key while a foreign key still references it, so
            ' the two foreign keys on TB_LINHA_PADRAO and TB_PROMO_LINHA are dropped inside this
            ' block before PK_TB_LINHA_PRODUTO itself.
            _query += " IF EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'PK_TB_LINHA_PRODUTO')
 BEGIN 
       IF EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_LINHA_PADRAO_TB_LINHA_PRODUTO_FK')
       BEGIN 
             ALTER TABLE TB_LINHA_PADRAO 
                DROP CONSTRAINT TB_LINHA_PADRAO_TB_LINHA_PRODUTO_FK
       END 
       IF EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_PROMO_LINHA_TB_LINHA_PRODUTO_FK')
       BEGIN 
             ALTER TABLE TB_PROMO_LINHA 
                DROP CONSTRAINT TB_PROMO_LINHA_TB_LINHA_PRODUTO_FK
       END 
       ALTER TABLE TB_LINHA_PRODUTO 
           DROP CONSTRAINT PK_TB_LINHA_PRODUTO
 END 
"
            ' This comes after the linha-produto block, so the foreign key on TB_LINHA_PADRAO is
            ' already gone when this table's own key is dropped.
            _query += " IF EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_LINHA_PADRAO_PK') 
 BEGIN 
         ALTER TABLE TB_LINHA_PADRAO 
            DROP CONSTRAINT TB_LINHA_PADRAO_PK 
 END 
"
            _query += " IF EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'PK_TB_CODIGO_ALTERNATIVO')
 BEGIN 
      ALTER TABLE TB_CODIGO_ALTERNATIVO 
           DROP CONSTRAINT PK_TB_CODIGO_ALTERNATIVO
 END 
"
            _query += " IF EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_COFINS_PK') 
 BEGIN 
	     ALTER TABLE TB_COFINS 
	        DROP CONSTRAINT TB_COFINS_PK 
 END 
"
            _query += " IF EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_PIS_PK') 
 BEGIN 
	     ALTER TABLE TB_PIS 
	        DROP CONSTRAINT TB_PIS_PK 
 END 
"
            ' Fragments from here on start without a leading space; the line break that ends the
            ' previous fragment still separates the statements.
            _query += "IF EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'PK_TB_CONSULTA_CHEQUE') 
BEGIN  
      ALTER TABLE TB_CONSULTA_CHEQUE 
         DROP CONSTRAINT PK_TB_CONSULTA_CHEQUE 
 End 
"
            _query += "IF EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'PK_TB_TEF') 
BEGIN 
      ALTER TABLE TB_TEF 
          DROP CONSTRAINT PK_TB_TEF 
End 
"
            _query += "IF EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'PK_TB_TIPO_SERVICO') 
BEGIN 
	     ALTER TABLE TB_TIPO_SERVICO 
		        DROP CONSTRAINT PK_TB_TIPO_SERVICO  
End 
"
            _query += "IF EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'PK_TB_MILHAGEM_PREMIO')  
BEGIN 
	     ALTER TABLE TB_MILHAGEM_PREMIO 
		        DROP CONSTRAINT PK_TB_MILHAGEM_PREMIO  
End 
"
            _query += "IF EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'PK_TB_ARQUIVO_MAGNETICO')  
BEGIN 
	     ALTER TABLE TB_ARQUIVO_MAGNETICO 
		        DROP CONSTRAINT PK_TB_ARQUIVO_MAGNETICO  
End 
"
            _query += "IF EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'PK_TB_MOTIVO_ESTORNO')  
        BEGIN 
	     ALTER TABLE TB_MOTIVO_ESTORNO 
		        DROP CONSTRAINT PK_TB_MOTIVO_ESTORNO 
        End 
"
            _query += "IF EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'PK_TB_PLANO_CONTAS')  
        BEGIN 
	     ALTER TABLE TB_PLANO_CONTAS 
		        DROP CONSTRAINT PK_TB_PLANO_CONTAS 
        End 
"
            _query += "IF EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'PK_TB_TIPO_LIVRO')  
BEGIN 
	     ALTER TABLE TB_TIPO_LIVRO   
		        DROP CONSTRAINT PK_TB_TIPO_LIVRO 
End 
"
            _query += "IF EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'PK_TB_VIA_APLICACAO') 
BEGIN 
	     ALTER TABLE TB_VIA_APLICACAO 
		        DROP CONSTRAINT PK_TB_VIA_APLICACAO 
End 
"
            _query += "IF EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'PK_TB_TIPO_SANGRIA')  
        BEGIN 
	     ALTER TABLE TB_TIPO_SANGRIA 
		        DROP CONSTRAINT PK_TB_TIPO_SANGRIA 
        End 
"
            _query += "IF EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'PK_TB_TIPO_PREMIO') 
BEGIN 
	     ALTER TABLE TB_TIPO_PREMIO   
		        DROP CONSTRAINT PK_TB_TIPO_PREMIO 
End 
"
            _query += "IF EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'PK_TB_PREMIO') 
BEGIN 
	     ALTER TABLE TB_PREMIO 
		        DROP CONSTRAINT PK_TB_PREMIO 
End 
"
            _query += "IF EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_OPERACAO_FISCAL_PK') 
BEGIN 
	     ALTER TABLE TB_OPERACAO_FISCAL 
		        DROP CONSTRAINT TB_OPERACAO_FISCAL_PK 
End 
"
            ' A column that is part of a primary key cannot be dropped, so TB_ACESSOS_PK is
            ' dropped first if it still exists, then COD_LOJAS. The outer checks on the table and
            ' the column make the block do nothing once the column is gone. The same key may
            ' already have been removed by the earlier TB_ACESSOS_PK block.
            _query += "IF EXISTS ( SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_ACESSOS')
BEGIN 
      IF EXISTS (SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_LOJAS' AND                                           OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ACESSOS')) 
      BEGIN 
         IF EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_ACESSOS_PK') 
         BEGIN 
	            ALTER TABLE TB_ACESSOS 
		               DROP CONSTRAINT TB_ACESSOS_PK 
         END 
         ALTER TABLE TB_ACESSOS 
            DROP COLUMN COD_LOJAS 
      END
END 
"
            ' The second test looks at any constraint on TB_CODIGO_ALTERNATIVO that uses
            ' COD_ALTERNATIVO, not only this key, so the key is dropped when it exists and some
            ' constraint on that table covers that column.
            _query += " IF EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_CODIGO_ALTERNATIVO_PK') AND 
    EXISTS(SELECT * FROM INFORMATION_SCHEMA.CONSTRAINT_COLUMN_USAGE  
 				   WHERE  
 				   TABLE_NAME = 'TB_CODIGO_ALTERNATIVO' AND 
 				   COLUMN_NAME = 'COD_ALTERNATIVO') 
 BEGIN	 
 		ALTER TABLE TB_CODIGO_ALTERNATIVO 
 			DROP CONSTRAINT TB_CODIGO_ALTERNATIVO_PK 
 END 
"
            _query += " IF EXISTS(SELECT NAME FROM sys.objects WHERE name = 'TB_LOTE_PK')
 BEGIN 
      ALTER TABLE TB_LOTE 
         DROP CONSTRAINT TB_LOTE_PK 
 End 
"
            _query += " IF EXISTS(SELECT NAME FROM sys.objects WHERE name = 'TB_PBM_PK')
 BEGIN 
      ALTER TABLE TB_PBM 
         DROP CONSTRAINT TB_PBM_PK 
 End 
"
            ' The count is how many column-usage rows the key has, so the key is dropped only when
            ' it spans three columns or fewer. For example, a key on two columns gives 2 and is
            ' dropped, while one on four columns gives 4 and is kept. The extra EXISTS test also
            ' skips the block when no such key is present.
            _query += " IF (SELECT COUNT(*) FROM INFORMATION_SCHEMA.CONSTRAINT_COLUMN_USAGE 
	                  WHERE 
	                  TABLE_NAME = 'TB_CODIGO_ALTERNATIVO' AND 
	                  CONSTRAINT_NAME = 'TB_CODIGO_ALTERNATIVO_PK') <= 3 AND 
   EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_CODIGO_ALTERNATIVO_PK') 
 BEGIN 
	 ALTER TABLE TB_CODIGO_ALTERNATIVO 
           DROP CONSTRAINT TB_CODIGO_ALTERNATIVO_PK 
 END 
"
            ' Same column-count rule as above, applied to TB_ENCOMENDA_PK: a key over at most
            ' three columns is dropped, and a wider one is left in place.
            _query += " IF (SELECT COUNT(*) FROM INFORMATION_SCHEMA.CONSTRAINT_COLUMN_USAGE 
	                  WHERE 
	                  TABLE_NAME = 'TB_ENCOMENDA' AND 
	                  CONSTRAINT_NAME = 'TB_ENCOMENDA_PK') <= 3 AND 
   EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_ENCOMENDA_PK') 
 BEGIN 
	 ALTER TABLE TB_ENCOMENDA 
           DROP CONSTRAINT TB_ENCOMENDA_PK 
 END 
"
            ' This runs only while the key has exactly four columns. It then rebuilds the key with
            ' NRO_PARCELA_ATUAL as a fifth column, after which the count is 5 and a rerun skips
            ' the block. The order is needed: NULLs are filled with 1 because a primary-key column
            ' must be NOT NULL, and the old key is dropped before ALTER COLUMN because a column in
            ' a key cannot be altered.
            _query += " IF (SELECT COUNT(*) FROM INFORMATION_SCHEMA.KEY_COLUMN_USAGE WHERE CONSTRAINT_NAME = 'TB_TITULO_FINANCEIRO_PK') = 4  
 BEGIN 
 	 UPDATE TB_TITULO_FINANCEIRO SET 
 	 NRO_PARCELA_ATUAL = '1' 
 	 WHERE 
 	 NRO_PARCELA_ATUAL IS NULL 
 	  
 	 ALTER TABLE TB_TITULO_FINANCEIRO 
 	 DROP CONSTRAINT TB_TITULO_FINANCEIRO_PK 
 	  
 	 ALTER TABLE TB_TITULO_FINANCEIRO 
 		ALTER COLUMN NRO_PARCELA_ATUAL INT NOT NULL 
 		 
 	 ALTER TABLE TB_TITULO_FINANCEIRO 
 		ADD CONSTRAINT TB_TITULO_FINANCEIRO_PK PRIMARY KEY(NRO_TITULO_FINANCEIRO, DTA_TITULO_FINANCEIRO, COD_LOJA, COD_RELACIONADO, NRO_PARCELA_ATUAL) 
 END 
"
            ' TB_CARTOES is checked here under two more key names besides PK_TB_CARTOES at the
            ' top, so any of the three that exist are dropped.
            _query += " IF EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_CARTOES_PK') 
 BEGIN 
	ALTER TABLE TB_CARTOES 
		DROP CONSTRAINT TB_CARTOES_PK 
 END 
"
            _query += " IF EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_CARTOES1_PK') 
 BEGIN 
	ALTER TABLE TB_CARTOES 
		DROP CONSTRAINT TB_CARTOES1_PK 
 END 
"
            _query += "IF EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'PK_TB_NFE_CAD') 
BEGIN 
      ALTER TABLE TB_NFE_CAD 
          DROP CONSTRAINT PK_TB_NFE_CAD 
End 
"

        Catch ex As Exception

            ' Only the string building can throw here; the caller gets an empty string instead of
            ' a partial batch and must treat that as nothing to run.
            _query = String.Empty

        End Try

        ' On success this is the whole concatenated batch; nothing in this function executes it or
        ' checks its result.
        Return _query

    End Function

#End Region

End Class
