' Builds idempotent T-SQL scripts, as strings, that bring TB_ITENS_RECEITA, TB_INTER_ESTADUAL and
' TB_KIT to a fixed shape on SQL Server. Each function follows the same path. If the table is
' absent from SYS.TABLES it is created whole. Otherwise each column is looked up in SYS.COLUMNS
' and added only when missing. Then, in both cases, the primary key is added unless a constraint
' of that name already shows in SYS.OBJECTS. The functions share no state and only return text;
' nothing here opens a connection or runs a script, so the order of execution is set by whoever
' runs them.
Imports System
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports Newtonsoft.Json

Partial Public Class Script


#Region "Script Itens_Receita"

	''' <summary>
	''' Returns one script for TB_ITENS_RECEITA, joined from three parts: the CREATE branch, the
	''' ELSE branch of per-column checks, and the primary-key block. Running it twice is harmless.
	''' On the second run the ELSE branch finds every column and no DSC_ENDERECO_COMPRADOR, so the
	''' only statement that executes is the ALTER COLUMN on NRO_DOCUMENTO. The key block is skipped
	''' because TB_ITENS_RECEITA_PK now exists.
	''' </summary>
	Private Shared Function Itens_Receita() As String

		' Fresh-install branch. The six key columns are declared NOT NULL here because the PRIMARY
		' KEY added at the end of the script needs non-nullable columns; the other columns are
		' nullable. DECIMAL(12,4) on QTD_RECEITA allows 8 digits before the point and 4 after, so
		' its largest value is 99999999.9999. The string ends with END and a newline, so the ELSE
		' appended next starts on its own line.
		Dim varSql As String = "  IF NOT EXISTS ( SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_ITENS_RECEITA')  " & vbNewLine &
							  "  BEGIN " & vbNewLine &
							  "     CREATE TABLE TB_ITENS_RECEITA( " & vbNewLine &
							  "           COD_LOJA VARCHAR(10) NOT NULL, " & vbNewLine &
							  "           COD_PRODUTO VARCHAR(14) NOT NULL, " & vbNewLine &
							  "           NRO_ORCAMENTO VARCHAR(15) NOT NULL, " & vbNewLine &
							  "           DTA_ORCAMENTO DATETIME NOT NULL, " & vbNewLine &
							  "           DTA_RECEITA DATETIME NOT NULL, " & vbNewLine &
							  "           IDE_SEQFIS INT NOT NULL, " & vbNewLine &
							  "           NRO_CRM VARCHAR(20), " & vbNewLine &
							  "           DSC_NOTIFICACAO VARCHAR(20), " & vbNewLine &
							  "           DSC_COMPRADOR VARCHAR(100), " & vbNewLine &
							  "           NRO_DOCUMENTO VARCHAR(50), " & vbNewLine &
							  "           FLG_SEXO VARCHAR(1), " & vbNewLine &
							  "           DSC_PACIENTE VARCHAR(100), " & vbNewLine &
							  "           COD_CID VARCHAR(10), " & vbNewLine &
							  "           FLG_PROLONGADO VARCHAR(1), " & vbNewLine &
							  "           NRO_IDADE INT, " & vbNewLine &
							  "           COD_UF VARCHAR(2), " & vbNewLine &
							  "           COD_ORGAO VARCHAR(10), " & vbNewLine &
							  "           COD_TIPO_DOCUMENTO VARCHAR(10), " & vbNewLine &
							  "           QTD_RECEITA DECIMAL(12,4)," & vbNewLine &
							  "           COD_CLIENTE VARCHAR(7)," & vbNewLine &
							  "           COD_DEPENDENTE VARCHAR(15)," & vbNewLine &
							  "           NRO_CEP VARCHAR(8),  " & vbNewLine &
							  "           NOME_LOGRADOURO VARCHAR(50),  " & vbNewLine &
							  "           NRO_IMOVEL VARCHAR(10),  " & vbNewLine &
							  "           BAIRRO VARCHAR(25),  " & vbNewLine &
							  "           MUNICIPIO VARCHAR(30),  " & vbNewLine &
							  "           NRO_FONE VARCHAR(15), " & vbNewLine &
							  "           DSC_OBSERVACAO VARCHAR(100), " & vbNewLine &
							  "           IDE_RECEITA VARCHAR(5))" & vbNewLine &
							  "  END" & vbNewLine

		' Upgrade branch for a table that already exists. Each column of the CREATE above has a
		' matching check here with the same type and nullability, so a new column must go into
		' both lists or existing databases won't receive it. Two blocks break the add-if-missing
		' pattern. DSC_ENDERECO_COMPRADOR is dropped, with its data, when present. NRO_DOCUMENTO,
		' when present, is altered to VARCHAR(50) on every run. Example: a table lacking only
		' NRO_CEP but still holding DSC_ENDERECO_COMPRADOR loses that column, gains NRO_CEP
		' VARCHAR(8), and has NRO_DOCUMENTO re-set to VARCHAR(50).
		varSql += " ELSE " & vbNewLine &
				  "  BEGIN " & vbNewLine &
				  "     IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_LOJA' AND OBJECT_ID = " & vbNewLine &
				  "                    (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_RECEITA')) " & vbNewLine &
				  "     BEGIN" & vbNewLine &
				  "           ALTER TABLE TB_ITENS_RECEITA " & vbNewLine &
				  " 				   ADD COD_LOJA VARCHAR(10) NOT NULL" & vbNewLine &
				  "     END" & vbNewLine &
				  "     IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_PRODUTO' AND OBJECT_ID =  " & vbNewLine &
				  "                    (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_RECEITA')) " & vbNewLine &
				  "     BEGIN" & vbNewLine &
				  "           ALTER TABLE TB_ITENS_RECEITA " & vbNewLine &
				  "              ADD COD_PRODUTO VARCHAR(14) NOT NULL " & vbNewLine &
				  "     END" & vbNewLine &
				  "     IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_ORCAMENTO' AND OBJECT_ID =  " & vbNewLine &
				  "                    (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_RECEITA')) " & vbNewLine &
				  "     BEGIN" & vbNewLine &
				  "           ALTER TABLE TB_ITENS_RECEITA " & vbNewLine &
				  "              ADD NRO_ORCAMENTO VARCHAR(15) NOT NULL   " & vbNewLine &
				  "     END" & vbNewLine &
				  "     IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DTA_ORCAMENTO' AND OBJECT_ID =  " & vbNewLine &
				  "                    (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_RECEITA')) " & vbNewLine &
				  "     BEGIN" & vbNewLine &
				  "           ALTER TABLE TB_ITENS_RECEITA " & vbNewLine &
				  "              ADD DTA_ORCAMENTO DATETIME NOT NULL " & vbNewLine &
				  "     END" & vbNewLine &
				  "     IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'IDE_SEQFIS' AND OBJECT_ID =  " & vbNewLine &
				  "                    (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_RECEITA')) " & vbNewLine &
				  "     BEGIN" & vbNewLine &
				  "           ALTER TABLE TB_ITENS_RECEITA " & vbNewLine &
				  "              ADD IDE_SEQFIS INT NOT NULL " & vbNewLine &
				  "     END" & vbNewLine &
				  "     IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_CRM' AND OBJECT_ID =  " & vbNewLine &
				  "                    (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_RECEITA')) " & vbNewLine &
				  "     BEGIN" & vbNewLine &
				  "           ALTER TABLE TB_ITENS_RECEITA " & vbNewLine &
				  "              ADD NRO_CRM VARCHAR(20) " & vbNewLine &
				  "     END" & vbNewLine &
				  "     IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DSC_NOTIFICACAO' AND OBJECT_ID =  " & vbNewLine &
				  "                    (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_RECEITA')) " & vbNewLine &
				  "     BEGIN" & vbNewLine &
				  "           ALTER TABLE TB_ITENS_RECEITA " & vbNewLine &
				  "              ADD DSC_NOTIFICACAO VARCHAR(20) " & vbNewLine &
				  "     END" & vbNewLine &
				  "     IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DTA_RECEITA' AND OBJECT_ID =  " & vbNewLine &
				  "                    (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_RECEITA')) " & vbNewLine &
				  "     BEGIN" & vbNewLine &
				  "           ALTER TABLE TB_ITENS_RECEITA " & vbNewLine &
				  "              ADD DTA_RECEITA DATETIME NOT NULL" & vbNewLine &
				  "     END" & vbNewLine &
				  "     IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DSC_COMPRADOR' AND OBJECT_ID =  " & vbNewLine &
				  "                    (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_RECEITA')) " & vbNewLine &
				  "     BEGIN" & vbNewLine &
				  "           ALTER TABLE TB_ITENS_RECEITA " & vbNewLine &
				  "              ADD DSC_COMPRADOR VARCHAR(100) " & vbNewLine &
				  "     END" & vbNewLine &
				  " 	  IF EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DSC_ENDERECO_COMPRADOR' AND OBJECT_ID =  " & vbNewLine &
				  " 						   (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_RECEITA')) " & vbNewLine &
				  " 	  BEGIN " & vbNewLine &
				  " 			ALTER TABLE TB_ITENS_RECEITA " & vbNewLine &
				  " 				DROP COLUMN DSC_ENDERECO_COMPRADOR  " & vbNewLine &
				  " 	  END " & vbNewLine &
				  "     IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_DOCUMENTO' AND OBJECT_ID =  " & vbNewLine &
				  "                    (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_RECEITA')) " & vbNewLine &
				  "     BEGIN" & vbNewLine &
				  "           ALTER TABLE TB_ITENS_RECEITA " & vbNewLine &
				  "              ADD NRO_DOCUMENTO VARCHAR(50) " & vbNewLine &
				  "     END" & vbNewLine &
				  "     ELSE" & vbNewLine &
				  "     BEGIN" & vbNewLine &
				  "           ALTER TABLE TB_ITENS_RECEITA " & vbNewLine &
				  "              ALTER COLUMN NRO_DOCUMENTO VARCHAR(50) " & vbNewLine &
				  "     END" & vbNewLine &
				  "     IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'FLG_SEXO' AND OBJECT_ID =  " & vbNewLine &
				  "                    (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_RECEITA')) " & vbNewLine &
				  "     BEGIN" & vbNewLine &
				  "           ALTER TABLE TB_ITENS_RECEITA " & vbNewLine &
				  "              ADD FLG_SEXO VARCHAR(1) " & vbNewLine &
				  "     END" & vbNewLine &
				  "     IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DSC_PACIENTE' AND OBJECT_ID =  " & vbNewLine &
				  "                    (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_RECEITA')) " & vbNewLine &
				  "     BEGIN" & vbNewLine &
				  "           ALTER TABLE TB_ITENS_RECEITA " & vbNewLine &
				  "              ADD DSC_PACIENTE VARCHAR(100) " & vbNewLine &
				  "     END" & vbNewLine &
				  "     IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_CID' AND OBJECT_ID =  " & vbNewLine &
				  "                    (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_RECEITA')) " & vbNewLine &
				  "     BEGIN" & vbNewLine &
				  "           ALTER TABLE TB_ITENS_RECEITA " & vbNewLine &
				  "              ADD COD_CID VARCHAR(10) " & vbNewLine &
				  "     END" & vbNewLine &
				  "     IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'FLG_PROLONGADO' AND OBJECT_ID =  " & vbNewLine &
				  "                    (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_RECEITA')) " & vbNewLine &
				  "     BEGIN" & vbNewLine &
				  "           ALTER TABLE TB_ITENS_RECEITA " & vbNewLine &
				  "             ADD FLG_PROLONGADO VARCHAR(1) " & vbNewLine &
				  "     END" & vbNewLine &
				  "     IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_IDADE' AND OBJECT_ID =  " & vbNewLine &
				  "                    (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_RECEITA')) " & vbNewLine &
				  "     BEGIN" & vbNewLine &
				  "           ALTER TABLE TB_ITENS_RECEITA " & vbNewLine &
				  "              ADD NRO_IDADE INT " & vbNewLine &
				  "     END" & vbNewLine &
				  "     IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_UF' AND OBJECT_ID =  " & vbNewLine &
				  "                    (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_RECEITA')) " & vbNewLine &
				  "     BEGIN" & vbNewLine &
				  "           ALTER TABLE TB_ITENS_RECEITA " & vbNewLine &
				  "              ADD COD_UF VARCHAR(2) " & vbNewLine &
				  "     END" & vbNewLine &
				  "     IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_ORGAO' AND OBJECT_ID =  " & vbNewLine &
				  "                    (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_RECEITA')) " & vbNewLine &
				  "     BEGIN" & vbNewLine &
				  "           ALTER TABLE TB_ITENS_RECEITA " & vbNewLine &
				  "              ADD COD_ORGAO VARCHAR(10) " & vbNewLine &
				  "     END" & vbNewLine &
				  "     IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_TIPO_DOCUMENTO' AND OBJECT_ID =  " & vbNewLine &
				  "                    (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_RECEITA')) " & vbNewLine &
				  "     BEGIN" & vbNewLine &
				  "           ALTER TABLE TB_ITENS_RECEITA " & vbNewLine &
				  "              ADD COD_TIPO_DOCUMENTO  VARCHAR(10) " & vbNewLine &
				  "     END" & vbNewLine &
				  "     IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'QTD_RECEITA' AND OBJECT_ID =  " & vbNewLine &
				  "                    (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_RECEITA')) " & vbNewLine &
				  "     BEGIN" & vbNewLine &
				  "           ALTER TABLE TB_ITENS_RECEITA " & vbNewLine &
				  "              ADD QTD_RECEITA DECIMAL(12,4) " & vbNewLine &
				  "     END" & vbNewLine &
				  "     IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_CLIENTE' AND OBJECT_ID =  " & vbNewLine &
				  "                    (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_RECEITA')) " & vbNewLine &
				  "     BEGIN" & vbNewLine &
				  "           ALTER TABLE TB_ITENS_RECEITA " & vbNewLine &
				  "              ADD COD_CLIENTE VARCHAR(7) " & vbNewLine &
				  "     END" & vbNewLine &
				  "     IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_DEPENDENTE' AND OBJECT_ID =  " & vbNewLine &
				  "                    (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_RECEITA')) " & vbNewLine &
				  "     BEGIN" & vbNewLine &
				  "           ALTER TABLE TB_ITENS_RECEITA " & vbNewLine &
				  "              ADD COD_DEPENDENTE VARCHAR(15) " & vbNewLine &
				  "     END" & vbNewLine &
				  " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_CEP' AND  " & vbNewLine &
				  " 							OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_RECEITA')) " & vbNewLine &
				  " 		BEGIN  " & vbNewLine &
				  " 			ALTER TABLE TB_ITENS_RECEITA " & vbNewLine &
				  " 				ADD NRO_CEP VARCHAR(8) " & vbNewLine &
				  " 		END " & vbNewLine &
				  " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NOME_LOGRADOURO' AND  " & vbNewLine &
				  " 							OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_RECEITA')) " & vbNewLine &
				  " 		BEGIN  " & vbNewLine &
				  " 			ALTER TABLE TB_ITENS_RECEITA " & vbNewLine &
				  " 				ADD NOME_LOGRADOURO VARCHAR(50) " & vbNewLine &
				  " 		END " & vbNewLine &
				  " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_IMOVEL' AND  " & vbNewLine &
				  " 							OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_RECEITA')) " & vbNewLine &
				  " 		BEGIN  " & vbNewLine &
				  " 			ALTER TABLE TB_ITENS_RECEITA " & vbNewLine &
				  " 				ADD NRO_IMOVEL VARCHAR(10) " & vbNewLine &
				  " 		END " & vbNewLine &
				  " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'BAIRRO' AND  " & vbNewLine &
				  " 							OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_RECEITA')) " & vbNewLine &
				  " 		BEGIN  " & vbNewLine &
				  " 			ALTER TABLE TB_ITENS_RECEITA " & vbNewLine &
				  " 				ADD BAIRRO VARCHAR(25) " & vbNewLine &
				  " 		END " & vbNewLine &
				  " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'MUNICIPIO' AND  " & vbNewLine &
				  " 							OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_RECEITA')) " & vbNewLine &
				  " 		BEGIN  " & vbNewLine &
				  " 			ALTER TABLE TB_ITENS_RECEITA " & vbNewLine &
				  " 				ADD MUNICIPIO  VARCHAR(30) " & vbNewLine &
				  " 		END " & vbNewLine &
				  " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_FONE' AND  " & vbNewLine &
				  " 							OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_RECEITA')) " & vbNewLine &
				  " 		BEGIN  " & vbNewLine &
				  " 			ALTER TABLE TB_ITENS_RECEITA " & vbNewLine &
				  " 				ADD NRO_FONE  VARCHAR(15) " & vbNewLine &
				  " 		END " & vbNewLine &
				  " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DSC_OBSERVACAO' AND  " & vbNewLine &
				  " 							OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_RECEITA')) " & vbNewLine &
				  " 		BEGIN  " & vbNewLine &
				  " 			ALTER TABLE TB_ITENS_RECEITA " & vbNewLine &
				  " 				ADD DSC_OBSERVACAO VARCHAR(100) " & vbNewLine &
				  " 		END " & vbNewLine &
				  " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'IDE_RECEITA' AND  " & vbNewLine &
				  " 							OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_RECEITA')) " & vbNewLine &
				  " 		BEGIN  " & vbNewLine &
				  " 			ALTER TABLE TB_ITENS_RECEITA " & vbNewLine &
				  " 				ADD IDE_RECEITA  VARCHAR(5) " & vbNewLine &
				  " 		END " & vbNewLine &
				  " END " & vbNewLine

		' Sits outside the IF/ELSE, so the key goes onto a newly created table and an upgraded one
		' alike. The name is looked up in SYS.OBJECTS, where constraints are listed, not in
		' SYS.TABLES. The ALTER fails if existing rows repeat a combination of COD_LOJA,
		' COD_PRODUTO, NRO_ORCAMENTO, DTA_ORCAMENTO, IDE_SEQFIS and DTA_RECEITA, or hold NULL in
		' any of them. Upgraded data must therefore already be unique and complete on those six
		' columns.
		varSql += " IF NOT EXISTS( SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_ITENS_RECEITA_PK') " & vbNewLine &
				  "  BEGIN " & vbNewLine &
				  "  		ALTER TABLE TB_ITENS_RECEITA " & vbNewLine &
				  "  			ADD CONSTRAINT TB_ITENS_RECEITA_PK PRIMARY KEY (COD_LOJA,  " & vbNewLine &
				  "  															               COD_PRODUTO,  " & vbNewLine &
				  "  															               NRO_ORCAMENTO,  " & vbNewLine &
				  "  															               DTA_ORCAMENTO, " & vbNewLine &
				  "  															               IDE_SEQFIS, " & vbNewLine &
				  "                                                             DTA_RECEITA) " & vbNewLine &
				  " END " & vbNewLine

		' The script contains no GO separators, so it forms a single batch.
		Return varSql

	End Function

#End Region

#Region "Script Inter_Estadual"

	''' <summary>
	''' Returns the create-or-upgrade script for TB_INTER_ESTADUAL, built in five appended pieces.
	''' The joins rely on the newline at the end of each piece, so keywords such as END, ELSE and IF
	''' stay apart. Unlike TB_ITENS_RECEITA, the key here is the single IDENTITY column rather than
	''' a composite of business columns.
	''' </summary>
	Private Shared Function Inter_Estadual() As String

		' Declared outside the Try so the Catch can reset it and the Return after End Try can read
		' it.
		Dim varSql As String
		' If building the string throws, the Catch swaps it for an empty string. The caller
		' therefore receives either the full script or an empty one, never partial text.
		Try
			' Opens the CREATE branch; the column list continues in the next statement.
			' IDE_INTER_ESTADUAL starts at 1 and grows by 1. As an IDENTITY column it is
			' implicitly NOT NULL, which lets it carry the primary key added below. PER_ALIQUOTA
			' as DECIMAL(5,2) holds at most 999.99.
			varSql = "IF NOT EXISTS (SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_INTER_ESTADUAL') " & vbNewLine &
					 "BEGIN" & vbNewLine &
					 "CREATE TABLE TB_INTER_ESTADUAL(" & vbNewLine &
					 "			 IDE_INTER_ESTADUAL INT IDENTITY(1,1)," & vbNewLine &
					 "			 COD_INTER_ESTADUAL VARCHAR(2)," & vbNewLine &
					 "			 DSC_INTER_ESTADUAL VARCHAR(30)," & vbNewLine &
					 "			 PER_ALIQUOTA DECIMAL(5,2),"
			' Continues the column list where the previous piece stopped after the PER_ALIQUOTA
			' comma, then closes the CREATE branch with END.
			varSql = varSql & vbNewLine &
							  "			 FLAG_INTER_ESTADUAL CHAR(1), " & vbNewLine &
							  "			 COD_LOJA VARCHAR(10)," & vbNewLine &
							  "			 DTA_ULT_ALTERACAO DATETIME)" & vbNewLine & vbNewLine &
							  "END" & vbNewLine
			' Upgrade branch for an existing table. If IDE_INTER_ESTADUAL is missing it is added
			' as IDENTITY(1,1), and SQL Server numbers the rows already in the table 1, 2, 3 and
			' so on. If the table already has another IDENTITY column, that ADD fails, because a
			' table may hold only one.
			varSql = varSql & "ELSE" & vbNewLine &
							  "BEGIN" & vbNewLine & vbNewLine &
							  "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS" & vbNewLine &
							  "					WHERE OBJECT_ID = " & vbNewLine &
							  "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_INTER_ESTADUAL') AND" & vbNewLine &
							  "						  NAME = 'IDE_INTER_ESTADUAL')" & vbNewLine &
							  "        BEGIN" & vbNewLine &
							  "			ALTER TABLE TB_INTER_ESTADUAL" & vbNewLine &
							  "				ADD  IDE_INTER_ESTADUAL INT IDENTITY(1,1)" & vbNewLine & vbNewLine &
							  "        End" & vbNewLine &
							  "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbNewLine &
							  "					WHERE OBJECT_ID = " & vbNewLine &
							  "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_INTER_ESTADUAL') AND " & vbNewLine &
							  "						  NAME = 'COD_INTER_ESTADUAL')" & vbNewLine &
							  "        BEGIN" & vbNewLine &
							  "			ALTER TABLE TB_INTER_ESTADUAL" & vbNewLine &
							  "				ADD  COD_INTER_ESTADUAL VARCHAR(2)" & vbNewLine & vbNewLine &
							  "        End" & vbNewLine

			' Checks DSC_INTER_ESTADUAL and PER_ALIQUOTA, each added only when absent, with the
			' same type as in the CREATE. An existing column of another type is left as it is.
			varSql = varSql & "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS" & vbNewLine &
							  "					WHERE OBJECT_ID = " & vbNewLine &
							  "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_INTER_ESTADUAL') AND " & vbNewLine &
							  "						  NAME = 'DSC_INTER_ESTADUAL')" & vbNewLine &
							  "        BEGIN" & vbNewLine &
							  "			ALTER TABLE TB_INTER_ESTADUAL " & vbNewLine &
							  "				ADD  DSC_INTER_ESTADUAL VARCHAR(30)" & vbNewLine & vbNewLine &
							  "        End" & vbNewLine &
							  "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbNewLine &
							  "					WHERE OBJECT_ID = " & vbNewLine &
							  "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_INTER_ESTADUAL') AND " & vbNewLine &
							  "						  NAME = 'PER_ALIQUOTA')" & vbNewLine &
							  "        BEGIN" & vbNewLine &
							  "			ALTER TABLE TB_INTER_ESTADUAL" & vbNewLine &
							  "				ADD  PER_ALIQUOTA DECIMAL(5,2)" & vbNewLine & vbNewLine &
							  "        End" & vbNewLine

			' Holds the last three column checks, then the END that closes the ELSE opened
			' earlier. COD_LOJA here is VARCHAR(10), the same as in TB_ITENS_RECEITA; TB_KIT
			' declares it VARCHAR(4).
			varSql = varSql & "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbNewLine &
									  "					WHERE OBJECT_ID = " & vbNewLine &
									  "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_INTER_ESTADUAL') AND " & vbNewLine &
									  "						  NAME = 'FLAG_INTER_ESTADUAL')" & vbNewLine &
									  "        BEGIN" & vbNewLine &
									  "			ALTER TABLE TB_INTER_ESTADUAL" & vbNewLine &
									  "				ADD  FLAG_INTER_ESTADUAL CHAR(1)" & vbNewLine & vbNewLine &
									  "        End" & vbNewLine &
									  "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS" & vbNewLine &
									  "					WHERE OBJECT_ID = " & vbNewLine &
									  "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_INTER_ESTADUAL') AND" & vbNewLine &
									  "						  NAME = 'COD_LOJA')" & vbNewLine &
									  "        BEGIN" & vbNewLine &
									  "			ALTER TABLE TB_INTER_ESTADUAL " & vbNewLine &
									  "				ADD  COD_LOJA VARCHAR(10)" & vbNewLine & vbNewLine &
									  "        End" & vbNewLine &
									  "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS" & vbNewLine &
									  "					WHERE OBJECT_ID = " & vbNewLine &
									  "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_INTER_ESTADUAL') AND" & vbNewLine &
									  "						  NAME = 'DTA_ULT_ALTERACAO')" & vbNewLine &
									  "        BEGIN" & vbNewLine &
									  "			ALTER TABLE TB_INTER_ESTADUAL" & vbNewLine &
									  "				ADD  DTA_ULT_ALTERACAO DATETIME" & vbNewLine & vbNewLine &
									  "        End" & vbNewLine & vbNewLine &
									 "END" & vbNewLine

			' Placed after the IF/ELSE, so it runs for new and upgraded tables alike, and after
			' all column checks, so IDE_INTER_ESTADUAL exists before the key refers to it. It is
			' skipped when an object named TB_INTER_ESTADUAL_PK is already in SYS.OBJECTS.
			' Existing rows that repeat an IDE_INTER_ESTADUAL value would make the ALTER fail.
			varSql &= " IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_INTER_ESTADUAL_PK') " & vbNewLine &
					  " BEGIN " & vbNewLine &
					  "     ALTER TABLE TB_INTER_ESTADUAL" & vbNewLine &
					  "	      ADD CONSTRAINT TB_INTER_ESTADUAL_PK PRIMARY KEY (IDE_INTER_ESTADUAL)" & vbNewLine &
					  " END " & vbNewLine

		Catch ex As Exception
			' Discards any partly built text, so the return value is empty rather than a truncated
			' script.
			varSql = String.Empty
		End Try

		' Like Itens_Receita, this returns one batch with no GO separators.
		Return varSql

	End Function


#End Region

#Region "Script Kit"

	''' <summary>
	''' Returns the create-or-upgrade script for TB_KIT: one string literal for both branches,
	''' followed by the key block. The key is composite over COD_KIT, COD_PRODUTO and COD_LOJA. One
	''' kit code can therefore list many products and repeat across stores, but a given product
	''' appears at most once per kit and store.
	''' </summary>
	Private Shared Function Kit() As String

		' Declared before the Try because both the Catch and the final Return use it.
		Dim varSql As String
		' Any exception while the text is built sends control to the Catch, which leaves an empty
		' string instead.
		Try
			' Both branches sit in one literal. Besides DTA_ULT_ALTERACAO, QTA_PEDIDO is the only
			' nullable column; as DECIMAL(11,3) it allows 8 digits before the point, up to
			' 99999999.999. The three key columns are NOT NULL, as the primary key requires. The
			' ELSE adds each missing column with the same definition as the CREATE, so the two
			' lists have to be edited together.
			varSql = "IF NOT EXISTS (SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_KIT') " & vbNewLine &
					 "BEGIN" & vbNewLine &
					 "CREATE TABLE TB_KIT(" & vbNewLine &
					 "			 COD_KIT VARCHAR(14) NOT NULL," & vbNewLine &
					 "			 COD_PRODUTO VARCHAR(14) NOT NULL," & vbNewLine &
					 "			 QTA_PEDIDO DECIMAL(11, 3) NULL," & vbNewLine &
					 "			 COD_LOJA VARCHAR(4) NOT NULL," & vbNewLine &
					 "			 DTA_ULT_ALTERACAO DATETIME)" & vbNewLine & vbNewLine &
					 "End" & vbNewLine &
					 "ELSE" & vbNewLine &
					 "BEGIN" & vbNewLine & vbNewLine &
					 "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbNewLine &
					 "					WHERE OBJECT_ID = " & vbNewLine &
					 "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_KIT') AND " & vbNewLine &
					 "						  NAME = 'COD_KIT')" & vbNewLine &
					 "        BEGIN" & vbNewLine &
					 "			ALTER TABLE TB_KIT" & vbNewLine &
					 "				ADD  COD_KIT VARCHAR(14) NOT NULL" & vbNewLine & vbNewLine &
					 "        End" & vbNewLine &
					 "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbNewLine &
					 "					WHERE OBJECT_ID = " & vbNewLine &
					 "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_KIT') AND " & vbNewLine &
					 "						  NAME = 'COD_PRODUTO')" & vbNewLine &
					 "        BEGIN" & vbNewLine &
					 "			ALTER TABLE TB_KIT" & vbNewLine &
					 "				ADD  COD_PRODUTO VARCHAR(14) NOT NULL" & vbNewLine & vbNewLine &
					 "        End" & vbNewLine &
					 "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbNewLine &
					 "					WHERE OBJECT_ID = " & vbNewLine &
					 "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_KIT') AND " & vbNewLine &
					 "						  NAME = 'QTA_PEDIDO')" & vbNewLine &
					 "        BEGIN" & vbNewLine &
					 "			ALTER TABLE TB_KIT" & vbNewLine &
					 "				ADD  QTA_PEDIDO DECIMAL(11, 3) NULL" & vbNewLine & vbNewLine &
					 "        End" & vbNewLine &
					 "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbNewLine &
					 "					WHERE OBJECT_ID = " & vbNewLine &
					 "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_KIT') AND " & vbNewLine &
					 "						  NAME = 'COD_LOJA')" & vbNewLine &
					 "        BEGIN" & vbNewLine &
					 "			ALTER TABLE TB_KIT" & vbNewLine &
					 "				ADD  COD_LOJA VARCHAR(4) NOT NULL" & vbNewLine & vbNewLine &
					 "        End" & vbNewLine &
					 "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbNewLine &
					 "					WHERE OBJECT_ID = " & vbNewLine &
					 "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_KIT') AND " & vbNewLine &
					 "						  NAME = 'DTA_ULT_ALTERACAO')" & vbNewLine &
					 "        BEGIN" & vbNewLine &
					 "			ALTER TABLE TB_KIT" & vbNewLine &
					 "				ADD  DTA_ULT_ALTERACAO DATETIME" & vbNewLine & vbNewLine &
					 "        End" & vbNewLine & vbNewLine &
					 "End" & vbNewLine

			' Added after the IF/ELSE, so it applies whether the table was just created or
			' upgraded. Example: rows (K1, P1, 0001) and (K1, P2, 0001) can coexist. A second (K1,
			' P1, 0001) row already in the table makes this ALTER fail, and once the key exists
			' such a row is refused.
			varSql &= " IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_KIT_PK') " & vbNewLine &
					  " BEGIN " & vbNewLine &
					  "       ALTER TABLE TB_KIT" & vbNewLine &
					  "			      ADD CONSTRAINT TB_KIT_PK PRIMARY KEY (COD_KIT, COD_PRODUTO, COD_LOJA) " & vbNewLine &
					  " END " & vbNewLine

		Catch ex As Exception
			' Same fallback as in Inter_Estadual: an empty string instead of a partial script.
			varSql = String.Empty
		End Try

		' Only the text is returned; running it against a database is left to the caller.
		Return varSql

	End Function

#End Region

End Class
