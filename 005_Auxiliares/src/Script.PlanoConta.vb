' Builds SQL Server scripts, one per function, that bring four tables to a required shape without
' disturbing an existing database. Each script creates its table when sys.tables has no row for
' it; otherwise it adds each listed column that sys.columns shows is missing, and it then adds a
' named primary key if sys.objects has no object of that name. Every step is guarded by a NOT
' EXISTS test, so running a script again on a database that already matches changes nothing. The
' four builders are Private Shared and share no state, so they can be called in any order from
' within Script. Pis, Plano_Conta and Plano_Pagamento return an empty string if building their
' text throws, while Plano_Contabeis has no such handler.
Partial Public Class Script
    ''' <summary>
    ''' Returns the script for TB_PIS. The result is built by assigning to the function name and
    ''' then appending with +=, so the table part and the key part end up in one string meant to run
    ''' as a single batch.
    ''' </summary>
    Private Shared Function Pis() As String
        ' If anything while building the string throws, the Catch below replaces the partial
        ' result, so callers receive either the whole script or an empty string.
        Try
            ' Table part: when TB_PIS is absent it is created with all four columns; otherwise the
            ' ELSE block checks each column by name in sys.columns, finding the table's object id
            ' through sys.tables, and adds only those missing. PER_PIS is DECIMAL(6,3): six digits
            ' with three after the point, so 1.650 fits and the largest value is 999.999.
            ' FLAG_PIS, when added to an existing table, carries DEFAULT('S'), which gives rows
            ' already present a value for the NOT NULL column. Each fragment ends in vbCrLf so
            ' keywords such as END and ELSE stay separate tokens.
            Pis = "IF NOT EXISTS (SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_PIS') " & vbCrLf &
                  "BEGIN" & vbCrLf & vbCrLf &
                  "CREATE TABLE TB_PIS(" & vbCrLf &
                  "			 COD_PIS VARCHAR(2) NOT NULL," & vbCrLf &
                  "			 PER_PIS DECIMAL(6,3)," & vbCrLf &
                  "         FLAG_PIS VARCHAR(2) NOT NULL, " & vbCrLf &
                  "			 DTA_ULT_ALTERACAO DATETIME)" & vbCrLf & vbCrLf &
                  "END" & vbCrLf &
                  "ELSE" & vbCrLf &
                  "BEGIN" & vbCrLf & vbCrLf &
                  "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                  "					WHERE OBJECT_ID = " & vbCrLf &
                  "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PIS') AND " & vbCrLf &
                  "						  NAME = 'COD_PIS')" & vbCrLf &
                  "        BEGIN" & vbCrLf &
                  "			ALTER TABLE TB_PIS" & vbCrLf &
                  "				ADD  COD_PIS VARCHAR(2) NOT NULL" & vbCrLf & vbCrLf &
                  "        End" & vbCrLf &
                  "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                  "					WHERE OBJECT_ID = " & vbCrLf &
                  "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PIS') AND " & vbCrLf &
                  "						  NAME = 'PER_PIS')" & vbCrLf &
                  "        BEGIN" & vbCrLf &
                  "			ALTER TABLE TB_PIS" & vbCrLf &
                  "				ADD  PER_PIS DECIMAL(6,3)" & vbCrLf & vbCrLf &
                  "        End" & vbCrLf &
                  "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                  "					WHERE OBJECT_ID = " & vbCrLf &
                  "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PIS') AND " & vbCrLf &
                  "						  NAME = 'FLAG_PIS')" & vbCrLf &
                  "        BEGIN" & vbCrLf &
                  "			ALTER TABLE TB_PIS" & vbCrLf &
                  "				ADD  FLAG_PIS VARCHAR(2) NOT NULL DEFAULT('S')" & vbCrLf & vbCrLf &
                  "        End" & vbCrLf &
                  "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS" & vbCrLf &
                  "					WHERE OBJECT_ID = " & vbCrLf &
                  "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PIS') AND " & vbCrLf &
                  "						  NAME = 'DTA_ULT_ALTERACAO')" & vbCrLf &
                  "        BEGIN" & vbCrLf &
                  "			ALTER TABLE TB_PIS" & vbCrLf &
                  "				ADD  DTA_ULT_ALTERACAO DATETIME" & vbCrLf & vbCrLf &
                  "        End" & vbCrLf & vbCrLf &
                  "END" & vbCrLf
            ' Key part, appended after the whole IF/ELSE so it runs in both branches. The
            ' constraint name TB_PIS_PK is looked up in sys.objects, where primary key constraints
            ' are listed, and the key is added only when that name is not found. Because the key
            ' spans COD_PIS and FLAG_PIS, the same code can appear once per flag: ('01','S') and
            ' ('01','N') can both exist, while a second ('01','S') is rejected. The leading space
            ' keeps this IF apart from the END before it.
            Pis += " IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_PIS_PK') " & vbCrLf &
            " BEGIN " & vbCrLf &
            "    ALTER TABLE TB_PIS " & vbCrLf &
            "	      ADD CONSTRAINT TB_PIS_PK PRIMARY KEY (COD_PIS, FLAG_PIS)" & vbCrLf &
            " END " & vbCrLf
        Catch ex As Exception
            ' Assigning here replaces everything appended so far, so a failure never leaves the
            ' table part without the key part.
            Pis = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Returns the script for TB_PLANO_CONTAS, whose primary key is COD_PLANO_CONTAS alone. The
    ''' text is assembled in three appended steps: the CREATE branch, the ELSE branch that adds
    ''' missing columns, and the key constraint. The steps must stay in this order.
    ''' </summary>
    Private Shared Function Plano_Conta() As String
        ' Same failure rule as Pis: on an exception the result becomes an empty string rather than
        ' a partial script.
        Try
            ' First step: the IF with the CREATE TABLE branch, closed by END with nothing after
            ' it. The ELSE appended next must follow directly, because SQL Server reads the two
            ' pieces as one IF/ELSE. Any statement inserted between them would leave a stray ELSE,
            ' and the batch would not parse. COD_PLANO_CONTAS is NOT NULL with a default, so an
            ' insert that omits it still satisfies the constraint.
            Plano_Conta = "IF NOT EXISTS( SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_PLANO_CONTAS')" & vbCrLf &
                          "BEGIN" & vbCrLf &
                          "		CREATE TABLE TB_PLANO_CONTAS(" & vbCrLf &
                          "					COD_PLANO_CONTAS VARCHAR(3) NOT NULL DEFAULT ''," & vbCrLf &
                          "					DSC_PLANO_CONTAS VARCHAR(20)," & vbCrLf &
                          "					DSC_COMPLEMENTO VARCHAR(10)," & vbCrLf &
                          "					DSC_AUXILIAR VARCHAR(10)," & vbCrLf &
                          "					COD_CENTRO_CUSTO VARCHAR(3)," & vbCrLf &
                          "					DTA_ULT_ALTERACAO DATETIME, " & vbCrLf &
                          "              FLG_AUTENTICAR VARCHAR(2), " & vbCrLf &
                          "              FLG_OPERACAO VARCHAR(2), " & vbCrLf &
                          "              COD_BANCO VARCHAR(4), " & vbCrLf &
                          "              NRO_AGENCIA VARCHAR(6), " & vbCrLf &
                          "              NRO_CONTA VARCHAR(15), " & vbCrLf &
                          "              COD_TIPO_PLANO_CONTAS VARCHAR(5)) " & vbCrLf &
                          "END" & vbCrLf
            ' ELSE branch, run only when TB_PLANO_CONTAS already exists. It holds one guarded
            ' ALTER TABLE ADD per column, twelve in all, matching the twelve columns of the
            ' CREATE, so a table made with fewer columns gains the ones it lacks. ALTER TABLE ADD
            ' places new columns at the end, so an altered table's column order can differ from a
            ' freshly created one. COD_CENTRO_CUSTO, FLG_AUTENTICAR and FLG_OPERACAO are added
            ' with an explicit NULL. The default on COD_PLANO_CONTAS lets that NOT NULL column be
            ' added to a table that already has rows.
            Plano_Conta += "ELSE" & vbCrLf &
                           "BEGIN" & vbCrLf &
                           "		IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS " & vbCrLf &
                           "								 WHERE NAME = 'COD_PLANO_CONTAS' AND " & vbCrLf &
                           "								 OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PLANO_CONTAS'))" & vbCrLf &
                           "		BEGIN" & vbCrLf &
                           "			   ALTER TABLE TB_PLANO_CONTAS" & vbCrLf &
                           "				  ADD COD_PLANO_CONTAS VARCHAR(3) NOT NULL DEFAULT ''" & vbCrLf &
                           "		END" & vbCrLf &
                           "		IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS " & vbCrLf &
                           "								 WHERE NAME = 'DSC_PLANO_CONTAS' AND " & vbCrLf &
                           "								 OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PLANO_CONTAS'))" & vbCrLf &
                           "		BEGIN" & vbCrLf &
                           "			   ALTER TABLE TB_PLANO_CONTAS" & vbCrLf &
                           "				  ADD DSC_PLANO_CONTAS VARCHAR(20)" & vbCrLf &
                           "		END" & vbCrLf &
                           "		IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS " & vbCrLf &
                           "								 WHERE NAME = 'DSC_COMPLEMENTO' AND " & vbCrLf &
                           "								 OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PLANO_CONTAS'))" & vbCrLf &
                           "		BEGIN" & vbCrLf &
                           "			   ALTER TABLE TB_PLANO_CONTAS" & vbCrLf &
                           "				  ADD DSC_COMPLEMENTO VARCHAR(10)" & vbCrLf &
                           "		END" & vbCrLf &
                           "		IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS " & vbCrLf &
                           "								 WHERE NAME = 'DSC_AUXILIAR' AND " & vbCrLf &
                           "								 OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PLANO_CONTAS'))" & vbCrLf &
                           "		BEGIN" & vbCrLf &
                           "			   ALTER TABLE TB_PLANO_CONTAS" & vbCrLf &
                           "				  ADD DSC_AUXILIAR VARCHAR(10)" & vbCrLf &
                           "		END" & vbCrLf &
                           "		IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS " & vbCrLf &
                           "								 WHERE NAME = 'DTA_ULT_ALTERACAO' AND " & vbCrLf &
                           "								 OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PLANO_CONTAS'))" & vbCrLf &
                           "		BEGIN" & vbCrLf &
                           "			   ALTER TABLE TB_PLANO_CONTAS" & vbCrLf &
                           "				  ADD DTA_ULT_ALTERACAO DATETIME" & vbCrLf &
                           "		END" & vbCrLf &
                           "		IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS " & vbCrLf &
                           "								 WHERE NAME = 'COD_CENTRO_CUSTO' AND " & vbCrLf &
                           "								 OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PLANO_CONTAS'))" & vbCrLf &
                           "		BEGIN" & vbCrLf &
                           "			   ALTER TABLE TB_PLANO_CONTAS" & vbCrLf &
                           "				  ADD COD_CENTRO_CUSTO VARCHAR(3)  NULL " & vbCrLf &
                           "		END" & vbCrLf &
                           "		IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS " & vbCrLf &
                           "								 WHERE NAME = 'FLG_AUTENTICAR' AND " & vbCrLf &
                           "								 OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PLANO_CONTAS'))" & vbCrLf &
                           "		BEGIN" & vbCrLf &
                           "			   ALTER TABLE TB_PLANO_CONTAS" & vbCrLf &
                           "				  ADD FLG_AUTENTICAR VARCHAR(2)  NULL " & vbCrLf &
                           "		END" & vbCrLf &
                           "		IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS " & vbCrLf &
                           "								 WHERE NAME = 'FLG_OPERACAO' AND " & vbCrLf &
                           "								 OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PLANO_CONTAS'))" & vbCrLf &
                           "		BEGIN" & vbCrLf &
                           "			   ALTER TABLE TB_PLANO_CONTAS" & vbCrLf &
                           "				  ADD FLG_OPERACAO VARCHAR(2)  NULL " & vbCrLf &
                           "		END" & vbCrLf &
                           " 		IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS " & vbCrLf &
                           " 								 WHERE NAME = 'COD_BANCO' AND " & vbCrLf &
                           " 								 OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PLANO_CONTAS'))" & vbCrLf &
                           " 		BEGIN" & vbCrLf &
                           " 			   ALTER TABLE TB_PLANO_CONTAS" & vbCrLf &
                           " 				  ADD COD_BANCO VARCHAR(4)" & vbCrLf &
                           " 		END" & vbCrLf &
                           " 		IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS " & vbCrLf &
                           " 								 WHERE NAME = 'NRO_AGENCIA' AND " & vbCrLf &
                           " 								 OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PLANO_CONTAS'))" & vbCrLf &
                           " 		BEGIN" & vbCrLf &
                           " 			   ALTER TABLE TB_PLANO_CONTAS" & vbCrLf &
                           " 				  ADD NRO_AGENCIA VARCHAR(6)" & vbCrLf &
                           " 		END" & vbCrLf &
                           " 		IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS " & vbCrLf &
                           " 								 WHERE NAME = 'NRO_CONTA' AND " & vbCrLf &
                           " 								 OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PLANO_CONTAS'))" & vbCrLf &
                           " 		BEGIN" & vbCrLf &
                           " 			   ALTER TABLE TB_PLANO_CONTAS" & vbCrLf &
                           " 				  ADD NRO_CONTA VARCHAR(15)" & vbCrLf &
                           " 		END" & vbCrLf &
                           " 		IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS " & vbCrLf &
                           " 								 WHERE NAME = 'COD_TIPO_PLANO_CONTAS' AND " & vbCrLf &
                           " 								 OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PLANO_CONTAS'))" & vbCrLf &
                           " 		BEGIN" & vbCrLf &
                           " 			   ALTER TABLE TB_PLANO_CONTAS" & vbCrLf &
                           " 				  ADD COD_TIPO_PLANO_CONTAS VARCHAR(5)" & vbCrLf &
                           " 		END" & vbCrLf &
                           "END" & vbCrLf
            ' Key step, outside the IF/ELSE so it runs whether the table was just created or only
            ' altered. With the key on COD_PLANO_CONTAS alone, each code, such as '101', may
            ' appear in only one row. A code is at most three characters, given VARCHAR(3).
            Plano_Conta += "IF NOT EXISTS ( SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_PLANO_CONTAS_PK')" & vbCrLf &
                           "BEGIN" & vbCrLf &
                           "		ALTER TABLE TB_PLANO_CONTAS" & vbCrLf &
                           "			ADD CONSTRAINT TB_PLANO_CONTAS_PK PRIMARY KEY (COD_PLANO_CONTAS)" & vbCrLf &
                           "END" & vbCrLf
        Catch ex As Exception
            ' Because this assignment discards everything appended so far, a failure in any of the
            ' three steps yields no script at all.
            Plano_Conta = String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Returns the script for TB_PLANO_CONTABEIS, keyed on IDE_CFOP together with COD_LOJA. Unlike
    ''' the other builders it has no Try block, so an exception while building the string reaches
    ''' the caller instead of becoming an empty string.
    ''' </summary>
    Private Shared Function Plano_Contabeis() As String
        ' Create-or-alter part, built in one expression. DTA_ULT_ALTERACAO defaults to GETDATE(),
        ' so an insert that leaves it out records the server's current date and time. When the
        ' column is added through the ELSE branch, rows already present stay NULL, since the
        ' default is declared without WITH VALUES. COD_CONTA and COD_TIPO_CONTA hold at most two
        ' characters, while COD_CONTA_ANALITICA holds up to 255.
        Plano_Contabeis = "IF NOT EXISTS( SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_PLANO_CONTABEIS')" & vbCrLf &
                                   "BEGIN" & vbCrLf &
                                   "	CREATE TABLE TB_PLANO_CONTABEIS(" & vbCrLf &
                                   "	IDE_CFOP INT NOT NULL," & vbCrLf &
                                   "	COD_LOJA VARCHAR(10) NOT NULL," & vbCrLf &
                                   "	COD_CONTA VARCHAR(2)," & vbCrLf &
                                   "	COD_TIPO_CONTA VARCHAR(2)," & vbCrLf &
                                   "	NRO_CONTA_ANALITICA INT," & vbCrLf &
                                   "	COD_CONTA_ANALITICA VARCHAR(255)," & vbCrLf &
                                   "	DSC_CONTA_ANALITICA VARCHAR(100)," & vbCrLf &
                                   "	COD_CONTA_CORRELACIONADA VARCHAR(100)," & vbCrLf &
                                   "	DTA_ULT_ALTERACAO DATETIME DEFAULT (GETDATE()))" & vbCrLf &
                                   "END" & vbCrLf &
                                   "ELSE" & vbCrLf &
                                   "BEGIN" & vbCrLf &
                                   "	IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS" & vbCrLf &
                                   "    				WHERE NAME = 'IDE_CFOP' AND" & vbCrLf &
                                   "    				OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PLANO_CONTABEIS'))" & vbCrLf &
                                   "	BEGIN" & vbCrLf &
                                   "		ALTER TABLE TB_PLANO_CONTABEIS" & vbCrLf &
                                   "		 ADD IDE_CFOP INT" & vbCrLf &
                                   "	END" & vbCrLf &
                                   "	IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS" & vbCrLf &
                                   "    				WHERE NAME = 'COD_LOJA' AND" & vbCrLf &
                                   "    				OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PLANO_CONTABEIS'))" & vbCrLf &
                                   "	BEGIN" & vbCrLf &
                                   "		ALTER TABLE TB_PLANO_CONTABEIS" & vbCrLf &
                                   "		 ADD COD_LOJA VARCHAR(10)" & vbCrLf &
                                   "	END" & vbCrLf &
                                   "	IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS" & vbCrLf &
                                   "    				WHERE NAME = 'COD_CONTA' AND" & vbCrLf &
                                   "    				OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PLANO_CONTABEIS'))" & vbCrLf &
                                   "	BEGIN" & vbCrLf &
                                   "		ALTER TABLE TB_PLANO_CONTABEIS" & vbCrLf &
                                   "		 ADD COD_CONTA VARCHAR(2)" & vbCrLf &
                                   "	END" & vbCrLf &
                                   "	IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS" & vbCrLf &
                                   "    				WHERE NAME = 'COD_TIPO_CONTA' AND" & vbCrLf &
                                   "    				OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PLANO_CONTABEIS'))" & vbCrLf &
                                   "	BEGIN" & vbCrLf &
                                   "		ALTER TABLE TB_PLANO_CONTABEIS" & vbCrLf &
                                   "		 ADD COD_TIPO_CONTA VARCHAR(2)" & vbCrLf &
                                   "	END" & vbCrLf &
                                   "	IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS" & vbCrLf &
                                   "    				WHERE NAME = 'NRO_CONTA_ANALITICA' AND" & vbCrLf &
                                   "    				OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PLANO_CONTABEIS'))" & vbCrLf &
                                   "	BEGIN" & vbCrLf &
                                   "		ALTER TABLE TB_PLANO_CONTABEIS" & vbCrLf &
                                   "		 ADD NRO_CONTA_ANALITICA INT" & vbCrLf &
                                   "	END" & vbCrLf &
                                   "	IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS" & vbCrLf &
                                   "    				WHERE NAME = 'COD_CONTA_ANALITICA' AND" & vbCrLf &
                                   "    				OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PLANO_CONTABEIS'))" & vbCrLf &
                                   "	BEGIN" & vbCrLf &
                                   "		ALTER TABLE TB_PLANO_CONTABEIS" & vbCrLf &
                                   "		 ADD COD_CONTA_ANALITICA VARCHAR(255)" & vbCrLf &
                                   "	END" & vbCrLf &
                                   "	IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS" & vbCrLf &
                                   "    				WHERE NAME = 'DSC_CONTA_ANALITICA' AND" & vbCrLf &
                                   "    				OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PLANO_CONTABEIS'))" & vbCrLf &
                                   "	BEGIN" & vbCrLf &
                                   "		ALTER TABLE TB_PLANO_CONTABEIS" & vbCrLf &
                                   "		 ADD DSC_CONTA_ANALITICA VARCHAR(100)" & vbCrLf &
                                   "	END" & vbCrLf &
                                   "	IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS" & vbCrLf &
                                   "    				WHERE NAME = 'COD_CONTA_CORRELACIONADA' AND" & vbCrLf &
                                   "    				OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PLANO_CONTABEIS'))" & vbCrLf &
                                   "	BEGIN" & vbCrLf &
                                   "		ALTER TABLE TB_PLANO_CONTABEIS" & vbCrLf &
                                   "		 ADD COD_CONTA_CORRELACIONADA VARCHAR(100)" & vbCrLf &
                                   "	END" & vbCrLf &
                                   "	IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS" & vbCrLf &
                                   "    				WHERE NAME = 'DTA_ULT_ALTERACAO' AND" & vbCrLf &
                                   "    				OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PLANO_CONTABEIS'))" & vbCrLf &
                                   "	BEGIN" & vbCrLf &
                                   "		ALTER TABLE TB_PLANO_CONTABEIS" & vbCrLf &
                                   "		 ADD DTA_ULT_ALTERACAO DATETIME DEFAULT(GETDATE())" & vbCrLf &
                                   "	END" & vbCrLf &
                                   " END " & vbCrLf
        ' Key on the pair IDE_CFOP, COD_LOJA: one row per pair, so (1,'01') and (1,'02') may both
        ' exist but a second (1,'01') may not. The name check against sys.objects makes repeat
        ' runs skip this step once TB_PLANO_CONTABEIS_PK exists.
        Plano_Contabeis += "IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_PLANO_CONTABEIS_PK')" & vbCrLf &
                           "BEGIN" & vbCrLf &
                           "	 ALTER TABLE TB_PLANO_CONTABEIS " & vbCrLf &
                           "	  ADD CONSTRAINT TB_PLANO_CONTABEIS_PK PRIMARY KEY (IDE_CFOP, COD_LOJA)" & vbCrLf &
                           "END" & vbCrLf
    End Function
    ''' <summary>
    ''' Returns the script for TB_PLANO_PAGAMENTO, whose rows are keyed by COD_PLANO_PAGAMENTO and
    ''' COD_MEIO_PAGAMENTO together. Its structure matches Pis: one create-or-alter expression
    ''' followed by an appended key step.
    ''' </summary>
    Private Shared Function Plano_Pagamento() As String
        ' Same failure rule as Pis and Plano_Conta: an exception turns the result into an empty
        ' string.
        Try
            ' Create-or-alter part. COD_MEIO_PAGAMENTO is DECIMAL(2,0), a whole number of at most
            ' two digits, so it ranges from -99 to 99, and storing 100 raises an arithmetic
            ' overflow. COD_PLANO_PAGAMENTO allows three characters and COD_USUARIO five. The
            ' fragments begin and end with spaces as well as vbCrLf; these only separate tokens
            ' and do not change the SQL.
            Plano_Pagamento = " IF NOT EXISTS (SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_PLANO_PAGAMENTO') " & vbCrLf &
                                     " BEGIN " & vbCrLf &
                                     " 		CREATE TABLE TB_PLANO_PAGAMENTO( " & vbCrLf &
                                     " 					 COD_PLANO_PAGAMENTO VARCHAR(3) NOT NULL, " & vbCrLf &
                                     " 					 COD_MEIO_PAGAMENTO DECIMAL(2,0) NOT NULL, " & vbCrLf &
                                     " 					 DTA_ULT_ALTERACAO DATETIME, " & vbCrLf &
                                     " 					 COD_USUARIO VARCHAR(5)) " & vbCrLf &
                                     " END " & vbCrLf &
                                     " ELSE " & vbCrLf &
                                     " BEGIN " & vbCrLf &
                                     " 		 IF NOT EXISTS( SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_PLANO_PAGAMENTO' AND  " & vbCrLf &
                                     " 									OBJECT_ID = (SELECT OBJECT_ID  " & vbCrLf &
                                     " 														FROM SYS.TABLES  " & vbCrLf &
                                     " 														WHERE NAME = 'TB_PLANO_PAGAMENTO')) " & vbCrLf &
                                     " 		 BEGIN " & vbCrLf &
                                     " 				ALTER TABLE TB_PLANO_PAGAMENTO " & vbCrLf &
                                     " 					ADD COD_PLANO_PAGAMENTO VARCHAR(3) NOT NULL " & vbCrLf &
                                     " 		 END " & vbCrLf &
                                     " 		 IF NOT EXISTS( SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_MEIO_PAGAMENTO' AND  " & vbCrLf &
                                     " 									OBJECT_ID = (SELECT OBJECT_ID  " & vbCrLf &
                                     " 														FROM SYS.TABLES  " & vbCrLf &
                                     " 														WHERE NAME = 'TB_PLANO_PAGAMENTO')) " & vbCrLf &
                                     " 		 BEGIN " & vbCrLf &
                                     " 				ALTER TABLE TB_PLANO_PAGAMENTO " & vbCrLf &
                                     " 					ADD COD_MEIO_PAGAMENTO DECIMAL(2,0) NOT NULL " & vbCrLf &
                                     " 		 END " & vbCrLf &
                                     " 		 IF NOT EXISTS( SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DTA_ULT_ALTERACAO' AND  " & vbCrLf &
                                     " 									OBJECT_ID = (SELECT OBJECT_ID  " & vbCrLf &
                                     " 														FROM SYS.TABLES  " & vbCrLf &
                                     " 														WHERE NAME = 'TB_PLANO_PAGAMENTO')) " & vbCrLf &
                                     " 		 BEGIN " & vbCrLf &
                                     " 				ALTER TABLE TB_PLANO_PAGAMENTO " & vbCrLf &
                                     " 					ADD DTA_ULT_ALTERACAO DATETIME " & vbCrLf &
                                     " 		 END " & vbCrLf &
                                     " 		 IF NOT EXISTS( SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_USUARIO' AND  " & vbCrLf &
                                     " 									OBJECT_ID = (SELECT OBJECT_ID  " & vbCrLf &
                                     " 														FROM SYS.TABLES  " & vbCrLf &
                                     " 														WHERE NAME = 'TB_PLANO_PAGAMENTO')) " & vbCrLf &
                                     " 		 BEGIN " & vbCrLf &
                                     " 				ALTER TABLE TB_PLANO_PAGAMENTO " & vbCrLf &
                                     " 					ADD COD_USUARIO VARCHAR(5) " & vbCrLf &
                                     " 		 END " & vbCrLf &
                                     " END " & vbCrLf
            ' Key part, run after either branch. The key covers COD_PLANO_PAGAMENTO plus
            ' COD_MEIO_PAGAMENTO, so one plan code can be listed once per COD_MEIO_PAGAMENTO
            ' value: ('001',1) and ('001',2) are allowed, but ('001',1) cannot appear twice.
            Plano_Pagamento += " IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_PLANO_PAGAMENTO_PK') " & vbCrLf &
                               " BEGIN " & vbCrLf &
                               " 	ALTER TABLE TB_PLANO_PAGAMENTO " & vbCrLf &
                               " 		ADD CONSTRAINT TB_PLANO_PAGAMENTO_PK PRIMARY KEY(COD_PLANO_PAGAMENTO, COD_MEIO_PAGAMENTO) " & vbCrLf &
                               " END " & vbCrLf
        Catch ex As Exception
            ' This assignment replaces both appended parts, so the caller gets no partial text
            ' when building fails.
            Plano_Pagamento = String.Empty
        End Try
    End Function
End Class
