' Builds T-SQL scripts as strings that create or update four SQL Server tables, one table per
' shared function, and returns the text without running it. Every script has the same three parts:
' check SYS.TABLES by name and CREATE the table if it is missing; otherwise check SYS.COLUMNS for
' each column and ADD only the missing ones; then add the primary key if no object in SYS.OBJECTS
' has the constraint's name. Because every step is guarded by IF NOT EXISTS, running a script
' again on an up-to-date database changes nothing. The functions share no state, and no script
' refers to another table, so they can be built and run in any order. Consumidor_Sec and Crediario
' return String.Empty if building the text throws, while Crediario_Auxiliar and
' Crediario_Orcamento have no such guard.
Partial Public Class Script
#Region "Tabelas Auxiliares"

    ''' <summary>
    ''' Returns the script for TB_CONSUMIDOR_SEC, which has 14 columns keyed by COD_CLIENTE plus
    ''' COD_CONSUMIDOR. The text is built in four pieces appended in order. The ELSE block is opened
    ''' in the second piece and closed at the end of the fourth, so one T-SQL IF...ELSE spans
    ''' several VB statements, and the pieces cannot be reordered, dropped or run separately.
    ''' </summary>
    Private Shared Function Consumidor_Sec() As String
        ' Each SQL line is joined with & and ends in vbCrLf, so the returned text keeps one SQL
        ' line per VB string and stays readable when logged or inspected.
        Dim strSQL As String
        Try
            ' CREATE branch, used only when no table named TB_CONSUMIDOR_SEC exists. The lookup
            ' filters SYS.TABLES by name alone, so a table with that name in any schema counts as
            ' existing. Every column later used in the primary key is declared NOT NULL here,
            ' which the ADD CONSTRAINT step at the end needs.
            strSQL = " IF NOT EXISTS (SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_CONSUMIDOR_SEC')   " & vbCrLf &
                    "BEGIN  " & vbCrLf &
                    "CREATE TABLE TB_CONSUMIDOR_SEC (   " & vbCrLf &
                    "			 COD_CLIENTE varchar(7) not null,  " & vbCrLf &
                    "			 COD_LOJA varchar(4) null,  " & vbCrLf &
                    "			 COD_CONSUMIDOR varchar(15) not null,  " & vbCrLf &
                    "			 COD_CONSUMIDOR_RELAC varchar(15) not null,  " & vbCrLf &
                    "			 NOME_CONSUMIDOR varchar(50) not null,  " & vbCrLf &
                    "			 COD_TIPO_CONSUMIDOR char(1) not null,  " & vbCrLf &
                    "			 VLR_LIMITE decimal(12,2) not null,  " & vbCrLf &
                    "			 OBSERVACAO varchar(50) null,  " & vbCrLf &
                    "			 FLAG_BLOQUEIO char(1) not null,  " & vbCrLf &
                    "			 FLAG_LIMITE char(1) null,  " & vbCrLf &
                    "			 FLAG_MILHAGEM char(1) null,  " & vbCrLf &
                    "			 FLAG_SEXO char(1) null,  " & vbCrLf &
                    "			 COD_DEPENDENTE varchar(15) NOT NULL, " & vbCrLf &
                    "          DTA_ULT_ALTERACAO DATETIME) " & vbCrLf &
                    "  " & vbCrLf &
                    "END  " & vbCrLf

            ' ELSE branch for a table that already exists: each column is looked up by name in
            ' SYS.COLUMNS for that table's OBJECT_ID and added only if absent. This piece covers
            ' the first 3 of the 14 columns, COD_CLIENTE, COD_LOJA and COD_CONSUMIDOR. A column
            ' that exists with another type or nullability is matched by name and left untouched,
            ' so these checks never change existing column definitions.
            strSQL += "ELSE  " & vbCrLf &
                    "BEGIN  " & vbCrLf &
                    "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
                    "					WHERE OBJECT_ID =  " & vbCrLf &
                    "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CONSUMIDOR_SEC') AND  " & vbCrLf &
                    "						  NAME = 'COD_CLIENTE') " & vbCrLf &
                    "        BEGIN " & vbCrLf &
                    "			ALTER TABLE TB_CONSUMIDOR_SEC " & vbCrLf &
                    "				ADD  COD_CLIENTE varchar(7) not null  " & vbCrLf &
                    " " & vbCrLf &
                    "        END " & vbCrLf &
                    "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
                    "					WHERE OBJECT_ID =  " & vbCrLf &
                    "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CONSUMIDOR_SEC') AND  " & vbCrLf &
                    "						  NAME = 'COD_LOJA') " & vbCrLf &
                    "        BEGIN " & vbCrLf &
                    "			ALTER TABLE TB_CONSUMIDOR_SEC " & vbCrLf &
                    "				ADD  COD_LOJA varchar(4) null " & vbCrLf &
                    " " & vbCrLf &
                    "        END " & vbCrLf &
                    "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
                    "					WHERE OBJECT_ID =  " & vbCrLf &
                    "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CONSUMIDOR_SEC') AND  " & vbCrLf &
                    "						  NAME = 'COD_CONSUMIDOR') " & vbCrLf &
                    "        BEGIN " & vbCrLf &
                    "			ALTER TABLE TB_CONSUMIDOR_SEC " & vbCrLf &
                    "				ADD  COD_CONSUMIDOR varchar(15) not null " & vbCrLf &
                    " " & vbCrLf &
                    "        END " & vbCrLf

            ' Still inside the ELSE block opened in the previous piece, with no END of its own. It
            ' covers the next 7 columns, COD_CONSUMIDOR_RELAC through FLAG_LIMITE. The column
            ' definitions must stay identical to those in the CREATE branch, or a new table and an
            ' updated old table will differ.
            strSQL += "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
                    "					WHERE OBJECT_ID =  " & vbCrLf &
                    "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CONSUMIDOR_SEC') AND  " & vbCrLf &
                    "						  NAME = 'COD_CONSUMIDOR_RELAC') " & vbCrLf &
                    "        BEGIN " & vbCrLf &
                    "			ALTER TABLE TB_CONSUMIDOR_SEC " & vbCrLf &
                    "				ADD  COD_CONSUMIDOR_RELAC varchar(15) not null " & vbCrLf &
                    " " & vbCrLf &
                    "        END " & vbCrLf &
                    "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
                    "					WHERE OBJECT_ID =  " & vbCrLf &
                    "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CONSUMIDOR_SEC') AND  " & vbCrLf &
                    "						  NAME = 'NOME_CONSUMIDOR') " & vbCrLf &
                    "        BEGIN " & vbCrLf &
                    "			ALTER TABLE TB_CONSUMIDOR_SEC " & vbCrLf &
                    "				ADD   NOME_CONSUMIDOR varchar(50) not null " & vbCrLf &
                    " " & vbCrLf &
                    "        END " & vbCrLf &
                    "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
                    "					WHERE OBJECT_ID =  " & vbCrLf &
                    "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CONSUMIDOR_SEC') AND  " & vbCrLf &
                    "						  NAME = 'COD_TIPO_CONSUMIDOR') " & vbCrLf &
                    "        BEGIN " & vbCrLf &
                    "			ALTER TABLE TB_CONSUMIDOR_SEC " & vbCrLf &
                    "				ADD  COD_TIPO_CONSUMIDOR char(1) not null " & vbCrLf &
                    " " & vbCrLf &
                    "        END " & vbCrLf &
                    "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
                    "					WHERE OBJECT_ID =  " & vbCrLf &
                    "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CONSUMIDOR_SEC') AND  " & vbCrLf &
                    "						  NAME = 'VLR_LIMITE') " & vbCrLf &
                    "        BEGIN " & vbCrLf &
                    "			ALTER TABLE TB_CONSUMIDOR_SEC " & vbCrLf &
                    "				ADD  VLR_LIMITE decimal(12,2) not null " & vbCrLf &
                    " " & vbCrLf &
                    "        END " & vbCrLf &
                    "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
                    "					WHERE OBJECT_ID =  " & vbCrLf &
                    "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CONSUMIDOR_SEC') AND " & vbCrLf &
                    "						  NAME = 'OBSERVACAO') " & vbCrLf &
                    "        BEGIN " & vbCrLf &
                    "			ALTER TABLE TB_CONSUMIDOR_SEC " & vbCrLf &
                    "				ADD   OBSERVACAO varchar(50) null " & vbCrLf &
                    " " & vbCrLf &
                    "        END " & vbCrLf &
                    "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
                    "					WHERE OBJECT_ID =  " & vbCrLf &
                    "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CONSUMIDOR_SEC') AND  " & vbCrLf &
                    "						  NAME = 'FLAG_BLOQUEIO') " & vbCrLf &
                    "        BEGIN " & vbCrLf &
                    "			ALTER TABLE TB_CONSUMIDOR_SEC " & vbCrLf &
                    "				ADD  FLAG_BLOQUEIO char(1) not null " & vbCrLf &
                    " " & vbCrLf &
                    "        END " & vbCrLf &
                    "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
                    "					WHERE OBJECT_ID =  " & vbCrLf &
                    "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CONSUMIDOR_SEC') AND  " & vbCrLf &
                    "						  NAME = 'FLAG_LIMITE') " & vbCrLf &
                    "        BEGIN " & vbCrLf &
                    "			ALTER TABLE TB_CONSUMIDOR_SEC " & vbCrLf &
                    "				ADD  FLAG_LIMITE char(1) null " & vbCrLf &
                    " " & vbCrLf &
                    "        END " & vbCrLf

            ' Last 4 columns: FLAG_MILHAGEM, FLAG_SEXO, COD_DEPENDENTE and DTA_ULT_ALTERACAO. The
            ' trailing END closes the BEGIN opened after ELSE, so the pieces add up to 3+7+4 = 14
            ' checked columns, matching the 14 in the CREATE. A column added to the CREATE also
            ' needs a matching check here.
            strSQL += "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
                    "					WHERE OBJECT_ID =  " & vbCrLf &
                    "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CONSUMIDOR_SEC') AND  " & vbCrLf &
                    "						  NAME = 'FLAG_MILHAGEM') " & vbCrLf &
                    "        BEGIN " & vbCrLf &
                    "			ALTER TABLE TB_CONSUMIDOR_SEC " & vbCrLf &
                    "				ADD  FLAG_MILHAGEM char(1) null " & vbCrLf &
                    " " & vbCrLf &
                    "        END " & vbCrLf &
                    "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
                    "					WHERE OBJECT_ID =  " & vbCrLf &
                    "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CONSUMIDOR_SEC') AND  " & vbCrLf &
                    "						  NAME = 'FLAG_SEXO') " & vbCrLf &
                    "        BEGIN " & vbCrLf &
                    "			ALTER TABLE TB_CONSUMIDOR_SEC " & vbCrLf &
                    "				ADD  FLAG_SEXO char(1) null " & vbCrLf &
                    " " & vbCrLf &
                    "        END " & vbCrLf &
                    "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
                    "					WHERE OBJECT_ID =  " & vbCrLf &
                    "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CONSUMIDOR_SEC') AND  " & vbCrLf &
                    "						  NAME = 'COD_DEPENDENTE') " & vbCrLf &
                    "        BEGIN " & vbCrLf &
                    "			ALTER TABLE TB_CONSUMIDOR_SEC " & vbCrLf &
                    "				ADD   COD_DEPENDENTE varchar(15) not null " & vbCrLf &
                    "  " & vbCrLf &
                    "        END  " & vbCrLf &
                    "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
                    "					WHERE OBJECT_ID =  " & vbCrLf &
                    "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CONSUMIDOR_SEC') AND  " & vbCrLf &
                    "						  NAME = 'DTA_ULT_ALTERACAO') " & vbCrLf &
                    "        BEGIN " & vbCrLf &
                    "			ALTER TABLE TB_CONSUMIDOR_SEC " & vbCrLf &
                    "				ADD   DTA_ULT_ALTERACAO DATETIME " & vbCrLf &
                    "  " & vbCrLf &
                    "        END  " & vbCrLf &
                    "END  " & vbCrLf


            ' Runs after the IF/ELSE on both paths. The check searches SYS.OBJECTS by constraint
            ' name only, so any object in the database named TB_CONSUMIDOR_SEC_PK skips the ALTER,
            ' whatever table it belongs to. The key (COD_CLIENTE, COD_CONSUMIDOR) allows one row
            ' per consumer code within a client code, so the same COD_CONSUMIDOR may repeat under
            ' different clients.
            strSQL += " IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_CONSUMIDOR_SEC_PK') " & vbCrLf &
                    " BEGIN " & vbCrLf &
                    "        ALTER TABLE TB_CONSUMIDOR_SEC  " & vbCrLf &
                    "	      ADD CONSTRAINT TB_CONSUMIDOR_SEC_PK PRIMARY KEY (COD_CLIENTE,  " & vbCrLf &
                    "											                  			  COD_CONSUMIDOR)     " & vbCrLf &
                    " END " & vbCrLf

        Catch ex As Exception
            ' On any exception while building the text, the whole script is discarded rather than
            ' returned half-built, and the caller gets String.Empty instead of an exception.
            strSQL = String.Empty
        End Try
        ' Returns either the full script or String.Empty from the Catch. There is no partial
        ' result.
        Return strSQL
    End Function

    ''' <summary>
    ''' Returns the script for TB_CREDIARIO, with 9 columns keyed by COD_CREDIARIO plus COD_LOJA, so
    ''' one row per code per store. For example, if the table exists with only COD_CREDIARIO and
    ''' COD_LOJA, the ELSE branch finds those two, adds the other 7, and then adds TB_CREDIARIO_PK
    ''' if no object has that name.
    ''' </summary>
    Private Shared Function Crediario() As String
        Dim strSQL As String
        ' The Try covers both the table part and the key part, so a failure in either returns
        ' String.Empty for the whole script.
        Try
            ' Here COD_LOJA is VARCHAR(10), while TB_CONSUMIDOR_SEC and TB_CREDIARIO_ORCAMENTO use
            ' VARCHAR(4). A store code longer than 4 characters fits this table but not those two.
            ' PER_JUROS is DECIMAL(8,4), so it holds at most 9999.9999 with four decimal places.
            ' VLR_MINIMO is DECIMAL(14,4), up to 9,999,999,999.9999. Unlike the Consumidor_Sec
            ' script, this one builds CREATE and ELSE in a single statement, so the IF...ELSE is
            ' complete within one string.
            strSQL = " IF NOT EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_CREDIARIO') " & vbCrLf &
                     " BEGIN " & vbCrLf &
                     " 		CREATE TABLE TB_CREDIARIO( " & vbCrLf &
                     " 				COD_CREDIARIO INT NOT NULL, " & vbCrLf &
                     " 				COD_LOJA VARCHAR(10) NOT NULL, " & vbCrLf &
                     " 				QTD_PARCELAS INT, " & vbCrLf &
                     " 				QTD_PERIODO INT, " & vbCrLf &
                     " 				NRO_INICIAL INT, " & vbCrLf &
                     " 				PER_JUROS DECIMAL(8,4), " & vbCrLf &
                     " 				VLR_MINIMO DECIMAL(14,4), " & vbCrLf &
                     " 				COD_USUARIO VARCHAR(5),  " & vbCrLf &
                     " 				DTA_ULT_ALTERACAO DATETIME) " & vbCrLf &
                     " END " & vbCrLf &
                     " ELSE " & vbCrLf &
                     " BEGIN " & vbCrLf &
                     " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_CREDIARIO' AND " & vbCrLf &
                     " 							OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CREDIARIO')) " & vbCrLf &
                     " 		BEGIN " & vbCrLf &
                     " 				ALTER TABLE TB_CREDIARIO " & vbCrLf &
                     " 					ADD COD_CREDIARIO INT NOT NULL " & vbCrLf &
                     " 		END " & vbCrLf &
                     " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_LOJA' AND " & vbCrLf &
                     " 							OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CREDIARIO')) " & vbCrLf &
                     " 		BEGIN " & vbCrLf &
                     " 				ALTER TABLE TB_CREDIARIO " & vbCrLf &
                     " 					ADD COD_LOJA VARCHAR(10) NOT NULL " & vbCrLf &
                     " 		END " & vbCrLf &
                     " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'QTD_PARCELAS' AND " & vbCrLf &
                     " 							OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CREDIARIO')) " & vbCrLf &
                     " 		BEGIN " & vbCrLf &
                     " 				ALTER TABLE TB_CREDIARIO " & vbCrLf &
                     " 					ADD QTD_PARCELAS INT " & vbCrLf &
                     " 		END " & vbCrLf &
                     " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'QTD_PERIODO' AND " & vbCrLf &
                     " 							OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CREDIARIO')) " & vbCrLf &
                     " 		BEGIN " & vbCrLf &
                     " 				ALTER TABLE TB_CREDIARIO " & vbCrLf &
                     " 					ADD QTD_PERIODO INT " & vbCrLf &
                     " 		END " & vbCrLf &
                     " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_INICIAL' AND " & vbCrLf &
                     " 							OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CREDIARIO')) " & vbCrLf &
                     " 		BEGIN " & vbCrLf &
                     " 				ALTER TABLE TB_CREDIARIO " & vbCrLf &
                     " 					ADD NRO_INICIAL INT " & vbCrLf &
                     " 		END " & vbCrLf &
                     " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'PER_JUROS' AND " & vbCrLf &
                     " 							OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CREDIARIO')) " & vbCrLf &
                     " 		BEGIN " & vbCrLf &
                     " 				ALTER TABLE TB_CREDIARIO " & vbCrLf &
                     " 					ADD PER_JUROS DECIMAL(8,4) " & vbCrLf &
                     " 		END " & vbCrLf &
                     " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'VLR_MINIMO' AND " & vbCrLf &
                     " 							OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CREDIARIO')) " & vbCrLf &
                     " 		BEGIN " & vbCrLf &
                     " 				ALTER TABLE TB_CREDIARIO " & vbCrLf &
                     " 					ADD VLR_MINIMO DECIMAL(14,4) " & vbCrLf &
                     " 		END " & vbCrLf &
                     " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_USUARIO' AND " & vbCrLf &
                     " 							OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CREDIARIO')) " & vbCrLf &
                     " 		BEGIN " & vbCrLf &
                     " 				ALTER TABLE TB_CREDIARIO " & vbCrLf &
                     " 					ADD COD_USUARIO VARCHAR(5)  " & vbCrLf &
                     " 		END " & vbCrLf &
                     " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DTA_ULT_ALTERACAO' AND " & vbCrLf &
                     " 							OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CREDIARIO')) " & vbCrLf &
                     " 		BEGIN " & vbCrLf &
                     " 				ALTER TABLE TB_CREDIARIO " & vbCrLf &
                     " 					ADD DTA_ULT_ALTERACAO DATETIME " & vbCrLf &
                     " 		END " & vbCrLf &
                     " END " & vbCrLf


            ' Added after the IF/ELSE, so it runs whether the table was just created or updated.
            ' COD_CREDIARIO and COD_LOJA are NOT NULL in both the CREATE and the ADD paths, which
            ' a primary key requires. Making either nullable would make this ALTER fail.
            strSQL += " IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_CREDIARIO_PK') " & vbCrLf &
                      " BEGIN " & vbCrLf &
                      " 		ALTER TABLE TB_CREDIARIO " & vbCrLf &
                      " 			ADD CONSTRAINT TB_CREDIARIO_PK PRIMARY KEY (COD_CREDIARIO, COD_LOJA) " & vbCrLf &
                      " END " & vbCrLf
        Catch ex As Exception
            ' Any exception while building replaces the script with String.Empty, the same
            ' contract as Consumidor_Sec.
            strSQL = String.Empty
        End Try
        ' Returns the complete script or String.Empty.
        Return strSQL
    End Function

    ''' <summary>
    ''' Returns the script for TB_CREDIARIO_AUXILIAR: 11 columns, one row per installment,
    ''' identified by NRO_ORCAMENTO, DTA_ORCAMENTO, COD_LOJA and IDE_PARCELA. There is no Try here,
    ''' so an exception while building the text reaches the caller instead of turning into
    ''' String.Empty.
    ''' </summary>
    Private Shared Function Crediario_Auxiliar() As String
        ' strSQL starts as Nothing. VB string concatenation treats Nothing as an empty string, so
        ' the first += below produces just the script text.
        Dim strSQL As String
        ' NRO_ORCAMENTO here is VARCHAR(15), wider than the VARCHAR(7) used in
        ' TB_CREDIARIO_ORCAMENTO, so a quote number of 8 to 15 characters can be stored here but
        ' not in that table. VLR_PARCELA keeps four decimal places (DECIMAL(14,4)), while
        ' VLR_JUROS keeps two (DECIMAL(12,2), up to 9,999,999,999.99). The ELSE branch checks all
        ' 11 columns by name only.
        strSQL += " IF NOT EXISTS (SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_CREDIARIO_AUXILIAR')" & vbCrLf &
                " BEGIN" & vbCrLf &
                "	 CREATE TABLE TB_CREDIARIO_AUXILIAR(" & vbCrLf &
                "				  NRO_ORCAMENTO VARCHAR(15) NOT NULL," & vbCrLf &
                "				  DTA_ORCAMENTO DATETIME NOT NULL," & vbCrLf &
                "				  COD_LOJA VARCHAR(10) NOT NULL," & vbCrLf &
                " 				  QTD_PARCELAS INT, " & vbCrLf &
                "				  IDE_PARCELA INT NOT NULL," & vbCrLf &
                "				  DTA_VENCIMENTO DATETIME NOT NULL," & vbCrLf &
                "				  VLR_PARCELA DECIMAL(14,4)," & vbCrLf &
                "             VLR_JUROS DECIMAL(12, 2), " & vbCrLf &
                " 				  QTD_PERIODO INT, " & vbCrLf &
                " 				  NRO_INICIAL INT, " & vbCrLf &
                " 				  COD_INTEGRACAO VARCHAR(10) " & vbCrLf &
                " 				  )" & vbCrLf &
                " END" & vbCrLf &
                " ELSE" & vbCrLf &
                " BEGIN" & vbCrLf &
                "	IF NOT EXISTS (SELECT NAME FROM SYS.COLUMNS WHERE name = 'NRO_ORCAMENTO' AND " & vbCrLf &
                "	                      OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CREDIARIO_AUXILIAR'))" & vbCrLf &
                "	BEGIN" & vbCrLf &
                "		ALTER TABLE TB_CREDIARIO_AUXILIAR" & vbCrLf &
                "			ADD NRO_ORCAMENTO VARCHAR(15) NOT NULL" & vbCrLf &
                "	END" & vbCrLf &
                "	IF NOT EXISTS (SELECT NAME FROM SYS.COLUMNS WHERE name = 'DTA_ORCAMENTO' AND " & vbCrLf &
                "	                      OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CREDIARIO_AUXILIAR'))" & vbCrLf &
                "	BEGIN" & vbCrLf &
                "		ALTER TABLE TB_CREDIARIO_AUXILIAR" & vbCrLf &
                "			ADD DTA_ORCAMENTO DATETIME NOT NULL" & vbCrLf &
                "	END" & vbCrLf &
                "	IF NOT EXISTS (SELECT NAME FROM SYS.COLUMNS WHERE name = 'COD_LOJA' AND " & vbCrLf &
                "	                      OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CREDIARIO_AUXILIAR'))" & vbCrLf &
                "	BEGIN" & vbCrLf &
                "		ALTER TABLE TB_CREDIARIO_AUXILIAR" & vbCrLf &
                "			ADD COD_LOJA VARCHAR(10) NOT NULL" & vbCrLf &
                "	END" & vbCrLf &
                "	IF NOT EXISTS (SELECT NAME FROM SYS.COLUMNS WHERE name = 'QTD_PARCELAS' AND " & vbCrLf &
                "	                      OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CREDIARIO_AUXILIAR'))" & vbCrLf &
                "	BEGIN" & vbCrLf &
                "		ALTER TABLE TB_CREDIARIO_AUXILIAR" & vbCrLf &
                "			ADD QTD_PARCELAS INT" & vbCrLf &
                "	END" & vbCrLf &
                "	IF NOT EXISTS (SELECT NAME FROM SYS.COLUMNS WHERE name = 'IDE_PARCELA' AND " & vbCrLf &
                "	                      OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CREDIARIO_AUXILIAR'))" & vbCrLf &
                "	BEGIN" & vbCrLf &
                "		ALTER TABLE TB_CREDIARIO_AUXILIAR" & vbCrLf &
                "			ADD IDE_PARCELA INT NOT NULL" & vbCrLf &
                "	END" & vbCrLf &
                "	IF NOT EXISTS (SELECT NAME FROM SYS.COLUMNS WHERE name = 'DTA_VENCIMENTO' AND " & vbCrLf &
                "	                      OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CREDIARIO_AUXILIAR'))" & vbCrLf &
                "	BEGIN" & vbCrLf &
                "		ALTER TABLE TB_CREDIARIO_AUXILIAR" & vbCrLf &
                "			ADD DTA_VENCIMENTO DATETIME NOT NULL" & vbCrLf &
                "	END" & vbCrLf &
                "	IF NOT EXISTS (SELECT NAME FROM SYS.COLUMNS WHERE name = 'VLR_PARCELA' AND " & vbCrLf &
                "	                      OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CREDIARIO_AUXILIAR'))" & vbCrLf &
                "	BEGIN" & vbCrLf &
                "		ALTER TABLE TB_CREDIARIO_AUXILIAR" & vbCrLf &
                "			ADD VLR_PARCELA DECIMAL(14,4)" & vbCrLf &
                "	END" & vbCrLf &
                "	IF NOT EXISTS (SELECT NAME FROM SYS.COLUMNS WHERE name = 'VLR_JUROS' AND " & vbCrLf &
                "	                      OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CREDIARIO_AUXILIAR'))" & vbCrLf &
                "	BEGIN" & vbCrLf &
                "		ALTER TABLE TB_CREDIARIO_AUXILIAR" & vbCrLf &
                "			ADD VLR_JUROS DECIMAL(12, 2)" & vbCrLf &
                "	END" & vbCrLf &
                "	IF NOT EXISTS (SELECT NAME FROM SYS.COLUMNS WHERE name = 'QTD_PERIODO' AND " & vbCrLf &
                "	                      OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CREDIARIO_AUXILIAR'))" & vbCrLf &
                "	BEGIN" & vbCrLf &
                "		ALTER TABLE TB_CREDIARIO_AUXILIAR" & vbCrLf &
                "			ADD QTD_PERIODO INT" & vbCrLf &
                "	END" & vbCrLf &
                "	IF NOT EXISTS (SELECT NAME FROM SYS.COLUMNS WHERE name = 'NRO_INICIAL' AND " & vbCrLf &
                "	                      OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CREDIARIO_AUXILIAR'))" & vbCrLf &
                "	BEGIN" & vbCrLf &
                "		ALTER TABLE TB_CREDIARIO_AUXILIAR" & vbCrLf &
                "			ADD NRO_INICIAL INT" & vbCrLf &
                "	END" & vbCrLf &
                "	IF NOT EXISTS (SELECT NAME FROM SYS.COLUMNS WHERE name = 'COD_INTEGRACAO' AND " & vbCrLf &
                "	                      OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CREDIARIO_AUXILIAR'))" & vbCrLf &
                "	BEGIN" & vbCrLf &
                "		ALTER TABLE TB_CREDIARIO_AUXILIAR" & vbCrLf &
                "			ADD COD_INTEGRACAO VARCHAR(10) " & vbCrLf &
                "	END" & vbCrLf &
                " END" & vbCrLf

        ' The four key columns are NOT NULL in both CREATE and ALTER paths. Because DTA_ORCAMENTO
        ' is part of the key, the same NRO_ORCAMENTO, store and IDE_PARCELA can appear once per
        ' distinct DATETIME value, so rows for the same quote under different timestamps do not
        ' collide.
        strSQL += " IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_CREDIARIO_AUXILIAR_PK')" & vbCrLf &
                " BEGIN" & vbCrLf &
                "	 ALTER TABLE TB_CREDIARIO_AUXILIAR" & vbCrLf &
                "		ADD CONSTRAINT TB_CREDIARIO_AUXILIAR_PK PRIMARY KEY (NRO_ORCAMENTO,DTA_ORCAMENTO,COD_LOJA,IDE_PARCELA)" & vbCrLf &
                " END" & vbCrLf
        ' Returns the whole script. With no Catch, this function never returns String.Empty to
        ' signal failure.
        Return strSQL
    End Function

    ''' <summary>
    ''' Returns the script for TB_CREDIARIO_ORCAMENTO: 9 columns keyed by NRO_ORCAMENTO,
    ''' DTA_ORCAMENTO, COD_LOJA and NRO_PARCELA. Like Crediario_Auxiliar it has no Try, so build
    ''' errors propagate to the caller.
    ''' </summary>
    Private Shared Function Crediario_Orcamento() As String
        ' Assigned directly with = below, so the script starts from this statement alone.
        Dim strSQL As String

        ' The CREATE ends with an extra vbCrLf line before END, which only adds a blank line to
        ' the SQL. NRO_ORCAMENTO is VARCHAR(7) and COD_LOJA VARCHAR(4), narrower than the
        ' same-named columns in TB_CREDIARIO_AUXILIAR (15 and 10). DSC_TEXTO uses the TEXT type,
        ' and the ELSE branch checks all 9 columns by name in the same order as the CREATE.
        strSQL = " IF NOT EXISTS(SELECT NAME FROM SYS.TABLES WHERE name = 'TB_CREDIARIO_ORCAMENTO')" & vbCrLf &
                " BEGIN" & vbCrLf &
                "		CREATE TABLE TB_CREDIARIO_ORCAMENTO (NRO_ORCAMENTO VARCHAR(7) NOT NULL," & vbCrLf &
                                                          "											  DTA_ORCAMENTO DATETIME NOT NULL," & vbCrLf &
                                                          "											  COD_LOJA VARCHAR(4) NOT NULL," & vbCrLf &
                                                          "											  NRO_PARCELA INT NOT NULL," & vbCrLf &
                                                          "											  VLR_FINAL DECIMAL(14,4)," & vbCrLf &
                                                          "											  VLR_PARCELA DECIMAL(14,4)," & vbCrLf &
                                                          " 				                    QTD_PERIODO INT, " & vbCrLf &
                                                          " 				                    NRO_INICIAL INT, " & vbCrLf &
                                                          "											  DSC_TEXTO TEXT)" & vbCrLf &
                                                          vbCrLf &
                " END" & vbCrLf &
                " ELSE " & vbCrLf &
                " BEGIN" & vbCrLf &
                "		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_ORCAMENTO' AND" & vbCrLf &
                "					OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE name = 'TB_CREDIARIO_ORCAMENTO'))" & vbCrLf &
                "		BEGIN" & vbCrLf &
                "				ALTER TABLE TB_CREDIARIO_ORCAMENTO" & vbCrLf &
                "					ADD NRO_ORCAMENTO VARCHAR(7) NOT NULL" & vbCrLf &
                "		END" & vbCrLf &
                "		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DTA_ORCAMENTO' AND" & vbCrLf &
                "					OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE name = 'TB_CREDIARIO_ORCAMENTO'))" & vbCrLf &
                "		BEGIN" & vbCrLf &
                "				ALTER TABLE TB_CREDIARIO_ORCAMENTO" & vbCrLf &
                "					ADD DTA_ORCAMENTO DATETIME NOT NULL" & vbCrLf &
                "		END" & vbCrLf &
                "		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_LOJA' AND" & vbCrLf &
                "					OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE name = 'TB_CREDIARIO_ORCAMENTO'))" & vbCrLf &
                "		BEGIN" & vbCrLf &
                "				ALTER TABLE TB_CREDIARIO_ORCAMENTO" & vbCrLf &
                "					ADD COD_LOJA VARCHAR(4) NOT NULL" & vbCrLf &
                "		END" & vbCrLf &
                "		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_PARCELA' AND" & vbCrLf &
                "					OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE name = 'TB_CREDIARIO_ORCAMENTO'))" & vbCrLf &
                "		BEGIN" & vbCrLf &
                "				ALTER TABLE TB_CREDIARIO_ORCAMENTO" & vbCrLf &
                "					ADD NRO_PARCELA INT NOT NULL" & vbCrLf &
                "		END" & vbCrLf &
                "		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'VLR_FINAL' AND" & vbCrLf &
                "					OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE name = 'TB_CREDIARIO_ORCAMENTO'))" & vbCrLf &
                "		BEGIN" & vbCrLf &
                "				ALTER TABLE TB_CREDIARIO_ORCAMENTO" & vbCrLf &
                "					ADD VLR_FINAL DECIMAL(14,4)" & vbCrLf &
                "		END" & vbCrLf &
                "		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'VLR_PARCELA' AND" & vbCrLf &
                "					OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE name = 'TB_CREDIARIO_ORCAMENTO'))" & vbCrLf &
                "		BEGIN" & vbCrLf &
                "				ALTER TABLE TB_CREDIARIO_ORCAMENTO" & vbCrLf &
                "					ADD VLR_PARCELA DECIMAL(14,4)" & vbCrLf &
                "		END" & vbCrLf &
                "		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'QTD_PERIODO' AND" & vbCrLf &
                "					OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE name = 'TB_CREDIARIO_ORCAMENTO'))" & vbCrLf &
                "		BEGIN" & vbCrLf &
                "				ALTER TABLE TB_CREDIARIO_ORCAMENTO" & vbCrLf &
                "					ADD QTD_PERIODO INT " & vbCrLf &
                "		END" & vbCrLf &
                "		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_INICIAL' AND" & vbCrLf &
                "					OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE name = 'TB_CREDIARIO_ORCAMENTO'))" & vbCrLf &
                "		BEGIN" & vbCrLf &
                "				ALTER TABLE TB_CREDIARIO_ORCAMENTO" & vbCrLf &
                "					ADD NRO_INICIAL INT" & vbCrLf &
                "		END" & vbCrLf &
                "		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DSC_TEXTO' AND" & vbCrLf &
                "					OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE name = 'TB_CREDIARIO_ORCAMENTO'))" & vbCrLf &
                "		BEGIN" & vbCrLf &
                "				ALTER TABLE TB_CREDIARIO_ORCAMENTO" & vbCrLf &
                "					ADD DSC_TEXTO TEXT" & vbCrLf &
                "		END" & vbCrLf &
                " END" & vbCrLf

        ' Runs after the IF/ELSE on either path. Like the other key steps, it looks up the
        ' constraint name anywhere in SYS.OBJECTS, so an existing object named
        ' TB_CREDIARIO_ORCAMENTO_PK on any table stops the key from being added here. All four key
        ' columns are NOT NULL in both paths.
        strSQL += " IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_CREDIARIO_ORCAMENTO_PK')" & vbCrLf &
                " BEGIN" & vbCrLf &
                "		ALTER TABLE TB_CREDIARIO_ORCAMENTO" & vbCrLf &
                "			ADD CONSTRAINT TB_CREDIARIO_ORCAMENTO_PK PRIMARY KEY (NRO_ORCAMENTO, DTA_ORCAMENTO,COD_LOJA,NRO_PARCELA)" & vbCrLf &
                " END" & vbCrLf

        ' Returns the whole script, table part followed by key part, as one text to run in one
        ' piece.
        Return strSQL
    End Function

#End Region
End Class
