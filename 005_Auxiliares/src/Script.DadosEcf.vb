' Builds SQL Server scripts as plain strings that bring four tables to a fixed shape; nothing here
' runs them. Each function emits an IF NOT EXISTS statement that either creates the table whole
' or, when it already exists, adds each missing column in its own ALTER block. It then appends a
' second block that adds the named primary key unless an object of that name exists. The functions
' share no state, so they can be called alone and in any order. Only Dados_Vendas wraps its string
' building in Try and falls back to an empty string.
Partial Public Class Script
    ''' <summary>
    ''' The returned text has no GO separators, so when sent as one command it forms a single batch,
    ''' with the create-or-alter statement first and the key block after it. The key block must stay
    ''' second, since it names columns that the ALTER branch may only just have added. The five key
    ''' columns are exactly the five NOT NULL columns, as a primary key requires. Making any of them
    ''' nullable in the CREATE list would make the key block fail on every newly created table.
    ''' </summary>
    Private Shared Function Dados_Ecf() As String
        ' The existence checks make the script safe to run again. Existing columns are never
        ' altered or dropped, so changing a type or nullability here reaches only new tables, and
        ' each column definition appears twice: in the CREATE list and in its ALTER block. Both
        ' copies must be kept the same, but for the DEFAULT that a NOT NULL column takes in its
        ' ALTER block to fill the rows already there. Tables and columns are matched by name only,
        ' in any schema.
        Dim Retorno As String = " IF NOT EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME ='TB_DADOS_ECF') " & vbCrLf &
                                " BEGIN " & vbCrLf &
                                " 	CREATE TABLE TB_DADOS_ECF( " & vbCrLf &
                                " 				 DTA_ECF DATETIME NOT NULL, " & vbCrLf &
                                " 				 NRO_TERMINAL VARCHAR(3) NOT NULL, " & vbCrLf &
                                " 				 COD_LOJA VARCHAR(10) NOT NULL, " & vbCrLf &
                                " 				 NRO_SERIE VARCHAR(30), " & vbCrLf &
                                " 				 COD_TRIBUTADO VARCHAR(4) NOT NULL, " & vbCrLf &
                                " 				 PER_TRIBUTACAO DECIMAL(5,2) NOT NULL, " & vbCrLf &
                                " 				 VLR_VENDA DECIMAL(12,2), " & vbCrLf &
                                " 				 VLR_ICM DECIMAL(12,2)) " & vbCrLf &
                                " END " & vbCrLf &
                                " ELSE " & vbCrLf &
                                " BEGIN " & vbCrLf &
                                " 	IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DTA_ECF' AND  " & vbCrLf &
                                " 							 OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_ECF')) " & vbCrLf &
                                " 	BEGIN " & vbCrLf &
                                " 		 ALTER TABLE TB_DADOS_ECF " & vbCrLf &
                                " 			ADD DTA_ECF DATETIME NOT NULL DEFAULT GETDATE() " & vbCrLf &
                                " 	END " & vbCrLf &
                                " 	IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_TERMINAL' AND  " & vbCrLf &
                                " 							 OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_ECF')) " & vbCrLf &
                                " 	BEGIN " & vbCrLf &
                                " 		 ALTER TABLE TB_DADOS_ECF " & vbCrLf &
                                " 			ADD NRO_TERMINAL VARCHAR(3) NOT NULL DEFAULT '' " & vbCrLf &
                                " 	END " & vbCrLf &
                                " 	IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_LOJA' AND  " & vbCrLf &
                                " 							 OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_ECF')) " & vbCrLf &
                                " 	BEGIN " & vbCrLf &
                                " 		 ALTER TABLE TB_DADOS_ECF " & vbCrLf &
                                " 			ADD COD_LOJA VARCHAR(10) NOT NULL DEFAULT '' " & vbCrLf &
                                " 	END " & vbCrLf &
                                " 	IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_SERIE' AND  " & vbCrLf &
                                " 							 OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_ECF')) " & vbCrLf &
                                " 	BEGIN " & vbCrLf &
                                " 		 ALTER TABLE TB_DADOS_ECF " & vbCrLf &
                                " 			ADD NRO_SERIE VARCHAR(30) " & vbCrLf &
                                " 	END " & vbCrLf &
                                " 	IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_TRIBUTADO' AND  " & vbCrLf &
                                " 							 OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_ECF')) " & vbCrLf &
                                " 	BEGIN " & vbCrLf &
                                " 		 ALTER TABLE TB_DADOS_ECF " & vbCrLf &
                                " 			ADD COD_TRIBUTADO VARCHAR(4) NOT NULL DEFAULT '' " & vbCrLf &
                                " 	END " & vbCrLf &
                                " 	IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'PER_TRIBUTACAO' AND  " & vbCrLf &
                                " 							 OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_ECF')) " & vbCrLf &
                                " 	BEGIN " & vbCrLf &
                                " 		 ALTER TABLE TB_DADOS_ECF " & vbCrLf &
                                " 			ADD PER_TRIBUTACAO DECIMAL(5,2) NOT NULL DEFAULT 0 " & vbCrLf &
                                " 	END " & vbCrLf &
                                " 	IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'VLR_VENDA' AND  " & vbCrLf &
                                " 							 OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_ECF')) " & vbCrLf &
                                " 	BEGIN " & vbCrLf &
                                " 		 ALTER TABLE TB_DADOS_ECF " & vbCrLf &
                                " 			ADD VLR_VENDA DECIMAL(12,2) " & vbCrLf &
                                " 	END " & vbCrLf &
                                " 	IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'VLR_ICM' AND  " & vbCrLf &
                                " 							 OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_ECF')) " & vbCrLf &
                                " 	BEGIN " & vbCrLf &
                                " 		 ALTER TABLE TB_DADOS_ECF " & vbCrLf &
                                " 			ADD VLR_ICM DECIMAL(12,2) " & vbCrLf &
                                " 	END " & vbCrLf &
                                " END " & vbCrLf

        ' Existence is tested only by constraint name in SYS.OBJECTS, in any schema and for any
        ' object type. If the table already has a primary key under another name, this test still
        ' passes, and ADD CONSTRAINT then fails because a table can hold only one primary key. On
        ' an upgraded table the rows must also be unique on the five columns. For example, two old
        ' rows that both took '' for a newly added NRO_TERMINAL, and otherwise match on DTA_ECF,
        ' COD_LOJA, COD_TRIBUTADO and PER_TRIBUTACAO, make the constraint fail.
        Retorno &= " IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_DADOS_ECF_PK') " & vbCrLf &
                    " BEGIN " & vbCrLf &
                    " 	ALTER TABLE TB_DADOS_ECF " & vbCrLf &
                    " 		ADD CONSTRAINT TB_DADOS_ECF_PK PRIMARY KEY(DTA_ECF, NRO_TERMINAL, COD_LOJA, COD_TRIBUTADO, PER_TRIBUTACAO) " & vbCrLf &
                    " END " & vbCrLf

        ' Retorno now holds the table statement followed by the key block. The text depends on no
        ' input, so every call returns the same string.
        Return Retorno
    End Function

    ''' <summary>
    ''' Uses the same create-or-add pattern for TB_DADOS_OPERACAO with thirteen columns: ten NOT
    ''' NULL and three nullable (IDE_CFOP, PER_DESONERADO and FLG_DESONERADO). Unlike Dados_Ecf,
    ''' several ALTER defaults are non-empty literals ('1', 'T', '040', 'V', 'S'). Rows already
    ''' present when such a column is added take that literal rather than an empty string or zero.
    ''' </summary>
    Private Shared Function Dados_Operacao() As String
        ' The CREATE list carries no DEFAULT clauses, but each ALTER ... ADD ... DEFAULT leaves a
        ' default constraint on the new column, in this function and in the other three. A table
        ' created here therefore rejects an INSERT that omits COD_TRIBUTACAO. A table that gained
        ' the column through the ALTER branch accepts the same INSERT and stores 'T'.
        ' PER_TRIBUTACAO is DECIMAL(6,2) here and DECIMAL(5,2) in TB_DADOS_ECF. Both copies of
        ' each definition inside this function must still match each other.
        Dim Retorno As String = " IF NOT EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_DADOS_OPERACAO') " & vbCrLf &
                                " BEGIN " & vbCrLf &
                                " 		CREATE TABLE TB_DADOS_OPERACAO( " & vbCrLf &
                                " 					 COD_CLASSIFICACAO VARCHAR(2) NOT NULL, " & vbCrLf &
                                " 					 COD_TRIBUTACAO CHAR(1) NOT NULL, " & vbCrLf &
                                " 					 COD_SITUACAO VARCHAR(10) NOT NULL, " & vbCrLf &
                                " 					 FLG_TIPO_OPERACAO VARCHAR(2) NOT NULL, " & vbCrLf &
                                " 					 FLG_OPERACAO VARCHAR(1) NOT NULL, " & vbCrLf &
                                " 					 PER_TRIBUTACAO DECIMAL (6,2) NOT NULL, " & vbCrLf &
                                " 					 FLG_CGCPF VARCHAR(1) NOT NULL, " & vbCrLf &
                                " 					 FLG_ESTADO VARCHAR(1) NOT NULL, " & vbCrLf &
                                " 					 COD_LOJA VARCHAR(10) NOT NULL, " & vbCrLf &
                                " 					 COD_PRODUTO VARCHAR(14) NOT NULL, " & vbCrLf &
                                "                IDE_CFOP INT, " & vbCrLf &
                                "                PER_DESONERADO DECIMAL(6,2), " & vbCrLf &
                                "                FLG_DESONERADO VARCHAR(2)) " & vbCrLf &
                                " END " & vbCrLf &
                                " ELSE " & vbCrLf &
                                " BEGIN " & vbCrLf &
                                " 		IF Not EXISTS(SELECT NAME FROM SYS.COLUMNS  " & vbCrLf &
                                " 								  WHERE NAME = 'COD_CLASSIFICACAO' AND " & vbCrLf &
                                " 								  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_OPERACAO')) " & vbCrLf &
                                " 		BEGIN " & vbCrLf &
                                " 			ALTER TABLE TB_DADOS_OPERACAO " & vbCrLf &
                                " 				ADD COD_CLASSIFICACAO VARCHAR(2) NOT NULL DEFAULT '1' " & vbCrLf &
                                " 		END " & vbCrLf &
                                " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS  " & vbCrLf &
                                " 								  WHERE NAME = 'COD_TRIBUTACAO' AND " & vbCrLf &
                                " 								  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_OPERACAO')) " & vbCrLf &
                                " 		BEGIN " & vbCrLf &
                                " 			ALTER TABLE TB_DADOS_OPERACAO " & vbCrLf &
                                " 				ADD COD_TRIBUTACAO CHAR(1) NOT NULL DEFAULT 'T' " & vbCrLf &
                                " 		END " & vbCrLf &
                                " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS  " & vbCrLf &
                                " 								  WHERE NAME = 'COD_SITUACAO' AND " & vbCrLf &
                                " 								  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_OPERACAO')) " & vbCrLf &
                                " 		BEGIN " & vbCrLf &
                                " 			ALTER TABLE TB_DADOS_OPERACAO " & vbCrLf &
                                " 				ADD COD_SITUACAO VARCHAR(10) NOT NULL DEFAULT '040' " & vbCrLf &
                                " 		END " & vbCrLf &
                                " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS  " & vbCrLf &
                                " 								  WHERE NAME = 'FLG_TIPO_OPERACAO' AND " & vbCrLf &
                                " 								  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_OPERACAO')) " & vbCrLf &
                                " 		BEGIN " & vbCrLf &
                                " 			ALTER TABLE TB_DADOS_OPERACAO " & vbCrLf &
                                " 				ADD FLG_TIPO_OPERACAO VARCHAR(2) NOT NULL DEFAULT 'V' " & vbCrLf &
                                " 		END " & vbCrLf &
                                " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS  " & vbCrLf &
                                " 								  WHERE NAME = 'FLG_OPERACAO' AND " & vbCrLf &
                                " 								  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_OPERACAO')) " & vbCrLf &
                                " 		BEGIN " & vbCrLf &
                                " 			ALTER TABLE TB_DADOS_OPERACAO " & vbCrLf &
                                " 				ADD FLG_OPERACAO VARCHAR(1) NOT NULL DEFAULT 'S' " & vbCrLf &
                                " 		END " & vbCrLf &
                                " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS  " & vbCrLf &
                                " 								  WHERE NAME = 'PER_TRIBUTACAO' AND " & vbCrLf &
                                " 								  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_OPERACAO')) " & vbCrLf &
                                " 		BEGIN " & vbCrLf &
                                " 			ALTER TABLE TB_DADOS_OPERACAO " & vbCrLf &
                                " 				ADD PER_TRIBUTACAO DECIMAL (6,2) NOT NULL DEFAULT 0 " & vbCrLf &
                                " 		END " & vbCrLf &
                                " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS  " & vbCrLf &
                                " 								  WHERE NAME = 'FLG_CGCPF' AND " & vbCrLf &
                                " 								  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_OPERACAO')) " & vbCrLf &
                                " 		BEGIN " & vbCrLf &
                                " 			ALTER TABLE TB_DADOS_OPERACAO " & vbCrLf &
                                " 				ADD FLG_CGCPF VARCHAR(1) NOT NULL DEFAULT '' " & vbCrLf &
                                " 		END " & vbCrLf &
                                " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS  " & vbCrLf &
                                " 								  WHERE NAME = 'FLG_ESTADO' AND " & vbCrLf &
                                " 								  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_OPERACAO')) " & vbCrLf &
                                " 		BEGIN " & vbCrLf &
                                " 			ALTER TABLE TB_DADOS_OPERACAO " & vbCrLf &
                                " 				ADD FLG_ESTADO VARCHAR(1) NOT NULL DEFAULT '' " & vbCrLf &
                                " 		END " & vbCrLf &
                                " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS  " & vbCrLf &
                                " 								  WHERE NAME = 'COD_LOJA' AND " & vbCrLf &
                                " 								  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_OPERACAO')) " & vbCrLf &
                                " 		BEGIN " & vbCrLf &
                                " 			ALTER TABLE TB_DADOS_OPERACAO " & vbCrLf &
                                " 				ADD COD_LOJA VARCHAR(10) NOT NULL DEFAULT '' " & vbCrLf &
                                " 		END " & vbCrLf &
                                " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS  " & vbCrLf &
                                " 								  WHERE NAME = 'COD_PRODUTO' AND " & vbCrLf &
                                " 								  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_OPERACAO')) " & vbCrLf &
                                " 		BEGIN " & vbCrLf &
                                " 			ALTER TABLE TB_DADOS_OPERACAO " & vbCrLf &
                                " 				ADD COD_PRODUTO VARCHAR(14) NOT NULL DEFAULT '' " & vbCrLf &
                                " 		END " & vbCrLf &
                                " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS  " & vbCrLf &
                                " 								  WHERE NAME = 'IDE_CFOP' AND " & vbCrLf &
                                " 								  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_OPERACAO')) " & vbCrLf &
                                " 		BEGIN " & vbCrLf &
                                " 			ALTER TABLE TB_DADOS_OPERACAO " & vbCrLf &
                                " 				ADD IDE_CFOP INT " & vbCrLf &
                                " 		END " & vbCrLf &
                                " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS  " & vbCrLf &
                                " 								  WHERE NAME = 'PER_DESONERADO' AND " & vbCrLf &
                                " 								  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_OPERACAO')) " & vbCrLf &
                                " 		BEGIN " & vbCrLf &
                                " 			ALTER TABLE TB_DADOS_OPERACAO " & vbCrLf &
                                " 				ADD PER_DESONERADO DECIMAL(6,2) " & vbCrLf &
                                " 		END " & vbCrLf &
                                " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS  " & vbCrLf &
                                " 								  WHERE NAME = 'FLG_DESONERADO' AND " & vbCrLf &
                                " 								  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_OPERACAO')) " & vbCrLf &
                                " 		BEGIN " & vbCrLf &
                                " 			ALTER TABLE TB_DADOS_OPERACAO " & vbCrLf &
                                " 				ADD FLG_DESONERADO VARCHAR(2) " & vbCrLf &
                                " 		END " & vbCrLf &
                                " END " & vbCrLf

        ' The key spans seven columns. COD_TRIBUTACAO, COD_SITUACAO and PER_TRIBUTACAO are NOT
        ' NULL but sit outside it, so only one row can exist per combination of COD_CLASSIFICACAO,
        ' the three FLG_ operation columns, FLG_ESTADO, COD_LOJA and COD_PRODUTO. For example,
        ' inserting PER_TRIBUTACAO 12 and then 18 with the same seven key values fails on the
        ' second row. IDE_CFOP, PER_DESONERADO and FLG_DESONERADO allow NULL, so they cannot be
        ' added to this list unless they first become NOT NULL in both copies.
        Retorno &= " IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_DADOS_OPERACAO_PK') " & vbCrLf &
                   " BEGIN " & vbCrLf &
                   " 	 ALTER TABLE TB_DADOS_OPERACAO " & vbCrLf &
                   " 		ADD CONSTRAINT TB_DADOS_OPERACAO_PK PRIMARY KEY (COD_CLASSIFICACAO, " & vbCrLf &
                   " 													             FLG_TIPO_OPERACAO, " & vbCrLf &
                   " 													             FLG_OPERACAO, " & vbCrLf &
                   " 													             FLG_CGCPF, " & vbCrLf &
                   "                                                      FLG_ESTADO, " & vbCrLf &
                   " 													             COD_LOJA,  " & vbCrLf &
                   " 													             COD_PRODUTO)  " & vbCrLf &
                   " END " & vbCrLf

        ' As in Dados_Ecf, the key block stays after the table statement because it names columns
        ' that the ALTER branch may have just added.
        Return Retorno
    End Function

    ''' <summary>
    ''' TB_DADOS_SANGRIA has six columns. The four NOT NULL ones together form the whole primary
    ''' key, while FLG_PRINCIPAL and DTA_ULT_ALTERACAO stay nullable. The table test selects
    ''' OBJECT_ID and the column tests use SELECT *. These behave the same as the NAME selects in
    ''' the other functions, since EXISTS only asks whether any row comes back.
    ''' </summary>
    Private Shared Function Dados_Sangria() As String
        ' The CREATE list puts FLG_PRINCIPAL before DTA_ULT_ALTERACAO, but the ALTER blocks add
        ' DTA_ULT_ALTERACAO first, and ADD appends each new column at the end of the table. A
        ' table that lacked both columns therefore ends up with them in the opposite order from a
        ' freshly created one. SELECT * and any positional read will see a different column order
        ' depending on which branch built the table.
        Dim Retorno As String = " IF NOT EXISTS(SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_SANGRIA') " & vbCrLf &
                                " BEGIN " & vbCrLf &
                                " 		CREATE TABLE TB_DADOS_SANGRIA( " & vbCrLf &
                                " 					 COD_PLANO_CONTAS VARCHAR(3) NOT NULL, " & vbCrLf &
                                " 					 COD_RELACIONADO VARCHAR(7) NOT NULL, " & vbCrLf &
                                " 					 FLG_RELACIONADO VARCHAR(2) NOT NULL, " & vbCrLf &
                                "                 COD_LOJA VARCHAR(10) NOT NULL, " & vbCrLf &
                                "                 FLG_PRINCIPAL VARCHAR(2), " & vbCrLf &
                                " 					 DTA_ULT_ALTERACAO DATETIME) " & vbCrLf &
                                "  " & vbCrLf &
                                " END " & vbCrLf &
                                " ELSE " & vbCrLf &
                                " BEGIN " & vbCrLf &
                                " 		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                                "         					WHERE OBJECT_ID =  " & vbCrLf &
                                "         					 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_SANGRIA') AND  " & vbCrLf &
                                "         					  NAME = 'COD_PLANO_CONTAS') " & vbCrLf &
                                "         BEGIN  " & vbCrLf &
                                "         		ALTER TABLE TB_DADOS_SANGRIA " & vbCrLf &
                                "         				ADD COD_PLANO_CONTAS VARCHAR(3) NOT NULL DEFAULT '' " & vbCrLf &
                                "         END  " & vbCrLf &
                                " 		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                                "         					WHERE OBJECT_ID =  " & vbCrLf &
                                "         					 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_SANGRIA') AND  " & vbCrLf &
                                "         					  NAME = 'COD_RELACIONADO') " & vbCrLf &
                                "         BEGIN  " & vbCrLf &
                                "         		ALTER TABLE TB_DADOS_SANGRIA " & vbCrLf &
                                "         				ADD  COD_RELACIONADO VARCHAR(7) NOT NULL DEFAULT '' " & vbCrLf &
                                "         END  " & vbCrLf &
                                " 		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                                "         					WHERE OBJECT_ID =  " & vbCrLf &
                                "         					 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_SANGRIA') AND  " & vbCrLf &
                                "         					  NAME = 'FLG_RELACIONADO') " & vbCrLf &
                                "         BEGIN  " & vbCrLf &
                                "         		ALTER TABLE TB_DADOS_SANGRIA " & vbCrLf &
                                "         				ADD FLG_RELACIONADO VARCHAR(2) NOT NULL DEFAULT '' " & vbCrLf &
                                "         END  " & vbCrLf &
                                " 		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                                "         					WHERE OBJECT_ID =  " & vbCrLf &
                                "         					 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_SANGRIA') AND  " & vbCrLf &
                                "         					  NAME = 'COD_LOJA') " & vbCrLf &
                                "         BEGIN  " & vbCrLf &
                                "         		ALTER TABLE TB_DADOS_SANGRIA " & vbCrLf &
                                "         				ADD COD_LOJA VARCHAR(10) NOT NULL DEFAULT '' " & vbCrLf &
                                "         END  " & vbCrLf &
                                " 		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                                "         					WHERE OBJECT_ID =  " & vbCrLf &
                                "         					 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_SANGRIA') AND  " & vbCrLf &
                                "         					  NAME = 'DTA_ULT_ALTERACAO') " & vbCrLf &
                                "         BEGIN  " & vbCrLf &
                                "         		ALTER TABLE TB_DADOS_SANGRIA " & vbCrLf &
                                "         				ADD DTA_ULT_ALTERACAO DATETIME " & vbCrLf &
                                "         END  " & vbCrLf &
                                " 		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                                "         					WHERE OBJECT_ID =  " & vbCrLf &
                                "         					 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_SANGRIA') AND  " & vbCrLf &
                                "         					  NAME = 'FLG_PRINCIPAL') " & vbCrLf &
                                "         BEGIN  " & vbCrLf &
                                "         		ALTER TABLE TB_DADOS_SANGRIA " & vbCrLf &
                                "         				ADD FLG_PRINCIPAL VARCHAR(2) " & vbCrLf &
                                "         END  " & vbCrLf &
                                " END " & vbCrLf

        ' Every column in this key is NOT NULL in both copies of its definition. On an upgraded
        ' table, rows that took '' for a newly added COD_LOJA or FLG_RELACIONADO and match on the
        ' other key columns collide, and the constraint is then not created.
        Retorno &= " IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_DADOS_SANGRIA_PK') " & vbCrLf &
                   " BEGIN " & vbCrLf &
                   " 		ALTER TABLE TB_DADOS_SANGRIA " & vbCrLf &
                   " 			ADD CONSTRAINT TB_DADOS_SANGRIA_PK PRIMARY KEY(COD_PLANO_CONTAS, COD_RELACIONADO, FLG_RELACIONADO, COD_LOJA) " & vbCrLf &
                   " END " & vbCrLf

        ' The result contains the table statement and then the key block, and does not change
        ' between calls.
        Return Retorno
    End Function

    ''' <summary>
    ''' Builds TB_DADOS_VENDAS the same way as the other three functions, but inside a Try block.
    ''' The table has eight columns, five of them NOT NULL. The key uses four of those five and
    ''' leaves out STS_VENDA. A new row that differs from an existing one only in STS_VENDA is
    ''' therefore rejected as a duplicate key.
    ''' </summary>
    Private Shared Function Dados_Vendas() As String
        ' No initial value is needed: the Try path assigns Retorno before its first append, and
        ' the Catch path sets String.Empty, so Return always sees an assigned value.
        Dim Retorno As String
        ' Only string concatenation runs inside this block. The Catch below turns any exception
        ' raised here into an empty result instead of letting it propagate.
        Try
            ' Many fragments here lack a leading or trailing space, as in "'TB_DADOS_VENDAS')"
            ' followed by " BEGIN" or "END" at the start of a piece. The vbCrLf ending each
            ' fragment is what keeps adjacent tokens apart, so any rewrite must keep it or add a
            ' space. NRO_CGCPF and COD_CONSUMIDOR are both VARCHAR(15), and COD_CLIENTE is
            ' VARCHAR(7). All three are nullable in both copies.
            Retorno = " IF NOT EXISTS( SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_DADOS_VENDAS')" & vbCrLf &
                      " BEGIN" & vbCrLf &
                      "		CREATE TABLE TB_DADOS_VENDAS(" & vbCrLf &
                      "					 NRO_VENDA VARCHAR(7) NOT NULL, " & vbCrLf &
                      "					 DTA_HRA_VENDA DATETIME NOT NULL, " & vbCrLf &
                      "					 COD_LOJA VARCHAR(10) NOT NULL, " & vbCrLf &
                      "					 STS_VENDA VARCHAR(1) NOT NULL, " & vbCrLf &
                      "					 FLG_DADOS_VENDAS VARCHAR(2) NOT NULL, " & vbCrLf &
                      "					 COD_CLIENTE VARCHAR(7), " & vbCrLf &
                      "					 COD_CONSUMIDOR VARCHAR(15), " & vbCrLf &
                      "               NRO_CGCPF VARCHAR(15) ) " & vbCrLf &
                      " END" & vbCrLf &
                      " ELSE" & vbCrLf &
                      " BEGIN" & vbCrLf &
                      "	    IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_VENDA' AND OBJECT_ID = " & vbCrLf &
                      "							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_VENDAS'))" & vbCrLf &
                      "	    BEGIN" & vbCrLf &
                      "				ALTER TABLE TB_DADOS_VENDAS" & vbCrLf &
                      "					ADD  NRO_VENDA VARCHAR(7) NOT NULL DEFAULT ''" & vbCrLf &
                      "	    END" & vbCrLf &
                      "	    IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DTA_HRA_VENDA' AND OBJECT_ID = " & vbCrLf &
                      "							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_VENDAS'))" & vbCrLf &
                      "	    BEGIN" & vbCrLf &
                      "				ALTER TABLE TB_DADOS_VENDAS" & vbCrLf &
                      "					ADD DTA_HRA_VENDA DATETIME NOT NULL DEFAULT GETDATE()" & vbCrLf &
                      "	    END" & vbCrLf &
                      "	    IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_LOJA' AND OBJECT_ID = " & vbCrLf &
                      "							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_VENDAS'))" & vbCrLf &
                      "	    BEGIN" & vbCrLf &
                      "				ALTER TABLE TB_DADOS_VENDAS" & vbCrLf &
                      "					ADD COD_LOJA VARCHAR(10) NOT NULL DEFAULT ''" & vbCrLf &
                      "	    END" & vbCrLf &
                      "	    IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'STS_VENDA' AND OBJECT_ID = " & vbCrLf &
                      "							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_VENDAS'))" & vbCrLf &
                      "	    BEGIN" & vbCrLf &
                      "				ALTER TABLE TB_DADOS_VENDAS" & vbCrLf &
                      "					ADD STS_VENDA VARCHAR(1) NOT NULL DEFAULT ''" & vbCrLf &
                      "	    END" & vbCrLf &
                      "	    IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'FLG_DADOS_VENDAS' AND OBJECT_ID = " & vbCrLf &
                      "							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_VENDAS'))" & vbCrLf &
                      "	    BEGIN" & vbCrLf &
                      "				ALTER TABLE TB_DADOS_VENDAS" & vbCrLf &
                      "					ADD FLG_DADOS_VENDAS VARCHAR(2) NOT NULL DEFAULT ''" & vbCrLf &
                      "	    END" & vbCrLf &
                      "	    IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_CLIENTE' AND OBJECT_ID = " & vbCrLf &
                      "							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_VENDAS'))" & vbCrLf &
                      "	    BEGIN" & vbCrLf &
                      "				ALTER TABLE TB_DADOS_VENDAS" & vbCrLf &
                      "					ADD COD_CLIENTE VARCHAR(7)" & vbCrLf &
                      "	    END" & vbCrLf &
                      "	    IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_CONSUMIDOR' AND OBJECT_ID = " & vbCrLf &
                      "							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_VENDAS'))" & vbCrLf &
                      "	    BEGIN" & vbCrLf &
                      "				ALTER TABLE TB_DADOS_VENDAS" & vbCrLf &
                      "					ADD COD_CONSUMIDOR VARCHAR(15)" & vbCrLf &
                      "	    END" & vbCrLf &
                      "	    IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_CGCPF' AND OBJECT_ID = " & vbCrLf &
                      "							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_VENDAS'))" & vbCrLf &
                      "	    BEGIN" & vbCrLf &
                      "				ALTER TABLE TB_DADOS_VENDAS" & vbCrLf &
                      "					ADD NRO_CGCPF VARCHAR(15) " & vbCrLf &
                      "	    END" & vbCrLf &
                      "END" & vbCrLf

            ' This fragment starts with "IF" directly after the previous fragment's closing "END".
            ' Without the vbCrLf between them the text would read "ENDIF" and the batch would not
            ' parse. The four key columns are all NOT NULL. On an upgraded table, rows that took
            ' '' for a newly added NRO_VENDA or FLG_DADOS_VENDAS, and match on the other key
            ' columns, make the constraint fail.
            Retorno &= "IF NOT EXISTS( SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_DADOS_VENDAS_PK')" & vbCrLf &
                       "BEGIN" & vbCrLf &
                       "		ALTER TABLE TB_DADOS_VENDAS" & vbCrLf &
                       "			ADD CONSTRAINT TB_DADOS_VENDAS_PK PRIMARY KEY(NRO_VENDA , " & vbCrLf &
                       "								                               DTA_HRA_VENDA, " & vbCrLf &
                       "								                               COD_LOJA," & vbCrLf &
                       "								                               FLG_DADOS_VENDAS)" & vbCrLf &
                       "END" & vbCrLf

        Catch ex As Exception
            ' The exception object is dropped, so a caller gets String.Empty with no trace of what
            ' went wrong. It cannot tell this case from a successful build except by checking for
            ' the empty string.
            Retorno = String.Empty
        End Try
        ' Returns either the full two-block script or String.Empty, and never Nothing.
        Return Retorno
    End Function
End Class
