' Produces T-SQL text that brings two SQL Server tables, TB_CONTROLADO and TB_CONSUMIDOR_PRINC, to
' one expected column layout and primary key, whether the table is absent or already exists with
' only some of its columns. Each Private Shared function of the partial class Script returns its
' script as a single string and runs nothing itself, so executing it is left to the caller. Both
' scripts follow the same shape: create the whole table if sys.tables has no row for it, otherwise
' add each column that sys.columns lacks, then handle the primary key after that create-or-alter
' block. They differ in the key step: Controle drops and rebuilds its key on every run, while
' Consumidor_Princ adds its key only when sys.objects has no constraint of that name.
Imports System.Data


Partial Public Class Script

#Region "Update"

   ''' <summary>
   ''' Returns the script for TB_CONTROLADO. Every column step is guarded by a catalog check, so the
   ''' text can be run repeatedly; on a database already at the expected layout only the primary-key
   ''' section changes anything, and it drops and recreates the key each time. When COD_LOJA is
   ''' added by ALTER it carries a DEFAULT, so rows already in the table receive a value at the
   ''' moment the NOT NULL column appears.
   ''' </summary>
   Private Shared Function Controle() As String
      ' The CREATE TABLE column list and the ELSE branch's per-column ALTER statements describe
      ' the same layout twice, so a column that is added, resized or retyped must be changed in
      ' both places, or new and upgraded databases end up with different schemas. Each guard finds
      ' the table's object_id by name in sys.tables and then looks for the column by name in
      ' sys.columns for that object. Example: on a database where TB_CONTROLADO exists with every
      ' column except COD_LOJA, the outer IF is false, the ELSE runs, and only the COD_LOJA block
      ' issues an ALTER.
      Dim sRetorno As String = " IF NOT EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_CONTROLADO') " & vbNewLine & _
      " BEGIN " & vbNewLine & _
      " 		CREATE TABLE TB_CONTROLADO( " & vbNewLine & _
      " 					 COD_PRODUTO VARCHAR(14) NOT NULL, " & vbNewLine & _
      " 					 COD_MS VARCHAR(13) NOT NULL, " & vbNewLine & _
      " 					 COD_DCB VARCHAR(10), " & vbNewLine & _
      " 					 DSC_APRESENTACAO VARCHAR(50), " & vbNewLine & _
      " 					 DSC_SUBSTANCIA VARCHAR(30), " & vbNewLine & _
      " 					 COD_RECEITUARIO VARCHAR(2), " & vbNewLine & _
      " 					 COD_TIPO_LIVRO VARCHAR(2), " & vbNewLine & _
      " 					 DSC_LISTA VARCHAR(4), " & vbNewLine & _
      " 					 FLG_BMPO VARCHAR(1), " & vbNewLine & _
      " 					 FLG_MENSAL VARCHAR(1), " & vbNewLine & _
      " 					 STS_CONTROLADO VARCHAR(1), " & vbNewLine & _
      " 					 QTD_PADRAO DECIMAL(11,3), " & vbNewLine & _
      " 					 FLG_SNGPC VARCHAR(1), " & vbNewLine & _
      "               DTA_ULT_ALTERACAO DATETIME, " & vbNewLine & _
      "               COD_LOJA VARCHAR(10) NOT NULL) " & vbNewLine & _
      " END " & vbNewLine & _
      " ELSE " & vbNewLine & _
      " BEGIN " & vbNewLine & _
      " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_PRODUTO' AND " & vbNewLine & _
      " 								  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CONTROLADO')) " & vbNewLine & _
      " 		BEGIN " & vbNewLine & _
      " 				ALTER TABLE TB_CONTROLADO " & vbNewLine & _
      " 					ADD  COD_PRODUTO VARCHAR(14) NOT NULL " & vbNewLine & _
      " 		END " & vbNewLine & _
      " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_MS' AND " & vbNewLine & _
      " 								  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CONTROLADO')) " & vbNewLine & _
      " 		BEGIN " & vbNewLine & _
      " 				ALTER TABLE TB_CONTROLADO " & vbNewLine & _
      " 					ADD COD_MS VARCHAR(13) NOT NULL " & vbNewLine & _
      " 		END " & vbNewLine & _
      " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_DCB' AND " & vbNewLine & _
      " 								  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CONTROLADO')) " & vbNewLine & _
      " 		BEGIN " & vbNewLine & _
      " 				ALTER TABLE TB_CONTROLADO " & vbNewLine & _
      " 					ADD COD_DCB VARCHAR(10) " & vbNewLine & _
      " 		END " & vbNewLine & _
      " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DSC_APRESENTACAO' AND " & vbNewLine & _
      " 								  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CONTROLADO')) " & vbNewLine & _
      " 		BEGIN " & vbNewLine & _
      " 				ALTER TABLE TB_CONTROLADO " & vbNewLine & _
      " 					ADD DSC_APRESENTACAO VARCHAR(50) " & vbNewLine & _
      " 		END " & vbNewLine & _
      " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DSC_SUBSTANCIA' AND " & vbNewLine & _
      " 								  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CONTROLADO')) " & vbNewLine & _
      " 		BEGIN " & vbNewLine & _
      " 				ALTER TABLE TB_CONTROLADO " & vbNewLine & _
      " 					ADD DSC_SUBSTANCIA VARCHAR(30) " & vbNewLine & _
      " 		END " & vbNewLine & _
      " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_RECEITUARIO' AND " & vbNewLine & _
      " 								  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CONTROLADO')) " & vbNewLine & _
      " 		BEGIN " & vbNewLine & _
      " 				ALTER TABLE TB_CONTROLADO " & vbNewLine & _
      " 					ADD COD_RECEITUARIO VARCHAR(2) " & vbNewLine & _
      " 		END " & vbNewLine & _
      " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_TIPO_LIVRO' AND " & vbNewLine & _
      " 								  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CONTROLADO')) " & vbNewLine & _
      " 		BEGIN " & vbNewLine & _
      " 				ALTER TABLE TB_CONTROLADO " & vbNewLine & _
      " 					ADD COD_TIPO_LIVRO VARCHAR(2) " & vbNewLine & _
      " 		END " & vbNewLine & _
      " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DSC_LISTA' AND " & vbNewLine & _
      " 								  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CONTROLADO')) " & vbNewLine & _
      " 		BEGIN " & vbNewLine & _
      " 				ALTER TABLE TB_CONTROLADO " & vbNewLine & _
      " 					ADD DSC_LISTA VARCHAR(4) " & vbNewLine & _
      " 		END " & vbNewLine & _
      " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'FLG_BMPO' AND " & vbNewLine & _
      " 								  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CONTROLADO')) " & vbNewLine & _
      " 		BEGIN " & vbNewLine & _
      " 				ALTER TABLE TB_CONTROLADO " & vbNewLine & _
      " 					ADD FLG_BMPO VARCHAR(1) " & vbNewLine & _
      " 		END " & vbNewLine & _
      " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'FLG_MENSAL' AND " & vbNewLine & _
      " 								  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CONTROLADO')) " & vbNewLine & _
      " 		BEGIN " & vbNewLine & _
      " 				ALTER TABLE TB_CONTROLADO " & vbNewLine & _
      " 					ADD FLG_MENSAL VARCHAR(1) " & vbNewLine & _
      " 		END " & vbNewLine & _
      " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'STS_CONTROLADO' AND " & vbNewLine & _
      " 								  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CONTROLADO')) " & vbNewLine & _
      " 		BEGIN " & vbNewLine & _
      " 				ALTER TABLE TB_CONTROLADO " & vbNewLine & _
      " 					ADD STS_CONTROLADO VARCHAR(1) " & vbNewLine & _
      " 		END " & vbNewLine & _
      " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'QTD_PADRAO' AND " & vbNewLine & _
      " 								  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CONTROLADO')) " & vbNewLine & _
      " 		BEGIN " & vbNewLine & _
      " 				ALTER TABLE TB_CONTROLADO " & vbNewLine & _
      " 					ADD QTD_PADRAO DECIMAL(11,3) " & vbNewLine & _
      " 		END " & vbNewLine & _
      " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'FLG_SNGPC' AND " & vbNewLine & _
      " 								  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CONTROLADO')) " & vbNewLine & _
      " 		BEGIN " & vbNewLine & _
      " 				ALTER TABLE TB_CONTROLADO " & vbNewLine & _
      " 					ADD FLG_SNGPC VARCHAR(1) " & vbNewLine & _
      " 		END " & vbNewLine & _
      " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DTA_ULT_ALTERACAO' AND " & vbNewLine & _
      " 								  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CONTROLADO')) " & vbNewLine & _
      " 		BEGIN " & vbNewLine & _
      " 				ALTER TABLE TB_CONTROLADO " & vbNewLine & _
      " 					ADD DTA_ULT_ALTERACAO DATETIME " & vbNewLine & _
      " 		END " & vbNewLine & _
      "" & vbNewLine & _
      "     IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_LOJA' AND" & vbNewLine & _
      "					      OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CONTROLADO'))" & vbNewLine & _
      "     BEGIN" & vbNewLine & _
      "		      ALTER TABLE TB_CONTROLADO" & vbNewLine & _
      "			      ADD COD_LOJA VARCHAR(10) NOT NULL DEFAULT('')" & vbNewLine & _
      "     END" & vbNewLine & _
      " END " & vbNewLine
      ' Appended after the outer END, so the key section runs whether the table was just created
      ' or only altered. When TB_CONTROLADO_PK already exists,
      ' TB_ITENS_CONTROLADO_TB_CONTROLADO_FK is dropped first if present, because SQL Server
      ' refuses to drop a primary key that a foreign key still references. The key is then added
      ' over (COD_PRODUTO, COD_LOJA), which is why both paths declare those columns NOT NULL; if
      ' existing rows repeat a pair, the ADD CONSTRAINT fails. This string only drops that foreign
      ' key and never adds it back.
      sRetorno &= " IF EXISTS  ( SELECT NAME FROM SYS.objects WHERE NAME = 'TB_CONTROLADO_PK') " & vbNewLine & _
      " BEGIN " & vbNewLine & _
      "		IF EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_ITENS_CONTROLADO_TB_CONTROLADO_FK')" & vbNewLine & _
      "		BEGIN" & vbNewLine & _
      "			ALTER TABLE TB_ITENS_CONTROLADO" & vbNewLine & _
      "				DROP CONSTRAINT TB_ITENS_CONTROLADO_TB_CONTROLADO_FK" & vbNewLine & _
      "		END" & vbNewLine & _
      "		ALTER TABLE TB_CONTROLADO" & vbNewLine & _
      "			DROP CONSTRAINT TB_CONTROLADO_PK" & vbNewLine & _
      " END " & vbNewLine & _
      " ALTER TABLE TB_CONTROLADO " & vbNewLine & _
      " ADD CONSTRAINT TB_CONTROLADO_PK PRIMARY KEY(COD_PRODUTO, COD_LOJA) " & vbNewLine

      ' Only the text is handed back; the caller decides when and against which connection it
      ' runs.
      Return sRetorno
   End Function

   ''' <summary>
   ''' Returns the script for TB_CONSUMIDOR_PRINC, built in four appended pieces: the CREATE branch,
   ''' two halves of the ELSE branch that add missing columns, and the primary-key step. The pieces
   ''' are plain concatenation, so the SQL is only complete once all four are joined; stopping after
   ''' any of the first three would leave a dangling ELSE or an unclosed BEGIN.
   ''' </summary>
   Private Shared Function Consumidor_Princ() As String
      ' Left unassigned here; both the Try path and the Catch assign it, so Return never sees an
      ' unset value.
      Dim sRetorno As String

      ' Only string concatenation happens inside the Try; if anything throws, the Catch discards
      ' whatever was built, so the caller gets either the whole script or none of it.
      Try

         ' Creates the table with all nineteen columns when sys.tables has no TB_CONSUMIDOR_PRINC.
         ' COD_CLIENTE and COD_CONSUMIDOR are the only NOT NULL columns; they are the key columns
         ' used at the end, and SQL Server requires primary-key columns to be non-nullable. This
         ' piece ends right after END with no statement following, because the ELSE in the next
         ' piece must attach to this IF.
         sRetorno = " IF NOT EXISTS (SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_CONSUMIDOR_PRINC')  " & vbNewLine & _
            "BEGIN " & vbNewLine & _
            "CREATE TABLE TB_CONSUMIDOR_PRINC (  " & vbNewLine & _
            "			 DTA_CADASTRO datetime null, " & vbNewLine & _
            "			 NOME_LOGRADOURO varchar(50) null, " & vbNewLine & _
            "			 NRO_IMOVEL varchar(10) null, " & vbNewLine & _
            "			 COMPL_LOGR varchar(15) null, " & vbNewLine & _
            "			 BAIRRO varchar(25) null, " & vbNewLine & _
            "			 MUNICIPIO varchar(30) null, " & vbNewLine & _
            "			 UF varchar(2) null, " & vbNewLine & _
            "			 NRO_CEP VARCHAR(8) null, " & vbNewLine & _
            "			 NRO_FONE varchar(15) null, " & vbNewLine & _
            "			 NRO_CELULAR varchar(20) null, " & vbNewLine & _
            "			 CPF varchar(15) null, " & vbNewLine & _
            "			 COD_GRUPO varchar(2) null, " & vbNewLine & _
            "			 COD_SETOR varchar(2) null, " & vbNewLine & _
            "			 DTA_GENERICA datetime null, " & vbNewLine & _
            "			 DTA_ADMISSAO datetime null, " & vbNewLine & _
            "			 FLAG_MILHAGEM char(1) null, " & vbNewLine & _
            "			 TIPO_DATA varchar(10) null, " & vbNewLine & _
            "			 COD_CLIENTE varchar(7) not null, " & vbNewLine & _
            "			 COD_CONSUMIDOR varchar(15) not null)   " & vbNewLine & _
            " " & vbNewLine & _
            "END " & vbNewLine

         ' The ELSE attaches to the IF NOT EXISTS that opens the previous piece, so nothing may be
         ' appended between the two. It checks each column in the same order as the CREATE list
         ' and adds only those missing, with the same types and nullability, so a change to one
         ' list must be repeated in the other. These guards use SELECT * against sys.columns
         ' filtered by the table's object_id and the column name, which only tests whether such a
         ' row exists.
         sRetorno &= "ELSE " & vbNewLine & _
            "BEGIN " & vbNewLine & _
            "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine & _
            "					WHERE OBJECT_ID =  " & vbNewLine & _
            "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CONSUMIDOR_PRINC') AND " & vbNewLine & _
            "						  NAME = 'DTA_CADASTRO') " & vbNewLine & _
            "        BEGIN " & vbNewLine & _
            "			ALTER TABLE TB_CONSUMIDOR_PRINC " & vbNewLine & _
            "				ADD  DTA_CADASTRO datetime null " & vbNewLine & _
            " " & vbNewLine & _
            "        END " & vbNewLine & _
            "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine & _
            "					WHERE OBJECT_ID =  " & vbNewLine & _
            "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CONSUMIDOR_PRINC') AND " & vbNewLine & _
            "						  NAME = 'NOME_LOGRADOURO') " & vbNewLine & _
            "        BEGIN " & vbNewLine & _
            "			ALTER TABLE TB_CONSUMIDOR_PRINC " & vbNewLine & _
            "				ADD  NOME_LOGRADOURO varchar(50) null " & vbNewLine & _
            " " & vbNewLine & _
            "        END " & vbNewLine & _
            "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine & _
            "					WHERE OBJECT_ID =  " & vbNewLine & _
            "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CONSUMIDOR_PRINC') AND  " & vbNewLine & _
            "						  NAME = 'NRO_IMOVEL') " & vbNewLine & _
            "        BEGIN " & vbNewLine & _
            "			ALTER TABLE TB_CONSUMIDOR_PRINC " & vbNewLine & _
            "				ADD  NRO_IMOVEL varchar(10) null " & vbNewLine & _
            " " & vbNewLine & _
            "        END " & vbNewLine & _
            "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbNewLine & _
            "					WHERE OBJECT_ID =  " & vbNewLine & _
            "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CONSUMIDOR_PRINC') AND " & vbNewLine & _
            "						  NAME = 'COMPL_LOGR') " & vbNewLine & _
            "        BEGIN " & vbNewLine & _
            "			ALTER TABLE TB_CONSUMIDOR_PRINC " & vbNewLine & _
            "				ADD  COMPL_LOGR varchar(15) null " & vbNewLine & _
            " " & vbNewLine & _
            "        END " & vbNewLine & _
            "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbNewLine & _
            "					WHERE OBJECT_ID =  " & vbNewLine & _
            "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CONSUMIDOR_PRINC') AND " & vbNewLine & _
            "						  NAME = 'BAIRRO') " & vbNewLine & _
            "        BEGIN " & vbNewLine & _
            "			ALTER TABLE TB_CONSUMIDOR_PRINC " & vbNewLine & _
            "				ADD  BAIRRO varchar(25) null " & vbNewLine & _
            " " & vbNewLine & _
            "        END " & vbNewLine & _
            "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine & _
            "					WHERE OBJECT_ID =  " & vbNewLine & _
            "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CONSUMIDOR_PRINC') AND  " & vbNewLine & _
            "						  NAME = 'MUNICIPIO') " & vbNewLine & _
            "        BEGIN " & vbNewLine & _
            "			ALTER TABLE TB_CONSUMIDOR_PRINC " & vbNewLine & _
            "				ADD  MUNICIPIO varchar(30) null " & vbNewLine & _
            " " & vbNewLine & _
            "        END " & vbNewLine

         ' Continues the same ELSE block: the BEGIN opened in the previous piece is closed by the
         ' final END of this piece, so the two must stay together and in order. Example: on a
         ' table that lacks only NRO_CELULAR and CPF, just those two guards find no row, and the
         ' script adds those two columns while leaving the other seventeen untouched.
         sRetorno &= "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine & _
            "					WHERE OBJECT_ID =  " & vbNewLine & _
            "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CONSUMIDOR_PRINC') AND " & vbNewLine & _
            "						  NAME = 'UF') " & vbNewLine & _
            "        BEGIN " & vbNewLine & _
            "			ALTER TABLE TB_CONSUMIDOR_PRINC " & vbNewLine & _
            "				ADD  UF varchar(2) null " & vbNewLine & _
            " " & vbNewLine & _
            "        END " & vbNewLine & _
            "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine & _
            "					WHERE OBJECT_ID =  " & vbNewLine & _
            "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CONSUMIDOR_PRINC') AND  " & vbNewLine & _
            "						  NAME = 'NRO_CEP') " & vbNewLine & _
            "        BEGIN " & vbNewLine & _
            "			ALTER TABLE TB_CONSUMIDOR_PRINC " & vbNewLine & _
            "				ADD  NRO_CEP VARCHAR(8) null " & vbNewLine & _
            " " & vbNewLine & _
            "        END " & vbNewLine & _
            "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbNewLine & _
            "					WHERE OBJECT_ID =  " & vbNewLine & _
            "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CONSUMIDOR_PRINC') AND " & vbNewLine & _
            "						  NAME = 'NRO_FONE') " & vbNewLine & _
            "        BEGIN " & vbNewLine & _
            "			ALTER TABLE TB_CONSUMIDOR_PRINC " & vbNewLine & _
            "				ADD  NRO_FONE varchar(15) null " & vbNewLine & _
            " " & vbNewLine & _
            "        END " & vbNewLine & _
            "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbNewLine & _
            "					WHERE OBJECT_ID =  " & vbNewLine & _
            "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CONSUMIDOR_PRINC') AND " & vbNewLine & _
            "						  NAME = 'NRO_CELULAR') " & vbNewLine & _
            "        BEGIN " & vbNewLine & _
            "			ALTER TABLE TB_CONSUMIDOR_PRINC " & vbNewLine & _
            "				ADD  NRO_CELULAR VARCHAR(20) NULL " & vbNewLine & _
            " " & vbNewLine & _
            "        END " & vbNewLine & _
            "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine & _
            "					WHERE OBJECT_ID =  " & vbNewLine & _
            "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CONSUMIDOR_PRINC') AND  " & vbNewLine & _
            "						  NAME = 'CPF') " & vbNewLine & _
            "        BEGIN " & vbNewLine & _
            "			ALTER TABLE TB_CONSUMIDOR_PRINC " & vbNewLine & _
            "				ADD  CPF varchar(15) null " & vbNewLine & _
            " " & vbNewLine & _
            "        End " & vbNewLine & _
            "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbNewLine & _
            "					WHERE OBJECT_ID =  " & vbNewLine & _
            "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CONSUMIDOR_PRINC') AND " & vbNewLine & _
            "						  NAME = 'COD_GRUPO') " & vbNewLine & _
            "        BEGIN " & vbNewLine & _
            "			ALTER TABLE TB_CONSUMIDOR_PRINC " & vbNewLine & _
            "				ADD  COD_GRUPO varchar(2) null " & vbNewLine & _
            " " & vbNewLine & _
            "        END " & vbNewLine & _
            "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine & _
            "					WHERE OBJECT_ID =  " & vbNewLine & _
            "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CONSUMIDOR_PRINC') AND  " & vbNewLine & _
            "						  NAME = 'COD_SETOR') " & vbNewLine & _
            "        BEGIN " & vbNewLine & _
            "			ALTER TABLE TB_CONSUMIDOR_PRINC " & vbNewLine & _
            "				ADD  COD_SETOR varchar(2) null " & vbNewLine & _
            " " & vbNewLine & _
            "        END " & vbNewLine & _
            "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbNewLine & _
            "					WHERE OBJECT_ID =  " & vbNewLine & _
            "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CONSUMIDOR_PRINC') AND " & vbNewLine & _
            "						  NAME = 'DTA_GENERICA') " & vbNewLine & _
            "         BEGIN " & vbNewLine & _
            "			ALTER TABLE TB_CONSUMIDOR_PRINC " & vbNewLine & _
            "				ADD  DTA_GENERICA datetime null " & vbNewLine & _
            " " & vbNewLine & _
            "        END " & vbNewLine & _
            "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine & _
            "					WHERE OBJECT_ID =  " & vbNewLine & _
            "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CONSUMIDOR_PRINC') AND  " & vbNewLine & _
            "						  NAME = 'DTA_ADMISSAO') " & vbNewLine & _
            "        BEGIN " & vbNewLine & _
            "			ALTER TABLE TB_CONSUMIDOR_PRINC " & vbNewLine & _
            "				ADD  DTA_ADMISSAO datetime null " & vbNewLine & _
            " " & vbNewLine & _
            "        END " & vbNewLine & _
            "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine & _
            "					WHERE OBJECT_ID =  " & vbNewLine & _
            "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CONSUMIDOR_PRINC') AND  " & vbNewLine & _
            "						  NAME = 'FLAG_MILHAGEM') " & vbNewLine & _
            "        BEGIN " & vbNewLine & _
            "			ALTER TABLE TB_CONSUMIDOR_PRINC  " & vbNewLine & _
            "				ADD  FLAG_MILHAGEM char(1) null " & vbNewLine & _
            " " & vbNewLine & _
            "        END " & vbNewLine & _
            "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine & _
            "					WHERE OBJECT_ID =  " & vbNewLine & _
            "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CONSUMIDOR_PRINC') AND  " & vbNewLine & _
            "						  NAME = 'TIPO_DATA') " & vbNewLine & _
            "        BEGIN " & vbNewLine & _
            "			ALTER TABLE TB_CONSUMIDOR_PRINC " & vbNewLine & _
            "				ADD  TIPO_DATA varchar(10) null " & vbNewLine & _
            " " & vbNewLine & _
            "        END " & vbNewLine & _
            "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbNewLine & _
            "					WHERE OBJECT_ID =  " & vbNewLine & _
            "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CONSUMIDOR_PRINC') AND " & vbNewLine & _
            "						  NAME = 'COD_CLIENTE') " & vbNewLine & _
            "        BEGIN " & vbNewLine & _
            "			ALTER TABLE TB_CONSUMIDOR_PRINC " & vbNewLine & _
            "				ADD  COD_CLIENTE varchar(7) not null " & vbNewLine & _
            " " & vbNewLine & _
            "        END " & vbNewLine & _
            "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine & _
            "					WHERE OBJECT_ID =  " & vbNewLine & _
            "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CONSUMIDOR_PRINC') AND  " & vbNewLine & _
            "						  NAME = 'COD_CONSUMIDOR') " & vbNewLine & _
            "        BEGIN " & vbNewLine & _
            "			ALTER TABLE TB_CONSUMIDOR_PRINC " & vbNewLine & _
            "				ADD  COD_CONSUMIDOR varchar(15) not null " & vbNewLine & _
            " " & vbNewLine & _
            "        END " & vbNewLine & _
            " END " & vbNewLine

         ' Unlike Controle, this key step is skipped whenever a constraint named
         ' TB_CONSUMIDOR_PRINC_PK already exists, so rerunning the full script on an up-to-date
         ' table changes nothing. The check is by name in sys.objects only; it does not confirm
         ' which columns an existing key covers. When the key is created, any duplicate
         ' (COD_CLIENTE, COD_CONSUMIDOR) pair already in the table makes the ALTER fail.
         sRetorno &= " IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_CONSUMIDOR_PRINC_PK') " & vbNewLine & _
            " BEGIN " & vbNewLine & _
            "     ALTER TABLE TB_CONSUMIDOR_PRINC " & vbNewLine & _
            "	      ADD CONSTRAINT TB_CONSUMIDOR_PRINC_PK PRIMARY KEY (COD_CLIENTE,  " & vbNewLine & _
            "     														               COD_CONSUMIDOR) " & vbNewLine & _
            " END " & vbNewLine

      Catch ex As Exception
         ' Any partly built text is thrown away here, and the exception is neither rethrown nor
         ' logged, so a failure reaches the caller only as an empty result rather than as an
         ' error.
         sRetorno = String.Empty
      End Try

      ' A successful build never yields empty text, since the first piece alone is non-empty, so
      ' an empty result here can only come from the Catch.
      Return sRetorno

   End Function

#End Region

End Class
