' Generates T-SQL schema-migration text for a SQL Server database, one private shared function per
' table, each returning a script string rather than running it. Every function starts from an
' empty string, appends conditional IF ... BEGIN ... END text separated by vbNewLine, and returns
' the result; the functions share no state and can be called in any order. The blocks first
' inspect the catalog (sys.tables, sys.columns, sys.objects or
' INFORMATION_SCHEMA.KEY_COLUMN_USAGE) and only then drop, alter or rebuild columns and
' constraints. Many guards test the very property a block changes, such as a column length or key
' column count, so an applied block stops matching on a rerun.
Imports System.ServiceProcess
Imports System.Data.Common

Partial Public Class Script

   ''' <summary>
   ''' Builds the TB_CAIXA changes: a primary key rebuild that adds COD_MEIO_PAGAMENTO, and a
   ''' widening of NRO_MOVCAIXA. Each part has its own guard, so the text can run against a database
   ''' that already has either change.
   ''' </summary>
   Private Shared Function AltCaixa() As String
      Dim StrSQL As String = String.Empty

      ' The key is rebuilt only while TB_CAIXA_PK covers exactly 3 columns. Afterwards it covers 4
      ' (COD_LOJA, DTA_HRA_VENDA, TIPO_MOVCAIXA, COD_MEIO_PAGAMENTO), so a second run counts 4 and
      ' skips. COD_MEIO_PAGAMENTO is made NOT NULL first because SQL Server rejects a primary key
      ' on a nullable column. The old key must be dropped before a new one with the same name can
      ' be added.
      StrSQL = " IF (SELECT COUNT(*) FROM INFORMATION_SCHEMA.KEY_COLUMN_USAGE WHERE CONSTRAINT_NAME  = 'TB_CAIXA_PK') = 3 " & vbNewLine & _
               " BEGIN " & vbNewLine & _
               " 	ALTER TABLE TB_CAIXA " & vbNewLine & _
               " 		ALTER COLUMN COD_MEIO_PAGAMENTO DECIMAL(2,0) NOT NULL " & vbNewLine & _
               "  " & vbNewLine & _
               " 	ALTER TABLE TB_CAIXA " & vbNewLine & _
               " 		DROP CONSTRAINT TB_CAIXA_PK " & vbNewLine & _
               "  " & vbNewLine & _
               " 	ALTER TABLE TB_CAIXA " & vbNewLine & _
               " 		ADD CONSTRAINT TB_CAIXA_PK PRIMARY KEY (COD_LOJA,DTA_HRA_VENDA, TIPO_MOVCAIXA, COD_MEIO_PAGAMENTO) " & vbNewLine & _
               " END " & vbNewLine

      ' NRO_MOVCAIXA is widened to VARCHAR(15) only when sys.columns reports a MAX_LENGTH of 7.
      ' Once the change is made the length is 15, so reruns skip. If the column is absent, the
      ' subquery yields NULL, the comparison is not true and nothing is altered.
      StrSQL &= " IF EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_CAIXA') " & vbNewLine & _
                " BEGIN " & vbNewLine & _
                " 		IF (SELECT MAX_LENGTH FROM SYS.COLUMNS WHERE NAME = 'NRO_MOVCAIXA' AND  " & vbNewLine & _
                " 				OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CAIXA')) = 7  " & vbNewLine & _
                " 		BEGIN " & vbNewLine & _
                " 				ALTER TABLE TB_CAIXA " & vbNewLine & _
                " 					ALTER COLUMN NRO_MOVCAIXA VARCHAR(15) " & vbNewLine & _
                " 		END " & vbNewLine & _
                " END " & vbNewLine

      Return StrSQL

   End Function

   ''' <summary>
   ''' Builds the TB_CARTOES changes: it drops a constraint attached to the table, removes a set of
   ''' columns, and empties the table whenever COD_BANCO or FLG_TIPO is still present. The blocks
   ''' run in the order they are appended, so later existence checks see the columns that earlier
   ''' blocks already dropped.
   ''' </summary>
   Private Shared Function AltCartao() As String
      Dim StrSQL As String = String.Empty

      ' Finds objects whose PARENT_OBJECT_ID is the TB_CARTOES table and builds an ALTER TABLE ...
      ' DROP CONSTRAINT statement for the single name that TOP 1 returns, then runs it with EXEC.
      ' Only one such object is dropped per run. With no ORDER BY, the row sys.objects returns
      ' first decides which one is dropped.
      StrSQL = " IF EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE PARENT_OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CARTOES')) " & vbNewLine & _
               " BEGIN " & vbNewLine & _
               "	select @ESTRANGEIRO = 'ALTER TABLE TB_CARTOES DROP CONSTRAINT ' +  (SELECT TOP 1 NAME FROM SYS.OBJECTS WHERE PARENT_OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CARTOES')) " & vbNewLine & _
               "	exec (@ESTRANGEIRO) " & vbNewLine & _
               " END " & vbNewLine

      ' While COD_BANCO is present, TB_CARTOES_PK is dropped (if it exists) and every row is
      ' deleted before any column is removed. Each of the five columns is then dropped under its
      ' own existence check, so a table that already lacks some of them still has the rest
      ' removed.
      StrSQL &= "IF EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_CARTOES') " & vbNewLine & _
                "BEGIN " & vbNewLine & _
                "       IF EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_BANCO' AND OBJECT_ID = " & vbNewLine & _
                "			 (SELECT OBJECT_ID FROM SYS.tables WHERE name = 'TB_CARTOES')) " & vbNewLine & _
                "       BEGIN " & vbNewLine & _
                "            IF EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_CARTOES_PK')" & vbNewLine & _
                "            BEGIN " & vbNewLine & _
                "                  ALTER TABLE TB_CARTOES " & vbNewLine & _
                "                     DROP CONSTRAINT TB_CARTOES_PK" & vbNewLine & _
                "            END " & vbNewLine & _
                "            DELETE FROM TB_CARTOES " & vbNewLine & _
                "       END " & vbNewLine & _
                "       IF EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE OBJECT_ID =  " & vbNewLine & _
                "                   (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CARTOES') AND " & vbNewLine & _
                "                                              NAME = 'COD_BANCO') " & vbNewLine & _
                "       BEGIN " & vbNewLine & _
                "                ALTER TABLE TB_CARTOES " & vbNewLine & _
                "                      DROP COLUMN COD_BANCO  " & vbNewLine & _
                "       END " & vbNewLine & _
                "       IF EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE OBJECT_ID = " & vbNewLine & _
                "                   (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CARTOES') AND " & vbNewLine & _
                "                                        NAME = 'PERC_PRAZO') " & vbNewLine & _
                "       BEGIN " & vbNewLine & _
                "                ALTER TABLE TB_CARTOES " & vbNewLine & _
                "                    DROP COLUMN PERC_PRAZO " & vbNewLine & _
                "       END " & vbNewLine & _
                "       IF EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE OBJECT_ID = " & vbNewLine & _
                "                   (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CARTOES') AND " & vbNewLine & _
                "                                        NAME = 'PERC_VISTA') " & vbNewLine & _
                "       BEGIN " & vbNewLine & _
                "                ALTER TABLE TB_CARTOES " & vbNewLine & _
                "                    DROP COLUMN PERC_VISTA " & vbNewLine & _
                "       END " & vbNewLine & _
                "       IF EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE OBJECT_ID = " & vbNewLine & _
                "                   (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CARTOES') AND " & vbNewLine & _
                "                                        NAME = 'QTD_DIAS') " & vbNewLine & _
                "       BEGIN " & vbNewLine & _
                "                ALTER TABLE TB_CARTOES " & vbNewLine & _
                "                    DROP COLUMN QTD_DIAS " & vbNewLine & _
                "       END " & vbNewLine & _
                "       IF EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE OBJECT_ID = " & vbNewLine & _
                "                   (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CARTOES') AND " & vbNewLine & _
                "                                        NAME = 'ID_CARTAO') " & vbNewLine & _
                "       BEGIN " & vbNewLine & _
                "                ALTER TABLE TB_CARTOES " & vbNewLine & _
                "                    DROP COLUMN ID_CARTAO " & vbNewLine & _
                "       END " & vbNewLine & _
                "END " & vbNewLine

      ' Repeats the COD_BANCO test outside the table guard; when the block above has already
      ' removed the column, this one matches nothing. Rows are deleted only when COUNT(*) is above
      ' zero, so an empty table goes straight to the column drop.
      StrSQL &= " IF EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME= 'COD_BANCO' AND OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CARTOES')) " & vbNewLine & _
                " BEGIN " & vbNewLine & _
                " " & vbNewLine & _
                "	IF(SELECT COUNT(*) FROM TB_CARTOES) > 0 " & vbNewLine & _
                "	BEGIN " & vbNewLine & _
                "		DELETE TB_CARTOES " & vbNewLine & _
                "	END " & vbNewLine & _
                "	ALTER TABLE TB_CARTOES " & vbNewLine & _
                "		DROP COLUMN COD_BANCO " & vbNewLine & _
                " END " & vbNewLine

      ' FLG_TIPO follows the same pattern: the table is emptied if it has rows, then the column is
      ' dropped. If TB_CARTOES does not exist, the inner table lookup gives NULL, no column
      ' matches and the block does nothing.
      StrSQL &= " IF EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME= 'FLG_TIPO' AND OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CARTOES')) " & vbNewLine & _
                " BEGIN " & vbNewLine & _
                "	IF(SELECT COUNT(*) FROM TB_CARTOES) > 0 " & vbNewLine & _
                "	BEGIN " & vbNewLine & _
                "		DELETE TB_CARTOES " & vbNewLine & _
                "	END " & vbNewLine & _
                "	ALTER TABLE TB_CARTOES " & vbNewLine & _
                "		DROP COLUMN FLG_TIPO  " & vbNewLine & _
                " END " & vbNewLine

      Return StrSQL

   End Function

   ''' <summary>
   ''' Removes COD_LOJA from TB_CEP when it is present. TB_CEP_PK is dropped first, if it exists, so
   ''' a key that uses COD_LOJA cannot block the column drop. The key is not recreated here.
   ''' </summary>
   Private Shared Function AltCep() As String
      Dim StrSQL As String = String.Empty

      StrSQL = " IF EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_LOJA' AND OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CEP' )) " & vbNewLine & _
               " BEGIN " & vbNewLine & _
               "  " & vbNewLine & _
               " 	IF EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_CEP_PK') " & vbNewLine & _
               " 	BEGIN " & vbNewLine & _
               " 			ALTER TABLE TB_CEP " & vbNewLine & _
               " 				DROP CONSTRAINT TB_CEP_PK " & vbNewLine & _
               " 	END " & vbNewLine & _
               "  " & vbNewLine & _
               " 	ALTER TABLE TB_CEP  " & vbNewLine & _
               " 		DROP COLUMN COD_LOJA " & vbNewLine & _
               "  " & vbNewLine & _
               " END " & vbNewLine

      Return StrSQL

   End Function

   ''' <summary>
   ''' Builds the TB_CLASSIFICACAO changes in a fixed order: the COD_PIS and COD_COFIS constraints
   ''' and columns, the leftover columns, a data fix on the 'ZZ' row, removal of the primary key
   ''' together with two constraints on other tables, and finally the NOT NULL rule on
   ''' DSC_CLASSIFICACAO.
   ''' </summary>
   Private Shared Function AltClassificacao() As String
      Dim StrSQL As String = String.Empty

      ' If building the text throws, the catch replaces it with an empty string. The caller
      ' therefore receives either the whole script or an empty one, never a partial script.
      Try

         ' RETIRA O PIS E COFINS DA TABELA
         StrSQL = " IF EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_CLASSIFICACAO_TB_PIS_FK') " & vbNewLine & _
                  " BEGIN " & vbNewLine & _
                  "	     ALTER TABLE TB_CLASSIFICACAO  " & vbNewLine & _
                  "		        DROP CONSTRAINT TB_CLASSIFICACAO_TB_PIS_FK " & vbNewLine & _
                  "	     ALTER TABLE TB_CLASSIFICACAO " & vbNewLine & _
                  "		        DROP COLUMN COD_PIS " & vbNewLine & _
                  "END " & vbNewLine

         ' The constraint is dropped before COD_COFIS because SQL Server will not drop a column
         ' that a constraint still references. Both statements sit under the same guard, so when
         ' the constraint is absent the column is left as it is.
         StrSQL &= " IF EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_CLASSIFICACAO_TB_COFIS_FK') " & vbNewLine & _
                   " BEGIN " & vbNewLine & _
                   "	     ALTER TABLE TB_CLASSIFICACAO  " & vbNewLine & _
                   "		        DROP CONSTRAINT TB_CLASSIFICACAO_TB_COFIS_FK " & vbNewLine & _
                   "	     ALTER TABLE TB_CLASSIFICACAO " & vbNewLine & _
                   "		        DROP COLUMN COD_COFIS " & vbNewLine & _
                   "END " & vbNewLine

         ' Each listed column is dropped only if sys.columns still shows it, so a partly migrated
         ' table is handled and the order of the drops does not matter. COD_PIS is checked again
         ' here. This covers a table that has the column but not TB_CLASSIFICACAO_TB_PIS_FK, where
         ' the earlier block skipped it.
         StrSQL &= " IF EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_CLASSIFICACAO') " & vbNewLine & _
                   " BEGIN " & vbNewLine & _
                   "		IF EXISTS (SELECT * FROM SYS.COLUMNS " & vbNewLine & _
                   "						WHERE OBJECT_ID = " & vbNewLine & _
                   "							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CLASSIFICACAO') AND " & vbNewLine & _
                   "							  NAME = 'COD_CFOPD')" & vbNewLine & _
                   "       BEGIN" & vbNewLine & _
                   "			   ALTER TABLE TB_CLASSIFICACAO" & vbNewLine & _
                   "				   DROP COLUMN COD_CFOPD" & vbNewLine & _
                   "      END" & vbNewLine & _
                   "		IF EXISTS (SELECT * FROM SYS.COLUMNS " & vbNewLine & _
                   "						WHERE OBJECT_ID = " & vbNewLine & _
                   "							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CLASSIFICACAO') AND " & vbNewLine & _
                   "							  NAME = 'COD_CFOPV')" & vbNewLine & _
                   "       BEGIN" & vbNewLine & _
                   "			   ALTER TABLE TB_CLASSIFICACAO" & vbNewLine & _
                   "				   DROP COLUMN COD_CFOPV" & vbNewLine & _
                   "      END" & vbNewLine & _
                   "		IF EXISTS (SELECT * FROM SYS.COLUMNS " & vbNewLine & _
                   "						WHERE OBJECT_ID = " & vbNewLine & _
                   "							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CLASSIFICACAO') AND " & vbNewLine & _
                   "							  NAME = 'COD_CFOPT')" & vbNewLine & _
                   "       BEGIN" & vbNewLine & _
                   "			   ALTER TABLE TB_CLASSIFICACAO" & vbNewLine & _
                   "				   DROP COLUMN COD_CFOPT" & vbNewLine & _
                   "      END" & vbNewLine & _
                   "		IF EXISTS (SELECT * FROM SYS.COLUMNS " & vbNewLine & _
                   "						WHERE OBJECT_ID = " & vbNewLine & _
                   "							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CLASSIFICACAO') AND " & vbNewLine & _
                   "							  NAME = 'COD_CFOPDC')" & vbNewLine & _
                   "       BEGIN" & vbNewLine & _
                   "			   ALTER TABLE TB_CLASSIFICACAO" & vbNewLine & _
                   "				   DROP COLUMN COD_CFOPDC" & vbNewLine & _
                   "      END" & vbNewLine & _
                   "		IF EXISTS (SELECT * FROM SYS.COLUMNS " & vbNewLine & _
                   "						WHERE OBJECT_ID = " & vbNewLine & _
                   "							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CLASSIFICACAO') AND " & vbNewLine & _
                   "							  NAME = 'COD_PIS')" & vbNewLine & _
                   "       BEGIN" & vbNewLine & _
                   "			   ALTER TABLE TB_CLASSIFICACAO" & vbNewLine & _
                   "				   DROP COLUMN COD_PIS" & vbNewLine & _
                   "      END" & vbNewLine & _
                   "		IF EXISTS (SELECT * FROM SYS.COLUMNS " & vbNewLine & _
                   "						WHERE OBJECT_ID = " & vbNewLine & _
                   "							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CLASSIFICACAO') AND " & vbNewLine & _
                   "							  NAME = 'COD_COFINS')" & vbNewLine & _
                   "       BEGIN" & vbNewLine & _
                   "			   ALTER TABLE TB_CLASSIFICACAO" & vbNewLine & _
                   "				   DROP COLUMN COD_COFINS" & vbNewLine & _
                   "      END" & vbNewLine & _
                   "		IF EXISTS (SELECT * FROM SYS.COLUMNS " & vbNewLine & _
                   "						WHERE OBJECT_ID = " & vbNewLine & _
                   "							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CLASSIFICACAO') AND " & vbNewLine & _
                   "							  NAME = 'COD_CONFINS')" & vbNewLine & _
                   "       BEGIN" & vbNewLine & _
                   "			   ALTER TABLE TB_CLASSIFICACAO" & vbNewLine & _
                   "				   DROP COLUMN COD_CONFINS" & vbNewLine & _
                   "      END" & vbNewLine & _
                   " END " & vbNewLine

         ' For rows with code 'ZZ' whose description begins with '999999', sets the description to
         ' '00000000' and stamps DTA_ULT_ALTERACAO with GETDATE(). For example, a description of
         ' '99999912' matches and becomes '00000000'. That new value fails the prefix test, so a
         ' rerun updates nothing.
         StrSQL &= " IF EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_CLASSIFICACAO') " & vbNewLine & _
                   " BEGIN " & vbNewLine & _
                   "    IF EXISTS (SELECT COD_CLASSIFICACAO FROM TB_CLASSIFICACAO  " & vbNewLine & _
                   "		      						    WHERE  " & vbNewLine & _
                   "				      					COD_CLASSIFICACAO = 'ZZ' AND  " & vbNewLine & _
                   "						      			SUBSTRING(DSC_CLASSIFICACAO,1,6) = '999999') " & vbNewLine & _
                   "       BEGIN " & vbNewLine & _
                   "	            UPDATE TB_CLASSIFICACAO SET " & vbNewLine & _
                   "	            DSC_CLASSIFICACAO = '00000000', " & vbNewLine & _
                   "	            DTA_ULT_ALTERACAO = GETDATE() " & vbNewLine & _
                   "	            WHERE  " & vbNewLine & _
                   "	            COD_CLASSIFICACAO = 'ZZ' AND  " & vbNewLine & _
                   "	            SUBSTRING(DSC_CLASSIFICACAO,1,6) = '999999' " & vbNewLine & _
                   "       END " & vbNewLine & _
                   " END " & vbNewLine

         ' APAGA A CHAVE PRIMÁRIA 
         StrSQL &= " IF EXISTS (SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_CLASSIFICACAO') AND" & vbNewLine & _
                   "   EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_CLASSIFICACAO_PK') " & vbNewLine & _
                   " BEGIN" & vbNewLine & _
                   "	IF EXISTS (SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_BASICO') AND" & vbNewLine & _
                   "	   EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_PRODUTO_BASICO_TB_CLASSIFICACAO_FK')" & vbNewLine & _
                   "	BEGIN" & vbNewLine & _
                   "		 ALTER TABLE TB_PRODUTO_BASICO" & vbNewLine & _
                   "			 DROP CONSTRAINT TB_PRODUTO_BASICO_TB_CLASSIFICACAO_FK" & vbNewLine & _
                   "	END" & vbNewLine

         ' This append continues the BEGIN opened by the previous one and supplies its END, so the
         ' two strings must stay together and in this order. TB_PRODUTO_BASICO_TB_CLASSIFICACAO_FK
         ' and TB_OPERACAO_FISCAL_TB_CLASSIFICACAO_FK are dropped before TB_CLASSIFICACAO_PK,
         ' since SQL Server refuses to drop a key that a foreign key still depends on. None of the
         ' three is recreated here.
         StrSQL &= "	IF EXISTS (SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_OPERACAO_FISCAL') AND" & vbNewLine & _
                   "	   EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_OPERACAO_FISCAL_TB_CLASSIFICACAO_FK')" & vbNewLine & _
                   "	BEGIN" & vbNewLine & _
                   "		 ALTER TABLE TB_OPERACAO_FISCAL" & vbNewLine & _
                   "			 DROP CONSTRAINT TB_OPERACAO_FISCAL_TB_CLASSIFICACAO_FK" & vbNewLine & _
                   "	END" & vbNewLine & _
                   vbNewLine & _
                   "	ALTER TABLE TB_CLASSIFICACAO" & vbNewLine & _
                   "		DROP CONSTRAINT TB_CLASSIFICACAO_PK" & vbNewLine & _
                   vbNewLine & _
                   " END" & vbNewLine


         ' ALTERA TABELA CLASSIFICAÇÃO E OBRIGA O PREENCHIMENTO DO CAMPO DSC_CLASSIFICACAO
         StrSQL &= " IF EXISTS (SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_CLASSIFICACAO') AND" & vbNewLine & _
                   "   (SELECT IS_NULLABLE FROM SYS.COLUMNS WHERE NAME = 'DSC_CLASSIFICACAO' AND" & vbNewLine & _
                   "            OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CLASSIFICACAO')) = 1" & vbNewLine & _
                   " BEGIN" & vbNewLine & _
                   "		ALTER TABLE TB_CLASSIFICACAO" & vbNewLine & _
                   "			ALTER COLUMN DSC_CLASSIFICACAO VARCHAR (20) NOT NULL" & vbNewLine & _
                   " END" & vbNewLine


      Catch ex As Exception
         StrSQL = String.Empty
      End Try

      Return StrSQL

   End Function

   ''' <summary>
   ''' Converts TB_CLIENTE columns: NRO_IMOVEL and NRO_CEP when their type id is 106, and
   ''' COD_PROMOCAO to VARCHAR(7) whenever its length is not 7.
   ''' </summary>
   Private Shared Function AltCliente() As String
      Dim StrSQL As String = String.Empty

      ' This test reads USER_TYPE_ID, while the NRO_CEP block reads SYSTEM_TYPE_ID; for built-in
      ' types SQL Server stores the same value in both. If TB_CLIENTE lacks NRO_IMOVEL, the
      ' subquery yields NULL and nothing changes.
      StrSQL = " IF EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_CLIENTE') " & vbNewLine & _
               " BEGIN " & vbNewLine & _
               " 	IF (SELECT USER_TYPE_ID FROM SYS.COLUMNS WHERE NAME = 'NRO_IMOVEL' AND " & vbNewLine & _
               " 				OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CLIENTE')) = 106  " & vbNewLine & _
               " 	BEGIN " & vbNewLine & _
               " 		ALTER TABLE TB_CLIENTE " & vbNewLine & _
               " 			ALTER COLUMN NRO_IMOVEL VARCHAR(10) " & vbNewLine & _
               " 	END " & vbNewLine & _
               " END " & vbNewLine


      ' This block has no table existence check. When TB_CLIENTE or COD_PROMOCAO is missing,
      ' MAX_LENGTH comes back NULL, NULL <> 7 is not true, and the ALTER is skipped. Any other
      ' length, shorter or longer, is set to 7; for example, a length of 10 becomes 7, and that
      ' shrink fails if a stored value is longer than 7 characters.
      StrSQL &= " IF (SELECT MAX_LENGTH FROM SYS.COLUMNS  " & vbNewLine & _
                "        WHERE OBJECT_ID =  " & vbNewLine & _
                "                 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CLIENTE') AND " & vbNewLine & _
                "                  NAME = 'COD_PROMOCAO') <> 7 " & vbNewLine & _
                " BEGIN " & vbNewLine & _
                "     ALTER TABLE TB_CLIENTE  " & vbNewLine & _
                "	      ALTER COLUMN COD_PROMOCAO VARCHAR(7)  " & vbNewLine & _
                " END " & vbNewLine

      ' ALTERA O CAMPO NRO_CEP 
      StrSQL &= " IF EXISTS (SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_CLIENTE') " & vbNewLine & _
                " BEGIN " & vbNewLine & _
                "       IF (SELECT SYSTEM_TYPE_ID FROM SYS.COLUMNS  WHERE OBJECT_ID =  " & vbNewLine & _
                "             (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CLIENTE') AND " & vbNewLine & _
                "                  NAME = 'NRO_CEP') = 106 " & vbNewLine & _
                "          BEGIN " & vbNewLine & _
                "             ALTER TABLE TB_CLIENTE " & vbNewLine & _
                "                ALTER COLUMN NRO_CEP VARCHAR(8) " & vbNewLine & _
                "          END " & vbNewLine & _
                " END " & vbNewLine

      Return StrSQL

   End Function

   ''' <summary>
   ''' Describes the TB_CFEC changes as two lists of AlterColumnName entries.
   ''' AlterColumnName.StringSQLNull and AlterColumnName.StringSQLKey turn these into SQL text, with
   ''' the column part appended before the key part.
   ''' </summary>
   Private Shared Function Alt_CFEC() As String
      Dim StrSQL As String = String.Empty

      Dim _tbCfec As List(Of AlterColumnName) = New List(Of AlterColumnName)
      Dim _tbCfecPk As List(Of AlterColumnName) = New List(Of AlterColumnName)

      Dim _tbName As String = "tb_cfec"
      ' Column list for the tb_cfec primary key; it is passed unchanged in each key entry below.
      Dim _KeyColumns As String = "cod_loja, dta_hra_venda, nro_venda, nro_serie, nro_modelo"

      StrSQL = ""

      _tbCfec.Clear()

      ' Each entry passes a column name, two empty strings, a type name and two numbers: nro_serie
      ' is given varchar with 3 and nro_modelo varchar with 2. The list goes to StringSQLNull with
      ' the table name upper-cased.
      _tbCfec.Add(New AlterColumnName("nro_serie", "", "", "varchar", 3, 0))
      _tbCfec.Add(New AlterColumnName("nro_modelo", "", "", "varchar", 2, 0))
      StrSQL &= AlterColumnName.StringSQLNull(_tbName.ToUpper, _tbCfec)

      ' The key entries reuse the same two columns, with the full column list from _KeyColumns and
      ' the constraint name built from the table name, giving "tb_cfec_PK". This list is passed to
      ' StringSQLKey with the table name in its original lower case.
      _tbCfecPk.Add(New AlterColumnName("nro_serie", _KeyColumns, _tbName & "_PK", "I", 0, 0))
      _tbCfecPk.Add(New AlterColumnName("nro_modelo", _KeyColumns, _tbName & "_PK", "I", 0, 0))
      StrSQL &= AlterColumnName.StringSQLKey(_tbName, _tbCfecPk)

      Return StrSQL

   End Function

   ''' <summary>
   ''' Replaces IDE_CFOP when its SYSTEM_TYPE_ID is 108. All rows are deleted, TB_CFOP_PK is dropped
   ''' if it exists, and the column is dropped and added back as INT IDENTITY(1,1), numbered from 1
   ''' upward. Emptying the table first leaves no row to be numbered by the new column, and dropping
   ''' the key first stops it from blocking the column drop. The key is not recreated here. If
   ''' TB_CFOP is missing, the type lookup yields NULL and nothing runs.
   ''' </summary>
   Private Shared Function AltCfop() As String
      Dim StrSQL As String = String.Empty

      StrSQL = "   IF (SELECT SYSTEM_TYPE_ID FROM SYS.COLUMNS " & vbNewLine & _
               "      WHERE OBJECT_ID =  " & vbNewLine & _
               "      ( SELECT OBJECT_ID FROM SYS.TABLES" & vbNewLine & _
               "         WHERE NAME = 'TB_CFOP') " & vbNewLine & _
               "         AND NAME = 'IDE_CFOP') = 108" & vbNewLine & _
               "      BEGIN" & vbNewLine & _
               "      IF (SELECT COUNT(*) FROM TB_CFOP) > 0 " & vbNewLine & _
               "      BEGIN " & vbNewLine & _
               "        DELETE TB_CFOP" & vbNewLine & _
               "      END" & vbNewLine & _
               "      IF EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_CFOP_PK')" & vbNewLine & _
               "      BEGIN" & vbNewLine & _
               "         ALTER TABLE TB_CFOP" & vbNewLine & _
               "            DROP CONSTRAINT TB_CFOP_PK" & vbNewLine & _
               "      END" & vbNewLine & _
               "      ALTER TABLE TB_CFOP" & vbNewLine & _
               "         DROP COLUMN IDE_CFOP" & vbNewLine & _
               "      ALTER TABLE TB_CFOP " & vbNewLine & _
               "   ADD IDE_CFOP INT IDENTITY(1,1) " & vbNewLine & _
               "  END" & vbNewLine


      Return StrSQL

   End Function

   ''' <summary>
   ''' Removes the TB_COFIS table, drops PER_COFINS_ENTRADA and PER_COFINS_SAIDA from TB_COFINS when
   ''' present, and moves PER_COFINS to four decimal places.
   ''' </summary>
   Private Shared Function AltCofins() As String
      Dim StrSQL As String = String.Empty

      ' DROP TABLE removes the table's rows and its own constraints as well. The statement fails
      ' while a foreign key in another table still references TB_COFIS.
      StrSQL = " IF EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_COFIS') " & vbNewLine & _
               " BEGIN " & vbNewLine & _
               "       DROP TABLE TB_COFIS " & vbNewLine & _
               " END " & vbNewLine


      StrSQL &= "IF EXISTS (SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'PER_COFINS_ENTRADA' AND " & vbNewLine & _
                "				OBJECT_ID = ( SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_COFINS')) " & vbNewLine & _
                "BEGIN " & vbNewLine & _
                "	      ALTER TABLE TB_COFINS " & vbNewLine & _
                "		      DROP COLUMN PER_COFINS_ENTRADA " & vbNewLine & _
                "END " & vbNewLine

      StrSQL &= "IF EXISTS (SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'PER_COFINS_SAIDA' AND " & vbNewLine & _
                "				OBJECT_ID = ( SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_COFINS')) " & vbNewLine & _
                "BEGIN " & vbNewLine & _
                "	      ALTER TABLE TB_COFINS " & vbNewLine & _
                "		      DROP COLUMN PER_COFINS_SAIDA " & vbNewLine & _
                "END " & vbNewLine

      ' PER_COFINS is altered only while its SCALE is 3; DECIMAL(7,4) has scale 4, so a rerun
      ' skips. A value such as 123.456 becomes 123.4560. A precision of 7 with scale 4 leaves
      ' three digits before the point, so a stored value of 1000 or more makes the ALTER fail.
      StrSQL &= " IF (SELECT SCALE FROM sys.columns " & vbNewLine & _
                "				WHERE " & vbNewLine & _
                "				OBJECT_ID = (SELECT OBJECT_ID FROM sys.tables WHERE name = 'TB_COFINS') AND" & vbNewLine & _
                "				NAME = 'PER_COFINS') = 3" & vbNewLine & _
                " BEGIN" & vbNewLine & _
                "		ALTER TABLE TB_COFINS" & vbNewLine & _
                "			ALTER COLUMN PER_COFINS DECIMAL(7,4)" & vbNewLine & _
                " END" & vbNewLine

      Return StrSQL

   End Function

   ''' <summary>
   ''' Adjusts TB_CONFIGURACAO: it rebuilds the primary key with five columns including
   ''' COD_TERMINAL, and widens DSC_VALOR.
   ''' </summary>
   Private Shared Function AltConfiguracao() As String
      Dim StrSQL As String = String.Empty

      ' Runs while TB_CONFIGURACAO_PK has fewer than 5 key columns; the new key lists 5, so the
      ' block then stops matching. COD_TERMINAL is made VARCHAR(3) NOT NULL between dropping and
      ' re-adding the key, because a primary key column cannot be nullable. There is no table or
      ' key existence check: when the key is absent the count is 0, which is below 5, so the ALTER
      ' statements are attempted.
      StrSQL = " IF (SELECT COUNT(*) FROM INFORMATION_SCHEMA.KEY_COLUMN_USAGE " & vbNewLine & _
               "                      WHERE " & vbNewLine & _
               "                      CONSTRAINT_NAME  = 'TB_CONFIGURACAO_PK') < 5  " & vbNewLine & _
               " BEGIN  " & vbNewLine & _
               " 		ALTER TABLE TB_CONFIGURACAO  " & vbNewLine & _
               " 			DROP CONSTRAINT TB_CONFIGURACAO_PK " & vbNewLine & _
               "  " & vbNewLine & _
               " 		ALTER TABLE TB_CONFIGURACAO " & vbNewLine & _
               " 			ALTER COLUMN COD_TERMINAL VARCHAR(3) NOT NULL " & vbNewLine & _
               "  " & vbNewLine & _
               " 	   ALTER TABLE TB_CONFIGURACAO " & vbNewLine & _
               " 		ADD CONSTRAINT TB_CONFIGURACAO_PK PRIMARY KEY (COD_LOJA, DSC_SECAO, DSC_CHAVE, FLG_TIPO, COD_TERMINAL)  " & vbNewLine & _
               " END " & vbNewLine


      ' DSC_VALOR is widened only while its MAX_LENGTH is under 5000. For example, a length of 255
      ' becomes VARCHAR(5000); after that the test compares 5000 < 5000 and skips.
      StrSQL &= " IF EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_CONFIGURACAO') AND" & vbNewLine & _
                "   (SELECT MAX_LENGTH FROM SYS.COLUMNS " & vbNewLine & _
                "                      WHERE NAME ='DSC_VALOR' AND " & vbNewLine & _
                "                      OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CONFIGURACAO')) < 5000 " & vbNewLine & _
                " BEGIN" & vbNewLine & _
                "	     ALTER TABLE TB_CONFIGURACAO" & vbNewLine & _
                "		     ALTER COLUMN DSC_VALOR VARCHAR(5000)" & vbNewLine & _
                " END" & vbNewLine


      Return StrSQL

   End Function

   ''' <summary>
   ''' Cleans up TB_CONTROLADO and removes the primary key of TB_ITENS_CONTROLADO.
   ''' TB_CONTROLADO_TB_PRODUTO_DETALHE_FK is dropped before COD_SUBSTANCIA, so a constraint on that
   ''' column cannot block the column drop. Each step has its own existence check.
   ''' </summary>
   Private Shared Function AltControlado() As String
      Dim StrSQL As String = String.Empty

      ' ALTER TABELA CONTROLADO 
      StrSQL = " IF EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_CONTROLADO')" & vbNewLine & _
               " BEGIN" & vbNewLine & _
               "    IF EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DSC_RESUMO' AND" & vbNewLine & _
               "						OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CONTROLADO')) " & vbNewLine & _
               "		BEGIN" & vbNewLine & _
               "			ALTER TABLE TB_CONTROLADO" & vbNewLine & _
               "				DROP COLUMN DSC_RESUMO" & vbNewLine & _
               "		END" & vbNewLine & _
               "    IF EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_CONTROLADO_TB_PRODUTO_DETALHE_FK')" & vbNewLine & _
               "    BEGIN" & vbNewLine & _
               "		   ALTER TABLE TB_CONTROLADO" & vbNewLine & _
               "			   DROP CONSTRAINT TB_CONTROLADO_TB_PRODUTO_DETALHE_FK" & vbNewLine & _
               "    END" & vbNewLine & _
               "		IF EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_SUBSTANCIA' AND" & vbNewLine & _
               "						OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CONTROLADO')) " & vbNewLine & _
               "		BEGIN" & vbNewLine & _
               "			ALTER TABLE TB_CONTROLADO" & vbNewLine & _
               "				DROP COLUMN COD_SUBSTANCIA" & vbNewLine & _
               "		END" & vbNewLine & _
               " END" & vbNewLine

      ' Acts only when TB_ITENS_CONTROLADO_PK has exactly 7 key columns.
      ' TB_ITENS_CONTROLADO_TB_ITENS_MOVIMENTACAO_FK is dropped first, then the key. Nothing is
      ' re-added, so afterwards the count is 0 and the block no longer matches.
      StrSQL &= " IF (SELECT COUNT(*) FROM INFORMATION_SCHEMA.KEY_COLUMN_USAGE WHERE CONSTRAINT_NAME  = 'TB_ITENS_CONTROLADO_PK') = 7 " & vbNewLine & _
                " BEGIN " & vbNewLine & _
                " " & vbNewLine & _
                "    IF EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME  = 'TB_ITENS_CONTROLADO_TB_ITENS_MOVIMENTACAO_FK') " & vbNewLine & _
                "    BEGIN " & vbNewLine & _
                "         ALTER TABLE TB_ITENS_CONTROLADO " & vbNewLine & _
                " 	         DROP CONSTRAINT TB_ITENS_CONTROLADO_TB_ITENS_MOVIMENTACAO_FK " & vbNewLine & _
                "    END " & vbNewLine & _
                "  " & vbNewLine & _
                " 	 ALTER TABLE TB_ITENS_CONTROLADO  " & vbNewLine & _
                " 	 DROP CONSTRAINT TB_ITENS_CONTROLADO_PK " & vbNewLine & _
                "  " & vbNewLine & _
                " END " & vbNewLine


      Return StrSQL

   End Function

   ''' <summary>
   ''' Converts NRO_CEP to VARCHAR(8) and NRO_IMOVEL to VARCHAR(10) on TB_CONSUMIDOR_PRINC when
   ''' their SYSTEM_TYPE_ID is 106, the same test AltCliente applies to TB_CLIENTE.
   ''' </summary>
   Private Shared Function AltConsumidorPrinc() As String
      Dim StrSQL As String = String.Empty

      ' ALTERA TABELA CONSUMIDOR PRINCIPAL 
      StrSQL = "IF EXISTS (SELECT NAME FROM SYS.TABLES  WHERE NAME = 'TB_CONSUMIDOR_PRINC') " & vbNewLine & _
               " BEGIN " & vbNewLine & _
               "       IF (SELECT SYSTEM_TYPE_ID FROM SYS.COLUMNS  WHERE OBJECT_ID =  " & vbNewLine & _
               "              (SELECT OBJECT_ID FROM SYS.TABLES  WHERE NAME = 'TB_CONSUMIDOR_PRINC') AND " & vbNewLine & _
               "                  NAME = 'NRO_CEP') = 106 " & vbNewLine & _
               "       BEGIN " & vbNewLine & _
               "            ALTER TABLE TB_CONSUMIDOR_PRINC " & vbNewLine & _
               "                 ALTER COLUMN NRO_CEP VARCHAR(8) " & vbNewLine & _
               "       END " & vbNewLine & _
               " END " & vbNewLine

      ' The outer existence check runs before the type is read. The inner comparison alone would
      ' already yield NULL, and so skip, for a missing column.
      StrSQL &= " IF EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_IMOVEL' AND" & vbNewLine & _
               "				OBJECT_ID = (SELECT object_id FROM SYS.TABLES WHERE NAME = 'TB_CONSUMIDOR_PRINC'))" & vbNewLine & _
               " BEGIN" & vbNewLine & _
               "	 IF (SELECT SYSTEM_TYPE_ID FROM SYS.COLUMNS WHERE NAME = 'NRO_IMOVEL' AND" & vbNewLine & _
               "				OBJECT_ID = (SELECT object_id FROM SYS.TABLES WHERE NAME = 'TB_CONSUMIDOR_PRINC')) = 106" & vbNewLine & _
               "	 BEGIN" & vbNewLine & _
               "			ALTER TABLE TB_CONSUMIDOR_PRINC" & vbNewLine & _
               "				ALTER COLUMN NRO_IMOVEL VARCHAR(10)" & vbNewLine & _
               "	 END" & vbNewLine & _
               " END" & vbNewLine

      Return StrSQL

   End Function

   ''' <summary>
   ''' Works only when TB_DADOS_ECF exists and TB_DADOS_ECF_PK has exactly 4 columns; after the
   ''' rebuild it has 5, so reruns skip. The order is fixed: the key is dropped, PER_TRIBUTACAO is
   ''' made DECIMAL(5,2) NOT NULL if it was nullable, and only then is the key added, because a
   ''' primary key cannot include a nullable column. A NULL in PER_TRIBUTACAO, or duplicate rows
   ''' across the five columns, makes the rebuild fail and leaves the table without the key.
   ''' </summary>
   Private Shared Function AltDadosEcf() As String
      Dim StrSQL As String = String.Empty

      ' ALTERA TABELA TB_DADOS_ECF RECRIANDO A CHAVE PRIMARIA COM O CAMPO PER_TRIBUTACAO 
      StrSQL = " IF EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_DADOS_ECF') " & vbNewLine & _
               " BEGIN " & vbNewLine & _
               " 	 IF EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_DADOS_ECF_PK') AND " & vbNewLine & _
               " 	    (SELECT COUNT(*) FROM INFORMATION_SCHEMA.KEY_COLUMN_USAGE   " & vbNewLine & _
               "  		      			WHERE   " & vbNewLine & _
               "  				      	CONSTRAINT_NAME  = 'TB_DADOS_ECF_PK') =  4 " & vbNewLine & _
               " 	 BEGIN " & vbNewLine & _
               " 		  ALTER TABLE TB_DADOS_ECF  " & vbNewLine & _
               " 			DROP CONSTRAINT TB_DADOS_ECF_PK " & vbNewLine & _
               "  " & vbNewLine & _
               " 		  IF (SELECT IS_NULLABLE FROM SYS.COLUMNS   " & vbNewLine & _
               "  					   WHERE   " & vbNewLine & _
               "  					   NAME = 'PER_TRIBUTACAO' AND   " & vbNewLine & _
               "  					   OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_ECF')) = 1  " & vbNewLine & _
               " 		  BEGIN   " & vbNewLine & _
               "  				ALTER TABLE TB_DADOS_ECF  " & vbNewLine & _
               "  					ALTER COLUMN PER_TRIBUTACAO DECIMAL(5,2) NOT NULL  " & vbNewLine & _
               " 		  END  " & vbNewLine & _
               " 		  " & vbNewLine & _
               " 		 ALTER TABLE TB_DADOS_ECF " & vbNewLine & _
               " 			ADD CONSTRAINT TB_DADOS_ECF_PK PRIMARY KEY (DTA_ECF, NRO_TERMINAL, COD_LOJA, COD_TRIBUTADO, PER_TRIBUTACAO) " & vbNewLine & _
               " 	 END " & vbNewLine & _
               " END " & vbNewLine


      Return StrSQL

   End Function

   ''' <summary>
   ''' Widens COD_CONSUMIDOR in TB_DADOS_VENDAS to VARCHAR(15), explicitly nullable, whenever its
   ''' MAX_LENGTH is below 15. For example, a length of 10 becomes 15; once it is 15, the test 15
   ''' &lt; 15 is false. The table existence check comes first, so a missing table leaves the script
   ''' with nothing to do.
   ''' </summary>
   Private Shared Function AltDadosVenda() As String
      Dim StrSQL As String = String.Empty

      StrSQL = " IF EXISTS(SELECT NAME FROM sys.tables WHERE name = 'TB_DADOS_VENDAS') AND " & vbNewLine & _
               "	 (SELECT MAX_LENGTH FROM sys.columns   " & vbNewLine & _
               "				  WHERE   " & vbNewLine & _
               "				  name = 'COD_CONSUMIDOR' AND   " & vbNewLine & _
               "				  OBJECT_ID = (SELECT OBJECT_ID FROM sys.tables   " & vbNewLine & _
               "												WHERE   " & vbNewLine & _
               "												name = 'TB_DADOS_VENDAS')) < 15  " & vbNewLine & _
               " BEGIN  " & vbNewLine & _
               "	 " & vbNewLine & _
               "	ALTER TABLE TB_DADOS_VENDAS  " & vbNewLine & _
               "		ALTER COLUMN COD_CONSUMIDOR VARCHAR(15) NULL  " & vbNewLine & _
               "  " & vbNewLine & _
               " END " & vbNewLine


      Return StrSQL

   End Function

End Class
