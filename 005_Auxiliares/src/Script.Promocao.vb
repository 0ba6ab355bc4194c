' Builds SQL Server scripts that create or upgrade five tables: TB_PROMOCAO, TB_PROMO_LINHA,
' TB_PROMO_LOJA, TB_PROMO_PRODUTO and TB_QUITACAO. Each private shared function returns one script
' as a String. If the table is missing, the script runs CREATE TABLE with the full column list.
' Otherwise it runs one IF NOT EXISTS check per column against SYS.COLUMNS and adds only the
' missing columns with ALTER TABLE. In both cases it then adds a named primary key if no object
' with that name exists. The functions share no state and run no SQL themselves; a failure while
' building a script yields String.Empty instead of an exception.
Imports System.IO.Compression
Imports System.ServiceProcess
Imports C = Auxiliares.Constantes


Partial Public Class Script

    ''' <summary>
    ''' Returns the script for TB_PROMOCAO, keyed by COD_PROMOCAO. The CREATE column list and the
    ''' ALTER blocks must be kept in step. A column added only to CREATE reaches new databases only,
    ''' and one added only to the ELSE branch reaches existing databases only.
    ''' </summary>
    Private Shared Function Promocao() As String
        ' The Catch turns any exception raised while concatenating into String.Empty, so an empty
        ' return is the only failure signal a caller of this method sees.
        Try

            ' The script is built by appending one line at a time, and each piece ends in vbCrLf
            ' so the generated SQL keeps one statement fragment per line.
            Dim Str As String = ""


            ' The table is looked up by name only in SYS.TABLES, so a TB_PROMOCAO in any schema
            ' counts as present. CREATE TABLE, by contrast, uses the unqualified name and lands in
            ' the caller's default schema.
            Str &= "IF NOT EXISTS (SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_PROMOCAO')  " & vbCrLf
            Str &= "BEGIN " & vbCrLf
            Str &= "CREATE TABLE TB_PROMOCAO( " & vbCrLf
            Str &= "			 COD_PROMOCAO VARCHAR(7) NOT NULL," & vbCrLf
            Str &= "			 DSC_PROMOCAO VARCHAR(40) NOT NULL," & vbCrLf
            Str &= "			 DTA_FIMVAL DATETIME NULL," & vbCrLf
            Str &= "			 DTA_INIVAL DATETIME NULL," & vbCrLf
            Str &= "			 STATUS_PROMOCAO CHAR(1) NULL," & vbCrLf
            Str &= "			 FLAG_TABELA CHAR(1) NULL," & vbCrLf
            Str &= "			 FLAG_IDENTIFICA CHAR(1) NULL," & vbCrLf
            Str &= "			 FLAG_CRM CHAR(1) NULL," & vbCrLf
            Str &= "			 FLAG_CLI CHAR(1) NULL," & vbCrLf
            Str &= "			 DTA_ULT_ALTERACAO DATETIME NULL," & vbCrLf
            Str &= "			 FLAG_PROMOCAO CHAR(1) NULL," & vbCrLf
            ' This column and the three after it give no NULL or NOT NULL, so their nullability
            ' follows the connection's ANSI null default settings when the statement runs.
            Str &= "			 FLAG_SHARE CHAR(1), " & vbCrLf
            ' DECIMAL(5,2) keeps two decimals and three integer digits, so the largest value it
            ' holds is 999.99.
            Str &= "			 PER_INDICE DECIMAL(5,2), " & vbCrLf
            Str &= "			 FLAG_ECOMMERCE VARCHAR(2), " & vbCrLf
            Str &= "			 COD_ECOMMERCE VARCHAR(5) " & vbCrLf
            Str &= "			 ) " & vbCrLf
            Str &= " " & vbCrLf
            Str &= "END " & vbCrLf
            ' Existing-table branch. Each block below adds one column only if SYS.COLUMNS has no
            ' row with that name under TB_PROMOCAO's object_id, so rerunning the script changes
            ' nothing already present. The checks test only that a name exists, so a column whose
            ' type or length differs from the CREATE list is left as it is.
            Str &= "ELSE " & vbCrLf
            Str &= "BEGIN " & vbCrLf
            Str &= " " & vbCrLf
            ' The inner SELECT must return a single object_id for the equality to work, which
            ' holds only while one table of this name exists across all schemas.
            Str &= "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf
            Str &= "					WHERE OBJECT_ID =   " & vbCrLf
            Str &= "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PROMOCAO') AND " & vbCrLf
            Str &= "						  NAME = 'COD_PROMOCAO') " & vbCrLf
            Str &= "		BEGIN   " & vbCrLf
            ' SQL Server accepts ADD of a NOT NULL column without a DEFAULT only when the table
            ' has no rows. This block and the DSC_PROMOCAO block therefore succeed on an existing
            ' table only if it is empty.
            Str &= "			ALTER TABLE  TB_PROMOCAO" & vbCrLf
            Str &= "				ADD COD_PROMOCAO VARCHAR(7) NOT NULL " & vbCrLf
            Str &= " " & vbCrLf
            Str &= "		END   " & vbCrLf
            Str &= "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf
            Str &= "					WHERE OBJECT_ID =   " & vbCrLf
            Str &= "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PROMOCAO') AND " & vbCrLf
            Str &= "						  NAME = 'DSC_PROMOCAO') " & vbCrLf
            Str &= "		BEGIN   " & vbCrLf
            Str &= "			ALTER TABLE  TB_PROMOCAO" & vbCrLf
            Str &= "				ADD DSC_PROMOCAO VARCHAR(40) NOT NULL " & vbCrLf
            Str &= " " & vbCrLf
            Str &= "		END   " & vbCrLf
            Str &= "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf
            Str &= "					WHERE OBJECT_ID =   " & vbCrLf
            Str &= "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PROMOCAO') AND " & vbCrLf
            Str &= "						  NAME = 'DTA_FIMVAL') " & vbCrLf
            Str &= "		BEGIN   " & vbCrLf
            Str &= "			ALTER TABLE  TB_PROMOCAO" & vbCrLf
            Str &= "				ADD DTA_FIMVAL DATETIME NULL " & vbCrLf
            Str &= " " & vbCrLf
            Str &= "		END   " & vbCrLf
            Str &= "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf
            Str &= "					WHERE OBJECT_ID =   " & vbCrLf
            Str &= "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PROMOCAO') AND " & vbCrLf
            Str &= "						  NAME = 'DTA_INIVAL') " & vbCrLf
            Str &= "		BEGIN   " & vbCrLf
            Str &= "			ALTER TABLE  TB_PROMOCAO" & vbCrLf
            Str &= "				ADD DTA_INIVAL DATETIME NULL " & vbCrLf
            Str &= " " & vbCrLf
            Str &= "		END   " & vbCrLf
            Str &= "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf
            Str &= "					WHERE OBJECT_ID =   " & vbCrLf
            Str &= "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PROMOCAO') AND " & vbCrLf
            Str &= "						  NAME = 'STATUS_PROMOCAO') " & vbCrLf
            Str &= "		BEGIN   " & vbCrLf
            Str &= "			ALTER TABLE  TB_PROMOCAO" & vbCrLf
            Str &= "				ADD  STATUS_PROMOCAO CHAR(1) NULL " & vbCrLf
            Str &= " " & vbCrLf
            Str &= "		END   " & vbCrLf
            Str &= "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf
            Str &= "					WHERE OBJECT_ID =   " & vbCrLf
            Str &= "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PROMOCAO') AND " & vbCrLf
            Str &= "						  NAME = 'FLAG_TABELA') " & vbCrLf
            Str &= "		BEGIN   " & vbCrLf
            Str &= "			ALTER TABLE  TB_PROMOCAO" & vbCrLf
            Str &= "				ADD FLAG_TABELA CHAR(1) NULL " & vbCrLf
            Str &= " " & vbCrLf
            Str &= "		END   " & vbCrLf
            Str &= "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf
            Str &= "					WHERE OBJECT_ID =   " & vbCrLf
            Str &= "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PROMOCAO') AND " & vbCrLf
            Str &= "						  NAME = 'FLAG_IDENTIFICA') " & vbCrLf
            Str &= "		BEGIN   " & vbCrLf
            Str &= "			ALTER TABLE  TB_PROMOCAO" & vbCrLf
            Str &= "				ADD  FLAG_IDENTIFICA CHAR(1) NULL " & vbCrLf
            Str &= " " & vbCrLf
            Str &= "		END   " & vbCrLf
            Str &= "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf
            Str &= "					WHERE OBJECT_ID =   " & vbCrLf
            Str &= "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PROMOCAO') AND " & vbCrLf
            Str &= "						  NAME = 'FLAG_CRM') " & vbCrLf
            Str &= "		BEGIN   " & vbCrLf
            Str &= "			ALTER TABLE  TB_PROMOCAO" & vbCrLf
            Str &= "				ADD  FLAG_CRM CHAR(1) NULL " & vbCrLf
            Str &= " " & vbCrLf
            Str &= "		END   " & vbCrLf
            Str &= "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf
            Str &= "					WHERE OBJECT_ID =   " & vbCrLf
            Str &= "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PROMOCAO') AND " & vbCrLf
            Str &= "						  NAME = 'FLAG_CLI') " & vbCrLf
            Str &= "		BEGIN   " & vbCrLf
            Str &= "			ALTER TABLE  TB_PROMOCAO" & vbCrLf
            Str &= "				ADD  FLAG_CLI CHAR(1) NULL " & vbCrLf
            Str &= " " & vbCrLf
            Str &= "		END   " & vbCrLf
            Str &= "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf
            Str &= "					WHERE OBJECT_ID =   " & vbCrLf
            Str &= "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PROMOCAO') AND " & vbCrLf
            Str &= "						  NAME = 'DTA_ULT_ALTERACAO') " & vbCrLf
            Str &= "		BEGIN   " & vbCrLf
            Str &= "			ALTER TABLE  TB_PROMOCAO" & vbCrLf
            Str &= "				ADD  DTA_ULT_ALTERACAO DATETIME NULL " & vbCrLf
            Str &= " " & vbCrLf
            Str &= "		END   " & vbCrLf
            Str &= "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf
            Str &= "					WHERE OBJECT_ID =   " & vbCrLf
            Str &= "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PROMOCAO') AND " & vbCrLf
            Str &= "						  NAME = 'FLAG_PROMOCAO') " & vbCrLf
            Str &= "		BEGIN   " & vbCrLf
            Str &= "			ALTER TABLE  TB_PROMOCAO" & vbCrLf
            Str &= "				ADD  FLAG_PROMOCAO CHAR(1) NULL " & vbCrLf
            Str &= " " & vbCrLf
            Str &= "		END   " & vbCrLf
            Str &= "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf
            Str &= "					WHERE OBJECT_ID =   " & vbCrLf
            Str &= "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PROMOCAO') AND " & vbCrLf
            Str &= "						  NAME = 'FLAG_SHARE') " & vbCrLf
            Str &= "		BEGIN   " & vbCrLf
            Str &= "			ALTER TABLE  TB_PROMOCAO" & vbCrLf
            Str &= "				ADD  FLAG_SHARE CHAR(1) " & vbCrLf
            Str &= " " & vbCrLf
            Str &= "		END   " & vbCrLf
            Str &= "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf
            Str &= "					WHERE OBJECT_ID =   " & vbCrLf
            Str &= "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PROMOCAO') AND " & vbCrLf
            Str &= "						  NAME = 'PER_INDICE') " & vbCrLf
            Str &= "		BEGIN   " & vbCrLf
            Str &= "			ALTER TABLE  TB_PROMOCAO" & vbCrLf
            ' Added without NULL or NOT NULL, like in CREATE, so existing rows get NULL here if
            ' the session default allows nulls.
            Str &= "				ADD  PER_INDICE DECIMAL(5,2) " & vbCrLf
            Str &= " " & vbCrLf
            Str &= "		END   " & vbCrLf
            Str &= " " & vbCrLf
            Str &= "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf
            Str &= "					WHERE OBJECT_ID =   " & vbCrLf
            Str &= "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PROMOCAO') AND " & vbCrLf
            Str &= "						  NAME = 'FLAG_ECOMMERCE') " & vbCrLf
            Str &= "		BEGIN   " & vbCrLf
            Str &= "			ALTER TABLE  TB_PROMOCAO" & vbCrLf
            Str &= "				ADD  FLAG_ECOMMERCE VARCHAR(2) " & vbCrLf
            Str &= " " & vbCrLf
            Str &= "		END   " & vbCrLf
            Str &= "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf
            Str &= "					WHERE OBJECT_ID =   " & vbCrLf
            Str &= "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PROMOCAO') AND " & vbCrLf
            Str &= "						  NAME = 'COD_ECOMMERCE') " & vbCrLf
            Str &= "		BEGIN   " & vbCrLf
            Str &= "			ALTER TABLE  TB_PROMOCAO" & vbCrLf
            Str &= "				ADD  COD_ECOMMERCE VARCHAR(5) " & vbCrLf
            Str &= " " & vbCrLf
            Str &= "		END   " & vbCrLf
            ' Closes the ELSE branch; the primary-key step below runs after either branch.
            Str &= "END " & vbCrLf
            ' The check is by constraint name in SYS.OBJECTS only, so any object already called
            ' TB_PROMOCAO_PK is kept whatever its columns are, and the key is not redefined.
            ' Adding the key fails if COD_PROMOCAO has duplicate values, or if the table already
            ' has a primary key under another name, since a table can hold only one.
            Str &= " IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_PROMOCAO_PK') " & vbCrLf
            Str &= " BEGIN " & vbCrLf
            Str &= "     ALTER TABLE TB_PROMOCAO  " & vbCrLf
            Str &= "	      ADD CONSTRAINT TB_PROMOCAO_PK PRIMARY KEY (COD_PROMOCAO)  " & vbCrLf
            Str &= " END " & vbCrLf

            ' Returns the complete script; executing it is left to the caller.
            Return Str
        Catch ex As Exception
            ' Exception path: the caller receives an empty script rather than an error.
            Return String.Empty
        End Try
    End Function


    ''' <summary>
    ''' Returns the script for TB_PROMO_LINHA, which pairs a COD_LINHA_PRODUTO with a COD_PROMOCAO
    ''' and stores a discount and status per pair. It uses the same create-or-add-columns-then-key
    ''' pattern as Promocao.
    ''' </summary>
    Private Shared Function Promo_Linha() As String
        Try

            Dim Str As String = ""

            Str &= "IF NOT EXISTS (SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_PROMO_LINHA')  " & vbCrLf
            Str &= "BEGIN " & vbCrLf
            Str &= "CREATE TABLE TB_PROMO_LINHA( " & vbCrLf
            Str &= "			 COD_LINHA_PRODUTO VARCHAR(2) NOT NULL," & vbCrLf
            ' VARCHAR(7), the same length as TB_PROMOCAO.COD_PROMOCAO. No foreign key is declared,
            ' so the match between the two tables is not enforced by this script.
            Str &= "			 COD_PROMOCAO VARCHAR(7) NOT NULL," & vbCrLf
            ' DECIMAL(11,3) leaves eight integer digits and three decimals, so the largest value
            ' is 99999999.999.
            Str &= "			 NRO_DESCONTO DECIMAL(11, 3) NULL," & vbCrLf
            Str &= "			 STATUS_PRODUTO CHAR(1) NULL," & vbCrLf
            Str &= "			 DTA_ULT_ALTERACAO DATETIME NULL) " & vbCrLf
            Str &= " " & vbCrLf
            Str &= "END " & vbCrLf
            Str &= "ELSE " & vbCrLf
            Str &= "BEGIN " & vbCrLf
            Str &= " " & vbCrLf
            Str &= "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf
            Str &= "					WHERE OBJECT_ID =   " & vbCrLf
            Str &= "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PROMO_LINHA') AND " & vbCrLf
            Str &= "						  NAME = 'COD_LINHA_PRODUTO') " & vbCrLf
            Str &= "		BEGIN   " & vbCrLf
            Str &= "			ALTER TABLE  TB_PROMO_LINHA" & vbCrLf
            ' NOT NULL without DEFAULT: this add succeeds only while TB_PROMO_LINHA is empty, and
            ' the same holds for COD_PROMOCAO below.
            Str &= "				ADD  COD_LINHA_PRODUTO VARCHAR(2) NOT NULL " & vbCrLf
            Str &= " " & vbCrLf
            Str &= "		END   " & vbCrLf
            Str &= "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf
            Str &= "					WHERE OBJECT_ID =   " & vbCrLf
            Str &= "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PROMO_LINHA') AND " & vbCrLf
            Str &= "						  NAME = 'COD_PROMOCAO') " & vbCrLf
            Str &= "		BEGIN   " & vbCrLf
            Str &= "			ALTER TABLE  TB_PROMO_LINHA" & vbCrLf
            Str &= "				ADD  COD_PROMOCAO VARCHAR(7) NOT NULL " & vbCrLf
            Str &= " " & vbCrLf
            Str &= "		END   " & vbCrLf
            Str &= "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf
            Str &= "					WHERE OBJECT_ID =   " & vbCrLf
            Str &= "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PROMO_LINHA') AND " & vbCrLf
            Str &= "						  NAME = 'NRO_DESCONTO') " & vbCrLf
            Str &= "		BEGIN   " & vbCrLf
            Str &= "			ALTER TABLE  TB_PROMO_LINHA" & vbCrLf
            Str &= "				ADD  NRO_DESCONTO DECIMAL(11, 3) NULL " & vbCrLf
            Str &= " " & vbCrLf
            Str &= "		END   " & vbCrLf
            Str &= "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf
            Str &= "					WHERE OBJECT_ID =   " & vbCrLf
            Str &= "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PROMO_LINHA') AND " & vbCrLf
            Str &= "						  NAME = 'STATUS_PRODUTO') " & vbCrLf
            Str &= "		BEGIN   " & vbCrLf
            Str &= "			ALTER TABLE  TB_PROMO_LINHA" & vbCrLf
            Str &= "				ADD  STATUS_PRODUTO CHAR(1) NULL " & vbCrLf
            Str &= " " & vbCrLf
            Str &= "		END   " & vbCrLf
            Str &= "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf
            Str &= "					WHERE OBJECT_ID =   " & vbCrLf
            Str &= "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PROMO_LINHA') AND " & vbCrLf
            Str &= "						  NAME = 'DTA_ULT_ALTERACAO') " & vbCrLf
            Str &= "		BEGIN   " & vbCrLf
            Str &= "			ALTER TABLE  TB_PROMO_LINHA" & vbCrLf
            Str &= "				ADD  DTA_ULT_ALTERACAO DATETIME NULL " & vbCrLf
            Str &= " " & vbCrLf
            Str &= "		END   " & vbCrLf
            Str &= " " & vbCrLf
            Str &= "END " & vbCrLf
            ' Runs after either branch and skips when any object named TB_PROMO_LINHA_PK exists,
            ' whatever its definition.
            Str &= " IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_PROMO_LINHA_PK') " & vbCrLf
            Str &= " BEGIN " & vbCrLf
            Str &= "     ALTER TABLE TB_PROMO_LINHA " & vbCrLf
            ' The composite key allows one row per line and promotion. For example,
            ' ('01','P000001') can appear once, and a second insert of the same pair fails.
            Str &= "	      ADD CONSTRAINT TB_PROMO_LINHA_PK PRIMARY KEY  (COD_LINHA_PRODUTO,COD_PROMOCAO) " & vbCrLf
            Str &= " END " & vbCrLf

            ' Returns the script for the caller to execute.
            Return Str
        Catch ex As Exception
            ' Exception path returns an empty script.
            Return String.Empty
        End Try
    End Function


    ''' <summary>
    ''' Returns the script for TB_PROMO_LOJA, one row per store code and promotion code pair. It
    ''' follows the same create-or-add-columns-then-key pattern.
    ''' </summary>
    Private Shared Function Promo_Loja() As String
        Try

            Dim Str As String = ""

            Str &= "IF NOT EXISTS (SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_PROMO_LOJA')  " & vbCrLf
            Str &= "BEGIN " & vbCrLf
            Str &= "CREATE TABLE TB_PROMO_LOJA ( " & vbCrLf
            ' COD_LOJA here is VARCHAR(10), while TB_QUITACAO uses VARCHAR(4) for its COD_LOJA, so
            ' only codes of up to four characters fit both tables.
            Str &= "			 COD_LOJA VARCHAR(10) NOT NULL," & vbCrLf
            Str &= "			 COD_PROMOCAO VARCHAR(7) NOT NULL," & vbCrLf
            ' No nullability is given, so it follows the session's ANSI null default, as in the
            ' matching ALTER block below.
            Str &= "			 DTA_ULT_ALTERACAO DATETIME) " & vbCrLf
            Str &= " " & vbCrLf
            Str &= "END " & vbCrLf
            Str &= "ELSE " & vbCrLf
            Str &= "BEGIN " & vbCrLf
            Str &= " " & vbCrLf
            Str &= "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf
            Str &= "					WHERE OBJECT_ID =   " & vbCrLf
            Str &= "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PROMO_LOJA') AND " & vbCrLf
            Str &= "						  NAME = 'COD_LOJA') " & vbCrLf
            Str &= "		BEGIN   " & vbCrLf
            Str &= "			ALTER TABLE  TB_PROMO_LOJA " & vbCrLf
            ' NOT NULL without DEFAULT: this add succeeds only on an empty table, and the same
            ' holds for COD_PROMOCAO below.
            Str &= "				ADD  COD_LOJA VARCHAR(10) NOT NULL " & vbCrLf
            Str &= " " & vbCrLf
            Str &= "		END   " & vbCrLf
            Str &= "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf
            Str &= "					WHERE OBJECT_ID =   " & vbCrLf
            Str &= "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PROMO_LOJA') AND " & vbCrLf
            Str &= "						  NAME = 'COD_PROMOCAO') " & vbCrLf
            Str &= "		BEGIN   " & vbCrLf
            Str &= "			ALTER TABLE  TB_PROMO_LOJA " & vbCrLf
            Str &= "				ADD  COD_PROMOCAO VARCHAR(7) NOT NULL " & vbCrLf
            Str &= " " & vbCrLf
            Str &= "		END   " & vbCrLf
            Str &= "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf
            Str &= "					WHERE OBJECT_ID =   " & vbCrLf
            Str &= "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PROMO_LOJA') AND " & vbCrLf
            Str &= "						  NAME = 'DTA_ULT_ALTERACAO') " & vbCrLf
            Str &= "		BEGIN   " & vbCrLf
            Str &= "			ALTER TABLE  TB_PROMO_LOJA " & vbCrLf
            Str &= "				ADD  DTA_ULT_ALTERACAO DATETIME " & vbCrLf
            Str &= " " & vbCrLf
            Str &= "		END   " & vbCrLf
            Str &= " " & vbCrLf
            Str &= "END " & vbCrLf
            ' The name-only check means an existing TB_PROMO_LOJA_PK is kept unchanged.
            Str &= " IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_PROMO_LOJA_PK') " & vbCrLf
            Str &= " BEGIN " & vbCrLf
            Str &= "      ALTER TABLE TB_PROMO_LOJA " & vbCrLf
            ' The key (COD_LOJA, COD_PROMOCAO) allows each store to be linked to a promotion once;
            ' adding the key fails if duplicate pairs already exist.
            Str &= "	      ADD CONSTRAINT TB_PROMO_LOJA_PK PRIMARY KEY (COD_LOJA,COD_PROMOCAO) " & vbCrLf
            Str &= " END " & vbCrLf

            ' Returns the script for the caller to execute.
            Return Str
        Catch ex As Exception
            ' Exception path returns an empty script.
            Return String.Empty
        End Try
    End Function


    ''' <summary>
    ''' Returns the script for TB_PROMO_PRODUTO, with product-level discount, final value and two
    ''' integer quantities per promotion. The create path and the upgrade path end with different
    ''' column defaults.
    ''' </summary>
    Private Shared Function Promo_Produto() As String
        Try

            Dim Str As String = ""


            Str &= "IF NOT EXISTS (SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_PROMO_PRODUTO')  " & vbCrLf
            Str &= "BEGIN " & vbCrLf
            Str &= "CREATE TABLE TB_PROMO_PRODUTO( " & vbCrLf
            Str &= "			 COD_PRODUTO VARCHAR(14) NOT NULL," & vbCrLf
            Str &= "			 COD_PROMOCAO VARCHAR(7) NOT NULL," & vbCrLf
            Str &= "			 NRO_DESCONTO DECIMAL(11, 3) NULL," & vbCrLf
            ' VLR_FINAL has the same DECIMAL(11,3) range as NRO_DESCONTO, up to 99999999.999.
            Str &= "			 VLR_FINAL DECIMAL(11, 3) NULL," & vbCrLf
            Str &= "			 STATUS_PRODUTO CHAR(1) NULL," & vbCrLf
            Str &= "			 DTA_ULT_ALTERACAO DATETIME NULL, " & vbCrLf
            ' On a fresh table QTD_COMPRE and QTD_PAGUE are NOT NULL with no default, so every
            ' INSERT must supply both. The upgrade path below adds them with DEFAULT 0, so an
            ' INSERT omitting them works only on an upgraded table.
            Str &= "         QTD_COMPRE INT NOT NULL, " & vbCrLf
            Str &= "         QTD_PAGUE INT NOT NULL) " & vbCrLf
            Str &= " " & vbCrLf
            Str &= "END " & vbCrLf
            Str &= "ELSE " & vbCrLf
            Str &= "BEGIN " & vbCrLf
            Str &= " " & vbCrLf
            Str &= "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf
            Str &= "					WHERE OBJECT_ID =   " & vbCrLf
            Str &= "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PROMO_PRODUTO') AND " & vbCrLf
            Str &= "						  NAME = 'COD_PRODUTO') " & vbCrLf
            Str &= "		BEGIN   " & vbCrLf
            Str &= "			ALTER TABLE  TB_PROMO_PRODUTO" & vbCrLf
            ' NOT NULL without DEFAULT: this add succeeds only on an empty table, and the same
            ' holds for COD_PROMOCAO below.
            Str &= "				ADD  COD_PRODUTO VARCHAR(14) NOT NULL " & vbCrLf
            Str &= " " & vbCrLf
            Str &= "		END   " & vbCrLf
            Str &= "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf
            Str &= "					WHERE OBJECT_ID =   " & vbCrLf
            Str &= "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PROMO_PRODUTO') AND " & vbCrLf
            Str &= "						  NAME = 'COD_PROMOCAO') " & vbCrLf
            Str &= "		BEGIN   " & vbCrLf
            Str &= "			ALTER TABLE  TB_PROMO_PRODUTO" & vbCrLf
            Str &= "				ADD  COD_PROMOCAO VARCHAR(7) NOT NULL " & vbCrLf
            Str &= " " & vbCrLf
            Str &= "		END   " & vbCrLf
            Str &= "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf
            Str &= "					WHERE OBJECT_ID =   " & vbCrLf
            Str &= "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PROMO_PRODUTO') AND " & vbCrLf
            Str &= "						  NAME = 'NRO_DESCONTO') " & vbCrLf
            Str &= "		BEGIN   " & vbCrLf
            Str &= "			ALTER TABLE  TB_PROMO_PRODUTO" & vbCrLf
            Str &= "				ADD  NRO_DESCONTO DECIMAL(11, 3) NULL " & vbCrLf
            Str &= " " & vbCrLf
            Str &= "		END   " & vbCrLf
            Str &= "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf
            Str &= "					WHERE OBJECT_ID =   " & vbCrLf
            Str &= "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PROMO_PRODUTO') AND " & vbCrLf
            Str &= "						  NAME = 'VLR_FINAL') " & vbCrLf
            Str &= "		BEGIN   " & vbCrLf
            Str &= "			ALTER TABLE  TB_PROMO_PRODUTO" & vbCrLf
            Str &= "				ADD VLR_FINAL DECIMAL(11, 3) NULL " & vbCrLf
            Str &= " " & vbCrLf
            Str &= "		END   " & vbCrLf
            Str &= "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf
            Str &= "					WHERE OBJECT_ID =   " & vbCrLf
            Str &= "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PROMO_PRODUTO') AND " & vbCrLf
            Str &= "						  NAME = 'STATUS_PRODUTO') " & vbCrLf
            Str &= "		BEGIN   " & vbCrLf
            Str &= "			ALTER TABLE  TB_PROMO_PRODUTO" & vbCrLf
            Str &= "				ADD  STATUS_PRODUTO CHAR(1) NULL " & vbCrLf
            Str &= " " & vbCrLf
            Str &= "		END   " & vbCrLf
            Str &= "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf
            Str &= "					WHERE OBJECT_ID =   " & vbCrLf
            Str &= "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PROMO_PRODUTO') AND " & vbCrLf
            Str &= "						  NAME = 'DTA_ULT_ALTERACAO') " & vbCrLf
            Str &= "		BEGIN   " & vbCrLf
            Str &= "			ALTER TABLE  TB_PROMO_PRODUTO" & vbCrLf
            Str &= "				ADD  DTA_ULT_ALTERACAO DATETIME NULL " & vbCrLf
            Str &= " " & vbCrLf
            Str &= "		END   " & vbCrLf
            Str &= " " & vbCrLf
            ' This check has the same meaning as the blocks above, written with the column-name
            ' test first.
            Str &= " IF NOT EXISTS(SELECT NAME FROM sys.columns WHERE name = 'QTD_PAGUE' AND " & vbCrLf
            Str &= "			  OBJECT_ID = (SELECT OBJECT_ID FROM sys.tables WHERE name = 'TB_PROMO_PRODUTO')) " & vbCrLf
            Str &= "     BEGIN " & vbCrLf
            Str &= "	      ALTER TABLE TB_PROMO_PRODUTO " & vbCrLf
            ' NOT NULL with DEFAULT 0 fills every existing row with 0, so the add succeeds even
            ' when the table already has data. It also creates a default constraint that a freshly
            ' created table does not have.
            Str &= "		      ADD QTD_PAGUE INT NOT NULL DEFAULT 0" & vbCrLf
            Str &= "     END " & vbCrLf
            Str &= " " & vbCrLf
            Str &= " IF NOT EXISTS(SELECT NAME FROM sys.columns WHERE name = 'QTD_COMPRE' AND " & vbCrLf
            Str &= "			  OBJECT_ID = (SELECT OBJECT_ID FROM sys.tables WHERE name = 'TB_PROMO_PRODUTO')) " & vbCrLf
            Str &= "      BEGIN " & vbCrLf
            Str &= "	      ALTER TABLE TB_PROMO_PRODUTO " & vbCrLf
            ' Same as QTD_PAGUE: existing rows get 0. Rows present before the upgrade therefore
            ' all share QTD_PAGUE = 0 and QTD_COMPRE = 0.
            Str &= "		      ADD QTD_COMPRE INT NOT NULL DEFAULT 0 " & vbCrLf
            Str &= "     END " & vbCrLf
            Str &= " END " & vbCrLf
            ' Skips when any object named TB_PROMO_PRODUTO_PK exists, so a key defined earlier on
            ' fewer columns stays as it is.
            Str &= " IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_PROMO_PRODUTO_PK') " & vbCrLf
            Str &= " BEGIN " & vbCrLf
            Str &= "      ALTER TABLE TB_PROMO_PRODUTO  " & vbCrLf
            ' Both quantities are part of the key, so one product can appear more than once in a
            ' promotion. For example, ('X','P',2,3) and ('X','P',4,5) can coexist, but a second
            ' ('X','P',2,3) fails. Adding the key fails if rows already repeat all four values.
            Str &= "	      ADD CONSTRAINT TB_PROMO_PRODUTO_PK PRIMARY KEY  (COD_PRODUTO,COD_PROMOCAO,QTD_PAGUE,QTD_COMPRE) " & vbCrLf
            Str &= " END " & vbCrLf

            ' Returns the script for the caller to execute.
            Return Str
        Catch ex As Exception
            ' Exception path returns an empty script.
            Return String.Empty
        End Try
    End Function


    ''' <summary>
    ''' Returns the script for TB_QUITACAO, which records client, store, sale number, sale date-time
    ''' and NRO_TITULO. It uses the same create-or-add-columns-then-key pattern, but every column is
    ''' NOT NULL.
    ''' </summary>
    Private Shared Function Quitacao() As String
        Try

            Dim Str As String = ""

            Str &= " IF NOT EXISTS (SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_QUITACAO') " & vbCrLf
            Str &= "BEGIN " & vbCrLf
            Str &= "	CREATE TABLE TB_QUITACAO( " & vbCrLf
            Str &= "		COD_CLIENTE VARCHAR(7) NOT NULL, " & vbCrLf
            ' VARCHAR(4), narrower than COD_LOJA in TB_PROMO_LOJA, so a longer store code would be
            ' rejected here.
            Str &= "		COD_LOJA VARCHAR(4) NOT NULL, " & vbCrLf
            Str &= "		NRO_VENDA VARCHAR(7) NOT NULL, " & vbCrLf
            Str &= "		DTA_HRA_VENDA DATETIME NOT NULL,  " & vbCrLf
            ' DECIMAL(10,0) holds whole numbers of up to ten digits. It is outside the primary
            ' key, so only one NRO_TITULO can be stored per client, sale, time and store.
            Str &= "		NRO_TITULO DECIMAL(10,0) NOT NULL) " & vbCrLf
            Str &= " " & vbCrLf
            ' T-SQL keywords are case-insensitive, so End closes the block the same way END does.
            Str &= "End " & vbCrLf
            Str &= "ELSE " & vbCrLf
            Str &= "BEGIN " & vbCrLf
            ' The ALTER blocks run in the order COD_CLIENTE, NRO_VENDA, COD_LOJA, DTA_HRA_VENDA,
            ' NRO_TITULO, which differs from the CREATE order. Columns added to an existing table
            ' go at the end in this order, which matters to SELECT * and to INSERT without a
            ' column list. Every add here is NOT NULL without DEFAULT, so each one succeeds only
            ' while the table is empty.
            Str &= "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf
            Str &= "				   WHERE OBJECT_ID = " & vbCrLf
            Str &= "									(SELECT OBJECT_ID FROM SYS.TABLES " & vbCrLf
            Str &= "									 WHERE NAME = 'TB_QUITACAO') AND " & vbCrLf
            Str &= "									 NAME = 'COD_CLIENTE') " & vbCrLf
            Str &= "         BEGIN " & vbCrLf
            Str &= "			ALTER TABLE TB_QUITACAO " & vbCrLf
            Str &= "				ADD  COD_CLIENTE VARCHAR(7) NOT NULL " & vbCrLf
            Str &= "         End " & vbCrLf
            Str &= "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf
            Str &= "				   WHERE OBJECT_ID = " & vbCrLf
            Str &= "									(SELECT OBJECT_ID FROM SYS.TABLES " & vbCrLf
            Str &= "									 WHERE NAME = 'TB_QUITACAO') AND " & vbCrLf
            Str &= "									 NAME = 'NRO_VENDA') " & vbCrLf
            Str &= "         BEGIN " & vbCrLf
            Str &= "			ALTER TABLE TB_QUITACAO " & vbCrLf
            Str &= "				ADD  NRO_VENDA VARCHAR(7) NOT NULL " & vbCrLf
            Str &= "         End " & vbCrLf
            Str &= "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf
            Str &= "				   WHERE OBJECT_ID = " & vbCrLf
            Str &= "									(SELECT OBJECT_ID FROM SYS.TABLES " & vbCrLf
            Str &= "									 WHERE NAME = 'TB_QUITACAO') AND " & vbCrLf
            Str &= "									 NAME = 'COD_LOJA') " & vbCrLf
            Str &= "         BEGIN " & vbCrLf
            Str &= "			ALTER TABLE TB_QUITACAO " & vbCrLf
            Str &= "				ADD  COD_LOJA VARCHAR(4) NOT NULL " & vbCrLf
            Str &= "         End " & vbCrLf
            Str &= "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf
            Str &= "				   WHERE OBJECT_ID = " & vbCrLf
            Str &= "									(SELECT OBJECT_ID FROM SYS.TABLES " & vbCrLf
            Str &= "									 WHERE NAME = 'TB_QUITACAO') AND " & vbCrLf
            Str &= "									 NAME = 'DTA_HRA_VENDA') " & vbCrLf
            Str &= "         BEGIN " & vbCrLf
            Str &= "			ALTER TABLE TB_QUITACAO " & vbCrLf
            Str &= "				ADD  DTA_HRA_VENDA DATETIME NOT NULL " & vbCrLf
            Str &= "         End " & vbCrLf
            Str &= "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf
            Str &= "				   WHERE OBJECT_ID = " & vbCrLf
            Str &= "									(SELECT OBJECT_ID FROM SYS.TABLES " & vbCrLf
            Str &= "									 WHERE NAME = 'TB_QUITACAO') AND " & vbCrLf
            Str &= "									 NAME = 'NRO_TITULO') " & vbCrLf
            Str &= "         BEGIN " & vbCrLf
            Str &= "			ALTER TABLE TB_QUITACAO " & vbCrLf
            Str &= "				ADD  NRO_TITULO DECIMAL(10,0) NOT NULL " & vbCrLf
            Str &= "         End " & vbCrLf
            Str &= "End " & vbCrLf


            ' Name-only check: an existing TB_QUITACAO_PK is kept whatever its columns are.
            Str &= " IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_QUITACAO_PK') " & vbCrLf
            Str &= " BEGIN " & vbCrLf
            Str &= "		ALTER TABLE TB_QUITACAO " & vbCrLf
            ' The key order (COD_CLIENTE, NRO_VENDA, DTA_HRA_VENDA, COD_LOJA) sets the index
            ' order, so lookups that fix COD_CLIENTE, or COD_CLIENTE and NRO_VENDA, use the
            ' leading part of the key. SQL Server makes a primary key clustered by default when
            ' the table has no clustered index yet.
            Str &= "			ADD CONSTRAINT TB_QUITACAO_PK PRIMARY KEY (COD_CLIENTE, NRO_VENDA, DTA_HRA_VENDA, COD_LOJA) " & vbCrLf
            Str &= " END " & vbCrLf

            ' Returns the script for the caller to execute.
            Return Str
        Catch ex As Exception
            ' Exception path returns an empty script.
            Return String.Empty
        End Try
    End Function


End Class
