' Builds SQL Server schema-migration batches as plain strings, one function per table group; none
' of them executes anything, they only return T-SQL text for a caller to run. Most blocks are
' wrapped in IF tests against sys.objects, sys.tables, sys.columns or INFORMATION_SCHEMA, so a
' batch run on a database that is already migrated skips them. Inside a batch the order matters:
' foreign keys and primary keys are dropped before the columns they cover are dropped or retyped,
' because SQL Server rejects those changes while a constraint still uses the column.
' AltProdEstoque and AltTributacao both drop TB_TRIBUTACAO_TB_PRODUTO_ESTOQUE_FK behind an
' existence test, so either may run first. Alt_TEF builds its text through AlterColumnName instead
' of writing it inline.
Partial Public Class Script

    ''' <summary>
    ''' Returns one long batch for TB_PRODUTO_ESTOQUE in three phases: drop constraints, retype or
    ''' drop columns, then move FLAG_KIT in from TB_PRODUTO_BASICO. The later column drops depend on
    ''' the constraint drops above them in the same text.
    ''' </summary>
    Private Shared Function AltProdEstoque() As String

        Dim _Sql As String
        Try
            ' Foreign keys are matched only by name in sys.objects, so both the suffixed (FK1) and
            ' unsuffixed variants are tested; whichever exists is dropped and the other test is
            ' skipped, letting databases created under either name converge.
            _Sql = " IF EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_ENDERECO_PRODUTO_TB_PRODUTO_ESTOQUE_FK1') " & vbNewLine
            _Sql += " BEGIN " & vbNewLine
            _Sql += "	     ALTER TABLE TB_PRODUTO_ESTOQUE " & vbNewLine
            _Sql += "	        DROP CONSTRAINT TB_ENDERECO_PRODUTO_TB_PRODUTO_ESTOQUE_FK1 " & vbNewLine
            _Sql += " END " & vbNewLine
            _Sql += " IF EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_PRODUTO_ESTOQUE_TB_SITUACAO_FK1') " & vbNewLine
            _Sql += " BEGIN " & vbNewLine
            _Sql += "	     ALTER TABLE TB_PRODUTO_ESTOQUE " & vbNewLine
            _Sql += "	        DROP CONSTRAINT TB_PRODUTO_ESTOQUE_TB_SITUACAO_FK1 " & vbNewLine
            _Sql += " END " & vbNewLine
            _Sql += " IF EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_PRODUTO_ESTOQUE_TB_SITUACAO_FK') " & vbNewLine
            _Sql += " BEGIN " & vbNewLine
            _Sql += "	     ALTER TABLE TB_PRODUTO_ESTOQUE " & vbNewLine
            _Sql += "	        DROP CONSTRAINT TB_PRODUTO_ESTOQUE_TB_SITUACAO_FK " & vbNewLine
            _Sql += " END " & vbNewLine
            _Sql += " IF EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_TRIBUTACAO_TB_PRODUTO_ESTOQUE_FK1') " & vbNewLine
            _Sql += " BEGIN " & vbNewLine
            _Sql += "	     ALTER TABLE TB_PRODUTO_ESTOQUE " & vbNewLine
            _Sql += "	        DROP CONSTRAINT TB_TRIBUTACAO_TB_PRODUTO_ESTOQUE_FK1 " & vbNewLine
            _Sql += " END " & vbNewLine
            _Sql += " IF EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_TRIBUTACAO_TB_PRODUTO_ESTOQUE_FK') " & vbNewLine
            _Sql += " BEGIN " & vbNewLine
            _Sql += "	     ALTER TABLE TB_PRODUTO_ESTOQUE " & vbNewLine
            _Sql += "	        DROP CONSTRAINT TB_TRIBUTACAO_TB_PRODUTO_ESTOQUE_FK " & vbNewLine
            _Sql += " END " & vbNewLine

            ' The column is dropped only inside the branch where its foreign key still exists; if
            ' the key was removed earlier but the column remains, this block leaves the column in
            ' place.
            _Sql += " IF EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_PRODUTO_ESTOQUE_TB_PIS_FK') " & vbNewLine
            _Sql += " BEGIN " & vbNewLine
            _Sql += "	     ALTER TABLE TB_PRODUTO_ESTOQUE  " & vbNewLine
            _Sql += "		        DROP CONSTRAINT TB_PRODUTO_ESTOQUE_TB_PIS_FK " & vbNewLine
            _Sql += "	     ALTER TABLE TB_PRODUTO_ESTOQUE " & vbNewLine
            _Sql += "		        DROP COLUMN COD_PIS " & vbNewLine
            _Sql += "END " & vbNewLine
            _Sql += " IF EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_PRODUTO_ESTOQUE_TB_COFIS_FK') " & vbNewLine
            _Sql += " BEGIN " & vbNewLine
            _Sql += "	     ALTER TABLE TB_PRODUTO_ESTOQUE  " & vbNewLine
            _Sql += "		        DROP CONSTRAINT TB_PRODUTO_ESTOQUE_TB_COFIS_FK " & vbNewLine
            _Sql += "	     ALTER TABLE TB_PRODUTO_ESTOQUE " & vbNewLine
            _Sql += "		        DROP COLUMN COD_COFIS " & vbNewLine
            _Sql += "END " & vbNewLine

            ' The primary key is dropped and this batch does not add it back.
            _Sql += " IF EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'PK_TB_PRODUTO_ESTOQUE') " & vbNewLine
            _Sql += " BEGIN " & vbNewLine
            _Sql += "     ALTER TABLE TB_PRODUTO_ESTOQUE " & vbNewLine
            _Sql += "	      DROP CONSTRAINT PK_TB_PRODUTO_ESTOQUE " & vbNewLine
            _Sql += " END " & vbNewLine

            ' These two keys reference COD_ORIGEM and IDE_MVA, which the column-drop section
            ' further down removes; without dropping the keys first, those DROP COLUMN statements
            ' would be rejected.
            _Sql += " IF EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_PRODUTO_ESTOQUE_TB_ORIGEM_FK')" & vbNewLine
            _Sql += " BEGIN " & vbNewLine
            _Sql += "      ALTER TABLE TB_PRODUTO_ESTOQUE " & vbNewLine
            _Sql += "           DROP CONSTRAINT TB_PRODUTO_ESTOQUE_TB_ORIGEM_FK" & vbNewLine
            _Sql += " END " & vbNewLine

            _Sql += " IF EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_PRODUTO_ESTOQUE_TB_MVA_FK')" & vbNewLine
            _Sql += " BEGIN " & vbNewLine
            _Sql += "      ALTER TABLE TB_PRODUTO_ESTOQUE " & vbNewLine
            _Sql += "           DROP CONSTRAINT TB_PRODUTO_ESTOQUE_TB_MVA_FK" & vbNewLine
            _Sql += " END " & vbNewLine

            ' Runs only when COD_TRIBUTACAO has system_type_id 231. Narrowing to CHAR(1) fails if
            ' any stored value is longer than one character. The column-drop section below removes
            ' COD_TRIBUTACAO if it exists, so this change lasts only until that point of the
            ' batch.
            _Sql += " IF EXISTS (SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_ESTOQUE') " & vbNewLine
            _Sql += " BEGIN " & vbNewLine
            _Sql += "       IF (SELECT system_type_id FROM SYS.COLUMNS " & vbNewLine
            _Sql += "		         WHERE OBJECT_ID =  " & vbNewLine
            _Sql += "				         ( SELECT OBJECT_ID FROM SYS.TABLES " & vbNewLine
            _Sql += "					         WHERE NAME = 'TB_PRODUTO_ESTOQUE') " & vbNewLine
            _Sql += "					            AND NAME = 'COD_TRIBUTACAO') = 231 " & vbNewLine
            _Sql += "       BEGIN " & vbNewLine
            _Sql += "	            ALTER TABLE TB_PRODUTO_ESTOQUE " & vbNewLine
            _Sql += "		            ALTER COLUMN COD_TRIBUTACAO CHAR(1) NULL " & vbNewLine
            _Sql += "       END " & vbNewLine
            _Sql += " END " & vbNewLine

            ' A scale of exactly 3 marks an unmigrated column; after the change to DECIMAL(13,4)
            ' the scale is 4 and the test is false on later runs. If the table or column is
            ' missing, the subquery yields NULL, the comparison is not true and nothing runs.
            ' Example: 1234.567 stored at scale 3 becomes 1234.5670.
            _Sql += "IF (SELECT SCALE FROM SYS.COLUMNS " & vbNewLine
            _Sql += "                WHERE " & vbNewLine
            _Sql += "                NAME = 'VALOR_VENDA' AND " & vbNewLine
            _Sql += "                OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES  " & vbNewLine
            _Sql += "			                        WHERE NAME = 'TB_PRODUTO_ESTOQUE')) = 3  " & vbNewLine
            _Sql += "BEGIN " & vbNewLine
            _Sql += "ALTER TABLE TB_PRODUTO_ESTOQUE " & vbNewLine
            _Sql += "ALTER COLUMN VALOR_VENDA DECIMAL(13,4) " & vbNewLine
            _Sql += "END " & vbNewLine
            ' Same scale-3 test as VALOR_VENDA; the blank line appended inside BEGIN has no effect
            ' on the SQL.
            _Sql += "IF (SELECT SCALE FROM SYS.COLUMNS " & vbNewLine
            _Sql += "                WHERE " & vbNewLine
            _Sql += "                NAME = 'VALOR_COMPRA' AND " & vbNewLine
            _Sql += "                OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES  " & vbNewLine
            _Sql += "                               WHERE NAME = 'TB_PRODUTO_ESTOQUE')) = 3  " & vbNewLine
            _Sql += "BEGIN " & vbNewLine
            _Sql += " " & vbNewLine
            _Sql += "ALTER TABLE TB_PRODUTO_ESTOQUE " & vbNewLine
            _Sql += "ALTER COLUMN VALOR_COMPRA DECIMAL(13,4) " & vbNewLine
            _Sql += "END " & vbNewLine

            ' Same scale-3 widening to DECIMAL(13,4), which keeps up to 9 integer digits (13 minus
            ' 4).
            _Sql += "IF (SELECT SCALE FROM SYS.COLUMNS " & vbNewLine
            _Sql += "                   WHERE " & vbNewLine
            _Sql += "                   NAME = 'VALOR_PRECO_ANTERIOR' AND " & vbNewLine
            _Sql += "                   OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES  " & vbNewLine
            _Sql += "			                           WHERE NAME = 'TB_PRODUTO_ESTOQUE')) = 3  " & vbNewLine
            _Sql += "BEGIN " & vbNewLine
            _Sql += " " & vbNewLine
            _Sql += "ALTER TABLE TB_PRODUTO_ESTOQUE " & vbNewLine
            _Sql += "ALTER COLUMN VALOR_PRECO_ANTERIOR DECIMAL(13,4) " & vbNewLine
            _Sql += "END " & vbNewLine

            ' Same scale-3 widening; like the other value columns, the outer table test is absent,
            ' and a missing table makes the subquery NULL so the block is skipped.
            _Sql += "IF (SELECT SCALE FROM SYS.COLUMNS " & vbNewLine
            _Sql += "                   WHERE " & vbNewLine
            _Sql += "                   NAME = 'VALOR_DESCONTO_1' AND " & vbNewLine
            _Sql += "                   OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES " & vbNewLine
            _Sql += "			                           WHERE NAME = 'TB_PRODUTO_ESTOQUE')) = 3  " & vbNewLine
            _Sql += "BEGIN " & vbNewLine
            _Sql += " " & vbNewLine
            _Sql += "ALTER TABLE TB_PRODUTO_ESTOQUE " & vbNewLine
            _Sql += "ALTER COLUMN VALOR_DESCONTO_1 DECIMAL(13,4) " & vbNewLine
            _Sql += "END " & vbNewLine

            ' Each column gets its own sys.columns test, so a table where only some columns were
            ' removed still finishes cleanly. These drops rely on the foreign keys for tributação,
            ' situação, origem and MVA having been dropped earlier in this batch.
            _Sql += " IF EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_ESTOQUE') " & vbNewLine
            _Sql += " BEGIN " & vbNewLine
            _Sql += "		IF EXISTS (SELECT * FROM SYS.COLUMNS " & vbNewLine
            _Sql += "						WHERE OBJECT_ID = " & vbNewLine
            _Sql += "							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_ESTOQUE') AND " & vbNewLine
            _Sql += "							  NAME = 'COD_TRIBUTACAO')" & vbNewLine
            _Sql += "       BEGIN" & vbNewLine
            _Sql += "			   ALTER TABLE TB_PRODUTO_ESTOQUE" & vbNewLine
            _Sql += "				   DROP COLUMN COD_TRIBUTACAO" & vbNewLine
            _Sql += "      END" & vbNewLine

            ' TRIBUTACAO is a separate column from COD_TRIBUTACAO and is tested and dropped on its
            ' own.
            _Sql += "		IF EXISTS (SELECT * FROM SYS.COLUMNS " & vbNewLine
            _Sql += "						WHERE OBJECT_ID = " & vbNewLine
            _Sql += "							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_ESTOQUE') AND " & vbNewLine
            _Sql += "							  NAME = 'TRIBUTACAO')" & vbNewLine
            _Sql += "       BEGIN" & vbNewLine
            _Sql += "			   ALTER TABLE TB_PRODUTO_ESTOQUE" & vbNewLine
            _Sql += "				   DROP COLUMN TRIBUTACAO" & vbNewLine
            _Sql += "      END" & vbNewLine

            _Sql += "		IF EXISTS (SELECT * FROM SYS.COLUMNS " & vbNewLine
            _Sql += "						WHERE OBJECT_ID = " & vbNewLine
            _Sql += "							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_ESTOQUE') AND " & vbNewLine
            _Sql += "							  NAME = 'COD_SITUACAO')" & vbNewLine
            _Sql += "       BEGIN" & vbNewLine
            _Sql += "			   ALTER TABLE TB_PRODUTO_ESTOQUE" & vbNewLine
            _Sql += "				   DROP COLUMN COD_SITUACAO" & vbNewLine
            _Sql += "      END" & vbNewLine

            _Sql += "		IF EXISTS (SELECT * FROM SYS.COLUMNS " & vbNewLine
            _Sql += "						WHERE OBJECT_ID = " & vbNewLine
            _Sql += "							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_ESTOQUE') AND " & vbNewLine
            _Sql += "							  NAME = 'PER_SITUACAO')" & vbNewLine
            _Sql += "       BEGIN" & vbNewLine
            _Sql += "			   ALTER TABLE TB_PRODUTO_ESTOQUE" & vbNewLine
            _Sql += "				   DROP COLUMN PER_SITUACAO" & vbNewLine
            _Sql += "      END" & vbNewLine

            ' COD_ORIGEM can be dropped here because TB_PRODUTO_ESTOQUE_TB_ORIGEM_FK was removed
            ' above.
            _Sql += "		IF EXISTS (SELECT * FROM SYS.COLUMNS " & vbNewLine
            _Sql += "						WHERE OBJECT_ID = " & vbNewLine
            _Sql += "							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_ESTOQUE') AND " & vbNewLine
            _Sql += "							  NAME = 'COD_ORIGEM')" & vbNewLine
            _Sql += "       BEGIN" & vbNewLine
            _Sql += "			   ALTER TABLE TB_PRODUTO_ESTOQUE" & vbNewLine
            _Sql += "				   DROP COLUMN COD_ORIGEM" & vbNewLine
            _Sql += "      END" & vbNewLine

            ' IDE_MVA can be dropped here because TB_PRODUTO_ESTOQUE_TB_MVA_FK was removed above.
            _Sql += "		IF EXISTS (SELECT * FROM SYS.COLUMNS " & vbNewLine
            _Sql += "						WHERE OBJECT_ID = " & vbNewLine
            _Sql += "							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_ESTOQUE') AND " & vbNewLine
            _Sql += "							  NAME = 'IDE_MVA')" & vbNewLine
            _Sql += "       BEGIN" & vbNewLine
            _Sql += "			   ALTER TABLE TB_PRODUTO_ESTOQUE" & vbNewLine
            _Sql += "				   DROP COLUMN IDE_MVA" & vbNewLine
            _Sql += "      END" & vbNewLine

            _Sql += "		IF EXISTS (SELECT * FROM SYS.COLUMNS " & vbNewLine
            _Sql += "						WHERE OBJECT_ID = " & vbNewLine
            _Sql += "							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_ESTOQUE') AND " & vbNewLine
            _Sql += "							  NAME = 'VALOR_IPI')" & vbNewLine
            _Sql += "       BEGIN" & vbNewLine
            _Sql += "			   ALTER TABLE TB_PRODUTO_ESTOQUE" & vbNewLine
            _Sql += "				   DROP COLUMN VALOR_IPI" & vbNewLine
            _Sql += "      END" & vbNewLine
            ' Closes the outer table-exists test; when TB_PRODUTO_ESTOQUE is absent, none of the
            ' column drops run.
            _Sql += " END " & vbNewLine

            ' DECIMAL(8,4) leaves 4 integer digits, so the largest value is 9999.9999; a stored
            ' margin of 10000 or more makes the ALTER fail with an arithmetic overflow.
            _Sql += " IF (SELECT SCALE FROM sys.columns " & vbNewLine
            _Sql += "				WHERE " & vbNewLine
            _Sql += "				OBJECT_ID = (SELECT OBJECT_ID FROM sys.tables WHERE name = 'TB_PRODUTO_ESTOQUE') AND" & vbNewLine
            _Sql += "				NAME = 'PER_MARGEM') = 3" & vbNewLine
            _Sql += " BEGIN" & vbNewLine
            _Sql += "		ALTER TABLE TB_PRODUTO_ESTOQUE" & vbNewLine
            _Sql += "			ALTER COLUMN PER_MARGEM DECIMAL(8,4)" & vbNewLine
            _Sql += " END" & vbNewLine

            ' The guard tests the source column in TB_PRODUTO_BASICO, not the target. Once the
            ' copy and drop have run, the source column is gone and later runs skip the block.
            ' TB_PRODUTO_ESTOQUE must already have a FLAG_KIT column, since nothing here creates
            ' it.
            _Sql += " IF EXISTS (SELECT NAME FROM SYS.COLUMNS  " & vbNewLine
            _Sql += " 					   WHERE  " & vbNewLine
            _Sql += " 					   NAME = 'FLAG_KIT' AND  " & vbNewLine
            _Sql += " 					   OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES  " & vbNewLine
            _Sql += " 													 WHERE  " & vbNewLine
            _Sql += " 													 NAME = 'TB_PRODUTO_BASICO')) " & vbNewLine
            _Sql += " BEGIN " & vbNewLine
            ' Correlated copy per COD_PRODUTO: an estoque row with no matching basico row gets
            ' NULL, and more than one matching basico row makes the UPDATE fail. The copy must
            ' come before the DROP COLUMN below or the values are lost.
            _Sql += " 	      UPDATE TB_PRODUTO_ESTOQUE SET " & vbNewLine
            _Sql += " 	      FLAG_KIT = (SELECT FLAG_KIT FROM TB_PRODUTO_BASICO WHERE COD_PRODUTO = TB_PRODUTO_ESTOQUE.COD_PRODUTO) " & vbNewLine
            _Sql += "  " & vbNewLine
            _Sql += " 	  ALTER TABLE TB_PRODUTO_BASICO " & vbNewLine
            _Sql += " 		DROP COLUMN FLAG_KIT " & vbNewLine
            _Sql += " END " & vbNewLine

            ' DECIMAL(12,4) keeps 8 integer digits, up to 99,999,999.9999; the same scale-3 test
            ' makes the change run once.
            _Sql += " IF (SELECT SCALE FROM sys.columns " & vbNewLine
            _Sql += "				WHERE " & vbNewLine
            _Sql += "				OBJECT_ID = (SELECT OBJECT_ID FROM sys.tables WHERE name = 'TB_PRODUTO_ESTOQUE') AND" & vbNewLine
            _Sql += "				NAME = 'QTA_DEMANDA_CALCULADA') = 3" & vbNewLine
            _Sql += " BEGIN" & vbNewLine
            _Sql += "		ALTER TABLE TB_PRODUTO_ESTOQUE" & vbNewLine
            _Sql += "			ALTER COLUMN QTA_DEMANDA_CALCULADA DECIMAL(12,4)" & vbNewLine
            _Sql += " END" & vbNewLine

            _Sql += " IF (SELECT SCALE FROM sys.columns " & vbNewLine
            _Sql += "				WHERE " & vbNewLine
            _Sql += "				OBJECT_ID = (SELECT OBJECT_ID FROM sys.tables WHERE name = 'TB_PRODUTO_ESTOQUE') AND" & vbNewLine
            _Sql += "				NAME = 'QTA_DEMANDA_INFORMADA') = 3" & vbNewLine
            _Sql += " BEGIN" & vbNewLine
            _Sql += "		ALTER TABLE TB_PRODUTO_ESTOQUE" & vbNewLine
            _Sql += "			ALTER COLUMN QTA_DEMANDA_INFORMADA DECIMAL(12,4)" & vbNewLine
            _Sql += " END" & vbNewLine

            ' Same scale-3 widening to DECIMAL(12,4) as the demand columns.
            _Sql += " IF (SELECT SCALE FROM sys.columns " & vbNewLine
            _Sql += "				WHERE " & vbNewLine
            _Sql += "				OBJECT_ID = (SELECT OBJECT_ID FROM sys.tables WHERE name = 'TB_PRODUTO_ESTOQUE') AND" & vbNewLine
            _Sql += "				NAME = 'QTA_ESTOQUE_MINIMO') = 3" & vbNewLine
            _Sql += " BEGIN" & vbNewLine
            _Sql += "		ALTER TABLE TB_PRODUTO_ESTOQUE" & vbNewLine
            _Sql += "			ALTER COLUMN QTA_ESTOQUE_MINIMO DECIMAL(12,4)" & vbNewLine
            _Sql += " END" & vbNewLine


            ' Last block of the batch; same scale-3 widening to DECIMAL(12,4).
            _Sql += " IF (SELECT SCALE FROM sys.columns " & vbNewLine
            _Sql += "				WHERE " & vbNewLine
            _Sql += "				OBJECT_ID = (SELECT OBJECT_ID FROM sys.tables WHERE name = 'TB_PRODUTO_ESTOQUE') AND" & vbNewLine
            _Sql += "				NAME = 'QTA_PENDENTE') = 3" & vbNewLine
            _Sql += " BEGIN" & vbNewLine
            _Sql += "		ALTER TABLE TB_PRODUTO_ESTOQUE" & vbNewLine
            _Sql += "			ALTER COLUMN QTA_PENDENTE DECIMAL(12,4)" & vbNewLine
            _Sql += " END" & vbNewLine

        Catch ex As Exception
            ' Only string concatenation sits inside the Try, so a failure here returns an empty
            ' string and the caller gets no SQL to run for this table.
            _Sql = String.Empty
        End Try

        Return _Sql

    End Function

    ''' <summary>
    ''' Returns two independent blocks: one resizes the TB_PROMOCAO key column to VARCHAR(7), the
    ''' other makes TB_PROMO_PRODUTO quantity columns non-nullable.
    ''' </summary>
    Private Shared Function AltPromocao() As String

        Dim _Sql As String

        ' All three conditions must hold. MAX_LENGTH is in bytes, so VARCHAR(7) reports 7 and the
        ' block is skipped, while VARCHAR(10) reports 10 and runs. An NVARCHAR(7) column reports
        ' 14 and would also run.
        _Sql = " IF EXISTS (SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_PROMOCAO') AND " & vbNewLine
        _Sql += "    EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_PROMOCAO_PK') AND " & vbNewLine
        _Sql += "           ((SELECT MAX_LENGTH FROM SYS.COLUMNS  " & vbNewLine
        _Sql += "				                    WHERE OBJECT_ID =  " & vbNewLine
        _Sql += "					 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PROMOCAO') AND  " & vbNewLine
        _Sql += "					  NAME = 'COD_PROMOCAO') <> 7) " & vbNewLine
        _Sql += " BEGIN " & vbNewLine
        _Sql += " " & vbNewLine
        ' A column inside a primary key cannot be altered while the key exists. The order is: drop
        ' the foreign keys that reference the key (SQL Server refuses to drop a referenced key;
        ' Chave_Estrangeira adds those of TB_CLIENTE and TB_EMPRESAS again), drop the key, retype
        ' the column, recreate the key. Any existing code longer than 7 characters, or any NULL
        ' code, makes the ALTER fail.
        _Sql += "	IF EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_PROMO_PRODUTO_TB_PROMOCAO_FK') " & vbNewLine
        _Sql += "  BEGIN " & vbNewLine
        _Sql += "    ALTER TABLE TB_PROMO_PRODUTO " & vbNewLine
        _Sql += "	      DROP CONSTRAINT TB_PROMO_PRODUTO_TB_PROMOCAO_FK " & vbNewLine
        _Sql += "  END " & vbNewLine
        _Sql += "	IF EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_PROMOCAO_TB_CLIENTE_FK') " & vbNewLine
        _Sql += "  BEGIN " & vbNewLine
        _Sql += "    ALTER TABLE TB_CLIENTE " & vbNewLine
        _Sql += "	      DROP CONSTRAINT TB_PROMOCAO_TB_CLIENTE_FK " & vbNewLine
        _Sql += "  END " & vbNewLine
        _Sql += "	IF EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_EMPRESAS_TB_PROMOCAO_FK') " & vbNewLine
        _Sql += "  BEGIN " & vbNewLine
        _Sql += "    ALTER TABLE TB_EMPRESAS " & vbNewLine
        _Sql += "	      DROP CONSTRAINT TB_EMPRESAS_TB_PROMOCAO_FK " & vbNewLine
        _Sql += "  END " & vbNewLine
        _Sql += "	IF EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_PROMOCAO_PK') " & vbNewLine
        _Sql += "  BEGIN " & vbNewLine
        _Sql += "    ALTER TABLE TB_PROMOCAO " & vbNewLine
        _Sql += "	      DROP CONSTRAINT TB_PROMOCAO_PK " & vbNewLine
        _Sql += "  END " & vbNewLine
        _Sql += " " & vbNewLine
        _Sql += "    ALTER TABLE TB_PROMOCAO " & vbNewLine
        _Sql += "		   ALTER COLUMN COD_PROMOCAO VARCHAR(7) NOT NULL " & vbNewLine
        _Sql += " " & vbNewLine
        _Sql += "    ALTER TABLE TB_PROMOCAO " & vbNewLine
        _Sql += "	      ADD CONSTRAINT TB_PROMOCAO_PK PRIMARY KEY (COD_PROMOCAO) " & vbNewLine
        _Sql += " " & vbNewLine
        _Sql += " END " & vbNewLine

        ' CONSTRAINT_COLUMN_USAGE counts the columns used by TB_PROMO_PRODUTO_FK; a missing
        ' constraint counts 0, so the block runs. This batch does not create that constraint, so
        ' the block runs again on each call until something gives it four or more columns.
        _Sql += " IF (SELECT COUNT(*) FROM INFORMATION_SCHEMA.CONSTRAINT_COLUMN_USAGE WHERE CONSTRAINT_NAME = 'TB_PROMO_PRODUTO_FK') < 4" & vbNewLine
        _Sql += " BEGIN" & vbNewLine
        _Sql += "	IF EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_PROMO_PRODUTO_TB_PROMOCAO_FK')" & vbNewLine
        _Sql += "	BEGIN" & vbNewLine
        _Sql += "			ALTER TABLE TB_PROMO_PRODUTO" & vbNewLine
        _Sql += "				DROP CONSTRAINT TB_PROMO_PRODUTO_TB_PROMOCAO_FK" & vbNewLine
        _Sql += "	END" & vbNewLine & vbNewLine

        _Sql += "	IF EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_PROMO_PRODUTO_PK')" & vbNewLine
        _Sql += "	BEGIN" & vbNewLine
        _Sql += "			ALTER TABLE TB_PROMO_PRODUTO" & vbNewLine
        _Sql += "				DROP CONSTRAINT TB_PROMO_PRODUTO_PK" & vbNewLine
        _Sql += "	END" & vbNewLine & vbNewLine

        ' NULLs are set to 0 first because the ALTER COLUMN ... NOT NULL below fails if any NULL
        ' remains.
        _Sql += "	UPDATE TB_PROMO_PRODUTO SET QTD_COMPRE = 0 WHERE QTD_COMPRE IS NULL" & vbNewLine
        _Sql += "	UPDATE TB_PROMO_PRODUTO SET QTD_PAGUE = 0 WHERE QTD_PAGUE IS NULL" & vbNewLine & vbNewLine

        ' The PK drop above comes first, before either quantity column is changed to NOT NULL.
        _Sql += "	ALTER TABLE TB_PROMO_PRODUTO " & vbNewLine
        _Sql += "		ALTER COLUMN QTD_COMPRE INT NOT NULL" & vbNewLine & vbNewLine

        _Sql += "	ALTER TABLE TB_PROMO_PRODUTO " & vbNewLine
        _Sql += "		ALTER COLUMN QTD_PAGUE INT NOT NULL" & vbNewLine
        _Sql += " END " & vbNewLine
        Return _Sql

    End Function

    ''' <summary>
    ''' Drops TB_REDUCAO_PK when it exists with a column count other than 3. For example, a
    ''' two-column key is dropped and a three-column key is kept; the key is not recreated in this
    ''' text.
    ''' </summary>
    Private Shared Function AltReducao() As String

        Dim _Sql As String

        _Sql = "IF EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_REDUCAO_PK') AND " & vbNewLine
        _Sql += "   (SELECT count(*) FROM INFORMATION_SCHEMA.KEY_COLUMN_USAGE WHERE CONSTRAINT_NAME = 'TB_REDUCAO_PK') <> 3 " & vbNewLine
        _Sql += " BEGIN " & vbNewLine
        _Sql += " 		ALTER TABLE TB_REDUCAO " & vbNewLine
        _Sql += " 			DROP CONSTRAINT TB_REDUCAO_PK " & vbNewLine
        _Sql += " END " & vbNewLine

        Return _Sql

    End Function

    ''' <summary>
    ''' Assembles SQL for TB_TEF through AlterColumnName: first the column definition, then the
    ''' primary-key change. What each helper emits is decided by AlterColumnName, not here.
    ''' </summary>
    Private Shared Function Alt_TEF() As String

        Dim _Sql As String
        Dim _AddColumnName As New List(Of AlterColumnName)
        Dim _AddPrimaryKey As New List(Of AlterColumnName)
        Dim _NomeTabela As String = "tb_tef"
        ' Comma-separated list of every column the rebuilt key should cover; cod_loja is the
        ' column added below, so it must appear here as well.
        Dim _Lista As String = "cod_tef, cod_loja"

        _Sql = ""

        'campo especificado em AddColumnName.
        'Para todos os coolors passar parametro "", passar ZERO para Lenght, Precision e Scale
        _AddColumnName.Clear()
        ' Declares cod_loja as varchar with length 10 and zero scale.
        _AddColumnName.Add(New AlterColumnName("cod_loja", "", "", "varchar", 10, 0))

        'função que faz adição das colunas novas na tabela
        _Sql += AlterColumnName.StringSQLNull("TB_TEF", _AddColumnName)

        'campo especificado em AddPrimaryKey será usado para alterar PrimaryKey.
        'Para todos os coolors exceto TipoDados passar parametro "", passar ZERO para Lenght, Precision e Scale
        _AddPrimaryKey.Add(New AlterColumnName("cod_loja", _Lista, _NomeTabela & "_PK", "I", 0, 0))

        'função que faz alteração da chave primária da tabela
        _Sql += AlterColumnName.StringSQLKey(_NomeTabela, _AddPrimaryKey)

        ' The column text is concatenated before the key text, so when the batch runs, cod_loja
        ' exists before the key that lists it is built. The key name is the table name plus "_PK",
        ' giving "tb_tef_PK".
        Return _Sql

    End Function

    ''' <summary>
    ''' Returns four independent blocks for TB_TITULO_FINANCEIRO, and each one tests the schema on
    ''' its own.
    ''' </summary>
    Private Shared Function AltTituloFinanceiro() As String

        Dim _Sql As String

        ' The drop runs only while the column exists; if an index or constraint still uses it, SQL
        ' Server rejects the DROP COLUMN.
        _Sql = " IF  EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_SUBGRUPO_FINANCEIRO' AND OBJECT_ID = " & vbNewLine
        _Sql += "							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TITULO_FINANCEIRO'))" & vbNewLine
        _Sql += "		BEGIN" & vbNewLine
        _Sql += "			 ALTER TABLE TB_TITULO_FINANCEIRO" & vbNewLine
        _Sql += "				DROP COLUMN COD_SUBGRUPO_FINANCEIRO " & vbNewLine
        _Sql += " END" & vbNewLine

        ' Widens NRO_DOCUMENTO_PAGO to VARCHAR(20) when its byte length is under 20; a column of
        ' 20 or more is left untouched, so repeat runs do nothing.
        _Sql += " IF EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_TITULO_FINANCEIRO') AND  " & vbNewLine
        _Sql += "    (SELECT MAX_LENGTH FROM SYS.COLUMNS WHERE NAME = 'NRO_DOCUMENTO_PAGO' AND   " & vbNewLine
        _Sql += " 					OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TITULO_FINANCEIRO') ) < 20   " & vbNewLine
        _Sql += " BEGIN  " & vbNewLine
        _Sql += " 		ALTER TABLE TB_TITULO_FINANCEIRO " & vbNewLine
        _Sql += " 			ALTER COLUMN NRO_DOCUMENTO_PAGO VARCHAR(20) " & vbNewLine
        _Sql += " END " & vbNewLine

        ' Turns four-character bank codes that start with '1' into their last three characters:
        ' '1237' becomes SUBSTRING('1237',2,3) = '237'. The result has length 3, so the WHERE no
        ' longer matches it and a second run changes nothing.
        _Sql += " IF EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_TITULO_FINANCEIRO' )" & vbNewLine
        _Sql += " BEGIN " & vbNewLine
        _Sql += "    UPDATE TB_TITULO_FINANCEIRO SET " & vbNewLine
        _Sql += "            COD_BANCO = SUBSTRING(COD_BANCO,2,3) " & vbNewLine
        _Sql += "            WHERE " & vbNewLine
        _Sql += "            LEN(COD_BANCO) = 4 AND " & vbNewLine
        _Sql += "            SUBSTRING(COD_BANCO,1,1) = '1' " & vbNewLine
        _Sql += " END " & vbNewLine

        ' Same length test as NRO_DOCUMENTO_PAGO, widening DSC_CARTAO to VARCHAR(30) when it is
        ' shorter than 30 bytes.
        _Sql += " IF EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_TITULO_FINANCEIRO') AND  " & vbNewLine
        _Sql += "    (SELECT MAX_LENGTH FROM SYS.COLUMNS WHERE NAME = 'DSC_CARTAO' AND   " & vbNewLine
        _Sql += " 					OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TITULO_FINANCEIRO') ) < 30   " & vbNewLine
        _Sql += " BEGIN  " & vbNewLine
        _Sql += " 		ALTER TABLE TB_TITULO_FINANCEIRO " & vbNewLine
        _Sql += " 			ALTER COLUMN DSC_CARTAO VARCHAR(30) " & vbNewLine
        _Sql += " END " & vbNewLine

        Return _Sql
    End Function

    ''' <summary>
    ''' Converts NRO_TITULO from DECIMAL to VARCHAR(15) NOT NULL. The type id comes from sys.types
    ''' by name, so the test is false once the column is varchar. The primary key and the FK1
    ''' constraint are dropped first and are not recreated in this text.
    ''' </summary>
    Private Shared Function AltTituloVenda() As String

        Dim _Sql As String

        _Sql = " IF EXISTS(SELECT NAME FROM sys.tables WHERE name = 'TB_TITULO_VENDA') AND " & vbNewLine
        _Sql += "	     (SELECT SYSTEM_TYPE_ID FROM sys.columns  " & vbNewLine
        _Sql += "				  WHERE  " & vbNewLine
        _Sql += "				  name = 'NRO_TITULO' AND    " & vbNewLine
        _Sql += "				  OBJECT_ID = (SELECT OBJECT_ID FROM sys.tables    " & vbNewLine
        _Sql += "												WHERE    " & vbNewLine
        _Sql += "												name = 'TB_TITULO_VENDA')) = ( SELECT SYSTEM_TYPE_ID FROM sys.types WHERE name = 'DECIMAL')   " & vbNewLine
        _Sql += " BEGIN   " & vbNewLine
        _Sql += " " & vbNewLine
        _Sql += "    IF EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_TITULO_VENDA_PK') " & vbNewLine
        _Sql += "    BEGIN " & vbNewLine
        _Sql += "		ALTER TABLE TB_TITULO_VENDA " & vbNewLine
        _Sql += "			DROP CONSTRAINT TB_TITULO_VENDA_PK " & vbNewLine
        _Sql += "    END " & vbNewLine
        _Sql += " " & vbNewLine
        _Sql += "    IF EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_TITULO_TB_TITULO_VENDA_FK1')  " & vbNewLine
        _Sql += "    BEGIN  " & vbNewLine
        _Sql += "	      ALTER TABLE TB_TITULO_VENDA " & vbNewLine
        _Sql += "		      DROP CONSTRAINT TB_TITULO_TB_TITULO_VENDA_FK1  " & vbNewLine
        _Sql += "    END  " & vbNewLine
        _Sql += " " & vbNewLine
        ' Existing decimals become text with their full scale, so 12 in a DECIMAL(10,2) becomes
        ' '12.00'. A value whose text exceeds 15 characters, or any NULL, makes this ALTER fail.
        _Sql += "	ALTER TABLE TB_TITULO_VENDA  " & vbNewLine
        _Sql += "		ALTER COLUMN NRO_TITULO VARCHAR(15) NOT NULL   " & vbNewLine
        _Sql += "   " & vbNewLine
        _Sql += " END " & vbNewLine

        Return _Sql
    End Function

    ''' <summary>
    ''' Changes IDE_NOTA to VARCHAR(15) only while its system_type_id is 108; after the change the
    ''' id differs, so later runs skip it.
    ''' </summary>
    Private Shared Function AltTransLoja() As String

        Dim _Sql As String

        _Sql = " IF EXISTS (SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_TRANSLOJA') " & vbNewLine
        _Sql += " BEGIN " & vbNewLine
        _Sql += "       IF (SELECT SYSTEM_TYPE_ID FROM SYS.COLUMNS  WHERE OBJECT_ID =  " & vbNewLine
        _Sql += "                        (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TRANSLOJA') AND " & vbNewLine
        _Sql += "                  NAME = 'IDE_NOTA') = 108 " & vbNewLine
        _Sql += "       BEGIN " & vbNewLine
        _Sql += "             ALTER TABLE TB_TRANSLOJA " & vbNewLine
        _Sql += "                 ALTER COLUMN IDE_NOTA VARCHAR(15) " & vbNewLine
        _Sql += "       END " & vbNewLine
        _Sql += " END " & vbNewLine

        Return _Sql
    End Function

    ''' <summary>
    ''' Retypes TB_TRIBUTACAO.COD_TRIBUTACAO to CHAR(1) NOT NULL while its system_type_id is 231.
    ''' The primary key must go first, and before it the two foreign keys that reference it, because
    ''' SQL Server refuses to drop a key that is still referenced.
    ''' </summary>
    Private Shared Function AltTributacao() As String

        Dim _Sql As String

        _Sql = " IF EXISTS (SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_TRIBUTACAO') " & vbNewLine
        _Sql += " BEGIN " & vbNewLine
        _Sql += "       IF (SELECT system_type_id FROM SYS.COLUMNS " & vbNewLine
        _Sql += "		         WHERE OBJECT_ID =  " & vbNewLine
        _Sql += "				         ( SELECT OBJECT_ID FROM SYS.TABLES " & vbNewLine
        _Sql += "					         WHERE NAME = 'TB_TRIBUTACAO') " & vbNewLine
        _Sql += "					            AND NAME = 'COD_TRIBUTACAO') = 231 " & vbNewLine
        _Sql += "       BEGIN " & vbNewLine
        _Sql += "	            IF EXISTS ( SELECT NAME FROM SYS.objects WHERE NAME = 'TB_TRIBUTACAO_PK') " & vbNewLine
        _Sql += "             BEGIN " & vbNewLine
        ' These two foreign-key drops are nested inside the PK-exists test, so they run only when
        ' TB_TRIBUTACAO_PK is present.
        _Sql += "             IF EXISTS ( SELECT NAME FROM SYS.objects WHERE NAME = 'TB_NOTA_PRODUTO_TB_TRIBUTACAO_FK') " & vbNewLine
        _Sql += "             BEGIN " & vbNewLine
        _Sql += "		               ALTER TABLE  TB_NOTA_PRODUTO " & vbNewLine
        _Sql += "			               DROP CONSTRAINT TB_NOTA_PRODUTO_TB_TRIBUTACAO_FK " & vbNewLine
        _Sql += "             END " & vbNewLine
        _Sql += "             IF EXISTS ( SELECT NAME FROM SYS.objects WHERE NAME = 'TB_TRIBUTACAO_TB_PRODUTO_ESTOQUE_FK') " & vbNewLine
        _Sql += "             BEGIN " & vbNewLine
        _Sql += "		               ALTER TABLE  TB_PRODUTO_ESTOQUE " & vbNewLine
        _Sql += "			               DROP CONSTRAINT TB_TRIBUTACAO_TB_PRODUTO_ESTOQUE_FK " & vbNewLine
        _Sql += "             END " & vbNewLine
        _Sql += "		               ALTER TABLE TB_TRIBUTACAO  " & vbNewLine
        _Sql += "			               DROP CONSTRAINT TB_TRIBUTACAO_PK " & vbNewLine
        _Sql += "             END " & vbNewLine
        ' This ALTER runs even when no primary key was found. It fails if any value is NULL or
        ' longer than one character, and neither the key nor the foreign keys are added back here.
        _Sql += "	            ALTER TABLE TB_TRIBUTACAO " & vbNewLine
        _Sql += "		            ALTER COLUMN COD_TRIBUTACAO CHAR(1) NOT NULL " & vbNewLine
        _Sql += "       END " & vbNewLine
        _Sql += " END " & vbNewLine

        Return _Sql
    End Function

End Class
