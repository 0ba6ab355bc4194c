' Builds SQL Server scripts, one shared function per table, and each returns T-SQL text that
' brings a table to its expected shape without running it. Every script creates the table when
' sys.tables lacks it, and otherwise adds each column that sys.columns shows missing. Most scripts
' then add a named primary key unless sys.objects already has an object of that name. Each step
' sits behind an existence test, so rerunning a script after it has been applied changes nothing.
' All but the TB_IXROVEL function turn any exception into String.Empty, and only the TB_REDUCAO
' script reads outside state, the company row in Publicas.drEmpresa.
Partial Public Class Script

    ''' <summary>
    ''' Returns the script for TB_RAMO, keyed on the two-character COD_RAMO. It takes no input, so
    ''' the text is identical on every call.
    ''' </summary>
    Private Shared Function Ramo() As String
        Dim Comando As String

        ' Only the string building sits inside this Try. Nothing here executes the SQL, so
        ' database errors surface wherever the caller runs the returned text.
        Try

            ' The IF/ELSE makes creation and upgrade exclusive: a new table gets all three columns
            ' from CREATE, while an existing one gets only the columns it lacks. Each check
            ' matches sys.columns by name and by the OBJECT_ID of TB_RAMO, so a COD_RAMO column in
            ' another table does not count as present. The leading space and the vbCrLf after each
            ' fragment keep words from running together, here and when the key block is appended.
            Comando = " " &
                      "IF NOT EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_RAMO') " & vbCrLf &
                      " BEGIN " & vbCrLf &
                      " 		CREATE TABLE TB_RAMO( " & vbCrLf &
                      " 					 COD_RAMO VARCHAR(2) NOT NULL, " & vbCrLf &
                      " 					 DSC_RAMO VARCHAR(50) NOT NULL, " & vbCrLf &
                      " 					 DTA_ULT_ALTERACAO DATETIME) " & vbCrLf &
                      " END " & vbCrLf &
                      " ELSE " & vbCrLf &
                      " BEGIN " & vbCrLf &
                      " 		 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_RAMO' AND  " & vbCrLf &
                      " 						OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_RAMO')) " & vbCrLf &
                      " 		 BEGIN " & vbCrLf &
                      " 				ALTER TABLE TB_RAMO " & vbCrLf &
                      " 					ADD COD_RAMO VARCHAR(2) NOT NULL " & vbCrLf &
                      " 		 END " & vbCrLf &
                      " 		 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DSC_RAMO' AND  " & vbCrLf &
                      " 						OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_RAMO')) " & vbCrLf &
                      " 		 BEGIN " & vbCrLf &
                      " 				ALTER TABLE TB_RAMO " & vbCrLf &
                      " 					ADD DSC_RAMO VARCHAR(50) NOT NULL " & vbCrLf &
                      " 		 END " & vbCrLf &
                      " 		 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DTA_ULT_ALTERACAO' AND  " & vbCrLf &
                      " 						OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_RAMO')) " & vbCrLf &
                      " 		 BEGIN " & vbCrLf &
                      " 				ALTER TABLE TB_RAMO " & vbCrLf &
                      " 					ADD DTA_ULT_ALTERACAO DATETIME " & vbCrLf &
                      " 		 END " & vbCrLf &
                      " END " & vbCrLf

            ' The key block follows the table block instead of sitting inside the CREATE branch,
            ' so it also applies to a TB_RAMO that already existed without a key. It must come
            ' after the column checks, because COD_RAMO has to exist, and be NOT NULL, before
            ' PRIMARY KEY can use it. The test is by object name only, so once TB_RAMO_PK exists
            ' the block is skipped.
            Comando = Comando + " " &
                       "IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_RAMO_PK') " & vbCrLf &
                       " BEGIN " & vbCrLf &
                       " 		ALTER TABLE TB_RAMO " & vbCrLf &
                       " 			ADD CONSTRAINT TB_RAMO_PK PRIMARY KEY (COD_RAMO) " & vbCrLf &
                       " END " & vbCrLf


        Catch ex As Exception
            ' On any exception an empty string is returned instead of a partial script. An empty
            ' result therefore means the text could not be built.
            Comando = String.Empty
        End Try

        Return Comando

    End Function

    ''' <summary>
    ''' Returns the script for TB_RECEITUARIO, keyed on COD_RECEITUARIO. Apart from that key column,
    ''' every column here is nullable, including COD_LOJA and COD_USUARIO_SISTEMA.
    ''' </summary>
    Private Shared Function Receituario() As String
        Dim Comando As String

        Try

            ' Same create-or-upgrade shape as TB_RAMO, with five independent column checks run one
            ' after another. For example, a table missing only COD_LOJA and COD_USUARIO_SISTEMA
            ' receives exactly those two ADDs in a single run, and its three present columns are
            ' left untouched.
            Comando = " " &
                      "IF NOT EXISTS(SELECT NAME FROM sys.tables WHERE NAME = 'TB_RECEITUARIO') " & vbCrLf &
                      " BEGIN " & vbCrLf &
                      " 		CREATE TABLE TB_RECEITUARIO( " & vbCrLf &
                      " 				COD_RECEITUARIO VARCHAR(2) NOT NULL, " & vbCrLf &
                      " 				DSC_RECEITUARIO VARCHAR(50), " & vbCrLf &
                      " 				DTA_ULT_ALTERACAO DATETIME, " & vbCrLf &
                      " 				COD_LOJA VARCHAR(4), " & vbCrLf &
                      " 				COD_USUARIO_SISTEMA VARCHAR(5)) " & vbCrLf &
                      " END " & vbCrLf &
                      " ELSE " & vbCrLf &
                      " BEGIN " & vbCrLf &
                      " 		IF NOT EXISTS(SELECT NAME FROM sys.columns WHERE name = 'COD_RECEITUARIO' AND  " & vbCrLf &
                      " 								   OBJECT_ID = (SELECT OBJECT_ID FROM sys.tables  " & vbCrLf &
                      " 														WHERE NAME = 'TB_RECEITUARIO')) " & vbCrLf &
                      " 		BEGIN " & vbCrLf &
                      " 			  ALTER TABLE TB_RECEITUARIO " & vbCrLf &
                      " 				ADD COD_RECEITUARIO VARCHAR(2) NOT NULL " & vbCrLf &
                      " 		END " & vbCrLf &
                      " 		IF NOT EXISTS(SELECT NAME FROM sys.columns WHERE name = 'DSC_RECEITUARIO' AND  " & vbCrLf &
                      " 								   OBJECT_ID = (SELECT OBJECT_ID FROM sys.tables  " & vbCrLf &
                      " 														WHERE NAME = 'TB_RECEITUARIO')) " & vbCrLf &
                      " 		BEGIN " & vbCrLf &
                      " 			  ALTER TABLE TB_RECEITUARIO " & vbCrLf &
                      " 				ADD DSC_RECEITUARIO VARCHAR(50) " & vbCrLf &
                      " 		END " & vbCrLf &
                      " 		IF NOT EXISTS(SELECT NAME FROM sys.columns WHERE name = 'DTA_ULT_ALTERACAO' AND  " & vbCrLf &
                      " 								   OBJECT_ID = (SELECT OBJECT_ID FROM sys.tables  " & vbCrLf &
                      " 														WHERE NAME = 'TB_RECEITUARIO')) " & vbCrLf &
                      " 		BEGIN " & vbCrLf &
                      " 			  ALTER TABLE TB_RECEITUARIO " & vbCrLf &
                      " 				ADD DTA_ULT_ALTERACAO DATETIME " & vbCrLf &
                      " 		END " & vbCrLf &
                      " 		IF NOT EXISTS(SELECT NAME FROM sys.columns WHERE name = 'COD_LOJA' AND  " & vbCrLf &
                      " 								   OBJECT_ID = (SELECT OBJECT_ID FROM sys.tables  " & vbCrLf &
                      " 														WHERE NAME = 'TB_RECEITUARIO'))  " & vbCrLf &
                      " 		BEGIN " & vbCrLf &
                      " 			  ALTER TABLE TB_RECEITUARIO " & vbCrLf &
                      " 				ADD COD_LOJA VARCHAR(4) " & vbCrLf &
                      " 		END " & vbCrLf &
                      " 		IF NOT EXISTS(SELECT NAME FROM sys.columns WHERE name = 'COD_USUARIO_SISTEMA' AND  " & vbCrLf &
                      " 								   OBJECT_ID = (SELECT OBJECT_ID FROM sys.tables  " & vbCrLf &
                      " 														WHERE NAME = 'TB_RECEITUARIO')) " & vbCrLf &
                      " 		BEGIN " & vbCrLf &
                      " 			  ALTER TABLE TB_RECEITUARIO " & vbCrLf &
                      " 				ADD COD_USUARIO_SISTEMA VARCHAR(5) " & vbCrLf &
                      " 		END " & vbCrLf &
                      " END " & vbCrLf

            ' The single-column key on COD_RECEITUARIO, the only NOT NULL column, is appended
            ' after the column block so that the column exists before the constraint names it.
            Comando = Comando + " " &
                      "IF NOT EXISTS(SELECT NAME FROM sys.objects WHERE NAME = 'TB_RECEITUARIO_PK') " & vbCrLf &
                      " BEGIN " & vbCrLf &
                      " 		ALTER TABLE TB_RECEITUARIO " & vbCrLf &
                      " 			ADD CONSTRAINT TB_RECEITUARIO_PK PRIMARY KEY(COD_RECEITUARIO) " & vbCrLf &
                      " END " & vbCrLf

        Catch ex As Exception
            ' Same empty-string fallback as in Ramo.
            Comando = String.Empty
        End Try

        Return Comando

    End Function

    ''' <summary>
    ''' Returns the script for TB_REDUCAO, which holds rows per product, store and UF. It is the
    ''' only function here whose text can differ between calls, because the UF default comes from
    ''' the current company row.
    ''' </summary>
    Private Shared Function Reducao() As String
        Dim Comando As String
        ' Starts empty. Both branches of the If below overwrite it before it is spliced into the
        ' script.
        Dim Uf As New String(String.Empty.ToCharArray)
        Try

            ' The company UF is used only when Publicas.drEmpresa is set and its UF field is not
            ' empty. A DBNull UF converts to an empty string through ToString and so also takes
            ' the fallback. If the row has no UF column, Item throws and the Catch returns an
            ' empty script.
            If (Publicas.drEmpresa IsNot Nothing AndAlso Publicas.drEmpresa.Item("UF").ToString <> String.Empty) Then
                ' Single quotes are doubled because the value goes inside a T-SQL string literal.
                ' A UF of A'B becomes DEFAULT('A''B') rather than ending the literal early.
                Uf = Publicas.drEmpresa.Item("UF").ToString.Replace("'", "''")
            Else
                ' Fallback used when no usable company UF exists, so the DEFAULT clause always has
                ' a value; the script then reads DEFAULT('SP').
                Uf = "SP"
            End If

            ' UF is NOT NULL with the same spliced default in both the CREATE branch and the ALTER
            ' branch. In the ALTER branch the default lets SQL Server fill existing rows as the
            ' column is added, so with the fallback every existing row gets 'SP'. The default
            ' value is fixed when the script is built. A later change to the company UF does not
            ' alter a column that already exists, because the check then skips the ADD.
            Comando = " " &
                      "IF NOT EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_REDUCAO') " & vbCrLf &
                      " BEGIN " & vbCrLf &
                      " 		CREATE TABLE TB_REDUCAO( " & vbCrLf &
                      " 					 COD_PRODUTO VARCHAR(14) NOT NULL, " & vbCrLf &
                      " 					 COD_LOJA VARCHAR(10) NOT NULL, " & vbCrLf &
                      " 					 PER_REDUCAO DECIMAL(9,4), " & vbCrLf &
                      " 					 STS_REDUCAO VARCHAR(1), " & vbCrLf &
                      " 					 COD_SITUACAO VARCHAR(10), " & vbCrLf &
                      " 					 PER_TRIBUTACAO DECIMAL(9,4) , " & vbCrLf &
                      " 					 COD_TRIBUTACAO CHAR(1), " & vbCrLf &
                      "                 UF VARCHAR(2) NOT NULL DEFAULT('" & Uf & "'), " & vbCrLf &
                      "                 DTA_ULT_ALTERACAO DATETIME) " & vbCrLf &
                      " END " & vbCrLf &
                      " ELSE " & vbCrLf &
                      " BEGIN " & vbCrLf &
                      "  " & vbCrLf &
                      " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS  " & vbCrLf &
                      " 								  WHERE  " & vbCrLf &
                      " 								  NAME = 'COD_PRODUTO' AND  " & vbCrLf &
                      " 								  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_REDUCAO')) " & vbCrLf &
                      " 		BEGIN " & vbCrLf &
                      " 		 " & vbCrLf &
                      " 			ALTER TABLE TB_REDUCAO  " & vbCrLf &
                      " 				ADD COD_PRODUTO VARCHAR(14) NOT NULL " & vbCrLf &
                      "  " & vbCrLf &
                      " 		END " & vbCrLf &
                      " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS  " & vbCrLf &
                      " 								  WHERE  " & vbCrLf &
                      " 								  NAME = 'COD_LOJA' AND  " & vbCrLf &
                      " 								  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_REDUCAO')) " & vbCrLf &
                      " 		BEGIN " & vbCrLf &
                      " 		 " & vbCrLf &
                      " 			ALTER TABLE TB_REDUCAO  " & vbCrLf &
                      " 				ADD COD_LOJA VARCHAR(10) NOT NULL " & vbCrLf &
                      " 					  " & vbCrLf &
                      " 		END " & vbCrLf &
                      " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS  " & vbCrLf &
                      " 								  WHERE  " & vbCrLf &
                      " 								  NAME = 'PER_REDUCAO' AND  " & vbCrLf &
                      " 								  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_REDUCAO')) " & vbCrLf &
                      " 		BEGIN " & vbCrLf &
                      " 		 " & vbCrLf &
                      " 			ALTER TABLE TB_REDUCAO  " & vbCrLf &
                      " 				ADD PER_REDUCAO DECIMAL(9,4) " & vbCrLf &
                      " 					  " & vbCrLf &
                      " 		END " & vbCrLf &
                      " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS  " & vbCrLf &
                      " 								  WHERE  " & vbCrLf &
                      " 								  NAME = 'STS_REDUCAO' AND  " & vbCrLf &
                      " 								  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_REDUCAO')) " & vbCrLf &
                      " 		BEGIN " & vbCrLf &
                      " 		 " & vbCrLf &
                      " 			ALTER TABLE TB_REDUCAO  " & vbCrLf &
                      " 				ADD STS_REDUCAO VARCHAR(1) " & vbCrLf &
                      " 					  " & vbCrLf &
                      " 		END " & vbCrLf &
                      " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS  " & vbCrLf &
                      " 								  WHERE  " & vbCrLf &
                      " 								  NAME = 'COD_SITUACAO' AND  " & vbCrLf &
                      " 								  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_REDUCAO')) " & vbCrLf &
                      " 		BEGIN " & vbCrLf &
                      " 		 " & vbCrLf &
                      " 			ALTER TABLE TB_REDUCAO  " & vbCrLf &
                      " 				ADD COD_SITUACAO VARCHAR(10) " & vbCrLf &
                      " 					  " & vbCrLf &
                      " 		END " & vbCrLf &
                      " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS  " & vbCrLf &
                      " 								  WHERE  " & vbCrLf &
                      " 								  NAME = 'PER_TRIBUTACAO' AND  " & vbCrLf &
                      " 								  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_REDUCAO')) " & vbCrLf &
                      " 		BEGIN " & vbCrLf &
                      " 		 " & vbCrLf &
                      " 			ALTER TABLE TB_REDUCAO  " & vbCrLf &
                      " 				ADD PER_TRIBUTACAO DECIMAL(9,4) " & vbCrLf &
                      " 					  " & vbCrLf &
                      " 		END " & vbCrLf &
                      " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS  " & vbCrLf &
                      " 								  WHERE  " & vbCrLf &
                      " 								  NAME = 'COD_TRIBUTACAO' AND  " & vbCrLf &
                      " 								  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_REDUCAO')) " & vbCrLf &
                      " 		BEGIN " & vbCrLf &
                      " 		 " & vbCrLf &
                      " 			ALTER TABLE TB_REDUCAO  " & vbCrLf &
                      " 				ADD COD_TRIBUTACAO CHAR(1) " & vbCrLf &
                      " 		END " & vbCrLf &
                      " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS  " & vbCrLf &
                      " 								  WHERE  " & vbCrLf &
                      " 								  NAME = 'UF' AND  " & vbCrLf &
                      " 								  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_REDUCAO')) " & vbCrLf &
                      " 		BEGIN " & vbCrLf &
                      " 		 " & vbCrLf &
                      " 			ALTER TABLE TB_REDUCAO  " & vbCrLf &
                      " 				ADD UF VARCHAR(2) NOT NULL DEFAULT('" & Uf & "')" & vbCrLf &
                      " 		END " & vbCrLf &
                      " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS  " & vbCrLf &
                      " 								  WHERE  " & vbCrLf &
                      " 								  NAME = 'DTA_ULT_ALTERACAO' AND  " & vbCrLf &
                      " 								  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_REDUCAO')) " & vbCrLf &
                      " 		BEGIN " & vbCrLf &
                      " 		 " & vbCrLf &
                      " 			ALTER TABLE TB_REDUCAO  " & vbCrLf &
                      " 				ADD DTA_ULT_ALTERACAO DATETIME " & vbCrLf &
                      " 		END " & vbCrLf &
                      " END " & vbCrLf

            ' The key spans COD_PRODUTO, COD_LOJA and UF, so one product and store may appear once
            ' per UF. All three columns are NOT NULL, as PRIMARY KEY requires. The block comes
            ' after the column checks so that UF exists before the constraint names it.
            Comando = Comando + " " & _
                       "IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_REDUCAO_PK') " & vbCrLf & _
                       " BEGIN " & vbCrLf & _
                       " 		ALTER TABLE TB_REDUCAO " & vbCrLf & _
                       " 			ADD CONSTRAINT TB_REDUCAO_PK PRIMARY KEY (COD_PRODUTO, COD_LOJA, UF)  " & vbCrLf & _
                       " END " & vbCrLf

        Catch ex As Exception
            ' Also reached when reading drEmpresa fails, so an unusable company row yields an
            ' empty script rather than a partial one.
            Comando = String.Empty
        End Try

        Return Comando

    End Function

    ''' <summary>
    ''' Returns the script for TB_REGIME. Unlike the other tables here, no primary key block is
    ''' appended, so this script only ensures the table and its three columns.
    ''' </summary>
    Private Shared Function Regime() As String
        Dim Comando As String

        Try

            ' DSC_REGIME allows up to 100 characters, wider than the descriptions in the other
            ' tables here. The per-column checks otherwise follow the same pattern, filtering
            ' sys.columns by the table's OBJECT_ID.
            Comando = " " &
                      "IF NOT EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_REGIME')" & vbCrLf &
                      " BEGIN" & vbCrLf &
                      " 	 CREATE TABLE TB_REGIME(" & vbCrLf &
                      " 				  COD_REGIME VARCHAR(2) NOT NULL," & vbCrLf &
                      " 				  DSC_REGIME VARCHAR(100) NOT NULL," & vbCrLf &
                      " 				  DTA_ULT_ALTERACAO DATETIME)" & vbCrLf &
                      " 	" & vbCrLf &
                      " END" & vbCrLf &
                      " ELSE" & vbCrLf &
                      " BEGIN" & vbCrLf &
                      " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_REGIME' AND" & vbCrLf &
                      " 							OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_REGIME'))" & vbCrLf &
                      " 		BEGIN" & vbCrLf &
                      " 				ALTER TABLE TB_REGIME " & vbCrLf &
                      " 					ADD COD_REGIME VARCHAR(2) NOT NULL" & vbCrLf &
                      " 		END" & vbCrLf &
                      " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DSC_REGIME' AND" & vbCrLf &
                      " 							OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_REGIME'))" & vbCrLf &
                      " 		BEGIN" & vbCrLf &
                      " 				ALTER TABLE TB_REGIME " & vbCrLf &
                      " 					ADD DSC_REGIME VARCHAR(100) NOT NULL" & vbCrLf &
                      " 		END" & vbCrLf &
                      " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DTA_ULT_ALTERACAO' AND" & vbCrLf &
                      " 							OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_REGIME'))" & vbCrLf &
                      " 		BEGIN" & vbCrLf &
                      " 				ALTER TABLE TB_REGIME " & vbCrLf &
                      " 					ADD DTA_ULT_ALTERACAO DATETIME" & vbCrLf &
                      " 		END" & vbCrLf &
                      " END" & vbCrLf

        Catch ex As Exception
            ' Same empty-string fallback as the other functions.
            Comando = String.Empty
        End Try

        Return Comando

    End Function

    ''' <summary>
    ''' Returns the script for TB_SETOR, keyed on COD_SETOR.
    ''' </summary>
    Private Shared Function Setor() As String
        Dim Comando As String

        Try

            ' This script uses SELECT * and lowercase type names where the others use SELECT NAME
            ' and uppercase. T-SQL keywords and type names are case-insensitive and EXISTS ignores
            ' the select list, so the checks behave the same. For example, an existing TB_SETOR
            ' lacking only DSC_SETOR receives that single ADD.
            Comando = " " &
                      "IF NOT EXISTS (SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_SETOR')  " & vbCrLf &
                      "BEGIN " & vbCrLf &
                      "CREATE TABLE TB_SETOR (  " & vbCrLf &
                      "			 COD_SETOR varchar(2) not null, " & vbCrLf &
                      "			 DSC_SETOR varchar(40) not null, " & vbCrLf &
                      "          DTA_ULT_ALTERACAO DATETIME ) " & vbCrLf &
                      " " & vbCrLf &
                      "END " & vbCrLf &
                      "ELSE " & vbCrLf &
                      "BEGIN " & vbCrLf &
                      "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
                      "					WHERE OBJECT_ID =  " & vbCrLf &
                      "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_SETOR') AND  " & vbCrLf &
                      "						  NAME = 'COD_SETOR') " & vbCrLf &
                      "        BEGIN " & vbCrLf &
                      "			ALTER TABLE TB_SETOR " & vbCrLf &
                      "				ADD  COD_SETOR varchar(2) not null " & vbCrLf &
                      " " & vbCrLf &
                      "        END " & vbCrLf &
                      "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
                      "					WHERE OBJECT_ID =  " & vbCrLf &
                      "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_SETOR') AND  " & vbCrLf &
                      "						  NAME = 'DSC_SETOR') " & vbCrLf &
                      "        BEGIN " & vbCrLf &
                      "			ALTER TABLE TB_SETOR " & vbCrLf &
                      "				ADD  DSC_SETOR varchar(40) not null " & vbCrLf &
                      " " & vbCrLf &
                      "        END " & vbCrLf &
                      "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
                      "					WHERE OBJECT_ID =  " & vbCrLf &
                      "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_SETOR') AND  " & vbCrLf &
                      "						  NAME = 'DTA_ULT_ALTERACAO') " & vbCrLf &
                      "        BEGIN " & vbCrLf &
                      "			ALTER TABLE TB_SETOR " & vbCrLf &
                      "				ADD  DTA_ULT_ALTERACAO DATETIME " & vbCrLf &
                      " " & vbCrLf &
                      "        END " & vbCrLf &
                      "END " & vbCrLf

            ' The key on COD_SETOR is added after the column block, and it is skipped whenever an
            ' object named TB_SETOR_PK already exists.
            Comando = Comando + " " & _
                     "IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_SETOR_PK') " & vbCrLf & _
                     " BEGIN " & vbCrLf & _
                     "     ALTER TABLE TB_SETOR " & vbCrLf & _
                     "	      ADD CONSTRAINT TB_SETOR_PK PRIMARY KEY (COD_SETOR) " & vbCrLf & _
                     " END " & vbCrLf

        Catch ex As Exception
            ' Same empty-string fallback as the other functions.
            Comando = String.Empty
        End Try

        Return Comando

    End Function

    ''' <summary>
    ''' Returns the T-SQL for TB_IXROVEL. There is no Try here, so any exception reaches the caller
    ''' instead of becoming an empty string.
    ''' </summary>
    Private Shared Function IXROVEL() As String
        Dim Comando As String

        ' FLG_IXROVEL and DTA_SOLICITACAO are NOT NULL with defaults. When they are added to an
        ' existing table, current rows receive 'UP' and the current date and time, so those ALTERs
        ' also work on a table with rows.
        Comando = " " &
                  "IF NOT EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_IXROVEL') " & vbCrLf &
                  " BEGIN " & vbCrLf &
                  " 		CREATE TABLE TB_IXROVEL( " & vbCrLf &
                  " 					 COD_LOJA VARCHAR(4) NOT NULL, " & vbCrLf &
                  " 					 FLG_IXROVEL VARCHAR(2) DEFAULT ('UP') NOT NULL, " & vbCrLf &
                  " 					 DTA_SOLICITACAO DATETIME DEFAULT(GETDATE()) NOT NULL, " & vbCrLf &
                  " 					 DTA_INICIO DATETIME) " & vbCrLf &
                  " END " & vbCrLf &
                  " ELSE " & vbCrLf &
                  " BEGIN " & vbCrLf &
                  " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_LOJA' AND  " & vbCrLf &
                  " 							OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_IXROVEL')) " & vbCrLf &
                  " 		BEGIN " & vbCrLf &
                  " 				ALTER TABLE TB_IXROVEL " & vbCrLf &
                  " 					ADD COD_LOJA VARCHAR(4) NOT NULL " & vbCrLf &
                  " 		END " & vbCrLf &
                  " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'FLG_IXROVEL' AND  " & vbCrLf &
                  " 							OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_IXROVEL')) " & vbCrLf &
                  " 		BEGIN " & vbCrLf &
                  " 				ALTER TABLE TB_IXROVEL " & vbCrLf &
                  " 					ADD FLG_IXROVEL VARCHAR(2) DEFAULT ('UP') NOT NULL " & vbCrLf &
                  " 		END " & vbCrLf &
                  " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DTA_SOLICITACAO' AND  " & vbCrLf &
                  " 							OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_IXROVEL')) " & vbCrLf &
                  " 		BEGIN " & vbCrLf &
                  " 				ALTER TABLE TB_IXROVEL " & vbCrLf &
                  " 					ADD DTA_SOLICITACAO DATETIME DEFAULT(GETDATE()) NOT NULL " & vbCrLf &
                  " 		END " & vbCrLf &
                  " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DTA_INICIO' AND  " & vbCrLf &
                  " 							OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_IXROVEL')) " & vbCrLf &
                  " 		BEGIN " & vbCrLf &
                  " 				ALTER TABLE TB_IXROVEL " & vbCrLf &
                  " 					ADD DTA_INICIO DATETIME " & vbCrLf &
                  " 		END " & vbCrLf &
                  " END " & vbCrLf

        ' The key (COD_LOJA, FLG_IXROVEL) allows at most one row per store and flag value. A second
        ' insert for the same pair fails. With FLG_IXROVEL defaulted, two plain inserts for one store
        ' collide.
        Comando = Comando + " " & _
                  "IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_IXROVEL_PK') " & vbCrLf & _
                  " BEGIN " & vbCrLf & _
                  " 		ALTER TABLE TB_IXROVEL " & vbCrLf & _
                  " 			ADD CONSTRAINT TB_IXROVEL_PK PRIMARY KEY(COD_LOJA,FLG_IXROVEL) " & vbCrLf & _
                  " END " & vbCrLf

        ' The table block comes before the key block so that COD_LOJA and FLG_IXROVEL exist before
        ' PRIMARY KEY names them. The returned text is the same on every call.
        Return Comando

    End Function

    ''' <summary>
    ''' Returns the script for TB_SITUACAO, keyed on COD_SITUACAO. DSC_SITUACAO is declared NULL
    ''' explicitly, both on creation and when it is added.
    ''' </summary>
    Private Shared Function Situacao() As String
        Dim Comando As String

        Try

            ' Unlike the other functions, this text starts directly with IF instead of a leading
            ' space, and the table block ends with END followed by vbCrLf. The appended key block
            ' begins with a space, so the two parts still stay separate.
            Comando = "IF NOT EXISTS (SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_SITUACAO')  " & vbCrLf &
                      "BEGIN " & vbCrLf &
                      "CREATE TABLE TB_SITUACAO( " & vbCrLf &
                      "			 COD_SITUACAO VARCHAR(10) NOT NULL," & vbCrLf &
                      "			 DSC_SITUACAO VARCHAR(20) NULL," & vbCrLf &
                      "			 DTA_ULT_ALTERACAO DATETIME) " & vbCrLf &
                      " " & vbCrLf &
                      "END " & vbCrLf &
                      "ELSE " & vbCrLf &
                      "BEGIN " & vbCrLf &
                      " " & vbCrLf &
                      "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
                      "					WHERE OBJECT_ID =   " & vbCrLf &
                      "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_SITUACAO') AND " & vbCrLf &
                      "						  NAME = 'COD_SITUACAO') " & vbCrLf &
                      "		BEGIN   " & vbCrLf &
                      "			ALTER TABLE  TB_SITUACAO " & vbCrLf &
                      "				ADD  COD_SITUACAO VARCHAR(10) NOT NULL " & vbCrLf &
                      " " & vbCrLf &
                      "		END   " & vbCrLf &
                      "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
                      "					WHERE OBJECT_ID =   " & vbCrLf &
                      "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_SITUACAO') AND " & vbCrLf &
                      "						  NAME = 'DSC_SITUACAO') " & vbCrLf &
                      "		BEGIN   " & vbCrLf &
                      "			ALTER TABLE  TB_SITUACAO " & vbCrLf &
                      "				ADD  DSC_SITUACAO VARCHAR(20) NULL " & vbCrLf &
                      " " & vbCrLf &
                      "		END   " & vbCrLf &
                      "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
                      "					WHERE OBJECT_ID =   " & vbCrLf &
                      "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_SITUACAO') AND " & vbCrLf &
                      "						  NAME = 'DTA_ULT_ALTERACAO') " & vbCrLf &
                      "		BEGIN   " & vbCrLf &
                      "			ALTER TABLE  TB_SITUACAO " & vbCrLf &
                      "				ADD  DTA_ULT_ALTERACAO DATETIME " & vbCrLf &
                      " " & vbCrLf &
                      "		END   " & vbCrLf &
                      " " & vbCrLf &
                      "END" & vbCrLf

            ' The key on COD_SITUACAO is appended after the column checks, as in the other
            ' functions, and it is guarded by the constraint name.
            Comando = Comando + " " & _
                     "IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_SITUACAO_PK') " & vbCrLf & _
                     " BEGIN " & vbCrLf & _
                     "     ALTER TABLE TB_SITUACAO  " & vbCrLf & _
                     "	      ADD CONSTRAINT TB_SITUACAO_PK PRIMARY KEY (COD_SITUACAO)  " & vbCrLf & _
                     " END " & vbCrLf

        Catch ex As Exception
            ' Same empty-string fallback as the other functions.
            Comando = String.Empty
        End Try

        Return Comando

    End Function

End Class
