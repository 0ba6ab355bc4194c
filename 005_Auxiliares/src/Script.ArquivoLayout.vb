' Builds, as plain strings, SQL Server scripts that bring five tables to a known shape without
' losing existing data. Each private shared function returns one T-SQL batch. The batch creates
' its table when sys.tables lacks it, otherwise adds only the columns sys.columns lacks, and then
' adds the primary key if no object with the key's name exists. Because every step is guarded by
' an existence test, a batch run again against the same database changes nothing the second time.
' The functions share no state, and nothing here executes the SQL, so the caller must send each
' string to the server.
Partial Public Class Script

#Region "Tabelas"

    ''' <summary>
    ''' Returns the batch for TB_ARQUIVO_LAYOUT, whose primary key spans five columns. It is private
    ''' and shared, so only code inside Script calls it, and no instance is needed.
    ''' </summary>
    Private Shared Function ArquivoLayout() As String
        Try

            ' The sys.tables test matches the table by name alone, in any schema, so the CREATE
            ' branch runs only when no table of that name exists anywhere in the database.
            Dim mscript As String = " IF NOT EXISTS ( SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_ARQUIVO_LAYOUT') " & vbNewLine
            mscript += " BEGIN " & vbNewLine
            ' In the CREATE branch the five key columns (COD_ARQUIVO_FTP, QTA_REGISTRO, COD_CAMPO,
            ' NUM_INICIO, NUM_FINAL) are all NOT NULL. SQL Server requires that before they can
            ' form the primary key added at the end of the batch.
            mscript += "	 CREATE TABLE TB_ARQUIVO_LAYOUT( " & vbNewLine
            ' NUMERIC(11,0) holds whole numbers of up to 11 digits, so the largest file code is
            ' 99999999999. NUMERIC(5,0) for COD_CAMPO caps field codes at 99999.
            mscript += "		COD_ARQUIVO_FTP NUMERIC(11,0) NOT NULL, " & vbNewLine
            mscript += "		COD_CAMPO NUMERIC(5,0) NOT NULL, " & vbNewLine
            mscript += "		DSC_DESCRICAO VARCHAR(50), " & vbNewLine
            ' Positions and size are stored as VARCHAR(20), and NUM_INICIO and NUM_FINAL are part
            ' of the key, so the key compares them as text: '10' and '010' count as different
            ' rows.
            mscript += "		NUM_INICIO VARCHAR(20) NOT NULL, " & vbNewLine
            mscript += "		NUM_FINAL VARCHAR(20) NOT NULL, " & vbNewLine
            mscript += "		NUM_TAMANHO VARCHAR(20) NOT NULL, " & vbNewLine
            mscript += "		FLAG_COMPLETAR CHAR(1), " & vbNewLine
            mscript += "		FLAG_ALINHAR CHAR(1), " & vbNewLine
            mscript += "		QTA_CASAS NUMERIC(5,0), " & vbNewLine
            mscript += "		FLAG_DECIMAL CHAR(1), " & vbNewLine
            mscript += "		FLAG_ARQUIVO_LAYOUT CHAR(1), " & vbNewLine
            mscript += "		FLAG_REGISTRO CHAR(1), " & vbNewLine
            ' QTA_REGISTRO is NOT NULL because it belongs to the key, so the same COD_CAMPO may
            ' appear once for each QTA_REGISTRO value under one file code. NUM_SEQ, nullable,
            ' stays out of the key.
            mscript += "		QTA_REGISTRO NUMERIC(5,0) NOT NULL, " & vbNewLine
            mscript += "    NUM_SEQ DECIMAL(5,0)) " & vbNewLine
            mscript += "		 " & vbNewLine
            mscript += " END " & vbNewLine
            ' The ELSE branch upgrades a table that already exists. Each of the 14 columns gets
            ' its own guard, so only missing ones are added, and columns already present are left
            ' with their existing type and data.
            mscript += " ELSE " & vbNewLine
            mscript += " BEGIN " & vbNewLine
            ' Each guard finds the column in sys.columns through the table's object_id. The inner
            ' SELECT is a scalar subquery, so it expects exactly one table named
            ' TB_ARQUIVO_LAYOUT.
            mscript += "	IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS " & vbNewLine
            mscript += "						  WHERE OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES " & vbNewLine
            mscript += "													WHERE NAME = 'TB_ARQUIVO_LAYOUT')  " & vbNewLine
            mscript += "						  AND NAME = 'COD_ARQUIVO_FTP') " & vbNewLine
            mscript += "	BEGIN " & vbNewLine
            mscript += "		 ALTER TABLE TB_ARQUIVO_LAYOUT " & vbNewLine
            ' Key columns added to an existing table are NOT NULL with a DEFAULT, so SQL Server
            ' fills rows already present with that default (0 here, '' for NUM_INICIO and
            ' NUM_FINAL) instead of rejecting the ALTER.
            mscript += "			ADD COD_ARQUIVO_FTP NUMERIC(11,0) NOT NULL DEFAULT 0 " & vbNewLine
            mscript += "	END " & vbNewLine
            mscript += "	IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS  " & vbNewLine
            mscript += "						  WHERE OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES  " & vbNewLine
            mscript += "													WHERE NAME = 'TB_ARQUIVO_LAYOUT')  " & vbNewLine
            mscript += "						  AND NAME = 'COD_CAMPO') " & vbNewLine
            mscript += "	BEGIN " & vbNewLine
            mscript += "		 ALTER TABLE TB_ARQUIVO_LAYOUT " & vbNewLine
            mscript += "			ADD COD_CAMPO NUMERIC(5,0) NOT NULL DEFAULT 0 " & vbNewLine
            mscript += "	END " & vbNewLine
            mscript += "	IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS  " & vbNewLine
            mscript += "						  WHERE OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES  " & vbNewLine
            mscript += "													WHERE NAME = 'TB_ARQUIVO_LAYOUT')  " & vbNewLine
            mscript += "						  AND NAME = 'DSC_DESCRICAO') " & vbNewLine
            mscript += "	BEGIN " & vbNewLine
            mscript += "		 ALTER TABLE TB_ARQUIVO_LAYOUT " & vbNewLine
            ' Non-key columns are added nullable and without a default, so rows already in the
            ' table simply get NULL in them.
            mscript += "			ADD DSC_DESCRICAO VARCHAR(50) " & vbNewLine
            mscript += "	END " & vbNewLine
            mscript += "	IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS  " & vbNewLine
            mscript += "						  WHERE OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES  " & vbNewLine
            mscript += "													WHERE NAME = 'TB_ARQUIVO_LAYOUT')  " & vbNewLine
            mscript += "						  AND NAME = 'NUM_INICIO') " & vbNewLine
            mscript += "	BEGIN " & vbNewLine
            mscript += "		 ALTER TABLE TB_ARQUIVO_LAYOUT " & vbNewLine
            mscript += "			ADD NUM_INICIO VARCHAR(20) NOT NULL DEFAULT '' " & vbNewLine
            mscript += "	END " & vbNewLine
            mscript += "	IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS  " & vbNewLine
            mscript += "						  WHERE OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES  " & vbNewLine
            mscript += "													WHERE NAME = 'TB_ARQUIVO_LAYOUT')  " & vbNewLine
            mscript += "						  AND NAME = 'NUM_FINAL') " & vbNewLine
            mscript += "	BEGIN " & vbNewLine
            mscript += "		 ALTER TABLE TB_ARQUIVO_LAYOUT " & vbNewLine
            mscript += "			ADD NUM_FINAL VARCHAR(20) NOT NULL DEFAULT '' " & vbNewLine
            mscript += "	END " & vbNewLine
            mscript += "	IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS  " & vbNewLine
            mscript += "						  WHERE OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES  " & vbNewLine
            mscript += "													WHERE NAME = 'TB_ARQUIVO_LAYOUT')  " & vbNewLine
            mscript += "						  AND NAME = 'NUM_TAMANHO') " & vbNewLine
            mscript += "	BEGIN " & vbNewLine
            mscript += "		 ALTER TABLE TB_ARQUIVO_LAYOUT " & vbNewLine
            mscript += "			ADD NUM_TAMANHO VARCHAR(20) NOT NULL DEFAULT '' " & vbNewLine
            mscript += "	END " & vbNewLine
            mscript += "	IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS  " & vbNewLine
            mscript += "						  WHERE OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES  " & vbNewLine
            mscript += "													WHERE NAME = 'TB_ARQUIVO_LAYOUT')  " & vbNewLine
            mscript += "						  AND NAME = 'FLAG_COMPLETAR') " & vbNewLine
            mscript += "	BEGIN " & vbNewLine
            mscript += "		 ALTER TABLE TB_ARQUIVO_LAYOUT " & vbNewLine
            mscript += "			ADD FLAG_COMPLETAR CHAR(1) " & vbNewLine
            mscript += "	END " & vbNewLine
            mscript += "	IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS  " & vbNewLine
            mscript += "						  WHERE OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES  " & vbNewLine
            mscript += "													WHERE NAME = 'TB_ARQUIVO_LAYOUT')  " & vbNewLine
            mscript += "						  AND NAME = 'FLAG_ALINHAR') " & vbNewLine
            mscript += "	BEGIN " & vbNewLine
            mscript += "		 ALTER TABLE TB_ARQUIVO_LAYOUT " & vbNewLine
            mscript += "			ADD FLAG_ALINHAR CHAR(1) " & vbNewLine
            mscript += "	END " & vbNewLine
            mscript += "	IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS  " & vbNewLine
            mscript += "						  WHERE OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES  " & vbNewLine
            mscript += "													WHERE NAME = 'TB_ARQUIVO_LAYOUT')  " & vbNewLine
            mscript += "						  AND NAME = 'QTA_CASAS') " & vbNewLine
            mscript += "	BEGIN " & vbNewLine
            mscript += "		 ALTER TABLE TB_ARQUIVO_LAYOUT " & vbNewLine
            mscript += "			ADD QTA_CASAS NUMERIC(5,0) " & vbNewLine
            mscript += "	END " & vbNewLine
            mscript += "	IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS  " & vbNewLine
            mscript += "						  WHERE OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES  " & vbNewLine
            mscript += "													WHERE NAME = 'TB_ARQUIVO_LAYOUT')  " & vbNewLine
            mscript += "						  AND NAME = 'FLAG_DECIMAL') " & vbNewLine
            mscript += "	BEGIN " & vbNewLine
            mscript += "		 ALTER TABLE TB_ARQUIVO_LAYOUT " & vbNewLine
            mscript += "			ADD FLAG_DECIMAL CHAR(1) " & vbNewLine
            mscript += "	END " & vbNewLine
            mscript += "	IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS  " & vbNewLine
            mscript += "						  WHERE OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES  " & vbNewLine
            mscript += "													WHERE NAME = 'TB_ARQUIVO_LAYOUT')  " & vbNewLine
            mscript += "						  AND NAME = 'FLAG_ARQUIVO_LAYOUT') " & vbNewLine
            mscript += "	BEGIN " & vbNewLine
            mscript += "		 ALTER TABLE TB_ARQUIVO_LAYOUT " & vbNewLine
            mscript += "			ADD FLAG_ARQUIVO_LAYOUT CHAR(1) " & vbNewLine
            mscript += "	END " & vbNewLine
            mscript += "	IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS  " & vbNewLine
            mscript += "						  WHERE OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES  " & vbNewLine
            mscript += "													WHERE NAME = 'TB_ARQUIVO_LAYOUT')  " & vbNewLine
            mscript += "						  AND NAME = 'FLAG_REGISTRO') " & vbNewLine
            mscript += "	BEGIN " & vbNewLine
            mscript += "		 ALTER TABLE TB_ARQUIVO_LAYOUT " & vbNewLine
            mscript += "			ADD FLAG_REGISTRO CHAR(1) " & vbNewLine
            mscript += "	END " & vbNewLine
            mscript += "	IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS  " & vbNewLine
            mscript += "						  WHERE OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES  " & vbNewLine
            mscript += "													WHERE NAME = 'TB_ARQUIVO_LAYOUT')  " & vbNewLine
            mscript += "						  AND NAME = 'QTA_REGISTRO') " & vbNewLine
            mscript += "	BEGIN " & vbNewLine
            mscript += "		 ALTER TABLE TB_ARQUIVO_LAYOUT " & vbNewLine
            ' QTA_REGISTRO defaults to 0 for existing rows, so after an upgrade every old row
            ' shares record value 0 until it is updated.
            mscript += "			ADD QTA_REGISTRO NUMERIC(5,0) NOT NULL DEFAULT 0 " & vbNewLine
            mscript += "	END " & vbNewLine
            mscript += "	IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS  " & vbNewLine
            mscript += "						  WHERE OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES  " & vbNewLine
            mscript += "													WHERE NAME = 'TB_ARQUIVO_LAYOUT')  " & vbNewLine
            mscript += "						  AND NAME = 'NUM_SEQ') " & vbNewLine
            mscript += "	BEGIN " & vbNewLine
            mscript += "		 ALTER TABLE TB_ARQUIVO_LAYOUT " & vbNewLine
            mscript += "			ADD NUM_SEQ DECIMAL(5,0) " & vbNewLine
            mscript += "	END " & vbNewLine
            mscript += " END " & vbNewLine
            ' The key step sits outside the IF/ELSE, so it runs after either branch and covers
            ' both new and upgraded tables. The test is on the constraint name in sys.objects, so
            ' it assumes any primary key already on the table carries exactly this name.
            mscript += " IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_ARQUIVO_LAYOUT_PK') " & vbNewLine
            mscript += " BEGIN " & vbNewLine
            mscript += "		ALTER TABLE TB_ARQUIVO_LAYOUT " & vbNewLine
            ' Example: two upgraded rows with COD_ARQUIVO_FTP 7 and COD_CAMPO 1 both receive
            ' QTA_REGISTRO 0 and '' in NUM_INICIO and NUM_FINAL. That gives identical keys, and
            ' this ADD CONSTRAINT cannot succeed until the rows differ in one of the five columns.
            mscript += "			ADD CONSTRAINT TB_ARQUIVO_LAYOUT_PK PRIMARY KEY (COD_ARQUIVO_FTP, " & vbNewLine
            mscript += "															            QTA_REGISTRO,  " & vbNewLine
            mscript += "															            COD_CAMPO,  " & vbNewLine
            mscript += "															            NUM_INICIO,  " & vbNewLine
            mscript += "															            NUM_FINAL) " & vbNewLine
            mscript += " END " & vbNewLine

            ' The string is returned as a single batch whose order matters: the key step depends
            ' on the columns created or added above it.
            Return mscript

        Catch ex As Exception
            ' Any exception while building the string yields String.Empty instead of propagating,
            ' so the caller receives an empty script rather than an error.
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Returns the batch for TB_ARQUIVO_MAGNETICO, keyed on the single column
    ''' COD_ARQUIVO_MAGNETICO. It follows the same create-or-add-then-key sequence as ArquivoLayout
    ''' and likewise returns String.Empty on an exception.
    ''' </summary>
    Private Shared Function Arquivo_Magmetico() As String
        Try

            ' These fragments carry no surrounding spaces, so the vbNewLine at the end of each one
            ' is what separates tokens such as BEGIN and CREATE. Without it, keywords would run
            ' together. The vbTab runs only indent the generated text.
            Dim mscript As String = "IF NOT EXISTS( SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_ARQUIVO_MAGNETICO')" & vbNewLine
            mscript += "BEGIN" & vbNewLine
            mscript += vbTab & vbTab & "CREATE TABLE TB_ARQUIVO_MAGNETICO(" & vbNewLine
            ' The key column has DEFAULT '' even at creation. An insert that omits it stores '',
            ' and because this column is the whole primary key, only one such row can exist.
            mscript += vbTab & vbTab & vbTab & vbTab & vbTab & "COD_ARQUIVO_MAGNETICO VARCHAR(2) NOT NULL DEFAULT ''," & vbNewLine
            mscript += vbTab & vbTab & vbTab & vbTab & vbTab & "DSC_ARQUIVO_MAGNETICO VARCHAR(20)," & vbNewLine
            ' At creation STATUS_ARQUIVO_MAGNETICO is NOT NULL with no default, so inserts into a
            ' new table must supply it. In the upgrade branch the same column is added with
            ' DEFAULT '', so rows there get '' when it is omitted.
            mscript += vbTab & vbTab & vbTab & vbTab & vbTab & "STATUS_ARQUIVO_MAGNETICO VARCHAR(1) NOT NULL," & vbNewLine
            ' COD_LOJA is nullable and outside the key, so each COD_ARQUIVO_MAGNETICO value maps
            ' to one row whatever COD_LOJA holds.
            mscript += vbTab & vbTab & vbTab & vbTab & vbTab & "COD_LOJA VARCHAR(10)," & vbNewLine
            mscript += vbTab & vbTab & vbTab & vbTab & vbTab & "DTA_ULT_ALTERACAO DATETIME)" & vbNewLine
            mscript += "END" & vbNewLine
            mscript += "ELSE" & vbNewLine
            mscript += "BEGIN" & vbNewLine
            ' These guards test the column name before the object_id. The order of the AND terms
            ' does not change the result, and the subquery again expects a single table of that
            ' name.
            mscript += vbTab & vbTab & "IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS " & vbNewLine
            mscript += vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " WHERE NAME = 'COD_ARQUIVO_MAGNETICO' AND " & vbNewLine
            mscript += vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ARQUIVO_MAGNETICO'))" & vbNewLine
            mscript += vbTab & vbTab & "BEGIN" & vbNewLine
            mscript += vbTab & vbTab & vbTab & "   ALTER TABLE TB_ARQUIVO_MAGNETICO" & vbNewLine
            ' Adding the key column as NOT NULL DEFAULT '' fills existing rows with ''. If more
            ' than one row exists, they all share the key '' and the primary key step below meets
            ' duplicates.
            mscript += vbTab & vbTab & vbTab & vbTab & "  ADD COD_ARQUIVO_MAGNETICO VARCHAR(2) NOT NULL DEFAULT ''" & vbNewLine
            mscript += vbTab & vbTab & "END" & vbNewLine
            mscript += vbTab & vbTab & "IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS " & vbNewLine
            mscript += vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " WHERE NAME = 'DSC_ARQUIVO_MAGNETICO' AND " & vbNewLine
            mscript += vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ARQUIVO_MAGNETICO'))" & vbNewLine
            mscript += vbTab & vbTab & "BEGIN" & vbNewLine
            mscript += vbTab & vbTab & vbTab & "   ALTER TABLE TB_ARQUIVO_MAGNETICO" & vbNewLine
            mscript += vbTab & vbTab & vbTab & vbTab & "  ADD DSC_ARQUIVO_MAGNETICO VARCHAR(20)" & vbNewLine
            mscript += vbTab & vbTab & "END" & vbNewLine
            mscript += vbTab & vbTab & "IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS " & vbNewLine
            mscript += vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " WHERE NAME = 'STATUS_ARQUIVO_MAGNETICO' AND " & vbNewLine
            mscript += vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ARQUIVO_MAGNETICO'))" & vbNewLine
            mscript += vbTab & vbTab & "BEGIN" & vbNewLine
            mscript += vbTab & vbTab & vbTab & "   ALTER TABLE TB_ARQUIVO_MAGNETICO" & vbNewLine
            mscript += vbTab & vbTab & vbTab & vbTab & "  ADD STATUS_ARQUIVO_MAGNETICO VARCHAR(1) NOT NULL DEFAULT ''" & vbNewLine
            mscript += vbTab & vbTab & "END" & vbNewLine
            mscript += vbTab & vbTab & "IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS " & vbNewLine
            mscript += vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " WHERE NAME = 'COD_LOJA' AND " & vbNewLine
            mscript += vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ARQUIVO_MAGNETICO'))" & vbNewLine
            mscript += vbTab & vbTab & "BEGIN" & vbNewLine
            mscript += vbTab & vbTab & vbTab & "   ALTER TABLE TB_ARQUIVO_MAGNETICO" & vbNewLine
            ' COD_LOJA and DTA_ULT_ALTERACAO are added nullable, so existing rows get NULL.
            ' Nothing in this batch sets DTA_ULT_ALTERACAO.
            mscript += vbTab & vbTab & vbTab & vbTab & "  ADD COD_LOJA VARCHAR(10)" & vbNewLine
            mscript += vbTab & vbTab & "END" & vbNewLine
            mscript += vbTab & vbTab & "IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS " & vbNewLine
            mscript += vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " WHERE NAME = 'DTA_ULT_ALTERACAO' AND " & vbNewLine
            mscript += vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ARQUIVO_MAGNETICO'))" & vbNewLine
            mscript += vbTab & vbTab & "BEGIN" & vbNewLine
            mscript += vbTab & vbTab & vbTab & "   ALTER TABLE TB_ARQUIVO_MAGNETICO" & vbNewLine
            mscript += vbTab & vbTab & vbTab & vbTab & "  ADD DTA_ULT_ALTERACAO DATETIME" & vbNewLine
            mscript += vbTab & vbTab & "END" & vbNewLine
            mscript += "END" & vbNewLine
            ' The key is added only when no object named TB_ARQUIVO_MAGNETICO_PK exists. By this
            ' point the create or upgrade above has ensured the key column is present and NOT
            ' NULL.
            mscript += "IF NOT EXISTS ( SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_ARQUIVO_MAGNETICO_PK')" & vbNewLine
            mscript += "BEGIN" & vbNewLine
            mscript += vbTab & vbTab & "ALTER TABLE TB_ARQUIVO_MAGNETICO" & vbNewLine
            mscript += vbTab & vbTab & vbTab & "ADD CONSTRAINT TB_ARQUIVO_MAGNETICO_PK PRIMARY KEY (COD_ARQUIVO_MAGNETICO)" & vbNewLine
            mscript += "END" & vbNewLine

            Return mscript

        Catch ex As Exception
            ' On an exception the caller receives String.Empty instead of the script.
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Returns the batch for TB_ATRIBUTO_1, a table keyed on a VARCHAR(5) code with a VARCHAR(30)
    ''' description, a DATETIME and an INT column. String.Empty comes back if an exception is raised
    ''' while building it.
    ''' </summary>
    Private Shared Function Atributo1() As String
        Try

            Dim mscript As String = "IF NOT EXISTS (SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_ATRIBUTO_1')  " & vbNewLine
            mscript += "BEGIN " & vbNewLine
            mscript += "CREATE TABLE TB_ATRIBUTO_1( " & vbNewLine
            ' The code column holds at most 5 characters, such as 'AB123', and is NOT NULL because
            ' it alone forms the primary key.
            mscript += "			 COD_ATRIBUTO_1 VARCHAR(5) NOT NULL, " & vbNewLine
            mscript += "			 DSC_ATRIBUTO_1 VARCHAR(30) NULL, " & vbNewLine
            mscript += "			 DTA_ULT_ALTERACAO DATETIME NULL, " & vbNewLine
            mscript += "			 ORDEM_REL INT NULL) " & vbNewLine
            mscript += " " & vbNewLine
            mscript += "END " & vbNewLine
            mscript += "ELSE " & vbNewLine
            mscript += "BEGIN " & vbNewLine
            ' These guards use SELECT * instead of SELECT NAME. EXISTS only tests whether a row is
            ' returned, so the select list makes no difference.
            mscript += "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbNewLine
            mscript += "					WHERE OBJECT_ID =  " & vbNewLine
            mscript += "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ATRIBUTO_1') AND " & vbNewLine
            mscript += "						  NAME = 'COD_ATRIBUTO_1') " & vbNewLine
            mscript += "        BEGIN " & vbNewLine
            mscript += "			ALTER TABLE TB_ATRIBUTO_1 " & vbNewLine
            ' This ALTER needs an empty table, because SQL Server adds a NOT NULL column without a
            ' default only when no existing row would need a value.
            mscript += "				ADD  COD_ATRIBUTO_1 VARCHAR(5) NOT NULL " & vbNewLine
            mscript += " " & vbNewLine
            ' T-SQL keywords are case-insensitive, so the mixed-case End closes the BEGIN block
            ' just as END would. The blank fragment before it adds only whitespace.
            mscript += "        End " & vbNewLine
            mscript += "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine
            mscript += "					WHERE OBJECT_ID =  " & vbNewLine
            mscript += "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ATRIBUTO_1') AND  " & vbNewLine
            mscript += "						  NAME = 'DSC_ATRIBUTO_1') " & vbNewLine
            mscript += "        BEGIN " & vbNewLine
            mscript += "			ALTER TABLE TB_ATRIBUTO_1 " & vbNewLine
            mscript += "				ADD  DSC_ATRIBUTO_1 VARCHAR(30) NULL " & vbNewLine
            mscript += " " & vbNewLine
            mscript += "        End " & vbNewLine
            mscript += "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbNewLine
            mscript += "					WHERE OBJECT_ID =  " & vbNewLine
            mscript += "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ATRIBUTO_1') AND  " & vbNewLine
            mscript += "						  NAME = 'DTA_ULT_ALTERACAO') " & vbNewLine
            mscript += "        BEGIN " & vbNewLine
            mscript += "			ALTER TABLE TB_ATRIBUTO_1 " & vbNewLine
            ' DTA_ULT_ALTERACAO and ORDEM_REL are added nullable, so rows already in the table get
            ' NULL in both.
            mscript += "				ADD  DTA_ULT_ALTERACAO DATETIME NULL " & vbNewLine
            mscript += " " & vbNewLine
            mscript += "        End " & vbNewLine
            mscript += "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine
            mscript += "					WHERE OBJECT_ID =  " & vbNewLine
            mscript += "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ATRIBUTO_1') AND  " & vbNewLine
            mscript += "						  NAME = 'ORDEM_REL') " & vbNewLine
            mscript += "        BEGIN " & vbNewLine
            mscript += "			ALTER TABLE TB_ATRIBUTO_1 " & vbNewLine
            mscript += "				ADD  ORDEM_REL INT NULL " & vbNewLine
            mscript += " " & vbNewLine
            mscript += "        End " & vbNewLine
            mscript += "END " & vbNewLine
            ' The key step follows the IF/ELSE and is skipped when an object named
            ' TB_ATRIBUTO_1_PK exists, so running the batch again leaves the key untouched.
            mscript += " IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_ATRIBUTO_1_PK') " & vbNewLine
            mscript += " BEGIN " & vbNewLine
            mscript += "       ALTER TABLE TB_ATRIBUTO_1  " & vbNewLine
            mscript += "			   ADD CONSTRAINT TB_ATRIBUTO_1_PK PRIMARY KEY (COD_ATRIBUTO_1) " & vbNewLine
            mscript += " END " & vbNewLine

            Return mscript

        Catch ex As Exception
            ' Exceptions while building the string become String.Empty for the caller.
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Returns the same batch as Atributo1 with the names changed to TB_ATRIBUTO_2, COD_ATRIBUTO_2
    ''' and DSC_ATRIBUTO_2. Types, nullability, guards and key shape are the same.
    ''' </summary>
    Private Shared Function Atributo2() As String
        Try

            Dim mscript As String = "IF NOT EXISTS (SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_ATRIBUTO_2')  " & vbNewLine
            mscript += "BEGIN " & vbNewLine
            mscript += " " & vbNewLine
            mscript += "CREATE TABLE TB_ATRIBUTO_2( " & vbNewLine
            mscript += "			 COD_ATRIBUTO_2 VARCHAR(5) NOT NULL, " & vbNewLine
            mscript += "			 DSC_ATRIBUTO_2 VARCHAR(30) NULL, " & vbNewLine
            mscript += "			 DTA_ULT_ALTERACAO DATETIME NULL,  " & vbNewLine
            mscript += "			 ORDEM_REL INT NULL) " & vbNewLine
            mscript += " " & vbNewLine
            mscript += " " & vbNewLine
            mscript += "END " & vbNewLine
            mscript += "ELSE " & vbNewLine
            mscript += "BEGIN " & vbNewLine
            ' Lines holding only a space add whitespace to the batch and have no effect on the
            ' SQL.
            mscript += " " & vbNewLine
            mscript += "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine
            mscript += "					WHERE OBJECT_ID =  " & vbNewLine
            mscript += "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ATRIBUTO_2') AND " & vbNewLine
            mscript += "						  NAME = 'COD_ATRIBUTO_2') " & vbNewLine
            mscript += "        BEGIN " & vbNewLine
            mscript += "			ALTER TABLE TB_ATRIBUTO_2 " & vbNewLine
            ' As in Atributo1, adding this NOT NULL column without a default can succeed only
            ' while the table holds no rows.
            mscript += "				ADD  COD_ATRIBUTO_2 VARCHAR(5) NOT NULL " & vbNewLine
            mscript += " " & vbNewLine
            mscript += "        End " & vbNewLine
            mscript += "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbNewLine
            mscript += "					WHERE OBJECT_ID =  " & vbNewLine
            mscript += "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ATRIBUTO_2') AND " & vbNewLine
            mscript += "						  NAME = 'DSC_ATRIBUTO_2') " & vbNewLine
            mscript += "        BEGIN " & vbNewLine
            mscript += "			ALTER TABLE TB_ATRIBUTO_2 " & vbNewLine
            mscript += "				ADD  DSC_ATRIBUTO_2 VARCHAR(30) NULL " & vbNewLine
            mscript += " " & vbNewLine
            mscript += "        End " & vbNewLine
            mscript += "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine
            mscript += "					WHERE OBJECT_ID =  " & vbNewLine
            mscript += "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ATRIBUTO_2') AND  " & vbNewLine
            mscript += "						  NAME = 'DTA_ULT_ALTERACAO') " & vbNewLine
            mscript += "        BEGIN " & vbNewLine
            mscript += "			ALTER TABLE TB_ATRIBUTO_2 " & vbNewLine
            mscript += "				ADD  DTA_ULT_ALTERACAO DATETIME NULL " & vbNewLine
            mscript += " " & vbNewLine
            mscript += "        End " & vbNewLine
            mscript += "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbNewLine
            mscript += "					WHERE OBJECT_ID =  " & vbNewLine
            mscript += "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ATRIBUTO_2') AND " & vbNewLine
            mscript += "						  NAME = 'ORDEM_REL') " & vbNewLine
            mscript += "        BEGIN " & vbNewLine
            mscript += "			ALTER TABLE TB_ATRIBUTO_2 " & vbNewLine
            mscript += "				ADD  ORDEM_REL INT NULL " & vbNewLine
            mscript += " " & vbNewLine
            mscript += "        End " & vbNewLine
            mscript += " " & vbNewLine
            mscript += "END " & vbNewLine
            ' The primary key over COD_ATRIBUTO_2 is added once. Later runs find TB_ATRIBUTO_2_PK
            ' in sys.objects and skip this block.
            mscript += " IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_ATRIBUTO_2_PK') " & vbNewLine
            mscript += " BEGIN " & vbNewLine
            mscript += "       ALTER TABLE TB_ATRIBUTO_2 " & vbNewLine
            mscript += "			     ADD CONSTRAINT TB_ATRIBUTO_2_PK PRIMARY KEY (COD_ATRIBUTO_2)  " & vbNewLine
            mscript += " END " & vbNewLine

            Return mscript

        Catch ex As Exception
            ' String.Empty is returned on an exception rather than letting it reach the caller.
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Returns the batch for TB_BALANCA, keyed on COD_BALANCA plus COD_LOJA. Unlike the other
    ''' functions it has no Try block, so any exception raised while building the string propagates
    ''' to the caller instead of becoming String.Empty.
    ''' </summary>
    Private Shared Function Balanca() As String

        ' Each fragment starts with a space and ends with vbNewLine, which keeps tokens from
        ' adjacent fragments apart.
        Dim mscript As String = " IF NOT EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_BALANCA') " & vbNewLine
        mscript += " BEGIN " & vbNewLine
        mscript += " 		CREATE TABLE TB_BALANCA( " & vbNewLine
        ' Both key columns are NOT NULL at creation, as the composite key added at the end
        ' requires.
        mscript += " 					 COD_BALANCA VARCHAR(2) NOT NULL, " & vbNewLine
        mscript += " 					 COD_LOJA VARCHAR(10) NOT NULL, " & vbNewLine
        mscript += " 					 DSC_BALANCA VARCHAR(50), " & vbNewLine
        ' FLG_PADRAO is VARCHAR(2) rather than the CHAR(1) used by the flag columns of
        ' TB_ARQUIVO_LAYOUT, so it can hold up to two characters.
        mscript += " 					 FLG_PADRAO VARCHAR(2), " & vbNewLine
        mscript += " 					 DSC_AUXILIAR VARCHAR(20), " & vbNewLine
        mscript += " 					 DTA_ULT_ALTERACAO DATETIME) " & vbNewLine
        mscript += " END " & vbNewLine
        mscript += " ELSE " & vbNewLine
        mscript += " BEGIN " & vbNewLine
        mscript += " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_BALANCA' AND  " & vbNewLine
        mscript += " 								 OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_BALANCA')) " & vbNewLine
        mscript += " 		BEGIN " & vbNewLine
        mscript += " 				ALTER TABLE TB_BALANCA " & vbNewLine
        ' COD_BALANCA and COD_LOJA are added NOT NULL with no default, so in an existing table
        ' these two ALTERs need the table to be empty.
        mscript += " 					ADD COD_BALANCA VARCHAR(2) NOT NULL " & vbNewLine
        mscript += " 					  " & vbNewLine
        mscript += " 		END " & vbNewLine
        mscript += " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_LOJA' AND  " & vbNewLine
        mscript += " 								 OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_BALANCA')) " & vbNewLine
        mscript += " 		BEGIN " & vbNewLine
        mscript += " 				ALTER TABLE TB_BALANCA " & vbNewLine
        mscript += " 					ADD COD_LOJA VARCHAR(10) NOT NULL " & vbNewLine
        mscript += " 					  " & vbNewLine
        mscript += " 		END " & vbNewLine
        mscript += " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DSC_BALANCA' AND  " & vbNewLine
        mscript += " 								 OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_BALANCA')) " & vbNewLine
        mscript += " 		BEGIN " & vbNewLine
        mscript += " 				ALTER TABLE TB_BALANCA " & vbNewLine
        ' The remaining columns are added nullable, so existing rows get NULL in them.
        mscript += " 					ADD DSC_BALANCA VARCHAR(50) " & vbNewLine
        mscript += " 					  " & vbNewLine
        mscript += " 		END " & vbNewLine
        mscript += " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'FLG_PADRAO' AND  " & vbNewLine
        mscript += " 								 OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_BALANCA')) " & vbNewLine
        mscript += " 		BEGIN " & vbNewLine
        mscript += " 				ALTER TABLE TB_BALANCA " & vbNewLine
        mscript += " 					ADD FLG_PADRAO VARCHAR(2) " & vbNewLine
        mscript += " 					  " & vbNewLine
        mscript += " 		END " & vbNewLine
        mscript += " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DSC_AUXILIAR' AND  " & vbNewLine
        mscript += " 								 OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_BALANCA')) " & vbNewLine
        mscript += " 		BEGIN " & vbNewLine
        mscript += " 				ALTER TABLE TB_BALANCA " & vbNewLine
        mscript += " 					ADD DSC_AUXILIAR VARCHAR(20) " & vbNewLine
        mscript += " 					  " & vbNewLine
        mscript += " 		END " & vbNewLine
        mscript += " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DTA_ULT_ALTERACAO' AND  " & vbNewLine
        mscript += " 								 OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_BALANCA')) " & vbNewLine
        mscript += " 		BEGIN " & vbNewLine
        mscript += " 				ALTER TABLE TB_BALANCA " & vbNewLine
        mscript += " 					ADD DTA_ULT_ALTERACAO DATETIME " & vbNewLine
        mscript += " 		END " & vbNewLine
        mscript += " END " & vbNewLine
        ' The composite key lets one COD_BALANCA repeat across stores. Rows ('01', 'L1') and
        ' ('01', 'L2') are both allowed, while a second ('01', 'L1') is rejected.
        mscript += " IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_BALANCA_PK') " & vbNewLine
        mscript += " BEGIN " & vbNewLine
        mscript += " 		ALTER TABLE TB_BALANCA " & vbNewLine
        mscript += " 			ADD CONSTRAINT TB_BALANCA_PK PRIMARY KEY(COD_BALANCA, COD_LOJA) " & vbNewLine
        mscript += " END " & vbNewLine

        ' Returns the finished batch; executing it is left to the caller.
        Return mscript
    End Function

#End Region

End Class
