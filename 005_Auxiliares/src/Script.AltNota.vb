' Builds SQL Server schema-upgrade text for a set of tables: each private shared function joins
' one or more T-SQL blocks into a string and returns it, running nothing itself. Most blocks first
' ask the catalog views (sys.tables, sys.columns, sys.objects, INFORMATION_SCHEMA) whether a
' table, column, constraint, length or nullability is still in its old form, and only then drop,
' add, widen or rebuild. As a result most blocks find nothing to do on a second run. Within a
' function, constraints are dropped before the columns they use are changed, and a column is made
' NOT NULL before a key is built on it. The functions take no arguments and share no state; the
' last one checks row data instead of the catalog.
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports System.ServiceProcess
Imports System.Text.RegularExpressions
Imports Auxiliares.BibliotecaGNRE
Imports Newtonsoft.Json

Partial Public Class Script

    ''' <summary>
    ''' Returns the TB_NOTA upgrade: drops two constraints, swaps COD_FABRICANTE for COD_RELACIONA
    ''' and widens four text columns. No block re-adds TB_NOTA_PK, so after this text runs TB_NOTA
    ''' has no constraint of that name.
    ''' </summary>
    Private Shared Function AltNota() As String
        Dim sScript As String = ""
        'ADICIONA A COLUNA COD RELACIONA E EXCLUI A COLUNA COD_FABRICANTE
        sScript = "IF EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_NOTA_TB_FABRICANTE_FK') " & vbCrLf &
                  "BEGIN " & vbCrLf &
                  "    ALTER TABLE TB_NOTA " & vbCrLf &
                  "          DROP CONSTRAINT TB_NOTA_TB_FABRICANTE_FK " & vbCrLf &
                  "End " & vbCrLf
        ' Dropped here, ahead of the NRO_CNPJ block below. That later block tests for TB_NOTA_PK
        ' again and finds it already gone, so its own drop then does nothing.
        sScript &= " IF EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_NOTA_PK') " & vbCrLf &
                   " BEGIN " & vbCrLf &
                   "       ALTER TABLE TB_NOTA " & vbCrLf &
                   "             DROP CONSTRAINT TB_NOTA_PK " & vbCrLf &
                   " END " & vbCrLf
        ' The outer guard keeps the ALTERs away from a missing table. DEFAULT('') is what lets a
        ' NOT NULL column be added to a table that already has rows: each existing row gets an
        ' empty string. On a second run COD_RELACIONA exists and COD_FABRICANTE is gone, so both
        ' inner IFs are false.
        sScript &= " IF EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_NOTA') " & vbCrLf &
                   " BEGIN " & vbCrLf &
                   "       IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE OBJECT_ID =  " & vbCrLf &
                   "                         (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_NOTA') AND " & vbCrLf &
                   "                                           NAME = 'COD_RELACIONA') " & vbCrLf &
                   "       BEGIN " & vbCrLf &
                   "                ALTER TABLE TB_NOTA " & vbCrLf &
                   "                      ADD COD_RELACIONA VARCHAR(7) NOT NULL DEFAULT('') " & vbCrLf &
                   "       END " & vbCrLf &
                   "       IF EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE OBJECT_ID =  " & vbCrLf &
                   "                   (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_NOTA') AND " & vbCrLf &
                   "                                        NAME = 'COD_FABRICANTE') " & vbCrLf &
                   "        BEGIN " & vbCrLf &
                   "              ALTER TABLE TB_NOTA " & vbCrLf &
                   "                     DROP COLUMN COD_FABRICANTE " & vbCrLf &
                   "        END " & vbCrLf &
                   " END " & vbCrLf
        ' MAX_LENGTH is in bytes, which for VARCHAR equals the declared length: a VARCHAR(14)
        ' column reads 14 and is set to VARCHAR(20). Because the test is <= 20, a column already
        ' at 20 is altered again on every run, with the same result. If the column is missing the
        ' subquery yields NULL, the comparison is not true and the block is skipped.
        sScript &= " IF EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_NOTA') AND " & vbCrLf &
                   "    (SELECT MAX_LENGTH FROM SYS.COLUMNS WHERE NAME = 'DSC_INSCRICAO_TRANS' AND  " & vbCrLf &
                   " 					OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_NOTA') ) <= 20  " & vbCrLf &
                   " BEGIN " & vbCrLf &
                   " 		ALTER TABLE TB_NOTA " & vbCrLf &
                   " 			ALTER COLUMN DSC_INSCRICAO_TRANS VARCHAR(20) " & vbCrLf &
                   " END " & vbCrLf
        ' A primary-key column cannot be altered, so TB_NOTA_PK is dropped first when present.
        ' With NRO_CNPJ at VARCHAR(14) the test 14 < 15 holds and the column becomes VARCHAR(15)
        ' NOT NULL; at 15 or more the block is skipped. Any NULL already stored in NRO_CNPJ makes
        ' the NOT NULL change fail.
        sScript &= "IF EXISTS(SELECT NAME FROM sys.tables WHERE name = 'TB_NOTA') AND " & vbCrLf &
                   "	 (SELECT MAX_LENGTH FROM sys.columns " & vbCrLf &
                   "				  WHERE " & vbCrLf &
                   "				  name = 'NRO_CNPJ' AND   " & vbCrLf &
                   "				  OBJECT_ID = (SELECT OBJECT_ID FROM sys.tables   " & vbCrLf &
                   "												WHERE   " & vbCrLf &
                   "												name = 'TB_NOTA')) < 15  " & vbCrLf &
                   "BEGIN  " & vbCrLf &
                   "	 " & vbCrLf &
                   " IF EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_NOTA_PK') " & vbCrLf &
                   " BEGIN " & vbCrLf &
                   "    ALTER TABLE TB_NOTA " & vbCrLf &
                   "       DROP CONSTRAINT TB_NOTA_PK " & vbCrLf &
                   " END " & vbCrLf &
                   "	ALTER TABLE TB_NOTA  " & vbCrLf &
                   "		ALTER COLUMN NRO_CNPJ VARCHAR(15) NOT NULL  " & vbCrLf &
                   "  " & vbCrLf &
                   " END " & vbCrLf
        ' Same widening for NRO_CNPJ_TRANS, but the column stays nullable and no key is touched.
        sScript &= " IF EXISTS(SELECT NAME FROM sys.tables WHERE name = 'TB_NOTA') AND " & vbCrLf &
                   "	 (SELECT MAX_LENGTH FROM sys.columns " & vbCrLf &
                   "				  WHERE " & vbCrLf &
                   "				  name = 'NRO_CNPJ_TRANS' AND   " & vbCrLf &
                   "				  OBJECT_ID = (SELECT OBJECT_ID FROM sys.tables   " & vbCrLf &
                   "												WHERE   " & vbCrLf &
                   "												name = 'TB_NOTA')) < 15  " & vbCrLf &
                   " BEGIN  " & vbCrLf &
                   "	 " & vbCrLf &
                   "	ALTER TABLE TB_NOTA  " & vbCrLf &
                   "		ALTER COLUMN NRO_CNPJ_TRANS VARCHAR(15) NULL  " & vbCrLf &
                   "  " & vbCrLf &
                   " END " & vbCrLf
        ' Grows NRO_TRANS to 60 when shorter. A column already at 60 or more is left alone, so
        ' unlike the DSC_INSCRICAO_TRANS test this one does nothing after the first run.
        sScript &= " IF EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_NOTA') AND " & vbCrLf &
                   "    (SELECT MAX_LENGTH FROM SYS.COLUMNS WHERE NAME = 'NRO_TRANS' AND  " & vbCrLf &
                   " 					OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_NOTA') ) < 60  " & vbCrLf &
                   " BEGIN " & vbCrLf &
                   " 		ALTER TABLE TB_NOTA " & vbCrLf &
                   " 			ALTER COLUMN NRO_TRANS VARCHAR(60) " & vbCrLf &
                   " END " & vbCrLf
        Return sScript
    End Function

    ''' <summary>
    ''' Returns the TB_NOTA_PRODUTO upgrade: retypes COD_TRIBUTACAO, drops two constraints, then
    ''' swaps COD_FABRICANTE for COD_RELACIONA, in that order.
    ''' </summary>
    Private Shared Function AltNotaProduto() As String
        Dim sScript As String = ""
        'ADICIONA A COLUNA COD RELACIONA E EXCLUI A COLUNA COD_FABRICANTE
        sScript = " IF EXISTS (SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_NOTA_PRODUTO') " & vbCrLf &
                  " BEGIN " & vbCrLf &
                  "       IF (SELECT system_type_id FROM SYS.COLUMNS " & vbCrLf &
                  "             WHERE OBJECT_ID =  " & vbCrLf &
                  "		            ( SELECT OBJECT_ID FROM SYS.TABLES " & vbCrLf &
                  "		               WHERE NAME = 'TB_NOTA_PRODUTO') " & vbCrLf &
                  "		            AND NAME = 'COD_TRIBUTACAO') = 231 " & vbCrLf &
                  "       BEGIN " & vbCrLf &
                  "             IF EXISTS ( SELECT NAME FROM SYS.objects WHERE NAME = 'TB_NOTA_PRODUTO_TB_TRIBUTACAO_FK') " & vbCrLf &
                  "             BEGIN " & vbCrLf &
                  "                   ALTER TABLE TB_NOTA_PRODUTO " & vbCrLf &
                  "                       DROP CONSTRAINT TB_NOTA_PRODUTO_TB_TRIBUTACAO_FK " & vbCrLf &
                  "             End " & vbCrLf &
                  "       ALTER TABLE TB_NOTA_PRODUTO " & vbCrLf &
                  "         ALTER COLUMN COD_TRIBUTACAO CHAR(1) NULL  " & vbCrLf &
                  "       End " & vbCrLf &
                  "End " & vbCrLf
        ' Dropped ahead of the column changes in the last block. Like every drop here it is
        ' guarded by name in sys.objects, so reruns skip it.
        sScript &= " IF EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_NOTA_PRODUTO_TB_FABRICANTE_FK') " & vbCrLf &
                   " BEGIN " & vbCrLf &
                   "       ALTER TABLE TB_NOTA_PRODUTO " & vbCrLf &
                   "             DROP CONSTRAINT TB_NOTA_PRODUTO_TB_FABRICANTE_FK " & vbCrLf &
                   " End " & vbCrLf
        ' Nothing in this function re-adds TB_NOTA_PRODUTO_PK, so the table leaves this text
        ' without a constraint of that name.
        sScript &= " IF EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_NOTA_PRODUTO_PK') " & vbCrLf &
                   " BEGIN " & vbCrLf &
                   "       ALTER TABLE TB_NOTA_PRODUTO " & vbCrLf &
                   "             DROP CONSTRAINT TB_NOTA_PRODUTO_PK " & vbCrLf &
                   " END " & vbCrLf
        ' Same pattern as TB_NOTA. The empty-string default fills COD_RELACIONA on existing rows
        ' so NOT NULL can hold, then COD_FABRICANTE is dropped if still present.
        sScript &= " IF EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_NOTA_PRODUTO') " & vbCrLf &
                   " BEGIN " & vbCrLf &
                   "       IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE OBJECT_ID =  " & vbCrLf &
                   "                   (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_NOTA_PRODUTO') AND " & vbCrLf &
                   "                                        NAME = 'COD_RELACIONA') " & vbCrLf &
                   "       BEGIN " & vbCrLf &
                   "                ALTER TABLE TB_NOTA_PRODUTO " & vbCrLf &
                   "                      ADD COD_RELACIONA VARCHAR(7) NOT NULL DEFAULT('') " & vbCrLf &
                   "       END " & vbCrLf &
                   "       IF EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE OBJECT_ID =  " & vbCrLf &
                   "                (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_NOTA_PRODUTO') AND " & vbCrLf &
                   "                                        NAME = 'COD_FABRICANTE') " & vbCrLf &
                   "       BEGIN " & vbCrLf &
                   "                ALTER TABLE TB_NOTA_PRODUTO " & vbCrLf &
                   "                      DROP COLUMN COD_FABRICANTE " & vbCrLf &
                   "       END " & vbCrLf &
                   " END " & vbCrLf
        Return sScript
    End Function

    ''' <summary>
    ''' Returns the TB_NUMERO_SEQ upgrade, which widens NRO_SEQUENCIAL to 10 and rebuilds the
    ''' four-column primary key around it.
    ''' </summary>
    Private Shared Function AltNumeroSeq() As String
        Dim sScript As String = ""
        ' Drop, alter and re-add must stay in this order: a primary-key column cannot be altered,
        ' and the new key needs NRO_SEQUENCIAL to be NOT NULL. A column of length 8 passes 8 < 10
        ' and is rebuilt; afterwards it reads 10, so a rerun skips the whole inner block and
        ' leaves the new key in place. ADD CONSTRAINT fails if COD_TIPO_SEQUENCIAL, COD_LOJA or
        ' COD_TERMINAL allows NULL, or if two rows share all four values.
        sScript = " IF EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_NUMERO_SEQ') " & vbCrLf &
            " BEGIN " & vbCrLf &
            " 	IF (SELECT MAX_LENGTH FROM SYS.COLUMNS WHERE NAME = 'NRO_SEQUENCIAL' AND  " & vbCrLf &
            " 			  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_NUMERO_SEQ')) < 10  " & vbCrLf &
            " 	BEGIN " & vbCrLf &
            " 		IF EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_NUMERO_SEQ_PK') " & vbCrLf &
            " 		BEGIN " & vbCrLf &
            " 			 ALTER TABLE TB_NUMERO_SEQ " & vbCrLf &
            " 				DROP CONSTRAINT TB_NUMERO_SEQ_PK " & vbCrLf &
            " 		END " & vbCrLf &
            " 		ALTER TABLE TB_NUMERO_SEQ " & vbCrLf &
            " 			ALTER COLUMN NRO_SEQUENCIAL VARCHAR(10) NOT NULL " & vbCrLf &
            "  " & vbCrLf &
            " 		ALTER TABLE TB_NUMERO_SEQ " & vbCrLf &
            " 			ADD CONSTRAINT TB_NUMERO_SEQ_PK PRIMARY KEY(NRO_SEQUENCIAL, COD_TIPO_SEQUENCIAL, COD_LOJA, COD_TERMINAL) " & vbCrLf &
            " 	END " & vbCrLf &
            " END " & vbCrLf
        Return sScript
    End Function

    ''' <summary>
    ''' Returns the TB_OCORRENCIA upgrade: drops DSC_TIPO_OCORRENCIA and widens COD_TIPO_OCORRENCIA
    ''' from one to two characters in both TB_OCORRENCIA and TB_TIPO_OCORRENCIA.
    ''' </summary>
    Private Shared Function AltOcorrencia() As String
        Dim sScript As String = ""
        ' No separate table test is needed: if TB_OCORRENCIA is missing, the OBJECT_ID subquery
        ' yields NULL and no column matches. The first pieces are joined without vbCrLf, so their
        ' leading spaces are what keep the SQL words apart.
        sScript = " IF EXISTS (SELECT NAME FROM SYS.COLUMNS " &
                  " WHERE " &
                  " NAME = 'DSC_TIPO_OCORRENCIA' AND " &
                  " OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_OCORRENCIA')) " & vbCrLf &
                  " BEGIN " & vbCrLf &
                  "      ALTER TABLE TB_OCORRENCIA " & vbCrLf &
                  "         DROP COLUMN DSC_TIPO_OCORRENCIA " & vbCrLf &
                  " END " & vbCrLf
        ' Runs while TB_TIPO_OCORRENCIA_PK exists and the code is still one byte wide. The FK is
        ' dropped before the PK because SQL Server will not drop a key that a foreign key
        ' references, and both must go before either column is altered. Afterwards the PK is gone
        ' and the width is 2, so a rerun fails both tests. Nothing here re-creates either
        ' constraint.
        sScript &= " IF EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_TIPO_OCORRENCIA_PK') AND" & vbCrLf & _
                   "   (SELECT MAX_LENGTH FROM SYS.COLUMNS " & vbCrLf &
                   "					  WHERE " & vbCrLf &
                   "					  NAME = 'COD_TIPO_OCORRENCIA' AND " & vbCrLf &
                   "					  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_OCORRENCIA')) = 1 " & vbCrLf &
                   " BEGIN" & vbCrLf &
                   "		IF EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_OCORRENCIA_TB_TIPO_OCORRENCIA_FK')" & vbCrLf &
                   "		BEGIN" & vbCrLf &
                   "		   ALTER TABLE TB_OCORRENCIA" & vbCrLf &
                   "			   DROP CONSTRAINT TB_OCORRENCIA_TB_TIPO_OCORRENCIA_FK" & vbCrLf &
                   "		END" & vbCrLf &
                   "		ALTER TABLE TB_TIPO_OCORRENCIA" & vbCrLf &
                   "			DROP CONSTRAINT TB_TIPO_OCORRENCIA_PK" & vbCrLf &
                   "	   ALTER TABLE TB_OCORRENCIA" & vbCrLf &
                   "		    ALTER COLUMN COD_TIPO_OCORRENCIA VARCHAR(2) NOT NULL" & vbCrLf &
                   "	   ALTER TABLE TB_TIPO_OCORRENCIA " & vbCrLf &
                   "			ALTER COLUMN COD_TIPO_OCORRENCIA VARCHAR(2) NOT NULL" & vbCrLf &
                   " END" & vbCrLf
        Return sScript
    End Function

    ''' <summary>
    ''' Returns the TB_OPERACAO_FISCAL upgrade: drops six FLAG_ columns, makes PER_TRIBUTACAO and
    ''' FLG_ESTADO NOT NULL, and rebuilds the primary key on six columns.
    ''' </summary>
    Private Shared Function AltOperacao() As String
        Dim sScript As String = ""
        ' Each of the six drop blocks checks both the table and the column. A column already
        ' removed is skipped, and the remaining ones are still dropped.
        sScript = "IF EXISTS(SELECT NAME FROM sys.tables WHERE name = 'TB_OPERACAO_FISCAL') AND " & vbCrLf &
                  "   EXISTS(SELECT NAME FROM sys.columns WHERE name = 'FLAG_TIPO_OPERACAO' AND " & vbCrLf &
                  "					  OBJECT_ID = (SELECT OBJECT_ID FROM sys.tables WHERE name = 'TB_OPERACAO_FISCAL')) " & vbCrLf &
                  "BEGIN " & vbCrLf &
                  "		ALTER TABLE TB_OPERACAO_FISCAL " & vbCrLf &
                  "			DROP COLUMN FLAG_TIPO_OPERACAO " & vbCrLf &
                  "END " & vbCrLf
        sScript &= "IF EXISTS(SELECT NAME FROM sys.tables WHERE name = 'TB_OPERACAO_FISCAL') AND " & vbCrLf &
                   "   EXISTS(SELECT NAME FROM sys.columns WHERE name = 'FLAG_OPERACAO' AND  " & vbCrLf &
                   "					  OBJECT_ID = (SELECT OBJECT_ID FROM sys.tables WHERE name = 'TB_OPERACAO_FISCAL')) " & vbCrLf &
                   "BEGIN " & vbCrLf &
                   "		ALTER TABLE TB_OPERACAO_FISCAL " & vbCrLf &
                   "			DROP COLUMN FLAG_OPERACAO " & vbCrLf &
                   "END " & vbCrLf
        sScript &= "IF EXISTS(SELECT NAME FROM sys.tables WHERE name = 'TB_OPERACAO_FISCAL') AND " & vbCrLf &
                   "   EXISTS(SELECT NAME FROM sys.columns WHERE name = 'FLAG_CGCPF' AND  " & vbCrLf &
                   "					  OBJECT_ID = (SELECT OBJECT_ID FROM sys.tables WHERE name = 'TB_OPERACAO_FISCAL')) " & vbCrLf &
                   "BEGIN " & vbCrLf &
                   "		ALTER TABLE TB_OPERACAO_FISCAL " & vbCrLf &
                   "			DROP COLUMN FLAG_CGCPF " & vbCrLf &
                   "END " & vbCrLf
        sScript &= "IF EXISTS(SELECT NAME FROM sys.tables WHERE name = 'TB_OPERACAO_FISCAL') AND " & vbCrLf &
                   "   EXISTS(SELECT NAME FROM sys.columns WHERE name = 'FLAG_PRINCIPAL' AND  " & vbCrLf &
                   "					  OBJECT_ID = (SELECT OBJECT_ID FROM sys.tables WHERE name = 'TB_OPERACAO_FISCAL')) " & vbCrLf &
                   "BEGIN " & vbCrLf &
                   "		ALTER TABLE TB_OPERACAO_FISCAL " & vbCrLf &
                   "			DROP COLUMN FLAG_PRINCIPAL " & vbCrLf &
                   "END " & vbCrLf
        sScript &= "IF EXISTS(SELECT NAME FROM sys.tables WHERE name = 'TB_OPERACAO_FISCAL') AND " & vbCrLf &
                   "   EXISTS(SELECT NAME FROM sys.columns WHERE name = 'FLAG_ESTADO' AND  " & vbCrLf &
                   "					  OBJECT_ID = (SELECT OBJECT_ID FROM sys.tables WHERE name = 'TB_OPERACAO_FISCAL')) " & vbCrLf &
                   "BEGIN " & vbCrLf &
                   "		ALTER TABLE TB_OPERACAO_FISCAL " & vbCrLf &
                   "			DROP COLUMN FLAG_ESTADO " & vbCrLf &
                   "END " & vbCrLf
        sScript &= "IF EXISTS(SELECT NAME FROM sys.tables WHERE name = 'TB_OPERACAO_FISCAL') AND " & vbCrLf &
                   "   EXISTS(SELECT NAME FROM sys.columns WHERE name = 'FLAG_DEFAULT' AND  " & vbCrLf &
                   "					  OBJECT_ID = (SELECT OBJECT_ID FROM sys.tables WHERE name = 'TB_OPERACAO_FISCAL')) " & vbCrLf &
                   "BEGIN " & vbCrLf &
                   "		ALTER TABLE TB_OPERACAO_FISCAL " & vbCrLf &
                   "			DROP COLUMN FLAG_DEFAULT " & vbCrLf &
                   "END " & vbCrLf
        ' IS_NULLABLE = 1 picks a column that still accepts NULL; afterwards it reads 0 and the
        ' block is skipped. Any row holding NULL in PER_TRIBUTACAO makes the ALTER fail. A missing
        ' table or column yields NULL here, which skips the block.
        sScript &= " IF (SELECT IS_NULLABLE FROM SYS.COLUMNS  " & vbCrLf &
                   " 					   WHERE  " & vbCrLf &
                   " 					   NAME = 'PER_TRIBUTACAO' AND  " & vbCrLf &
                   " 					   OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_OPERACAO_FISCAL')) = 1 " & vbCrLf &
                   " BEGIN  " & vbCrLf &
                   " 	ALTER TABLE TB_OPERACAO_FISCAL " & vbCrLf &
                   " 		ALTER COLUMN PER_TRIBUTACAO DECIMAL(6,2) NOT NULL " & vbCrLf &
                   " END " & vbCrLf &
                   "  " & vbCrLf
        ' FLG_ESTADO is made NOT NULL here, before the key rebuild below, because every
        ' primary-key column must be non-nullable.
        sScript &= " IF EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_OPERACAO_FISCAL')  " & vbCrLf &
                   " BEGIN  " & vbCrLf &
                   " 	  IF (SELECT IS_NULLABLE FROM SYS.COLUMNS  " & vbCrLf &
                   " 				   WHERE NAME = 'FLG_ESTADO' AND  " & vbCrLf &
                   " 				   OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES  " & vbCrLf &
                   " 				   WHERE NAME = 'TB_OPERACAO_FISCAL')) = 1  " & vbCrLf &
                   " 	  BEGIN " & vbCrLf &
                   " 			ALTER TABLE TB_OPERACAO_FISCAL " & vbCrLf &
                   " 				ALTER COLUMN FLG_ESTADO VARCHAR(1) NOT NULL  " & vbCrLf &
                   " 	  END " & vbCrLf &
                   " END " & vbCrLf
        ' KEY_COLUMN_USAGE has one row per column of a constraint, so the count is the width of
        ' the current key, matched by constraint name only. A nine-column key gives 9 >= 9 and is
        ' replaced by the six-column key. The new key then gives 6, so a rerun leaves it alone.
        ' ADD CONSTRAINT fails if two rows share all six values.
        sScript &= " IF EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_OPERACAO_FISCAL') " & vbCrLf &
                   " BEGIN " & vbCrLf &
                   "      IF (SELECT COUNT(*) FROM INFORMATION_SCHEMA.KEY_COLUMN_USAGE  " & vbCrLf &
                   " 		      			WHERE  " & vbCrLf &
                   " 				      	CONSTRAINT_NAME  = 'TB_OPERACAO_FISCAL_PK') >= 9 " & vbCrLf &
                   "      BEGIN " & vbCrLf &
                   " 		      IF EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_OPERACAO_FISCAL_PK')  " & vbCrLf &
                   " 		      BEGIN " & vbCrLf &
                   " 			      ALTER TABLE TB_OPERACAO_FISCAL " & vbCrLf &
                   " 				      DROP CONSTRAINT TB_OPERACAO_FISCAL_PK " & vbCrLf &
                   " 		      END  " & vbCrLf &
                   "  " & vbCrLf &
                   " 		      ALTER TABLE TB_OPERACAO_FISCAL " & vbCrLf &
                   " 			      ADD CONSTRAINT TB_OPERACAO_FISCAL_PK PRIMARY KEY (COD_CLASSIFICACAO, " & vbCrLf &
                   " 											      			                 FLG_TIPO_OPERACAO, " & vbCrLf &
                   " 													      	                 FLG_OPERACAO, " & vbCrLf &
                   " 														                       FLG_CGCPF, " & vbCrLf &
                   "                                                                 FLG_ESTADO, " & vbCrLf &
                   " 														                       COD_LOJA) " & vbCrLf &
                   "      END " & vbCrLf &
                   " END " & vbCrLf
        Return sScript
    End Function

    ''' <summary>
    ''' Returns the TB_ORCAMENTOS upgrade: drops two columns, widens NRO_ORCAMENTO with a key
    ''' rebuild, and enlarges DSC_OBSERVACAO and PER_SERVICO.
    ''' </summary>
    Private Shared Function AltOrcamento() As String
        Dim sScript As String = ""
        sScript = " IF EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS')  AND " & vbCrLf &
                  "    EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DSC_VEICULO' AND  " & vbCrLf &
                  " 			OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS')) " & vbCrLf &
                  " BEGIN " & vbCrLf &
                  " 	ALTER TABLE TB_ORCAMENTOS " & vbCrLf &
                  " 		DROP COLUMN DSC_VEICULO " & vbCrLf &
                  " END " & vbCrLf
        sScript &= " IF EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS')  AND " & vbCrLf &
                  "    EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DSC_REFERENCES' AND  " & vbCrLf &
                  " 			OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS')) " & vbCrLf &
                  " BEGIN " & vbCrLf &
                  " 	ALTER TABLE TB_ORCAMENTOS " & vbCrLf &
                  " 		DROP COLUMN DSC_REFERENCES " & vbCrLf &
                  " END " & vbCrLf
        ' The key is dropped only inside the widening branch, but it is re-added by a separate IF
        ' NOT EXISTS. That test also restores TB_ORCAMENTOS_PK whenever it is missing for any
        ' other reason. NRO_ORCAMENTO is made NOT NULL before the key is added, as key columns
        ' must be. This piece ends without vbCrLf, so the next piece's leading space keeps END and
        ' IF apart.
        sScript &= " IF EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS') " & vbCrLf &
                   " BEGIN " & vbCrLf &
                   "  " & vbCrLf &
                   " 	 IF (SELECT MAX_LENGTH FROM SYS.COLUMNS WHERE NAME = 'NRO_ORCAMENTO' AND " & vbCrLf &
                   " 			OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS') ) < 15  " & vbCrLf &
                   " 	 BEGIN " & vbCrLf &
                   " 			 IF EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_ORCAMENTOS_PK') " & vbCrLf &
                   " 			 BEGIN " & vbCrLf &
                   " 				ALTER TABLE TB_ORCAMENTOS " & vbCrLf &
                   " 					DROP CONSTRAINT TB_ORCAMENTOS_PK " & vbCrLf &
                   " 			 END " & vbCrLf &
                   "  " & vbCrLf &
                   " 			 ALTER TABLE TB_ORCAMENTOS " & vbCrLf &
                   " 				ALTER COLUMN NRO_ORCAMENTO VARCHAR(15) NOT NULL " & vbCrLf &
                   " 	 END " & vbCrLf &
                   " END " & vbCrLf &
                   "  " & vbCrLf &
                   " IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_ORCAMENTOS_PK') " & vbCrLf &
                   " BEGIN " & vbCrLf &
                   " 		ALTER TABLE TB_ORCAMENTOS " & vbCrLf &
                   " 			ADD CONSTRAINT TB_ORCAMENTOS_PK PRIMARY KEY (COD_LOJA, NRO_ORCAMENTO,DTA_ORCAMENTO)  " & vbCrLf &
                   " END "
        ' Only an exact length of 200 is enlarged to 500; lengths of 150 or 300 are left alone.
        ' After the change the length reads 500, so reruns skip.
        sScript &= " IF EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS') AND " & vbCrLf &
                   "   (SELECT MAX_LENGTH FROM SYS.COLUMNS WHERE NAME = 'DSC_OBSERVACAO' AND" & vbCrLf &
                   "			OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS')) = 200 " & vbCrLf &
                   " BEGIN" & vbCrLf &
                   "	 ALTER TABLE TB_ORCAMENTOS" & vbCrLf &
                   "		ALTER COLUMN DSC_OBSERVACAO VARCHAR(500)" & vbCrLf &
                   " END" & vbCrLf
        ' For DECIMAL, MAX_LENGTH is the storage size in bytes, which is 5 for any precision from
        ' 1 to 9. This test therefore selects by that size, not by the declared precision;
        ' DECIMAL(7,2) itself also reads 5.
        sScript &= " IF EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS') AND " & vbCrLf &
                   "   (SELECT MAX_LENGTH FROM SYS.COLUMNS WHERE NAME = 'PER_SERVICO' AND" & vbCrLf &
                   "			OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS')) = 5 " & vbCrLf &
                   " BEGIN" & vbCrLf &
                   "	 ALTER TABLE TB_ORCAMENTOS" & vbCrLf &
                   "		ALTER COLUMN PER_SERVICO DECIMAL(7,2)" & vbCrLf &
                   " END" & vbCrLf
        Return sScript
    End Function

    ''' <summary>
    ''' Returns the TB_ORIGEM upgrade, which grows DSC_ORIGEM to 50 when it is shorter.
    ''' </summary>
    Private Shared Function AltOrigem() As String
        Dim sScript As String = ""
        ' The inner IF is joined with line continuations and no vbCrLf, so its spacing keeps the
        ' words apart. A length of 30 passes 30 < 50 and is widened; 50 or more is skipped.
        sScript = " IF EXISTS (SELECT NAME FROM sys.tables WHERE NAME = 'TB_ORIGEM') " & vbCrLf &
                  " BEGIN " & vbCrLf &
                  "       IF (SELECT MAX_LENGTH FROM sys.columns WHERE OBJECT_ID =  " & _
                  "                  (SELECT OBJECT_ID FROM sys.tables WHERE name = 'TB_ORIGEM') " & _
                  "                            AND NAME = 'DSC_ORIGEM') < 50  " & vbCrLf & _
                  "       BEGIN " & vbCrLf &
                  "             ALTER TABLE TB_ORIGEM " & vbCrLf &
                  "                ALTER COLUMN DSC_ORIGEM VARCHAR(50) " & vbCrLf &
                  "       END " & vbCrLf &
                  " END " & vbCrLf
        Return sScript
    End Function

    ''' <summary>
    ''' Returns two blocks for two different tables, PAGAMENTOS and TB_PAGAMENTOS: a column rename
    ''' on the first and a widening on the second.
    ''' </summary>
    Private Shared Function AltPagamento() As String
        Dim sScript As String = ""
        ' Acts only while both PAGAMENTOS_PK and the column PK_PAGAMENTOS exist. The constraint is
        ' dropped, then sp_rename renames PK_PAGAMENTOS to PAGAMENTOS; the 'COLUMN' argument tells
        ' it the first name is table.column. After the rename the column test fails, so a rerun
        ' does nothing.
        sScript = " IF EXISTS (SELECT NAME FROM SYS.TABLES  WHERE NAME = 'PAGAMENTOS')" & vbCrLf & _
                  " BEGIN " & vbCrLf &
                  "       IF EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'PAGAMENTOS_PK') AND" & vbCrLf & _
                  "          EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf & _
                  "		         WHERE OBJECT_ID =  " & vbCrLf & _
                  "			         (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'PAGAMENTOS') AND" & vbCrLf &
                  "			               NAME = 'PK_PAGAMENTOS')  " & vbCrLf & _
                  "       BEGIN " & vbCrLf &
                  "             ALTER TABLE PAGAMENTOS" & vbCrLf &
                  "                DROP CONSTRAINT PAGAMENTOS_PK" & vbCrLf &
                  " " & vbCrLf &
                  "             EXEC SP_RENAME 'PAGAMENTOS.PK_PAGAMENTOS', 'PAGAMENTOS', 'COLUMN'" & vbCrLf &
                  "       END " & vbCrLf &
                  " END " & vbCrLf
        ' COD_CONSUMIDOR shorter than 15 becomes VARCHAR(15) NULL; for example, 10 < 15 widens it,
        ' while at 15 the block is skipped.
        sScript &= "IF EXISTS(SELECT NAME FROM sys.tables WHERE name = 'TB_PAGAMENTOS') AND " & vbCrLf &
                   "	 (SELECT MAX_LENGTH FROM sys.columns " & vbCrLf &
                   "				  WHERE " & vbCrLf &
                   "				  name = 'COD_CONSUMIDOR' AND   " & vbCrLf &
                   "				  OBJECT_ID = (SELECT OBJECT_ID FROM sys.tables   " & vbCrLf &
                   "												WHERE   " & vbCrLf &
                   "												name = 'TB_PAGAMENTOS')) < 15  " & vbCrLf &
                   "BEGIN  " & vbCrLf &
                   "	 " & vbCrLf &
                   "	ALTER TABLE TB_PAGAMENTOS  " & vbCrLf &
                   "		ALTER COLUMN COD_CONSUMIDOR VARCHAR(15) NULL  " & vbCrLf &
                   "  " & vbCrLf &
                   " END " & vbCrLf
        Return sScript
    End Function

    ''' <summary>
    ''' Returns the TB_PBM upgrade, which removes COD_LOJA and keys the table by COD_PBM alone.
    ''' </summary>
    Private Shared Function AltPBM() As String
        Dim sScript As String = ""
        ' The BEGIN opened here is closed only by the END at the very end of the last piece. The
        ' constraint loop, the DELETE and the key change therefore all run inside this IF, and any
        ' split of these pieces must keep BEGIN and END balanced. Once COD_LOJA is dropped this
        ' guard is false, so the whole upgrade runs once.
        sScript = " IF EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_PBM') AND " & vbCrLf &
                  "    EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_LOJA' AND  " & vbCrLf &
                  " 			          OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PBM')) " & vbCrLf &
                  " BEGIN " & vbCrLf &
                  " " & vbCrLf &
                  " 		IF EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_PBM_TB_EMPRESAS_FK') " & vbCrLf &
                  " 		BEGIN " & vbCrLf &
                  " 			ALTER TABLE TB_PBM  " & vbCrLf &
                  " 				DROP CONSTRAINT TB_PBM_TB_EMPRESAS_FK " & vbCrLf &
                  " 		END " & vbCrLf &
                  "  " & vbCrLf &
                  " 		IF EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_PBM_PK') " & vbCrLf &
                  " 		BEGIN " & vbCrLf &
                  " 			ALTER TABLE TB_PBM  " & vbCrLf &
                  " 				DROP CONSTRAINT TB_PBM_PK " & vbCrLf &
                  " 		END " & vbCrLf &
                  "  " & vbCrLf
        ' Collects the other constraints whose names contain TB_PBM, leaving out types PK and F,
        ' numbered 1..n by name. The loop builds one DROP CONSTRAINT per row and runs it through
        ' SP_EXECUTESQL, since a name held in a variable cannot appear in a static ALTER. With two
        ' names the loop runs for 1 and 2 and stops at 3; with none it never enters. The temp
        ' table is dropped at the end so a later CREATE in the same session does not fail.
        sScript &= " CREATE TABLE #CHAVEPBM(DSC_CHAVE VARCHAR(MAX), IDE_SEQFIS INT)  " & vbCrLf &
                   " INSERT INTO #CHAVEPBM(DSC_CHAVE, " & vbCrLf &
                   " 		      IDE_SEQFIS) " & vbCrLf &
                   " 		     ((SELECT " & vbCrLf &
                   " 		       NAME, " & vbCrLf &
                   " 		       ROW_NUMBER() OVER (ORDER BY NAME) " & vbCrLf &
                   " 		       FROM SYS.OBJECTS " & vbCrLf &
                   " 		       WHERE " & vbCrLf &
                   " 		       NAME LIKE '%TB_PBM%' AND " & vbCrLf &
                   " 		       TYPE_DESC LIKE '%CONSTRAINT%' AND " & vbCrLf &
                   " 		       TYPE NOT IN ('PK','F'))) " & vbCrLf &
                   "  " & vbCrLf &
                   " SELECT @COUNT = 1, @COMANDO = '' " & vbCrLf &
                   "  " & vbCrLf &
                   " WHILE @COUNT <= (SELECT COUNT(*) FROM #CHAVEPBM)  " & vbCrLf &
                   " BEGIN  " & vbCrLf &
                   " 	SELECT @COMANDO = 'ALTER TABLE TB_PBM DROP CONSTRAINT ' +  (SELECT DSC_CHAVE FROM #CHAVEPBM WHERE IDE_SEQFIS = @COUNT) + CHAR(13) " & vbCrLf &
                   " 	EXEC SP_EXECUTESQL @COMANDO " & vbCrLf &
                   "  	SELECT @COUNT = @COUNT + 1  " & vbCrLf &
                   " END   " & vbCrLf &
                   "  " & vbCrLf &
                   " DROP TABLE #CHAVEPBM " & vbCrLf &
                   ""
        ' Before the store column goes, a COD_PBM held by several stores keeps only the row of its
        ' lowest COD_LOJA: of three rows with the same code, one is kept. This leaves COD_PBM unique
        ' for the new primary key. EXEC compiles the DELETE only when it runs, as the batch is
        ' compiled whole and TB_PBM may lack COD_LOJA.
        sScript &= " 		EXEC ('DELETE TB_PBM WHERE COD_LOJA > (SELECT MIN(P.COD_LOJA) FROM TB_PBM P WHERE P.COD_PBM = TB_PBM.COD_PBM)') " & vbCrLf &
                   "  " & vbCrLf &
                   " 		ALTER TABLE TB_PBM " & vbCrLf &
                   " 			DROP COLUMN COD_LOJA " & vbCrLf &
                   "  " & vbCrLf &
                   " 		ALTER TABLE TB_PBM " & vbCrLf &
                   " 			ADD CONSTRAINT TB_PBM_PK PRIMARY KEY(COD_PBM) " & vbCrLf &
                   "  " & vbCrLf &
                   " END " & vbCrLf
        Return sScript
    End Function

    ''' <summary>
    ''' Returns the TB_PIS upgrade: drops PER_PIS_ENTRADA and PER_PIS_SAIDA, then raises PER_PIS
    ''' from three to four decimal places.
    ''' </summary>
    Private Shared Function AltPis() As String
        Dim sScript As String = ""
        ' Looking the column up through the OBJECT_ID of TB_PIS also covers a missing table, since
        ' the subquery then yields NULL and nothing matches.
        sScript = " IF EXISTS (SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'PER_PIS_ENTRADA' AND  " & vbCrLf &
                  "				OBJECT_ID = ( SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PIS')) " & vbCrLf &
                  " BEGIN " & vbCrLf &
                  "	      ALTER TABLE TB_PIS " & vbCrLf &
                         "		      DROP COLUMN PER_PIS_ENTRADA " & vbCrLf &
                  " End " & vbCrLf
        sScript &= " IF EXISTS (SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'PER_PIS_SAIDA' AND  " & vbCrLf &
                  "				OBJECT_ID = ( SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PIS')) " & vbCrLf &
                  " BEGIN " & vbCrLf &
                  "	      ALTER TABLE TB_PIS " & vbCrLf &
                         "		      DROP COLUMN PER_PIS_SAIDA " & vbCrLf &
                  " END " & vbCrLf
        ' Selects by scale only: any PER_PIS with scale 3 becomes DECIMAL(7,4), which then reads 4
        ' and is skipped on reruns. DECIMAL(7,4) keeps three digits before the point, so 12.345
        ' becomes 12.3450, but a stored value of 1000 or more makes the ALTER fail with an
        ' overflow.
        sScript &= " IF (SELECT SCALE FROM sys.columns " & vbCrLf &
                   "				WHERE " & vbCrLf &
                   "				OBJECT_ID = (SELECT OBJECT_ID FROM sys.tables WHERE name = 'TB_PIS') AND" & vbCrLf &
                   "				NAME = 'PER_PIS') = 3" & vbCrLf &
                   " BEGIN" & vbCrLf &
                   "		ALTER TABLE TB_PIS" & vbCrLf &
                   "			ALTER COLUMN PER_PIS DECIMAL(7,4)" & vbCrLf &
                   " END" & vbCrLf
        Return sScript
    End Function

    ''' <summary>
    ''' Returns a data change rather than a schema change: TB_PLANO_CONTAS rows with FLG_OPERACAO
    ''' '1' become 'E', and those with '2' become 'S'.
    ''' </summary>
    Private Shared Function AltPlanoConta() As String
        Dim sScript As String = ""
        ' There is no sys.tables check here, so the text needs TB_PLANO_CONTAS to exist when it
        ' runs. After one run no '1' remains, so this COUNT test is 0 and nothing is updated. Rows
        ' already holding 'E' or 'S' are never touched.
        sScript = " IF (SELECT COUNT(*) FROM TB_PLANO_CONTAS WHERE FLG_OPERACAO = '1') > 0 " & vbCrLf &
                  " BEGIN " & vbCrLf &
                  "          UPDATE TB_PLANO_CONTAS SET FLG_OPERACAO = 'E' WHERE FLG_OPERACAO = '1' " & vbCrLf &
                  " END " & vbCrLf
        ' Runs independently of the '1' mapping, so a table holding only '2' rows still gets them
        ' converted.
        sScript &= " IF (SELECT COUNT(*) FROM TB_PLANO_CONTAS WHERE FLG_OPERACAO = '2') > 0 " & vbCrLf &
                   " BEGIN " & vbCrLf &
                   "          UPDATE TB_PLANO_CONTAS SET FLG_OPERACAO = 'S' WHERE FLG_OPERACAO = '2' " & vbCrLf &
                   " END " & vbCrLf
        Return sScript
    End Function

End Class
