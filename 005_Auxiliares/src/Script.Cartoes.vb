' Builds T-SQL scripts for SQL Server, one per shared function, that bring a table to a fixed
' shape without failing when parts of it already exist. Each script creates the table when
' sys.tables has no row with its name. Otherwise it checks sys.columns one column at a time and
' adds any missing column, with the type and nullability used in the CREATE. A second batch,
' appended after that block, adds the named primary key only when sys.objects has no object with
' that name. The functions share no state and only return text, which the caller must execute
' against the target database.
Partial Public Class Script
    ''' <summary>
    ''' Returns the script for TB_CARTOES, whose two columns together form the primary key. The text
    ''' is built in two pieces: the create-or-alter block, then the constraint block.
    ''' </summary>
    Private Shared Function Cartoes() As String
        Try
            ' The IF/ELSE splits on whether the table exists. On a new database the CREATE runs
            ' and the ELSE branch is skipped. On an existing one, only the ALTERs for absent
            ' columns run, so running the script again changes nothing. The column lookup finds
            ' the table by name in sys.tables with no schema filter, so a TB_CARTOES in any schema
            ' matches.
            Cartoes = " IF NOT EXISTS (SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_CARTOES') " & vbCrLf &
                      " BEGIN " & vbCrLf &
                      "                CREATE TABLE TB_CARTOES( " & vbCrLf &
                      "	                                 COD_CARTAO VARCHAR(10)  NOT NULL, " & vbCrLf &
                      "	                                 DSC_CARTAO VARCHAR(50)  NOT NULL) " & vbCrLf &
                      " END " & vbCrLf &
                      " ELSE " & vbCrLf &
                      " BEGIN " & vbCrLf &
                      "	               IF NOT EXISTS (SELECT NAME FROM sys.columns WHERE OBJECT_ID = " & vbCrLf &
                      "								                     (SELECT OBJECT_ID FROM sys.tables WHERE name = 'TB_CARTOES') " & vbCrLf &
                      "								                        AND NAME = 'COD_CARTAO') " & vbCrLf &
                      "                BEGIN " & vbCrLf &
                      "	                              ALTER TABLE TB_CARTOES " & vbCrLf &
                      "		                                    ADD COD_CARTAO VARCHAR(10)  NOT NULL " & vbCrLf &
                      "                END " & vbCrLf &
                      "	               IF NOT EXISTS (SELECT NAME FROM sys.columns WHERE OBJECT_ID =  " & vbCrLf &
                      "						                     		(SELECT OBJECT_ID FROM sys.tables WHERE name = 'TB_CARTOES') " & vbCrLf &
                      "								                                                                                       AND NAME = 'DSC_CARTAO') " & vbCrLf &
                      "                BEGIN " & vbCrLf &
                      "	                              ALTER TABLE TB_CARTOES " & vbCrLf &
                      "		                                    ADD DSC_CARTAO VARCHAR(50)  NOT NULL " & vbCrLf &
                      "                END " & vbCrLf &
                      " END  " & vbCrLf

            ' Appended after the first block so that both key columns exist when the constraint is
            ' added. A primary key needs NOT NULL columns, which is why COD_CARTAO and DSC_CARTAO
            ' are NOT NULL in both the CREATE and the ALTERs. The guard looks for the constraint
            ' by its name only, so a key under another name would not be detected.
            Cartoes += " IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_CARTOES1_PK') " & vbCrLf &
                      " BEGIN " & vbCrLf &
                      "	             ALTER TABLE TB_CARTOES " & vbCrLf &
                      "		               ADD CONSTRAINT TB_CARTOES1_PK PRIMARY KEY (COD_CARTAO, DSC_CARTAO) " & vbCrLf &
                      " END " & vbCrLf

        Catch ex As Exception
            ' Any exception while building the text turns into an empty string, so the caller gets
            ' an empty script instead of an error and should check for that before executing it.
            Cartoes = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Returns the script for TB_CENTRO_CUSTO, keyed on a code of up to three characters. It is
    ''' built in three pieces that must stay in this order, because the second piece continues the
    ''' IF begun in the first.
    ''' </summary>
    Private Shared Function Centro_Custo() As String
        Try
            ' This piece ends right after the CREATE's END without an ELSE. It becomes a complete
            ' IF/ELSE only once the next concatenation supplies the ELSE branch.
            Centro_Custo = "IF NOT EXISTS( SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_CENTRO_CUSTO')" & vbCrLf &
                           "BEGIN" & vbCrLf &
                           "		CREATE TABLE TB_CENTRO_CUSTO(" & vbCrLf &
                           "					COD_CENTRO_CUSTO VARCHAR(3) NOT NULL ," & vbCrLf &
                           "					DSC_CENTRO_CUSTO VARCHAR(50) NOT NULL," & vbCrLf &
                           "					FLAG_TIPO VARCHAR(1) NULL ," & vbCrLf &
                           "					FLAG_OPERACIONAL VARCHAR(1) NULL ," & vbCrLf &
                           "					DTA_ULT_ALTERACAO DATETIME NULL)" & vbCrLf &
                           "END" & vbCrLf

            ' Starts with ELSE, which binds to the IF NOT EXISTS on sys.tables in the previous
            ' piece. Each nested check adds one column only when it is absent. These checks run in
            ' a different order from the CREATE. An altered table therefore gets DTA_ULT_ALTERACAO
            ' before FLAG_TIPO and FLAG_OPERACIONAL, while a freshly created table has the two
            ' flags first.
            Centro_Custo += "ELSE" & vbCrLf &
                            "BEGIN" & vbCrLf &
                            "		IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS " & vbCrLf &
                            "								 WHERE NAME = 'COD_CENTRO_CUSTO' AND " & vbCrLf &
                            "								 OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CENTRO_CUSTO'))" & vbCrLf &
                            "		BEGIN" & vbCrLf &
                            "		ALTER TABLE TB_CENTRO_CUSTO" & vbCrLf &
                            "				  ADD COD_CENTRO_CUSTO VARCHAR(3) NOT NULL " & vbCrLf &
                            "		END" & vbCrLf &
                            "		IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS " & vbCrLf &
                            "								 WHERE NAME = 'DSC_CENTRO_CUSTO' AND " & vbCrLf &
                            "								 OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CENTRO_CUSTO'))" & vbCrLf &
                            "		BEGIN" & vbCrLf &
                            "			   ALTER TABLE TB_CENTRO_CUSTO" & vbCrLf &
                            "				  ADD DSC_CENTRO_CUSTO VARCHAR(50) NOT NULL " & vbCrLf &
                            "		END" & vbCrLf &
                            "		IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS " & vbCrLf &
                            "								 WHERE NAME = 'DTA_ULT_ALTERACAO' AND " & vbCrLf &
                            "								 OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CENTRO_CUSTO'))" & vbCrLf &
                            "		BEGIN" & vbCrLf &
                            "			   ALTER TABLE TB_CENTRO_CUSTO" & vbCrLf &
                            "				  ADD DTA_ULT_ALTERACAO DATETIME NULL " & vbCrLf &
                            "		END" & vbCrLf &
                            "		IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS " & vbCrLf &
                            "								 WHERE NAME = 'FLAG_TIPO' AND " & vbCrLf &
                            "								 OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CENTRO_CUSTO'))" & vbCrLf &
                            "		BEGIN" & vbCrLf &
                            "			   ALTER TABLE TB_CENTRO_CUSTO" & vbCrLf &
                            "				  ADD FLAG_TIPO VARCHAR(1) NULL " & vbCrLf &
                            "		END" & vbCrLf &
                            "		IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS " & vbCrLf &
                            "								 WHERE NAME = 'FLAG_OPERACIONAL' AND " & vbCrLf &
                            "								 OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CENTRO_CUSTO'))" & vbCrLf &
                            "		BEGIN" & vbCrLf &
                            "			   ALTER TABLE TB_CENTRO_CUSTO" & vbCrLf &
                            "				  ADD FLAG_OPERACIONAL VARCHAR(1) NULL" & vbCrLf &
                            "		END" & vbCrLf &
                            "END" & vbCrLf

            ' A separate IF after the create-or-alter block, so it runs for both new and existing
            ' tables. Only COD_CENTRO_CUSTO is in the key, and it is NOT NULL, as a primary key
            ' requires.
            Centro_Custo += "IF NOT EXISTS ( SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_CENTRO_CUSTO_PK')" & vbCrLf &
                            "BEGIN" & vbCrLf &
                            "		ALTER TABLE TB_CENTRO_CUSTO " & vbCrLf &
                            "			ADD CONSTRAINT TB_CENTRO_CUSTO_PK PRIMARY KEY (COD_CENTRO_CUSTO)" & vbCrLf &
                            "END" & vbCrLf

        Catch ex As Exception
            ' Same fallback as the other builders: any exception yields an empty script rather
            ' than propagating.
            Centro_Custo = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Returns the script for TB_CEP, keyed on NRO_CEP alone. DSC_ENDERECO is the only other NOT
    ''' NULL column; the remaining five columns accept NULL.
    ''' </summary>
    Private Shared Function CEP() As String
        Try
            ' The DTA_ULT_ALTERACAO and COD_USUARIO pieces are joined without vbCrLf, but the
            ' space after the comma still separates the tokens, so the CREATE parses the same.
            ' Example: if TB_CEP already exists with only NRO_CEP and DSC_ENDERECO, the ELSE
            ' branch skips those two checks. It then adds DSC_MUNICIPIO, UF, COD_MUNICIPIO,
            ' DTA_ULT_ALTERACAO and COD_USUARIO in that order.
            CEP = " IF NOT EXISTS (SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_CEP')  " & vbCrLf &
                  " BEGIN " & vbCrLf &
                  " 		CREATE TABLE TB_CEP( " & vbCrLf &
                  " 				NRO_CEP VARCHAR(10) NOT NULL, " & vbCrLf &
                  " 				DSC_ENDERECO VARCHAR(100) NOT NULL, " & vbCrLf &
                  " 				DSC_MUNICIPIO VARCHAR(100), " & vbCrLf &
                  " 				UF VARCHAR(2), " & vbCrLf &
                  " 				COD_MUNICIPIO VARCHAR(50), " & vbCrLf &
                  "           DTA_ULT_ALTERACAO DATETIME, " &
                  "           COD_USUARIO VARCHAR(5)) " & vbCrLf &
                  " 				 " & vbCrLf &
                  " END " & vbCrLf &
                  " ELSE " & vbCrLf &
                  " BEGIN " & vbCrLf &
                  " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_CEP' AND  " & vbCrLf &
                  " 					  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CEP')) " & vbCrLf &
                  " 		BEGIN " & vbCrLf &
                  " 			 ALTER TABLE TB_CEP " & vbCrLf &
                  " 				ADD NRO_CEP VARCHAR(10) NOT NULL " & vbCrLf &
                  " 		END " & vbCrLf &
                  " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DSC_ENDERECO' AND  " & vbCrLf &
                  " 					  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CEP')) " & vbCrLf &
                  " 		BEGIN " & vbCrLf &
                  " 			 ALTER TABLE TB_CEP " & vbCrLf &
                  " 				ADD DSC_ENDERECO VARCHAR(100) NOT NULL " & vbCrLf &
                  " 		END " & vbCrLf &
                  " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DSC_MUNICIPIO' AND  " & vbCrLf &
                  " 					  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CEP')) " & vbCrLf &
                  " 		BEGIN " & vbCrLf &
                  " 			 ALTER TABLE TB_CEP " & vbCrLf &
                  " 				ADD DSC_MUNICIPIO VARCHAR(100) " & vbCrLf &
                  " 		END " & vbCrLf &
                  " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'UF' AND  " & vbCrLf &
                  " 					  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CEP')) " & vbCrLf &
                  " 		BEGIN " & vbCrLf &
                  " 			 ALTER TABLE TB_CEP " & vbCrLf &
                  " 				ADD UF VARCHAR(2) " & vbCrLf &
                  " 		END " & vbCrLf &
                  " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_MUNICIPIO' AND  " & vbCrLf &
                  " 					  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CEP')) " & vbCrLf &
                  " 		BEGIN " & vbCrLf &
                  " 			 ALTER TABLE TB_CEP " & vbCrLf &
                  " 				ADD COD_MUNICIPIO VARCHAR(50) " & vbCrLf &
                  " 		END " & vbCrLf &
                  " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DTA_ULT_ALTERACAO' AND  " & vbCrLf &
                  " 					  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CEP')) " & vbCrLf &
                  " 		BEGIN " & vbCrLf &
                  " 			 ALTER TABLE TB_CEP " & vbCrLf &
                  " 				ADD DTA_ULT_ALTERACAO DATETIME " & vbCrLf &
                  " 		END " & vbCrLf &
                  " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_USUARIO' AND  " & vbCrLf &
                  " 					  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CEP')) " & vbCrLf &
                  " 		BEGIN " & vbCrLf &
                  " 			 ALTER TABLE TB_CEP " & vbCrLf &
                  " 				ADD COD_USUARIO VARCHAR(5) " & vbCrLf &
                  " 		END " & vbCrLf &
                  " END " & vbCrLf

            ' Unlike the other constraint blocks, this one also checks that TB_CEP exists before
            ' altering it. When the block above has already run, the table is present and the
            ' inner check passes.
            CEP += " IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_CEP_PK') " & vbCrLf &
                   " BEGIN " & vbCrLf &
                   " 		IF EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_CEP') " & vbCrLf &
                   " 		BEGIN " & vbCrLf &
                   " 				ALTER TABLE TB_CEP  " & vbCrLf &
                   " 					ADD CONSTRAINT TB_CEP_PK PRIMARY KEY (NRO_CEP) " & vbCrLf &
                   " 		END " & vbCrLf &
                   " END " & vbCrLf

        Catch ex As Exception
            ' Returns an empty string on any exception, like the other private builders.
            CEP = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Returns the script for TB_CFEC. Unlike the other functions here, it is Public and has no
    ''' Try, so an exception while building the text reaches the caller instead of becoming an empty
    ''' string.
    ''' </summary>
    Public Shared Function CFEC() As String
        ' Exactly five columns are NOT NULL: COD_LOJA, DTA_HRA_VENDA, NRO_VENDA, NRO_SERIE and
        ' NRO_MODELO, the same five the primary key uses at the end; every other column is
        ' nullable. The NRO_CANCELAMENTO and KEY_CANCELAMENTO pieces rely on their trailing space
        ' to separate tokens. VLR_DESC DECIMAL(12,2) holds up to ten integer digits and two
        ' decimals, so its largest value is 9999999999.99. The ELSE branch checks all fifteen
        ' columns one by one, in the same order as the CREATE.
        CFEC = " IF NOT EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_CFEC') " & vbCrLf &
               " BEGIN " & vbCrLf &
               " 	 CREATE TABLE TB_CFEC( " & vbCrLf &
               " 					COD_LOJA VARCHAR(4) NOT NULL, " & vbCrLf &
               " 					DTA_HRA_VENDA DATETIME NOT NULL, " & vbCrLf &
               " 					NRO_VENDA VARCHAR(7) NOT NULL, " & vbCrLf &
               " 					NRO_SERIE VARCHAR(3) NOT NULL, " & vbCrLf &
               " 					NRO_MODELO VARCHAR(2) NOT NULL, " & vbCrLf &
               " 					NRO_CONTROLE VARCHAR(10), " & vbCrLf &
               " 					KEY_ACESSO VARCHAR(50), " & vbCrLf &
               " 					NRO_PROTOCOLO VARCHAR(20), " & vbCrLf &
               " 					NRO_CNPJ VARCHAR(15), " & vbCrLf &
               " 					VLR_DESC DECIMAL(12,2), " & vbCrLf &
               " 					STS_CFEC VARCHAR(2), " & vbCrLf &
               "                NRO_CANCELAMENTO VARCHAR(10), " &
               "                KEY_CANCELAMENTO VARCHAR(50), " &
               "                DTA_CANCELAMENTO DATETIME, " & vbCrLf &
               "                NRO_FABRICACAO VARCHAR(50)) " & vbCrLf &
               " END " & vbCrLf &
               " ELSE " & vbCrLf &
               " BEGIN " & vbCrLf &
               " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_LOJA' AND  " & vbCrLf &
               " 						OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CFEC')) " & vbCrLf &
               " 		BEGIN " & vbCrLf &
               " 			ALTER TABLE TB_CFEC  " & vbCrLf &
               " 				ADD COD_LOJA VARCHAR(4) NOT NULL " & vbCrLf &
               " 		END " & vbCrLf &
               " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DTA_HRA_VENDA' AND  " & vbCrLf &
               " 						OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CFEC')) " & vbCrLf &
               " 		BEGIN " & vbCrLf &
               " 			ALTER TABLE TB_CFEC  " & vbCrLf &
               " 				ADD DTA_HRA_VENDA DATETIME NOT NULL " & vbCrLf &
               " 		END " & vbCrLf &
               " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_VENDA' AND  " & vbCrLf &
               " 						OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CFEC')) " & vbCrLf &
               "  		BEGIN " & vbCrLf &
               " 			ALTER TABLE TB_CFEC  " & vbCrLf &
               " 				ADD NRO_VENDA VARCHAR(7) NOT NULL " & vbCrLf &
               " 		END " & vbCrLf &
               " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_SERIE' AND  " & vbCrLf &
               "  						OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CFEC')) " & vbCrLf &
               " 		BEGIN " & vbCrLf &
               " 			ALTER TABLE TB_CFEC  " & vbCrLf &
               " 				ADD NRO_SERIE VARCHAR(3) NOT NULL " & vbCrLf &
               " 		END " & vbCrLf &
               " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_MODELO' AND  " & vbCrLf &
               " 						OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CFEC')) " & vbCrLf &
               " 		BEGIN " & vbCrLf &
               " 			ALTER TABLE TB_CFEC  " & vbCrLf &
               " 				ADD NRO_MODELO VARCHAR(2) NOT NULL " & vbCrLf &
               " 		END " & vbCrLf &
               " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_CONTROLE' AND  " & vbCrLf &
               " 						OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CFEC')) " & vbCrLf &
               " 		BEGIN " & vbCrLf &
               " 			ALTER TABLE TB_CFEC  " & vbCrLf &
               " 				ADD NRO_CONTROLE VARCHAR(10) " & vbCrLf &
               " 		END " & vbCrLf &
               " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'KEY_ACESSO' AND  " & vbCrLf &
               " 						OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CFEC')) " & vbCrLf &
               " 		BEGIN " & vbCrLf &
               " 			ALTER TABLE TB_CFEC  " & vbCrLf &
               " 				ADD KEY_ACESSO VARCHAR(50) " & vbCrLf &
               " 		END " & vbCrLf &
               " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_PROTOCOLO' AND  " & vbCrLf &
               " 						OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CFEC')) " & vbCrLf &
               " 		BEGIN " & vbCrLf &
               " 			ALTER TABLE TB_CFEC  " & vbCrLf &
               " 				ADD NRO_PROTOCOLO VARCHAR(20) " & vbCrLf &
               " 		END " & vbCrLf &
               " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_CNPJ' AND  " & vbCrLf &
               " 						OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CFEC')) " & vbCrLf &
               " 		BEGIN " & vbCrLf &
               " 			ALTER TABLE TB_CFEC  " & vbCrLf &
               " 				ADD NRO_CNPJ VARCHAR(15) " & vbCrLf &
               " 		END " & vbCrLf &
               " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'VLR_DESC' AND  " & vbCrLf &
               " 						OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CFEC')) " & vbCrLf &
               " 		BEGIN " & vbCrLf &
               " 			ALTER TABLE TB_CFEC  " & vbCrLf &
               " 				ADD VLR_DESC DECIMAL(12,2) " & vbCrLf &
               " 		END " & vbCrLf &
               " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'STS_CFEC' AND  " & vbCrLf &
               " 						OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CFEC')) " & vbCrLf &
               " 		BEGIN " & vbCrLf &
               " 			ALTER TABLE TB_CFEC  " & vbCrLf &
               " 				ADD STS_CFEC VARCHAR(2) " & vbCrLf &
               " 		END " & vbCrLf &
               " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_CANCELAMENTO' AND  " & vbCrLf &
               " 						OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CFEC')) " & vbCrLf &
               " 		BEGIN " & vbCrLf &
               " 			ALTER TABLE TB_CFEC  " & vbCrLf &
               " 				ADD NRO_CANCELAMENTO VARCHAR(10) " & vbCrLf &
               " 		END " & vbCrLf &
               " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'KEY_CANCELAMENTO' AND  " & vbCrLf &
               " 						OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CFEC')) " & vbCrLf &
               " 		BEGIN " & vbCrLf &
               " 			ALTER TABLE TB_CFEC  " & vbCrLf &
               " 				ADD KEY_CANCELAMENTO VARCHAR(50) " & vbCrLf &
               " 		END " & vbCrLf &
               " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DTA_CANCELAMENTO' AND  " & vbCrLf &
               " 						OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CFEC')) " & vbCrLf &
               " 		BEGIN " & vbCrLf &
               " 			ALTER TABLE TB_CFEC  " & vbCrLf &
               " 				ADD DTA_CANCELAMENTO DATETIME " & vbCrLf &
               " 		END " & vbCrLf &
               " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_FABRICACAO' AND  " & vbCrLf &
               " 						OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CFEC')) " & vbCrLf &
               " 		BEGIN " & vbCrLf &
               " 			ALTER TABLE TB_CFEC  " & vbCrLf &
               " 				ADD NRO_FABRICACAO VARCHAR(50) " & vbCrLf &
               " 		END " & vbCrLf &
               " END " & vbCrLf

        ' The composite key lists COD_LOJA, NRO_VENDA, DTA_HRA_VENDA, NRO_SERIE and NRO_MODELO in
        ' that order, which sets the key's index order regardless of column order in the table. A
        ' row is unique only on all five together, so the same NRO_VENDA can repeat when any of
        ' the other four differs.
        CFEC += " IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_CFEC_PK') " & vbCrLf &
                " BEGIN " & vbCrLf &
                " 		ALTER TABLE TB_CFEC " & vbCrLf &
                " 			ADD CONSTRAINT TB_CFEC_PK PRIMARY KEY(COD_LOJA, NRO_VENDA, DTA_HRA_VENDA, NRO_SERIE, NRO_MODELO) " & vbCrLf &
                " END " & vbCrLf

    End Function

    ''' <summary>
    ''' Returns the script for TB_CFOP, whose key is a generated number. IDE_CFOP is INT
    ''' IDENTITY(1,1), so the server numbers inserted rows 1, 2, 3 and so on. Inserts leave that
    ''' column out unless IDENTITY_INSERT is switched on.
    ''' </summary>
    Private Shared Function Cfop() As String
        Try
            ' Every column except IDE_CFOP is nullable. IDE_CFOP is an identity column and cannot
            ' hold NULL, which is what lets the later primary key use it. The lone vbCrLf pieces
            ' only add blank lines to the text. The mixed-case End that closes each nested block
            ' is accepted because T-SQL keywords are case-insensitive. When an existing table
            ' lacks IDE_CFOP, the ALTER adds it as an identity column, and the server fills it in
            ' for the rows already there.
            Cfop = "IF NOT EXISTS (SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_CFOP') " & vbCrLf &
                "BEGIN" & vbCrLf &
                vbCrLf &
                "CREATE TABLE TB_CFOP(" & vbCrLf &
                "			 IDE_CFOP INT IDENTITY(1,1)," & vbCrLf &
                "			 COD_CFOP VARCHAR(5)," & vbCrLf &
                "			 DSC_CFOP VARCHAR(50)," & vbCrLf &
                "			 TIP_CFOP CHAR(1)," & vbCrLf &
                "			 FLAG_CFOP CHAR(1), " & vbCrLf &
                "			 DTA_ULT_ALTERACAO DATETIME)" & vbCrLf &
                vbCrLf & vbCrLf &
                "END" & vbCrLf &
                "ELSE" & vbCrLf &
                "BEGIN" & vbCrLf &
                vbCrLf &
                "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                "					WHERE OBJECT_ID = " & vbCrLf &
                "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CFOP') AND " & vbCrLf &
                "						  NAME = 'IDE_CFOP')" & vbCrLf &
                "        BEGIN" & vbCrLf &
                "			ALTER TABLE TB_CFOP" & vbCrLf &
                "				ADD  IDE_CFOP INT IDENTITY(1,1)" & vbCrLf &
                vbCrLf &
                "        End" & vbCrLf &
                "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                "					WHERE OBJECT_ID = " & vbCrLf &
                "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CFOP') AND " & vbCrLf &
                "						  NAME = 'COD_CFOP')" & vbCrLf &
                "        BEGIN" & vbCrLf &
                "			ALTER TABLE TB_CFOP" & vbCrLf &
                "				ADD  COD_CFOP VARCHAR(5)" & vbCrLf &
                vbCrLf &
                "        End" & vbCrLf &
                "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS" & vbCrLf &
                "					WHERE OBJECT_ID = " & vbCrLf &
                "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CFOP') AND" & vbCrLf &
                "						  NAME = 'DSC_CFOP')" & vbCrLf &
                "        BEGIN" & vbCrLf &
                "			ALTER TABLE TB_CFOP" & vbCrLf &
                "				ADD  DSC_CFOP VARCHAR(50)" & vbCrLf &
                vbCrLf &
                "        End" & vbCrLf &
                "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                "					WHERE OBJECT_ID = " & vbCrLf &
                "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CFOP') AND " & vbCrLf &
                "						  NAME = 'TIP_CFOP')" & vbCrLf &
                "        BEGIN" & vbCrLf &
                "			ALTER TABLE TB_CFOP" & vbCrLf &
                "				ADD  TIP_CFOP CHAR(1)" & vbCrLf &
                vbCrLf &
                "        End" & vbCrLf &
                "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS" & vbCrLf &
                "					WHERE OBJECT_ID = " & vbCrLf &
                "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CFOP') AND " & vbCrLf &
                "						  NAME = 'FLAG_CFOP')" & vbCrLf &
                "        BEGIN" & vbCrLf &
                "			ALTER TABLE TB_CFOP" & vbCrLf &
                "				ADD  FLAG_CFOP CHAR(1)" & vbCrLf &
                vbCrLf &
                "        End" & vbCrLf &
                "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS" & vbCrLf &
                "					WHERE OBJECT_ID = " & vbCrLf &
                "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CFOP') AND" & vbCrLf &
                "						  NAME = 'DTA_ULT_ALTERACAO')" & vbCrLf &
                "        BEGIN" & vbCrLf &
                "			ALTER TABLE TB_CFOP" & vbCrLf &
                "				ADD  DTA_ULT_ALTERACAO DATETIME" & vbCrLf &
                vbCrLf &
                "        End" & vbCrLf &
                vbCrLf &
                "END" & vbCrLf

            ' The key is IDE_CFOP, not COD_CFOP, so nothing in this script keeps two rows from
            ' sharing the same COD_CFOP.
            Cfop += " IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_CFOP_PK') " & vbCrLf &
                    " BEGIN " & vbCrLf &
                    "      ALTER TABLE TB_CFOP" & vbCrLf &
                    "	         ADD CONSTRAINT TB_CFOP_PK PRIMARY KEY (IDE_CFOP)" & vbCrLf &
                    " END " & vbCrLf

        Catch ex As Exception
            ' Any exception during building returns an empty script, matching the other private
            ' builders.
            Cfop = String.Empty
        End Try
    End Function

End Class
