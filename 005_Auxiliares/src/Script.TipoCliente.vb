' Builds SQL Server T-SQL scripts for lookup tables, one Shared function per table, and returns
' each script as a single string joined with vbCrLf instead of running it. Most scripts follow one
' path: check SYS.TABLES and CREATE the table when it is absent; otherwise probe SYS.COLUMNS and
' ALTER TABLE ADD each expected column that is not yet there; then check SYS.OBJECTS for the named
' primary key and add it when it is absent. The functions share no state, and each script touches
' only its own table, so they can be called in any order. Most wrap the string building in
' Try/Catch and return String.Empty on an exception. Tipo_Configuracao and Tipo_Cupom have no
' handler, and each carries out only part of that path.
Partial Public Class Script


    ''' <summary>
    ''' Returns the script for TB_TIPO_CLIENTE, which has a decimal(3,0) code (so codes run from
    ''' -999 to 999), a varchar(40) description and a nullable DTA_ULT_ALTERACAO datetime. Running
    ''' the script twice is harmless. On a fresh database the first run takes the CREATE branch and
    ''' adds TB_TIPO_CLIENTE_PK. On the second run the table exists, so the ELSE branch finds all
    ''' three columns and adds nothing, and the key check finds the constraint and skips it.
    ''' </summary>
    Private Shared Function Tipo_Cliente() As String

        ' Built in two assignments, with the key constraint text always appended after the table
        ' text.
        Dim _Retorno As String

        Try

            ' The ELSE branch runs only when the table already exists, and its three IF NOT EXISTS
            ' blocks are independent. For example, a table that has only COD_TIPO_CLIENTE gets the
            ' other two columns added, while the first block does nothing. A column is matched by
            ' name within this table's OBJECT_ID, so a column with the same name in another table
            ' does not count.
            _Retorno = " IF NOT EXISTS (SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_TIPO_CLIENTE')   " & vbCrLf & _
                       "BEGIN  " & vbCrLf & _
                       "CREATE TABLE TB_TIPO_CLIENTE (   " & vbCrLf & _
                       "			 COD_TIPO_CLIENTE decimal(3,0) not null,  " & vbCrLf & _
                       "			 DSC_TIPO_CLIENTE varchar(40) not null, " & vbCrLf & _
                       "         DTA_ULT_ALTERACAO DATETIME)    " & vbCrLf & _
                       "  " & vbCrLf & _
                       "END  " & vbCrLf & _
                       "ELSE  " & vbCrLf & _
                       "BEGIN  " & vbCrLf & _
                       "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS   " & vbCrLf & _
                       "					WHERE OBJECT_ID =  " & vbCrLf & _
                       "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TIPO_CLIENTE') AND  " & vbCrLf & _
                       "						  NAME = 'COD_TIPO_CLIENTE') " & vbCrLf & _
                       "        BEGIN " & vbCrLf & _
                       "			ALTER TABLE TB_TIPO_CLIENTE " & vbCrLf & _
                       "				ADD  COD_TIPO_CLIENTE decimal(3,0) not null " & vbCrLf & _
                       " " & vbCrLf & _
                       "        END " & vbCrLf & _
                       "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf & _
                       "					WHERE OBJECT_ID =  " & vbCrLf & _
                       "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TIPO_CLIENTE') AND  " & vbCrLf & _
                       "						  NAME = 'DSC_TIPO_CLIENTE') " & vbCrLf & _
                       "        BEGIN " & vbCrLf & _
                       "			ALTER TABLE TB_TIPO_CLIENTE " & vbCrLf & _
                       "				ADD  DSC_TIPO_CLIENTE varchar(40) not null " & vbCrLf & _
                       " " & vbCrLf & _
                       "        END " & vbCrLf & _
                       "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf & _
                       "					WHERE OBJECT_ID =  " & vbCrLf & _
                       "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TIPO_CLIENTE') AND  " & vbCrLf & _
                       "						  NAME = 'DTA_ULT_ALTERACAO') " & vbCrLf & _
                       "        BEGIN " & vbCrLf & _
                       "			ALTER TABLE TB_TIPO_CLIENTE " & vbCrLf & _
                       "				ADD  DTA_ULT_ALTERACAO DATETIME " & vbCrLf & _
                       " " & vbCrLf & _
                       "        END " & vbCrLf & _
                       "END " & vbCrLf

            ' Appended after the table section because ADD CONSTRAINT needs both the table and
            ' COD_TIPO_CLIENTE to exist. SQL Server lists primary key constraints in SYS.OBJECTS,
            ' so the lookup by name adds the key once and later runs skip it.
            _Retorno = _Retorno & " IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_TIPO_CLIENTE_PK') " & vbCrLf & _
                                  " BEGIN " & vbCrLf & _
                                  "    ALTER TABLE TB_TIPO_CLIENTE  " & vbCrLf & _
                                  "	      ADD CONSTRAINT TB_TIPO_CLIENTE_PK PRIMARY KEY (COD_TIPO_CLIENTE)   " & vbCrLf & _
                                  " END " & vbCrLf

        Catch ex As Exception

            ' Any exception while building discards whatever was assigned so far, so the method
            ' returns either the whole script or an empty string, never half of one.
            _Retorno = String.Empty

        End Try

        ' An empty string here is the only sign that building failed.
        Return _Retorno

    End Function

    ''' <summary>
    ''' Returns the script for TB_TIPO_CONCILIACAO, which differs from the other tables here. Its
    ''' code is int, it has two varchar(100) description columns (type and subtype), and it has no
    ''' DTA_ULT_ALTERACAO column. All three columns are NOT NULL, both in the CREATE statement and
    ''' in the ALTER branch.
    ''' </summary>
    Private Shared Function Tipo_Conciliacao() As String

        Dim _Retorno As String

        Try

            ' These probes select NAME instead of *. For IF NOT EXISTS only the presence of a row
            ' matters, so the test is the same as in the other builders. After a CREATE the
            ' IF/ELSE is finished, and control falls through to the key step.
            _Retorno = "IF NOT EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_TIPO_CONCILIACAO') " & vbCrLf & _
                       "BEGIN " & vbCrLf & _
                       "	   CREATE TABLE TB_TIPO_CONCILIACAO( " & vbCrLf & _
                       "				 COD_TIPO_CONCILIACAO int NOT NULL, " & vbCrLf & _
                       "				 DSC_TIPO_CONCILIACAO varchar(100) NOT NULL, " & vbCrLf & _
                       "				 DSC_SUBTIPO_CONCILIACAO varchar(100) NOT NULL) " & vbCrLf & _
                       "END " & vbCrLf & _
                       "ELSE " & vbCrLf & _
                       "BEGIN " & vbCrLf & _
                       "	 IF NOT EXISTS (SELECT NAME FROM sys.columns WHERE OBJECT_ID = " & vbCrLf & _
                       "								(SELECT OBJECT_ID FROM sys.tables WHERE name = 'TB_TIPO_CONCILIACAO') " & vbCrLf & _
                       "								 AND NAME = 'COD_TIPO_CONCILIACAO') " & vbCrLf & _
                       "   BEGIN " & vbCrLf & _
                       "			ALTER TABLE TB_TIPO_CONCILIACAO " & vbCrLf & _
                       "				ADD COD_TIPO_CONCILIACAO int NOT NULL " & vbCrLf & _
                       "   END " & vbCrLf & _
                       "	 IF NOT EXISTS (SELECT NAME FROM sys.columns WHERE OBJECT_ID = " & vbCrLf & _
                       "								(SELECT OBJECT_ID FROM sys.tables WHERE name = 'TB_TIPO_CONCILIACAO') " & vbCrLf & _
                       " 								 AND NAME = 'DSC_TIPO_CONCILIACAO') " & vbCrLf & _
                       "   BEGIN " & vbCrLf & _
                       "			ALTER TABLE TB_TIPO_CONCILIACAO " & vbCrLf & _
                       "				ADD  DSC_TIPO_CONCILIACAO varchar(100) NOT NULL " & vbCrLf & _
                       "    END " & vbCrLf & _
                       "	 IF NOT EXISTS (SELECT NAME FROM sys.columns WHERE OBJECT_ID = " & vbCrLf & _
                       "								(SELECT OBJECT_ID FROM sys.tables WHERE name = 'TB_TIPO_CONCILIACAO') " & vbCrLf & _
                       "								 AND NAME = 'DSC_SUBTIPO_CONCILIACAO') " & vbCrLf & _
                       "   BEGIN " & vbCrLf & _
                       "			ALTER TABLE TB_TIPO_CONCILIACAO " & vbCrLf & _
                       "				ADD DSC_SUBTIPO_CONCILIACAO varchar(100) NOT NULL " & vbCrLf & _
                       "   END " & vbCrLf & _
                       "END " & vbCrLf

            ' Unlike the other keys in this class, this one names COD_TIPO_CONCILIACAO ASC and
            ' gives a WITH list of index options. These values match SQL Server's defaults.
            ' IGNORE_DUP_KEY = OFF means an insert with an existing code fails with an error
            ' rather than being silently dropped.
            _Retorno = _Retorno & "IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_TIPO_CONCILIACAO_PK') " & vbCrLf & _
                                  "BEGIN " & vbCrLf & _
                                  "	   ALTER TABLE TB_TIPO_CONCILIACAO " & vbCrLf & _
                                  "     	 ADD CONSTRAINT TB_TIPO_CONCILIACAO_PK PRIMARY KEY (COD_TIPO_CONCILIACAO ASC) " & vbCrLf & _
                                  "	 WITH (PAD_INDEX  = OFF, STATISTICS_NORECOMPUTE  = OFF,  " & vbCrLf & _
                                  "		   IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS  = ON, ALLOW_PAGE_LOCKS  = ON) " & vbCrLf & _
                                  "END " & vbCrLf

        Catch ex As Exception

            ' Same fallback as the other wrapped builders: an empty string in place of partial
            ' text.
            _Retorno = String.Empty

        End Try

        Return _Retorno

    End Function


    ''' <summary>
    ''' Returns the script for TB_TIPO_CONFIGURACAO, whose code is a VARCHAR(2) string rather than a
    ''' number. The script has no ELSE branch, so when the table already exists nothing checks or
    ''' adds its columns; on later runs only the key step can change anything. There is no Try/Catch
    ''' either, so an exception while building the string reaches the caller instead of becoming
    ''' String.Empty.
    ''' </summary>
    Private Shared Function Tipo_Configuracao() As String

        Dim _Retorno As String

        _Retorno = " IF NOT EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_TIPO_CONFIGURACAO') " & vbCrLf & _
                   " BEGIN " & vbCrLf & _
                   " 	CREATE TABLE TB_TIPO_CONFIGURACAO( " & vbCrLf & _
                   " 				COD_TIPO_CONFIGURACAO VARCHAR(2) NOT NULL, " & vbCrLf & _
                   " 				DSC_TIPO_CONFIGURACAO VARCHAR(100) NOT NULL, " & vbCrLf & _
                   " 				DTA_ULT_ALTERACAO DATETIME) " & vbCrLf & _
                   " END " & vbCrLf

        ' Runs whether or not the table was just created. On a fresh database it makes
        ' COD_TIPO_CONFIGURACAO the key, so two rows cannot share the same two-character code.
        _Retorno = _Retorno & " IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_TIPO_CONFIGURACAO_PK') " & vbCrLf & _
                              " BEGIN " & vbCrLf & _
                              " 	ALTER TABLE TB_TIPO_CONFIGURACAO " & vbCrLf & _
                              " 		ADD CONSTRAINT TB_TIPO_CONFIGURACAO_PK PRIMARY KEY (COD_TIPO_CONFIGURACAO) " & vbCrLf & _
                              " END " & vbCrLf

        Return _Retorno

    End Function


    ''' <summary>
    ''' Returns the script for TB_TIPO_CONTATO using the same create, complete, then key pattern as
    ''' Tipo_Cliente, but with smaller columns. decimal(2,0) allows codes from -99 to 99, and the
    ''' description is limited to varchar(20), so a 21-character description does not fit.
    ''' </summary>
    Private Shared Function Tipo_Contato() As String

        Dim _Retorno As String

        Try

            ' The three column probes run in order, and each adds at most one column.
            ' DTA_ULT_ALTERACAO is added without NOT NULL, so it can stay empty for rows that
            ' already exist.
            _Retorno = " IF NOT EXISTS (SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_TIPO_CONTATO')   " & vbCrLf & _
                       "BEGIN  " & vbCrLf & _
                       "CREATE TABLE TB_TIPO_CONTATO (  " & vbCrLf & _
                       "			 COD_TIPO_CONTATO decimal(2,0) not null,  " & vbCrLf & _
                       "			 DSC_TIPO_CONTATO varchar(20) not null, " & vbCrLf & _
                       "         DTA_ULT_ALTERACAO DATETIME )   " & vbCrLf & _
                       "  " & vbCrLf & _
                       "END  " & vbCrLf & _
                       "ELSE  " & vbCrLf & _
                       "BEGIN  " & vbCrLf & _
                       "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS   " & vbCrLf & _
                       "					WHERE OBJECT_ID =   " & vbCrLf & _
                       "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TIPO_CONTATO') AND   " & vbCrLf & _
                       " 						  NAME = 'COD_TIPO_CONTATO')  " & vbCrLf & _
                       "        BEGIN  " & vbCrLf & _
                       "			ALTER TABLE TB_TIPO_CONTATO  " & vbCrLf & _
                       "				ADD COD_TIPO_CONTATO decimal(2,0) not null  " & vbCrLf & _
                       "  " & vbCrLf & _
                       "        END  " & vbCrLf & _
                       "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf & _
                       "					WHERE OBJECT_ID =   " & vbCrLf & _
                       "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TIPO_CONTATO') AND  " & vbCrLf & _
                       "						  NAME = 'DSC_TIPO_CONTATO')  " & vbCrLf & _
                       "        BEGIN  " & vbCrLf & _
                       "			ALTER TABLE TB_TIPO_CONTATO  " & vbCrLf & _
                       "				ADD  DSC_TIPO_CONTATO varchar(20) not null  " & vbCrLf & _
                       "  " & vbCrLf & _
                       "        END  " & vbCrLf & _
                       "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf & _
                       "					WHERE OBJECT_ID =   " & vbCrLf & _
                       "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TIPO_CONTATO') AND  " & vbCrLf & _
                       "						  NAME = 'DTA_ULT_ALTERACAO')  " & vbCrLf & _
                       "        BEGIN  " & vbCrLf & _
                       "			ALTER TABLE TB_TIPO_CONTATO  " & vbCrLf & _
                       "				ADD  DTA_ULT_ALTERACAO DATETIME  " & vbCrLf & _
                       "  " & vbCrLf & _
                       "        END  " & vbCrLf & _
                       "END  " & vbCrLf

            ' Puts the key on COD_TIPO_CONTATO. The block is skipped whenever any object named
            ' TB_TIPO_CONTATO_PK exists, because the lookup is by name alone.
            _Retorno = _Retorno & " IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_TIPO_CONTATO_PK') " & vbCrLf & _
                                  " BEGIN " & vbCrLf & _
                                  "    ALTER TABLE TB_TIPO_CONTATO  " & vbCrLf & _
                                  "	         ADD CONSTRAINT TB_TIPO_CONTATO_PK PRIMARY KEY (COD_TIPO_CONTATO)  " & vbCrLf & _
                                  " END " & vbCrLf

        Catch ex As Exception

            ' Returns an empty script rather than a partial one if building fails.
            _Retorno = String.Empty

        End Try

        Return _Retorno


    End Function

    ''' <summary>
    ''' Returns the script for TB_TIPO_CUPOM, which has a VARCHAR(3) code, a VARCHAR(50) description
    ''' and a nullable last-change datetime. Unlike the other builders it appends no primary key
    ''' step, so the script only creates the table or adds missing columns. It also has no
    ''' Try/Catch, so exceptions propagate.
    ''' </summary>
    Private Shared Function Tipo_Cupom() As String

        Dim _Retorno As String


        ' Each probe here tests NAME before OBJECT_ID. AND does not depend on order, so the result
        ' is the same as in the other builders. The ELSE branch adds the code and description as
        ' NOT NULL and DTA_ULT_ALTERACAO as nullable, matching the CREATE definition.
        _Retorno = " IF NOT EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_TIPO_CUPOM') " & vbCrLf & _
                   " BEGIN " & vbCrLf & _
                   "		CREATE TABLE TB_TIPO_CUPOM( " & vbCrLf & _
                   "					 COD_TIPO_CUPOM VARCHAR(3) NOT NULL, " & vbCrLf & _
                   "					 DSC_TIPO_CUPOM VARCHAR(50) NOT NULL, " & vbCrLf & _
                   "					 DTA_ULT_ALTERACAO DATETIME) " & vbCrLf & _
                   " END " & vbCrLf & _
                   " ELSE " & vbCrLf & _
                   " BEGIN " & vbCrLf & _
                   "		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_TIPO_CUPOM' AND " & vbCrLf & _
                   "					  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TIPO_CUPOM')) " & vbCrLf & _
                   "		BEGIN " & vbCrLf & _
                   "				ALTER TABLE TB_TIPO_CUPOM " & vbCrLf & _
                   "					ADD COD_TIPO_CUPOM VARCHAR(3) NOT NULL " & vbCrLf & _
                   "		END " & vbCrLf & _
                   "		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DSC_TIPO_CUPOM' AND " & vbCrLf & _
                   "					  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TIPO_CUPOM')) " & vbCrLf & _
                   "		BEGIN " & vbCrLf & _
                   "				ALTER TABLE TB_TIPO_CUPOM " & vbCrLf & _
                   "					ADD DSC_TIPO_CUPOM VARCHAR (50) NOT NULL " & vbCrLf & _
                   "		END " & vbCrLf & _
                   "		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DTA_ULT_ALTERACAO' AND " & vbCrLf & _
                   "					  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TIPO_CUPOM')) " & vbCrLf & _
                   "		BEGIN " & vbCrLf & _
                   "				ALTER TABLE TB_TIPO_CUPOM " & vbCrLf & _
                   "					ADD DTA_ULT_ALTERACAO DATETIME " & vbCrLf & _
                   "		END " & vbCrLf & _
                   " END " & vbCrLf

        ' The result is only the table section; nothing is appended after it.
        Return _Retorno


    End Function

    ''' <summary>
    ''' Returns the script for TB_TIPO_DELETADO. Its code is a single character (VARCHAR(1)), and
    ''' its description, unlike those of the other tables here, is nullable in both the CREATE
    ''' statement and the ALTER branch.
    ''' </summary>
    Private Shared Function Tipo_Deletado() As String


        Dim _Retorno As String

        Try

            ' The blank lines inside this SQL are only whitespace and do not change the batch.
            ' When the table exists without COD_TIPO_DELETADO, the first probe adds that column
            ' before the key step below refers to it.
            _Retorno = " IF NOT EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_TIPO_DELETADO') " & vbCrLf & _
                       " BEGIN " & vbCrLf & _
                       "		CREATE TABLE TB_TIPO_DELETADO( " & vbCrLf & _
                       "					 COD_TIPO_DELETADO VARCHAR(1) NOT NULL, " & vbCrLf & _
                       "					 DSC_TIPO_DELETADO VARCHAR(50), " & vbCrLf & _
                       "					 DTA_ULT_ALTERACAO DATETIME) " & vbCrLf & _
                       " END " & vbCrLf & _
                       " ELSE " & vbCrLf & _
                       " BEGIN " & vbCrLf & _
                       "		 " & vbCrLf & _
                       "		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE name = 'COD_TIPO_DELETADO' AND " & vbCrLf & _
                       "							OBJECT_ID = (SELECT OBJECT_ID FROM SYS.tables WHERE name = 'TB_TIPO_DELETADO')) " & vbCrLf & _
                       "		BEGIN " & vbCrLf & _
                       "				ALTER TABLE TB_TIPO_DELETADO " & vbCrLf & _
                       "					ADD COD_TIPO_DELETADO VARCHAR(1) NOT NULL " & vbCrLf & _
                       "				 " & vbCrLf & _
                       "		END " & vbCrLf & _
                       "" & vbCrLf & _
                       "		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE name = 'DSC_TIPO_DELETADO' AND " & vbCrLf & _
                       "							OBJECT_ID = (SELECT OBJECT_ID FROM SYS.tables WHERE name = 'TB_TIPO_DELETADO')) " & vbCrLf & _
                       "		BEGIN " & vbCrLf & _
                       "				ALTER TABLE TB_TIPO_DELETADO " & vbCrLf & _
                       "					ADD DSC_TIPO_DELETADO VARCHAR(50) " & vbCrLf & _
                       "		END " & vbCrLf & _
                       "" & vbCrLf & _
                       "		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE name = 'DTA_ULT_ALTERACAO' AND " & vbCrLf & _
                       "							OBJECT_ID = (SELECT OBJECT_ID FROM SYS.tables WHERE name = 'TB_TIPO_DELETADO')) " & vbCrLf & _
                       "		BEGIN " & vbCrLf & _
                       "				ALTER TABLE TB_TIPO_DELETADO " & vbCrLf & _
                       "					ADD DTA_ULT_ALTERACAO DATETIME " & vbCrLf & _
                       "		END " & vbCrLf & _
                       "" & vbCrLf & _
                       " END " & vbCrLf

            ' Puts the key on the one-character code, so once the constraint exists each code
            ' value can appear in at most one row.
            _Retorno = _Retorno & " IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_TIPO_DELETADO_PK') " & vbCrLf & _
                                  " BEGIN " & vbCrLf & _
                                  "		ALTER TABLE TB_TIPO_DELETADO " & vbCrLf & _
                                  "			ADD CONSTRAINT TB_TIPO_DELETADO_PK PRIMARY KEY (COD_TIPO_DELETADO) " & vbCrLf & _
                                  " END " & vbCrLf

        Catch ex As Exception

            ' Falls back to an empty string, as the other wrapped builders do.
            _Retorno = String.Empty

        End Try

        Return _Retorno

    End Function

    ''' <summary>
    ''' Returns the script for TB_TIPO_DESCONTO, with the same shape and sizes as Tipo_Cliente: a
    ''' decimal(3,0) code (-999 to 999), a varchar(40) description and a nullable last-change
    ''' datetime.
    ''' </summary>
    Private Shared Function Tipo_Desconto() As String

        Dim _Retorno As String

        Try

            ' In the CREATE statement, DTA_ULT_ALTERACAO sits on the same text line as
            ' DSC_TIPO_DESCONTO. T-SQL ignores line layout, so the table still gets three separate
            ' columns.
            _Retorno = " IF NOT EXISTS (SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_TIPO_DESCONTO')   " & vbCrLf & _
                       "BEGIN  " & vbCrLf & _
                       "CREATE TABLE  TB_TIPO_DESCONTO (   " & vbCrLf & _
                       "			  COD_TIPO_DESCONTO decimal(3,0) not null,  " & vbCrLf & _
                       "			  DSC_TIPO_DESCONTO varchar(40) not null,          DTA_ULT_ALTERACAO DATETIME)    " & vbCrLf & _
                       "  " & vbCrLf & _
                       "END  " & vbCrLf & _
                       "ELSE  " & vbCrLf & _
                       "BEGIN  " & vbCrLf & _
                       "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS   " & vbCrLf & _
                       "					WHERE OBJECT_ID =   " & vbCrLf & _
                       "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TIPO_DESCONTO') AND   " & vbCrLf & _
                       "						  NAME = 'COD_TIPO_DESCONTO')  " & vbCrLf & _
                       "        BEGIN  " & vbCrLf & _
                       "			ALTER TABLE TB_TIPO_DESCONTO  " & vbCrLf & _
                       "				ADD  COD_TIPO_DESCONTO decimal(3,0) not null  " & vbCrLf & _
                       "  " & vbCrLf & _
                       "        END  " & vbCrLf & _
                       "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf & _
                       "					WHERE OBJECT_ID =   " & vbCrLf & _
                       "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TIPO_DESCONTO') AND  " & vbCrLf & _
                       "						  NAME = 'DSC_TIPO_DESCONTO')  " & vbCrLf & _
                       "        BEGIN  " & vbCrLf & _
                       "			ALTER TABLE TB_TIPO_DESCONTO  " & vbCrLf & _
                       "				ADD  DSC_TIPO_DESCONTO varchar(40) not null  " & vbCrLf & _
                       "  " & vbCrLf & _
                       "        END  " & vbCrLf & _
                       "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf & _
                       "					WHERE OBJECT_ID =   " & vbCrLf & _
                       "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TIPO_DESCONTO') AND  " & vbCrLf & _
                       "						  NAME = 'DTA_ULT_ALTERACAO')  " & vbCrLf & _
                       "        BEGIN  " & vbCrLf & _
                       "			ALTER TABLE TB_TIPO_DESCONTO  " & vbCrLf & _
                       "				ADD  DTA_ULT_ALTERACAO DATETIME  " & vbCrLf & _
                       "  " & vbCrLf & _
                       "        END  " & vbCrLf & _
                       "END  " & vbCrLf

            ' Adds TB_TIPO_DESCONTO_PK on COD_TIPO_DESCONTO after the column section, which has by
            ' then either created that column or confirmed that it exists.
            _Retorno = _Retorno & " IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_TIPO_DESCONTO_PK') " & vbCrLf & _
                                  " BEGIN " & vbCrLf & _
                                  "      ALTER TABLE TB_TIPO_DESCONTO  " & vbCrLf & _
                                  "	      ADD CONSTRAINT TB_TIPO_DESCONTO_PK PRIMARY KEY (COD_TIPO_DESCONTO)  " & vbCrLf & _
                                  " END " & vbCrLf

        Catch ex As Exception

            ' An exception while building yields an empty string instead of the partial script.
            _Retorno = String.Empty

        End Try

        Return _Retorno


    End Function

    ''' <summary>
    ''' Returns the script for TB_TIPO_DOCUMENTO, whose code is a string of up to five characters
    ''' (varchar(5)) rather than a number, with a varchar(25) description and a nullable last-change
    ''' datetime.
    ''' </summary>
    Private Shared Function Tipo_Documento() As String

        Dim _Retorno As String

        Try

            ' Only the ELSE branch alters an existing table. After a CREATE, none of the column
            ' probes run, because the new table already has all three columns.
            _Retorno = " IF NOT EXISTS (SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_TIPO_DOCUMENTO')   " & vbCrLf & _
                       "BEGIN  " & vbCrLf & _
                       "CREATE TABLE TB_TIPO_DOCUMENTO (   " & vbCrLf & _
                       "			 COD_TIPO_DOCUMENTO varchar(5) not null,  " & vbCrLf & _
                       "			 DSC_TIPO_DOCUMENTO varchar(25) not null, " & vbCrLf & _
                       "          DTA_ULT_ALTERACAO DATETIME )    " & vbCrLf & _
                       "  " & vbCrLf & _
                       "END  " & vbCrLf & _
                       "ELSE  " & vbCrLf & _
                       "BEGIN  " & vbCrLf & _
                       "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS   " & vbCrLf & _
                       "					WHERE OBJECT_ID =   " & vbCrLf & _
                       "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TIPO_DOCUMENTO') AND   " & vbCrLf & _
                       "						  NAME = 'COD_TIPO_DOCUMENTO')  " & vbCrLf & _
                       "        BEGIN  " & vbCrLf & _
                       "			ALTER TABLE TB_TIPO_DOCUMENTO  " & vbCrLf & _
                       "				ADD  COD_TIPO_DOCUMENTO varchar(5) not null  " & vbCrLf & _
                       "  " & vbCrLf & _
                       "        END  " & vbCrLf & _
                       "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf & _
                       "					WHERE OBJECT_ID =   " & vbCrLf & _
                       "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TIPO_DOCUMENTO') AND  " & vbCrLf & _
                       "						  NAME = 'DSC_TIPO_DOCUMENTO')  " & vbCrLf & _
                       "        BEGIN  " & vbCrLf & _
                       "			ALTER TABLE TB_TIPO_DOCUMENTO  " & vbCrLf & _
                       "				ADD  DSC_TIPO_DOCUMENTO varchar(25) not null  " & vbCrLf & _
                       "  " & vbCrLf & _
                       "        END  " & vbCrLf & _
                       "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf & _
                       "					WHERE OBJECT_ID =   " & vbCrLf & _
                       "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TIPO_DOCUMENTO') AND  " & vbCrLf & _
                       "						  NAME = 'DTA_ULT_ALTERACAO')  " & vbCrLf & _
                       "        BEGIN  " & vbCrLf & _
                       "			ALTER TABLE TB_TIPO_DOCUMENTO  " & vbCrLf & _
                       "				ADD  DTA_ULT_ALTERACAO DATETIME  " & vbCrLf & _
                       "  " & vbCrLf & _
                       "        END  " & vbCrLf & _
                       "END  " & vbCrLf

            ' Puts the key on the five-character code; the name check in SYS.OBJECTS makes this
            ' step run only once.
            _Retorno = _Retorno & " IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_TIPO_DOCUMENTO_PK') " & vbCrLf & _
                                  " BEGIN " & vbCrLf & _
                                  "     ALTER TABLE TB_TIPO_DOCUMENTO  " & vbCrLf & _
                                  "	         ADD CONSTRAINT TB_TIPO_DOCUMENTO_PK PRIMARY KEY (COD_TIPO_DOCUMENTO)  " & vbCrLf & _
                                  " END " & vbCrLf

        Catch ex As Exception

            ' Returns an empty string instead of partial text when building fails.
            _Retorno = String.Empty

        End Try

        Return _Retorno

    End Function

    ''' <summary>
    ''' Returns the script for TB_TIPO_ENDERECO, which has a decimal(2,0) code (-99 to 99), a
    ''' varchar(40) description and a nullable last-change datetime, built the same way as
    ''' Tipo_Contato.
    ''' </summary>
    Private Shared Function Tipo_Endereco() As String

        Dim _Retorno As String

        Try

            ' Several closing keywords are written as End in mixed case. T-SQL keywords are
            ' case-insensitive, so they close their BEGIN blocks exactly as END does.
            _Retorno = " IF NOT EXISTS (SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_TIPO_ENDERECO')   " & vbCrLf & _
                       "BEGIN  " & vbCrLf & _
                       "CREATE TABLE TB_TIPO_ENDERECO (   " & vbCrLf & _
                       "			 COD_TIPO_ENDERECO decimal(2,0) not null,  " & vbCrLf & _
                       "			 DSC_TIPO_ENDERECO varchar(40) not null, " & vbCrLf & _
                       "        DTA_ULT_ALTERACAO DATETIME )   " & vbCrLf & _
                       "  " & vbCrLf & _
                       "END  " & vbCrLf & _
                       "ELSE  " & vbCrLf & _
                       "BEGIN  " & vbCrLf & _
                       "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS   " & vbCrLf & _
                       "					WHERE OBJECT_ID =   " & vbCrLf & _
                       "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TIPO_ENDERECO') AND  " & vbCrLf & _
                       "						  NAME = 'COD_TIPO_ENDERECO')  " & vbCrLf & _
                       "        BEGIN  " & vbCrLf & _
                       "			ALTER TABLE TB_TIPO_ENDERECO  " & vbCrLf & _
                       "				ADD  COD_TIPO_ENDERECO decimal(2,0) not null  " & vbCrLf & _
                       "  " & vbCrLf & _
                       "        End  " & vbCrLf & _
                       "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS   " & vbCrLf & _
                       "					WHERE OBJECT_ID =   " & vbCrLf & _
                       "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TIPO_ENDERECO') AND  " & vbCrLf & _
                       "						  NAME = 'DSC_TIPO_ENDERECO')  " & vbCrLf & _
                       "        BEGIN  " & vbCrLf & _
                       "			ALTER TABLE TB_TIPO_ENDERECO  " & vbCrLf & _
                       "				ADD  DSC_TIPO_ENDERECO varchar(40) not null  " & vbCrLf & _
                       "  " & vbCrLf & _
                       "        End  " & vbCrLf & _
                       "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS   " & vbCrLf & _
                       "					WHERE OBJECT_ID =   " & vbCrLf & _
                       "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TIPO_ENDERECO') AND  " & vbCrLf & _
                       "						  NAME = 'DTA_ULT_ALTERACAO')  " & vbCrLf & _
                       "        BEGIN  " & vbCrLf & _
                       "			ALTER TABLE TB_TIPO_ENDERECO  " & vbCrLf & _
                       "				ADD  DTA_ULT_ALTERACAO DATETIME  " & vbCrLf & _
                       "  " & vbCrLf & _
                       "        End  " & vbCrLf & _
                       "End  " & vbCrLf

            ' Adds the key on COD_TIPO_ENDERECO only when no object with this constraint name
            ' exists yet.
            _Retorno = _Retorno & " IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_TIPO_ENDERECO_PK') " & vbCrLf & _
                                  " BEGIN " & vbCrLf & _
                                  "      ALTER TABLE TB_TIPO_ENDERECO  " & vbCrLf & _
                                  "	      ADD CONSTRAINT TB_TIPO_ENDERECO_PK PRIMARY KEY (COD_TIPO_ENDERECO)  " & vbCrLf & _
                                  " END " & vbCrLf

        Catch ex As Exception

            ' An exception while building gives an empty script rather than a partial one.
            _Retorno = String.Empty

        End Try

        Return _Retorno


    End Function

    ''' <summary>
    ''' Returns the script for TB_TIPO_FABRICANTE, keyed by a fixed-length CHAR(1) code, with a
    ''' VARCHAR(40) description. Its DTA_ULT_ALTERACAO column is declared NULL explicitly, both in
    ''' the CREATE statement and in the ALTER branch.
    ''' </summary>
    Private Shared Function Tipo_Fabricante() As String

        Dim _Retorno As String

        Try

            ' Some column lines end with a comma directly before vbCrLf; the line break still
            ' separates the tokens, so the CREATE statement parses the same way.
            _Retorno = "IF NOT EXISTS (SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_TIPO_FABRICANTE') " & vbCrLf & _
                       "BEGIN " & vbCrLf & _
                       "CREATE TABLE TB_TIPO_FABRICANTE( " & vbCrLf & _
                       "			 COD_TIPO_FABRICANTE CHAR(1) NOT NULL," & vbCrLf & _
                       "			 DSC_TIPO_FABRICANTE VARCHAR(40) NOT NULL," & vbCrLf & _
                       "			 DTA_ULT_ALTERACAO DATETIME NULL) " & vbCrLf & _
                       " " & vbCrLf & _
                       "END " & vbCrLf & _
                       "ELSE " & vbCrLf & _
                       "BEGIN " & vbCrLf & _
                       " " & vbCrLf & _
                       "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf & _
                       "					WHERE OBJECT_ID =   " & vbCrLf & _
                       "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TIPO_FABRICANTE') AND " & vbCrLf & _
                       "						  NAME = 'COD_TIPO_FABRICANTE') " & vbCrLf & _
                       "		BEGIN   " & vbCrLf & _
                       "			ALTER TABLE  TB_TIPO_FABRICANTE " & vbCrLf & _
                       "				ADD  COD_TIPO_FABRICANTE CHAR(1) NOT NULL " & vbCrLf & _
                       " " & vbCrLf & _
                       "		END   " & vbCrLf & _
                       "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf & _
                       "					WHERE OBJECT_ID =   " & vbCrLf & _
                       "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TIPO_FABRICANTE') AND " & vbCrLf & _
                       "						  NAME = 'DSC_TIPO_FABRICANTE') " & vbCrLf & _
                       "		BEGIN   " & vbCrLf & _
                       "			ALTER TABLE  TB_TIPO_FABRICANTE " & vbCrLf & _
                       "				ADD  DSC_TIPO_FABRICANTE VARCHAR(40) NOT NULL " & vbCrLf & _
                       " " & vbCrLf & _
                       "		END   " & vbCrLf & _
                       "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf & _
                       "					WHERE OBJECT_ID =   " & vbCrLf & _
                       "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TIPO_FABRICANTE') AND " & vbCrLf & _
                       "						  NAME = 'DTA_ULT_ALTERACAO') " & vbCrLf & _
                       "		BEGIN   " & vbCrLf & _
                       "			ALTER TABLE  TB_TIPO_FABRICANTE " & vbCrLf & _
                       "				ADD  DTA_ULT_ALTERACAO DATETIME NULL " & vbCrLf & _
                       " " & vbCrLf & _
                       "		END   " & vbCrLf & _
                       " " & vbCrLf & _
                       "END " & vbCrLf
            ' Puts the key on COD_TIPO_FABRICANTE, so once the constraint exists each
            ' one-character code can appear in at most one row.
            _Retorno = _Retorno & " IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_TIPO_FABRICANTE_PK') " & vbCrLf & _
                                  " BEGIN " & vbCrLf & _
                                  "    ALTER TABLE TB_TIPO_FABRICANTE " & vbCrLf & _
                                  "		      ADD CONSTRAINT TB_TIPO_FABRICANTE_PK PRIMARY KEY (COD_TIPO_FABRICANTE)  " & vbCrLf & _
                                  " END " & vbCrLf

        Catch ex As Exception

            ' Falls back to an empty string, as the other wrapped builders do.
            _Retorno = String.Empty

        End Try

        Return _Retorno


    End Function

End Class
