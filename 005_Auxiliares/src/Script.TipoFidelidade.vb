' Each function builds, but does not run, one T-SQL batch that creates or reconciles a single SQL
' Server lookup table, returning the batch as a string with vbCrLf between its lines. In every
' batch, an outer IF on sys.tables chooses between creating the whole table and, when the table
' already exists, adding each expected column that sys.columns lacks by name. After that block, a
' separate IF adds the primary key on the code column unless sys.objects already holds an object
' with the constraint's name. This ordering lets the key step run after either path, once the key
' column is known to exist. The functions share no state, and some of them wrap the building in
' Try/Catch and return String.Empty on an exception.
Partial Public Class Script

    ''' <summary>
    ''' Returns the batch for TB_TIPO_FIDELIDADE, whose two-character code and description of up to
    ''' 100 characters are both required. There is no Try here, so any exception while building
    ''' reaches the caller instead of turning into an empty string.
    ''' </summary>
    Private Shared Function Tipo_Fidelidade() As String

        Dim script As String

        ' On a database without the table, only CREATE TABLE runs. Otherwise, each column is added
        ' only if a column of that name is missing, so a second run of the batch changes nothing.
        ' Only names are compared, so a column that already exists with a different type or size
        ' is left as it is.
        script = " IF NOT EXISTS (SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_TIPO_FIDELIDADE')" & vbCrLf &
                 " BEGIN" & vbCrLf &
                 "		CREATE TABLE TB_TIPO_FIDELIDADE(" & vbCrLf &
                 "					  COD_TIPO_FIDELIDADE VARCHAR(2) NOT NULL," & vbCrLf &
                 "					  DSC_TIPO_FIDELIDADE VARCHAR(100) NOT NULL," & vbCrLf &
                 "					  DTA_ULT_ALTERACAO DATETIME)" & vbCrLf &
                 "					  " & vbCrLf &
                 " END" & vbCrLf &
                 " ELSE" & vbCrLf &
                 " BEGIN" & vbCrLf &
                 "		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_TIPO_FIDELIDADE' AND " & vbCrLf &
                 "							OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TIPO_FIDELIDADE'))" & vbCrLf &
                 "		BEGIN" & vbCrLf &
                 "				ALTER TABLE TB_TIPO_FIDELIDADE" & vbCrLf &
                 "					ADD COD_TIPO_FIDELIDADE VARCHAR(2) NOT NULL" & vbCrLf &
                 "		END" & vbCrLf &
                 "		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DSC_TIPO_FIDELIDADE' AND " & vbCrLf &
                 "							OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TIPO_FIDELIDADE'))" & vbCrLf &
                 "		BEGIN" & vbCrLf &
                 "				ALTER TABLE TB_TIPO_FIDELIDADE" & vbCrLf &
                 "					ADD DSC_TIPO_FIDELIDADE VARCHAR(100) NOT NULL" & vbCrLf &
                 "		END" & vbCrLf &
                 "		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DTA_ULT_ALTERACAO' AND " & vbCrLf &
                 "							OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TIPO_FIDELIDADE'))" & vbCrLf &
                 "		BEGIN" & vbCrLf &
                 "				ALTER TABLE TB_TIPO_FIDELIDADE" & vbCrLf &
                 "					ADD DTA_ULT_ALTERACAO DATETIME" & vbCrLf &
                 "		END" & vbCrLf &
                 " END" & vbCrLf

        ' This IF sits outside the IF/ELSE block, so it runs after both the create path and the
        ' patch path, when COD_TIPO_FIDELIDADE exists either way. If the table already holds two
        ' rows with the same code, ADD CONSTRAINT fails, because a primary key refuses duplicates.
        script += " IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_TIPO_FIDELIDADE_PK')" & vbCrLf &
                  " BEGIN" & vbCrLf &
                  "	     ALTER TABLE TB_TIPO_FIDELIDADE" & vbCrLf &
                  "		        ADD CONSTRAINT TB_TIPO_FIDELIDADE_PK PRIMARY KEY (COD_TIPO_FIDELIDADE)" & vbCrLf &
                  " END" & vbCrLf

        ' Nothing here executes the batch; the text is returned exactly as concatenated.
        Return script
    End Function

    ''' <summary>
    ''' Builds the batch for TB_TIPO_FRETE, where only the two-character code is required and the
    ''' description may be NULL. Like the fidelity batch, it has no Try, so exceptions propagate.
    ''' </summary>
    Private Shared Function Tipo_Frete() As String

        Dim script As String

        ' The batch is assembled in several += pieces, but they only parse as a whole: the IF
        ' opened here gets its ELSE from the next append, and its BEGIN is closed by a later one.
        script = "IF NOT EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_TIPO_FRETE')" & vbCrLf &
                 "BEGIN" & vbCrLf &
                 "		CREATE TABLE TB_TIPO_FRETE(" & vbCrLf &
                 "					 COD_TIPO_FRETE VARCHAR(2) NOT NULL," & vbCrLf &
                 "					 DSC_TIPO_FRETE VARCHAR(100)," & vbCrLf &
                 "					 DTA_ULT_ALTERACAO DATETIME)" & vbCrLf &
                 "END" & vbCrLf

        ' T-SQL pairs this ELSE with the IF only because it follows the create block's END
        ' directly. Any statement appended between the two pieces would leave the ELSE unmatched,
        ' and the whole batch would fail to parse.
        script += "ELSE" & vbCrLf &
                  "BEGIN" & vbCrLf

        ' The column checks run only in the ELSE branch, where the table is known to exist, so the
        ' inner lookup of its object id by name finds it. A column is then added only when
        ' sys.columns has no row with that name for that table.
        script += "		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_TIPO_FRETE' AND OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TIPO_FRETE'))" & vbCrLf &
                  "		BEGIN" & vbCrLf &
                  "			ALTER TABLE TB_TIPO_FRETE " & vbCrLf &
                  "				ADD COD_TIPO_FRETE VARCHAR(2) NOT NULL" & vbCrLf &
                  "		END" & vbCrLf

        ' The description is added as nullable here, matching CREATE TABLE, so a patched table and
        ' a new one end with the same column definition.
        script += "		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DSC_TIPO_FRETE' AND OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TIPO_FRETE'))" & vbCrLf &
                  "		BEGIN" & vbCrLf &
                  "			ALTER TABLE TB_TIPO_FRETE " & vbCrLf &
                  "				ADD DSC_TIPO_FRETE VARCHAR(100)" & vbCrLf &
                  "		END" & vbCrLf

        ' The timestamp has no default, so a row gets a value only if whatever inserts it supplies
        ' one.
        script += "		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DTA_ULT_ALTERACAO' AND OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TIPO_FRETE'))" & vbCrLf &
                  "		BEGIN" & vbCrLf &
                  "			ALTER TABLE TB_TIPO_FRETE " & vbCrLf &
                  "				ADD DTA_ULT_ALTERACAO DATETIME" & vbCrLf &
                  "		END" & vbCrLf

        ' Closes the BEGIN opened with the ELSE. Without it, that BEGIN has no match and SQL
        ' Server rejects the batch.
        script += "END" & vbCrLf

        ' The primary key step comes last, so it applies to a new table and a patched one alike.
        ' Any object named TB_TIPO_FRETE_PK, whichever table it belongs to, makes this step a
        ' no-op.
        script += " IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_TIPO_FRETE_PK') " & vbCrLf &
                  " BEGIN " & vbCrLf &
                  "       ALTER TABLE TB_TIPO_FRETE  " & vbCrLf &
                  "          ADD CONSTRAINT TB_TIPO_FRETE_PK PRIMARY KEY(COD_TIPO_FRETE) " & vbCrLf &
                  " END " & vbCrLf

        Return script
    End Function

    ''' <summary>
    ''' Builds the batch for TB_TIPO_LIVRO. Its code column is the only one in this class with
    ''' DEFAULT '', so an insert that omits the code stores an empty string instead of breaking the
    ''' NOT NULL rule.
    ''' </summary>
    Private Shared Function Tipo_Livro() As String
        Dim script As String

        ' The Try covers all of the string building, and the Catch replaces the result with
        ' String.Empty. A caller therefore gets either the whole batch or an empty string, never a
        ' half-built one.
        Try

            ' The mixed-case "If Not" and "Select" are accepted because T-SQL keywords are
            ' case-insensitive. Worked example: once the primary key exists, a first insert
            ' without a code stores '', and a second insert without a code fails with a duplicate
            ' key, since both rows would hold ''.
            script = "If Not EXISTS( Select NAME FROM SYS.TABLES WHERE NAME = 'TB_TIPO_LIVRO')" & vbCrLf &
                     "BEGIN" & vbCrLf &
                     "		CREATE TABLE TB_TIPO_LIVRO(" & vbCrLf &
                     "					COD_TIPO_LIVRO VARCHAR(2) NOT NULL DEFAULT ''," & vbCrLf &
                     "					DSC_TIPO_LIVRO VARCHAR(20)," & vbCrLf &
                     "					DTA_ULT_ALTERACAO DATETIME)" & vbCrLf &
                     "END" & vbCrLf

            ' When the code column is added to an existing table, NOT NULL with DEFAULT '' makes
            ' SQL Server fill every existing row with ''. For example, a table holding 3 rows ends
            ' with three '' codes, and the primary key step below then fails on the duplicates;
            ' with 0 or 1 rows it succeeds.
            script += "ELSE" & vbCrLf &
                      "BEGIN" & vbCrLf &
                      "		IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS " & vbCrLf &
                      "								 WHERE NAME = 'COD_TIPO_LIVRO' AND " & vbCrLf &
                      "								 OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TIPO_LIVRO'))" & vbCrLf &
                      "		BEGIN" & vbCrLf &
                      "			   ALTER TABLE TB_TIPO_LIVRO" & vbCrLf &
                      "				  ADD COD_TIPO_LIVRO VARCHAR(2) NOT NULL DEFAULT ''" & vbCrLf &
                      "		END" & vbCrLf &
                      "		IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS " & vbCrLf &
                      "								 WHERE NAME = 'DSC_TIPO_LIVRO' AND " & vbCrLf &
                      "								 OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TIPO_LIVRO'))" & vbCrLf &
                      "		BEGIN" & vbCrLf &
                      "			   ALTER TABLE TB_TIPO_LIVRO" & vbCrLf &
                      "				  ADD DSC_TIPO_LIVRO VARCHAR(20)" & vbCrLf &
                      "		END" & vbCrLf &
                      "		IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS " & vbCrLf &
                      "								 WHERE NAME = 'DTA_ULT_ALTERACAO' AND " & vbCrLf &
                      "								 OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TIPO_LIVRO'))" & vbCrLf &
                      "		BEGIN" & vbCrLf &
                      "			   ALTER TABLE TB_TIPO_LIVRO" & vbCrLf &
                      "				  ADD DTA_ULT_ALTERACAO DATETIME" & vbCrLf &
                      "		END" & vbCrLf &
                      "END" & vbCrLf

            ' The key goes on COD_TIPO_LIVRO, which both branches above guarantee to exist by the
            ' time this IF runs.
            script += "IF NOT EXISTS ( SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_TIPO_LIVRO_PK')" & vbCrLf &
                      "BEGIN" & vbCrLf &
                      "		ALTER TABLE TB_TIPO_LIVRO" & vbCrLf &
                      "			ADD CONSTRAINT TB_TIPO_LIVRO_PK PRIMARY KEY (COD_TIPO_LIVRO)" & vbCrLf &
                      "END" & vbCrLf

        Catch ex As Exception
            ' The exception is discarded, and the empty string is the only sign that building
            ' failed.
            script = String.Empty
        End Try

        ' Returns either the full batch or, after an exception, String.Empty.
        Return script
    End Function

    ''' <summary>
    ''' Builds the batch for TB_TIPO_MOVCAIXA. Its columns use the COD_TP_ and DSC_TP_ prefixes, its
    ''' code allows up to 15 characters, and it has no DTA_ULT_ALTERACAO column, so the patch path
    ''' has two column checks rather than three.
    ''' </summary>
    Private Shared Function Tipo_Movcaixa() As String

        Dim script As String

        Try

            ' Both columns are NOT NULL on creation, so every row needs a code and a description
            ' of up to 20 characters.
            script = " IF NOT EXISTS (SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_TIPO_MOVCAIXA') " & vbCrLf &
                     " BEGIN " & vbCrLf &
                     " CREATE TABLE TB_TIPO_MOVCAIXA( " & vbCrLf &
                     "			 COD_TP_MOVCAIXA VARCHAR(15) NOT NULL, " & vbCrLf &
                     "			 DSC_TP_MOVCAIXA VARCHAR(20) NOT NULL) " & vbCrLf &
                     " END " & vbCrLf

            ' SELECT * inside EXISTS gives the same result as selecting NAME, because EXISTS only
            ' tests whether a row comes back. The conditions on object id and name are ANDed, so
            ' their order does not matter either.
            script += " ELSE " & vbCrLf &
                      " BEGIN " & vbCrLf &
                      "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
                      "					WHERE OBJECT_ID =  " & vbCrLf &
                      "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TIPO_MOVCAIXA') AND  " & vbCrLf &
                      "						  NAME = 'COD_TP_MOVCAIXA') " & vbCrLf &
                      "        BEGIN " & vbCrLf &
                      "			ALTER TABLE TB_TIPO_MOVCAIXA " & vbCrLf &
                      "				ADD COD_TP_MOVCAIXA VARCHAR(15) NOT NULL  " & vbCrLf &
                      "        END " & vbCrLf &
                      "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
                      "					WHERE OBJECT_ID =  " & vbCrLf &
                      "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TIPO_MOVCAIXA') AND  " & vbCrLf &
                      "						  NAME = 'DSC_TP_MOVCAIXA') " & vbCrLf &
                      "        BEGIN " & vbCrLf &
                      "			ALTER TABLE TB_TIPO_MOVCAIXA " & vbCrLf &
                      "				ADD DSC_TP_MOVCAIXA VARCHAR(20) NOT NULL  " & vbCrLf &
                      "        END " & vbCrLf &
                      " END " & vbCrLf


            ' The primary key on COD_TP_MOVCAIXA runs after the create-or-patch block in both
            ' cases. It is skipped whenever any object named TB_TIPO_MOVCAIXA_PK exists, without
            ' checking which table that object belongs to.
            script += " IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_TIPO_MOVCAIXA_PK') " & vbCrLf &
                      " BEGIN " & vbCrLf &
                      "	ALTER TABLE TB_TIPO_MOVCAIXA " & vbCrLf &
                      "		ADD CONSTRAINT TB_TIPO_MOVCAIXA_PK PRIMARY KEY (COD_TP_MOVCAIXA) " & vbCrLf &
                      " END " & vbCrLf

        Catch ex As Exception
            ' Any partially built text is dropped in favour of String.Empty.
            script = String.Empty
        End Try

        ' Returns the full batch, or String.Empty after an exception.
        Return script
    End Function

    ''' <summary>
    ''' Builds the batch for TB_TIPO_MOVIMENTACAO. Its key column is COD_MOVIMENTACAO, with no TIPO
    ''' in the name, and its required description holds up to 50 characters.
    ''' </summary>
    Private Shared Function Tipo_Movimentacao() As String

        Dim script As String

        Try

            ' The whole create-or-patch block is one literal. The whitespace-only line inside the
            ' DSC_MOVIMENTACAO branch adds nothing to the ALTER TABLE statement.
            script = " IF NOT EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_TIPO_MOVIMENTACAO')" & vbCrLf &
                     " BEGIN" & vbCrLf &
                     "         CREATE TABLE TB_TIPO_MOVIMENTACAO(" & vbCrLf &
                     "			         COD_MOVIMENTACAO VARCHAR(2) NOT NULL," & vbCrLf &
                     "			         DSC_MOVIMENTACAO VARCHAR(50) NOT NULL," & vbCrLf &
                     " 			         DTA_ULT_ALTERACAO DATETIME)" & vbCrLf &
                     " END" & vbCrLf &
                     " ELSE" & vbCrLf &
                     " BEGIN" & vbCrLf &
                     "		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_MOVIMENTACAO' AND " & vbCrLf &
                     "						OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TIPO_MOVIMENTACAO'))" & vbCrLf &
                     "		BEGIN" & vbCrLf &
                     "				ALTER TABLE TB_TIPO_MOVIMENTACAO" & vbCrLf &
                     "					ADD COD_MOVIMENTACAO VARCHAR(2) NOT NULL" & vbCrLf &
                     "		END " & vbCrLf &
                     "		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DSC_MOVIMENTACAO' AND " & vbCrLf &
                     "						OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TIPO_MOVIMENTACAO'))" & vbCrLf &
                     "		BEGIN" & vbCrLf &
                     "				ALTER TABLE TB_TIPO_MOVIMENTACAO" & vbCrLf &
                     "					ADD DSC_MOVIMENTACAO VARCHAR(50) NOT NULL" & vbCrLf &
                     "			" & vbCrLf &
                     "		END " & vbCrLf &
                     "		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DTA_ULT_ALTERACAO' AND " & vbCrLf &
                     "						OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TIPO_MOVIMENTACAO'))" & vbCrLf &
                     "		BEGIN" & vbCrLf &
                     "				ALTER TABLE TB_TIPO_MOVIMENTACAO" & vbCrLf &
                     "					ADD DTA_ULT_ALTERACAO DATETIME" & vbCrLf &
                     "		END " & vbCrLf &
                     " END" & vbCrLf

            ' Placed after the block, so the key on COD_MOVIMENTACAO is added whether the table
            ' was just created or only patched. A name match in sys.objects skips it.
            script += " IF NOT EXISTS ( SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_TIPO_MOVIMENTACAO_PK')" & vbCrLf &
                      " BEGIN" & vbCrLf &
                      "		ALTER TABLE TB_TIPO_MOVIMENTACAO" & vbCrLf &
                      "			ADD CONSTRAINT TB_TIPO_MOVIMENTACAO_PK PRIMARY KEY (COD_MOVIMENTACAO)" & vbCrLf &
                      " END" & vbCrLf

        Catch ex As Exception
            ' The exception is swallowed, and callers see only an empty string.
            script = String.Empty
        End Try

        ' Returns the complete batch or String.Empty.
        Return script
    End Function

    ''' <summary>
    ''' Builds the batch for TB_TIPO_OCORRENCIA. Its description (up to 30 characters) and timestamp
    ''' are declared NULL explicitly in both paths, so only the two-character code is required.
    ''' </summary>
    Private Shared Function Tipo_Ocorrencia() As String
        Dim script As String

        ' As in the other guarded builders, a failure while concatenating produces String.Empty
        ' instead of a partial batch.
        Try

            ' The lines holding only a space are ignored by SQL Server. The three column checks
            ' repeat the CREATE TABLE definitions exactly, so both paths produce identical
            ' columns.
            script = " IF NOT EXISTS (SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_TIPO_OCORRENCIA')  " & vbCrLf &
                     " BEGIN " & vbCrLf &
                     " CREATE TABLE TB_TIPO_OCORRENCIA( " & vbCrLf &
                     "			 COD_TIPO_OCORRENCIA VARCHAR(2) NOT NULL," & vbCrLf &
                     "			 DSC_TIPO_OCORRENCIA VARCHAR(30) NULL," & vbCrLf &
                     "			 DTA_ULT_ALTERACAO DATETIME NULL) " & vbCrLf &
                     " " & vbCrLf &
                     " END " & vbCrLf &
                     " ELSE " & vbCrLf &
                     " BEGIN " & vbCrLf &
                     " " & vbCrLf &
                     "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
                     "					WHERE OBJECT_ID =   " & vbCrLf &
                     "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TIPO_OCORRENCIA') AND " & vbCrLf &
                     "						  NAME = 'COD_TIPO_OCORRENCIA') " & vbCrLf &
                     "		BEGIN   " & vbCrLf &
                     "			ALTER TABLE  TB_TIPO_OCORRENCIA " & vbCrLf &
                     "				ADD  COD_TIPO_OCORRENCIA VARCHAR(2) NOT NULL " & vbCrLf &
                     " " & vbCrLf &
                     "		END   " & vbCrLf &
                     "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
                     "					WHERE OBJECT_ID =   " & vbCrLf &
                     "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TIPO_OCORRENCIA') AND " & vbCrLf &
                     "						  NAME = 'DSC_TIPO_OCORRENCIA') " & vbCrLf &
                     "		BEGIN   " & vbCrLf &
                     "			ALTER TABLE  TB_TIPO_OCORRENCIA " & vbCrLf &
                     "				ADD  DSC_TIPO_OCORRENCIA VARCHAR(30) NULL " & vbCrLf &
                     " " & vbCrLf &
                     "		END   " & vbCrLf &
                     "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
                     "					WHERE OBJECT_ID =   " & vbCrLf &
                     "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TIPO_OCORRENCIA') AND " & vbCrLf &
                     "						  NAME = 'DTA_ULT_ALTERACAO') " & vbCrLf &
                     "		BEGIN   " & vbCrLf &
                     "			ALTER TABLE  TB_TIPO_OCORRENCIA " & vbCrLf &
                     "				ADD  DTA_ULT_ALTERACAO DATETIME NULL " & vbCrLf &
                     " " & vbCrLf &
                     "		END   " & vbCrLf &
                     " " & vbCrLf &
                     " END " & vbCrLf

            ' The key on COD_TIPO_OCORRENCIA is added once, by this IF, after the table block;
            ' re-running the batch skips it because the constraint name is then found in
            ' sys.objects.
            script += " IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_TIPO_OCORRENCIA_PK') " & vbCrLf &
                      " BEGIN " & vbCrLf &
                      "    ALTER TABLE TB_TIPO_OCORRENCIA " & vbCrLf &
                      "		      ADD CONSTRAINT TB_TIPO_OCORRENCIA_PK PRIMARY KEY (COD_TIPO_OCORRENCIA) " & vbCrLf &
                      " END " & vbCrLf

        Catch ex As Exception
            ' An exception leaves the function returning String.Empty.
            script = String.Empty
        End Try


        ' Returns the batch built above, or the empty string from the Catch.
        Return script

    End Function

    ''' <summary>
    ''' Builds the batch for TB_TIPO_OPERACAO. It is the only table here whose DTA_ULT_ALTERACAO has
    ''' DEFAULT(GETDATE()), so an insert that omits the timestamp gets the server's current date and
    ''' time.
    ''' </summary>
    Private Shared Function Tipo_Operacao() As String

        Dim script As String

        ' The guard matches the other builders: on an exception the result is String.Empty.
        Try

            ' Worked example for the default: when the ELSE branch adds DTA_ULT_ALTERACAO to a
            ' table that already holds rows, the column is nullable, so those rows keep NULL and
            ' only later inserts that omit it receive GETDATE(). In a table created fresh by this
            ' batch, every insert that omits the column receives GETDATE().
            script = " IF NOT EXISTS (SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_TIPO_OPERACAO') " & vbCrLf &
                     " BEGIN " & vbCrLf &
                     "        CREATE TABLE TB_TIPO_OPERACAO( " & vbCrLf &
                     "                      COD_TIPO_OPERACAO VARCHAR(2) NOT NULL, " & vbCrLf &
                     "                      DSC_TIPO_OPERACAO VARCHAR(50) NOT NULL, " & vbCrLf &
                     "                      DTA_ULT_ALTERACAO DATETIME DEFAULT(GETDATE())) " & vbCrLf &
                     " END " & vbCrLf &
                     " ELSE " & vbCrLf &
                     " BEGIN " & vbCrLf &
                     "	      IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
                     "					WHERE OBJECT_ID =   " & vbCrLf &
                     "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TIPO_OPERACAO') AND " & vbCrLf &
                     "						  NAME = 'COD_TIPO_OPERACAO') " & vbCrLf &
                     "		   BEGIN   " & vbCrLf &
                     "			      ALTER TABLE  TB_TIPO_OPERACAO " & vbCrLf &
                     "				      ADD   COD_TIPO_OPERACAO VARCHAR(2) NOT NULL " & vbCrLf &
                     "		   END   " & vbCrLf &
                     "	      IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
                     "					WHERE OBJECT_ID =   " & vbCrLf &
                     "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TIPO_OPERACAO') AND " & vbCrLf &
                     "						  NAME = 'DSC_TIPO_OPERACAO') " & vbCrLf &
                     "		   BEGIN   " & vbCrLf &
                     "			      ALTER TABLE  TB_TIPO_OPERACAO " & vbCrLf &
                     "				      ADD  DSC_TIPO_OPERACAO VARCHAR(50) NOT NULL " & vbCrLf &
                     "		   END   " & vbCrLf &
                     "	      IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
                     "					WHERE OBJECT_ID =   " & vbCrLf &
                     "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TIPO_OPERACAO') AND " & vbCrLf &
                     "						  NAME = 'DTA_ULT_ALTERACAO') " & vbCrLf &
                     "		   BEGIN   " & vbCrLf &
                     "			      ALTER TABLE  TB_TIPO_OPERACAO " & vbCrLf &
                     "				      ADD DTA_ULT_ALTERACAO DATETIME DEFAULT(GETDATE())  " & vbCrLf &
                     "		   END   " & vbCrLf &
                     " END " & vbCrLf


            ' Key on COD_TIPO_OPERACAO after the table block. Both the two-character code and the
            ' 50-character description are NOT NULL, so only duplicate codes can make this step
            ' fail.
            script += " IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_TIPO_OPERACAO_PK') " & vbCrLf &
                      " BEGIN " & vbCrLf &
                      "    ALTER TABLE TB_TIPO_OPERACAO " & vbCrLf &
                      "		      ADD CONSTRAINT TB_TIPO_OPERACAO_PK PRIMARY KEY (COD_TIPO_OPERACAO) " & vbCrLf &
                      " END " & vbCrLf

        Catch ex As Exception
            ' The exception is discarded, and String.Empty is returned instead.
            script = String.Empty
        End Try

        ' Returns the complete batch or String.Empty.
        Return script
    End Function

    ''' <summary>
    ''' Builds the batch for TB_TIPO_PLANO_CONTAS, which has four columns, more than any other table
    ''' built here, with a five-character code and an extra required FLG_TIPO. There is no Try, so
    ''' an exception propagates instead of becoming an empty string.
    ''' </summary>
    Private Shared Function Tipo_Plano_Contas() As String

        Dim script As String


        ' The code, the description (up to 50 characters) and FLG_TIPO (up to 2 characters) are
        ' NOT NULL in both the create and the patch path; only the timestamp is optional.
        script = " IF NOT EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_TIPO_PLANO_CONTAS')" & vbCrLf &
                 " BEGIN" & vbCrLf &
                 " 		CREATE TABLE TB_TIPO_PLANO_CONTAS(" & vbCrLf &
                 " 					 COD_TIPO_PLANO_CONTAS VARCHAR(5) NOT NULL," & vbCrLf &
                 " 					 DSC_TIPO_PLANO_CONTAS VARCHAR(50) NOT NULL," & vbCrLf &
                 " 					 FLG_TIPO VARCHAR(2) NOT NULL," & vbCrLf &
                 " 					 DTA_ULT_ALTERACAO DATETIME)" & vbCrLf &
                 " END" & vbCrLf &
                 " ELSE" & vbCrLf &
                 " BEGIN" & vbCrLf &
                 " 		IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS " & vbCrLf &
                 " 								 WHERE NAME = 'COD_TIPO_PLANO_CONTAS' AND " & vbCrLf &
                 " 								 OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TIPO_PLANO_CONTAS'))" & vbCrLf &
                 " 		BEGIN" & vbCrLf &
                 " 			   ALTER TABLE TB_TIPO_PLANO_CONTAS" & vbCrLf &
                 " 				  ADD COD_TIPO_PLANO_CONTAS VARCHAR(5) NOT NULL" & vbCrLf &
                 " 		END" & vbCrLf &
                 " 		IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS " & vbCrLf &
                 " 								 WHERE NAME = 'DSC_TIPO_PLANO_CONTAS' AND " & vbCrLf &
                 " 								 OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TIPO_PLANO_CONTAS'))" & vbCrLf &
                 " 		BEGIN" & vbCrLf &
                 " 			   ALTER TABLE TB_TIPO_PLANO_CONTAS" & vbCrLf &
                 " 				  ADD DSC_TIPO_PLANO_CONTAS VARCHAR(50) NOT NULL" & vbCrLf &
                 " 		END" & vbCrLf &
                 " 		IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS " & vbCrLf &
                 " 								 WHERE NAME = 'FLG_TIPO' AND " & vbCrLf &
                 " 								 OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TIPO_PLANO_CONTAS'))" & vbCrLf &
                 " 		BEGIN" & vbCrLf &
                 " 			   ALTER TABLE TB_TIPO_PLANO_CONTAS" & vbCrLf &
                 " 				  ADD FLG_TIPO VARCHAR(2) NOT NULL" & vbCrLf &
                 " 		END" & vbCrLf &
                 " 		IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS " & vbCrLf &
                 " 								 WHERE NAME = 'DTA_ULT_ALTERACAO' AND " & vbCrLf &
                 " 								 OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TIPO_PLANO_CONTAS'))" & vbCrLf &
                 " 		BEGIN" & vbCrLf &
                 " 			   ALTER TABLE TB_TIPO_PLANO_CONTAS" & vbCrLf &
                 " 				  ADD DTA_ULT_ALTERACAO DATETIME" & vbCrLf &
                 " 		END" & vbCrLf &
                 " END" & vbCrLf

        ' The primary key on COD_TIPO_PLANO_CONTAS is added after the four column checks, once the
        ' column exists in either path.
        script += " IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_TIPO_PLANO_CONTAS_PK')" & vbCrLf &
                  " BEGIN" & vbCrLf &
                  " 		ALTER TABLE TB_TIPO_PLANO_CONTAS" & vbCrLf &
                  " 			ADD CONSTRAINT TB_TIPO_PLANO_CONTAS_PK PRIMARY KEY(COD_TIPO_PLANO_CONTAS)" & vbCrLf &
                  " END" & vbCrLf

        ' Returns the text as concatenated, without running it.
        Return script
    End Function

    ''' <summary>
    ''' Builds the batch for TB_TIPO_PREMIO, with a required three-character code and an optional
    ''' description of up to 30 characters.
    ''' </summary>
    Private Shared Function Tipo_Premio() As String

        Dim script As String

        ' A failure while building yields String.Empty rather than a partial batch.
        Try

            ' The space before the comma in the code definition is harmless to SQL Server. The
            ' create path and the ELSE path give the same three columns with the same types.
            script = "IF NOT EXISTS( SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_TIPO_PREMIO')" & vbCrLf &
                     "BEGIN" & vbCrLf &
                     "		CREATE TABLE TB_TIPO_PREMIO(" & vbCrLf &
                     "					COD_TIPO_PREMIO VARCHAR(3) NOT NULL ," & vbCrLf &
                     "					DSC_TIPO_PREMIO VARCHAR(30)," & vbCrLf &
                     "					DTA_ULT_ALTERACAO DATETIME)" & vbCrLf &
                     "END" & vbCrLf

            ' Each ALTER TABLE runs only when its column is missing from an existing
            ' TB_TIPO_PREMIO, so re-running the batch adds nothing twice.
            script += "ELSE" & vbCrLf &
                      "BEGIN" & vbCrLf &
                      "		IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS " & vbCrLf &
                      "								 WHERE NAME = 'COD_TIPO_PREMIO' AND " & vbCrLf &
                      "								 OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TIPO_PREMIO'))" & vbCrLf &
                      "		BEGIN" & vbCrLf &
                      "			   ALTER TABLE TB_TIPO_PREMIO" & vbCrLf &
                      "				  ADD COD_TIPO_PREMIO VARCHAR(3) NOT NULL " & vbCrLf &
                      "		END" & vbCrLf &
                      "		IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS " & vbCrLf &
                      "								 WHERE NAME = 'DSC_TIPO_PREMIO' AND " & vbCrLf &
                      "								 OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TIPO_PREMIO'))" & vbCrLf &
                      "		BEGIN" & vbCrLf &
                      "			   ALTER TABLE TB_TIPO_PREMIO" & vbCrLf &
                      "				  ADD DSC_TIPO_PREMIO VARCHAR(30)" & vbCrLf &
                      "		END" & vbCrLf &
                      "		IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS " & vbCrLf &
                      "								 WHERE NAME = 'DTA_ULT_ALTERACAO' AND " & vbCrLf &
                      "								 OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TIPO_PREMIO'))" & vbCrLf &
                      "		BEGIN" & vbCrLf &
                      "			   ALTER TABLE TB_TIPO_PREMIO" & vbCrLf &
                      "				  ADD DTA_ULT_ALTERACAO DATETIME" & vbCrLf &
                      "		END" & vbCrLf &
                      "END" & vbCrLf

            ' The key on COD_TIPO_PREMIO is created last, after both branches have ensured the
            ' column exists. It fails if existing rows share a code.
            script += "IF NOT EXISTS ( SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_TIPO_PREMIO_PK')" & vbCrLf &
                      "BEGIN" & vbCrLf &
                      "		ALTER TABLE TB_TIPO_PREMIO" & vbCrLf &
                      "			ADD CONSTRAINT TB_TIPO_PREMIO_PK PRIMARY KEY(COD_TIPO_PREMIO)" & vbCrLf &
                      "END" & vbCrLf

        Catch ex As Exception
            ' The exception is dropped, and an empty string is returned in place of the batch.
            script = String.Empty
        End Try

        ' Returns the full batch or String.Empty.
        Return script
    End Function

    ''' <summary>
    ''' Builds the batch for TB_TIPO_PRODUTO, the only table here that uses NVARCHAR, so its code
    ''' and description store Unicode text: up to 2 characters for the code and 20 for the
    ''' description.
    ''' </summary>
    Private Shared Function Tipo_Produto() As String
        Dim script As String

        ' As in the other guarded builders, the Catch turns any exception into an empty result.
        Try
            ' The bare vbCrLf pieces only add blank lines to the batch and do not change what SQL
            ' Server executes. Only the code is NOT NULL, in both the create and the patch path.
            script = "IF NOT EXISTS (SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_TIPO_PRODUTO') " & vbCrLf &
                     "BEGIN" & vbCrLf &
                     "CREATE TABLE TB_TIPO_PRODUTO(" & vbCrLf &
                     "			 COD_TIPO_PRODUTO NVARCHAR(2) NOT NULL," & vbCrLf &
                     "			 DSC_TIPO_PRODUTO NVARCHAR(20) NULL," & vbCrLf &
                     "			 DTA_ULT_ALTERACAO DATETIME NULL) " & vbCrLf &
                     vbCrLf &
                     "END" & vbCrLf &
                     "ELSE" & vbCrLf &
                     "BEGIN" & vbCrLf &
                     vbCrLf &
                     "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
                     "					WHERE OBJECT_ID =   " & vbCrLf &
                     "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TIPO_PRODUTO') AND " & vbCrLf &
                     "						  NAME = 'COD_TIPO_PRODUTO')" & vbCrLf &
                     "		BEGIN   " & vbCrLf &
                     "			ALTER TABLE  TB_TIPO_PRODUTO" & vbCrLf &
                     "				ADD  COD_TIPO_PRODUTO NVARCHAR(2) NOT NULL" & vbCrLf &
                     vbCrLf &
                     "		END   " & vbCrLf &
                     "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
                     "					WHERE OBJECT_ID =   " & vbCrLf &
                     "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TIPO_PRODUTO') AND " & vbCrLf &
                     "						  NAME = 'DSC_TIPO_PRODUTO')" & vbCrLf &
                     "		BEGIN   " & vbCrLf &
                     "			ALTER TABLE  TB_TIPO_PRODUTO" & vbCrLf &
                     "				ADD  DSC_TIPO_PRODUTO NVARCHAR(20) NULL" & vbCrLf &
                     vbCrLf &
                     "		END   " & vbCrLf &
                     "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
                     "					WHERE OBJECT_ID =   " & vbCrLf &
                     "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TIPO_PRODUTO') AND " & vbCrLf &
                     "						  NAME = 'DTA_ULT_ALTERACAO')" & vbCrLf &
                     "		BEGIN   " & vbCrLf &
                     "			ALTER TABLE  TB_TIPO_PRODUTO" & vbCrLf &
                     "				ADD  DTA_ULT_ALTERACAO DATETIME NULL" & vbCrLf &
                     vbCrLf &
                     "		END   " & vbCrLf &
                     vbCrLf &
                     "END " & vbCrLf

            ' The primary key on COD_TIPO_PRODUTO is valid because the column is NVARCHAR(2) NOT
            ' NULL in both paths. Like the other key steps, it is skipped when an object with its
            ' name already exists.
            script += " IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_TIPO_PRODUTO_PK') " & vbCrLf &
                      " BEGIN " & vbCrLf &
                      "    ALTER TABLE TB_TIPO_PRODUTO " & vbCrLf &
                      "	         ADD CONSTRAINT TB_TIPO_PRODUTO_PK PRIMARY KEY (COD_TIPO_PRODUTO)" & vbCrLf &
                      " END " & vbCrLf

        Catch ex As Exception
            ' The exception is discarded, leaving String.Empty as the result.
            script = String.Empty
        End Try

        ' Returns either the complete batch or the empty string set by the Catch.
        Return script
    End Function

End Class
