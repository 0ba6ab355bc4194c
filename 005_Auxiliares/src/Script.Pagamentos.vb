' Builds two T-SQL scripts as plain strings that bring SQL Server tables TB_PAF and TB_PAGAMENTOS
' up to the expected layout. Each function follows the same three-step path: create the table with
' its full column list when sys.tables has no table of that name; otherwise probe sys.columns
' column by column and ALTER TABLE ADD whatever is absent; then, in either case, add a named
' primary key when sys.objects holds nothing under that name. Nothing is executed here; the
' returned text must be run by a caller as one batch. On a database that already has the table,
' its columns and the key, running the script again changes nothing.
Partial Public Class Script

#Region "Create Table"


    ''' <summary>
    ''' Returns the script for TB_PAF, keyed by the pair (COD_LOJA, COD_TERMINAL), so at most one
    ''' row can exist per store code and terminal code. For example, store '0001' with terminals
    ''' '01' and '02' gives two rows, and a second row for ('0001','01') is rejected by the key.
    ''' </summary>
    Private Shared Function PAF() As String

        ' Built by repeated concatenation; every fragment ends in vbCrLf so that SQL tokens from
        ' consecutive fragments never run together and the server sees one statement per line.
        Dim ret As String
        ' The lookup matches on table name only, not on schema, so a TB_PAF in any schema counts
        ' as existing and sends execution to the ELSE branch.
        ret = " IF NOT EXISTS (SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_PAF') " & vbCrLf
        ret &= " BEGIN " & vbCrLf
        ' Fresh-install path: every column is declared here at once, so a new column must be added
        ' both here and as its own IF NOT EXISTS block in the ELSE branch, or upgraded databases
        ' and new ones will differ.
        ret &= " 		CREATE TABLE TB_PAF( " & vbCrLf
        ret &= " 					 COD_LOJA VARCHAR(10) NOT NULL, " & vbCrLf
        ret &= " 					 COD_TERMINAL VARCHAR(2) NOT NULL, " & vbCrLf
        ret &= " 					 NRO_SERIE VARCHAR(30), " & vbCrLf
        ret &= " 					 FLG_TIPO VARCHAR(7), " & vbCrLf
        ret &= " 					 DSC_MARCA VARCHAR (30), " & vbCrLf
        ret &= " 					 DSC_MODELO VARCHAR(30), " & vbCrLf
        ret &= " 					 DSC_VERSAO_SOFTWARE VARCHAR(20), " & vbCrLf
        ret &= " 					 DTA_INSTALACAO_SOFTWARE DATETIME, " & vbCrLf
        ret &= " 					 NRO_SEQUENCIAL VARCHAR(10), " & vbCrLf
        ret &= " 					 NRO_CNPJ_DESENVOLVEDOR VARCHAR(15), " & vbCrLf
        ret &= " 					 DSC_ESTADUAL_DESENVOLVEDOR VARCHAR(15), " & vbCrLf
        ret &= " 					 DSC_MUNICIPAL_DESENVOLVEDOR VARCHAR(15), " & vbCrLf
        ret &= " 					 DSC_DENOMINACAO_DESENVOLVEDORA VARCHAR(50), " & vbCrLf
        ret &= " 					 COD_MD5 VARCHAR(32), " & vbCrLf
        ret &= " 					 DSC_VERSAO_REQUESITO VARCHAR(10), " & vbCrLf
        ret &= " 					 FLG_MEMORIA_ADICIONAL VARCHAR(3), " & vbCrLf
        ret &= " 					 NRO_USUARIO VARCHAR(3), " & vbCrLf
        ret &= " 					 NRO_LAUDO_PAF VARCHAR(15), " & vbCrLf
        ret &= " 					 DSC_LAUDO_PAF VARCHAR(50), " & vbCrLf
        ret &= "               DSC_VERSAO_PAF VARCHAR(20), " & vbCrLf
        ret &= " 					 DTA_VERSAO_PAF DATETIME, " & vbCrLf
        ret &= "               COD_NACIONAL VARCHAR(20), " & vbCrLf
        ret &= "               DSC_VERSAO_ECF VARCHAR(20), " & vbCrLf
        ret &= "               DTA_VERSAO_ECF DATETIME, " & vbCrLf
        ' This column carries the closing parenthesis of CREATE TABLE; a column appended after it
        ' needs a comma here and the parenthesis moved to the new last line.
        ret &= " 					 DTA_ULT_ALTERACAO DATETIME) " & vbCrLf
        ret &= " END " & vbCrLf
        ' Upgrade path, reached only when TB_PAF already exists; the CREATE above is skipped
        ' entirely and columns are added one at a time.
        ret &= " ELSE " & vbCrLf
        ret &= " BEGIN " & vbCrLf
        ' Each probe restricts sys.columns to the OBJECT_ID of TB_PAF, so a column of the same
        ' name in another table does not suppress the ADD. The same two-line subquery pattern
        ' repeats for every column below.
        ret &= " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_LOJA' AND " & vbCrLf
        ret &= " 							OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PAF')) " & vbCrLf
        ret &= " 		BEGIN " & vbCrLf
        ret &= " 			ALTER TABLE TB_PAF " & vbCrLf
        ' No DEFAULT is given, so adding this NOT NULL column succeeds only while TB_PAF has no
        ' rows; the same holds for COD_TERMINAL below. Both must be NOT NULL for the primary key
        ' added at the end.
        ret &= " 				ADD COD_LOJA VARCHAR(10) NOT NULL " & vbCrLf
        ret &= " 		END " & vbCrLf
        ret &= " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_TERMINAL' AND " & vbCrLf
        ret &= " 							OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PAF')) " & vbCrLf
        ret &= " 		BEGIN " & vbCrLf
        ret &= " 			ALTER TABLE TB_PAF " & vbCrLf
        ret &= " 				ADD COD_TERMINAL VARCHAR(2) NOT NULL " & vbCrLf
        ret &= " 		END " & vbCrLf
        ret &= " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_SERIE' AND " & vbCrLf
        ret &= " 							OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PAF')) " & vbCrLf
        ret &= " 		BEGIN " & vbCrLf
        ret &= " 			ALTER TABLE TB_PAF " & vbCrLf
        ret &= " 				ADD NRO_SERIE VARCHAR(30) " & vbCrLf
        ret &= " 		END " & vbCrLf
        ret &= " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'FLG_TIPO' AND " & vbCrLf
        ret &= " 							OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PAF')) " & vbCrLf
        ret &= " 		BEGIN " & vbCrLf
        ret &= " 			ALTER TABLE TB_PAF " & vbCrLf
        ret &= " 				ADD FLG_TIPO VARCHAR(7) " & vbCrLf
        ret &= " 		END " & vbCrLf
        ret &= " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DSC_MARCA' AND " & vbCrLf
        ret &= " 							OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PAF')) " & vbCrLf
        ret &= " 		BEGIN " & vbCrLf
        ret &= " 			ALTER TABLE TB_PAF " & vbCrLf
        ret &= " 				ADD DSC_MARCA VARCHAR (30) " & vbCrLf
        ret &= " 		END " & vbCrLf
        ret &= " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DSC_MODELO' AND " & vbCrLf
        ret &= " 							OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PAF')) " & vbCrLf
        ret &= " 		BEGIN " & vbCrLf
        ret &= " 			ALTER TABLE TB_PAF " & vbCrLf
        ret &= " 				ADD DSC_MODELO VARCHAR(30) " & vbCrLf
        ret &= " 		END " & vbCrLf
        ret &= " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DSC_VERSAO_SOFTWARE' AND " & vbCrLf
        ret &= " 							OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PAF')) " & vbCrLf
        ret &= " 		BEGIN " & vbCrLf
        ret &= " 			ALTER TABLE TB_PAF " & vbCrLf
        ret &= " 				ADD DSC_VERSAO_SOFTWARE VARCHAR(20) " & vbCrLf
        ret &= " 		END " & vbCrLf
        ret &= " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DTA_INSTALACAO_SOFTWARE' AND " & vbCrLf
        ret &= " 							OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PAF')) " & vbCrLf
        ret &= " 		BEGIN " & vbCrLf
        ret &= " 			ALTER TABLE TB_PAF " & vbCrLf
        ret &= " 				ADD DTA_INSTALACAO_SOFTWARE DATETIME " & vbCrLf
        ret &= " 		END " & vbCrLf
        ret &= " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_SEQUENCIAL' AND " & vbCrLf
        ret &= " 							OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PAF')) " & vbCrLf
        ret &= " 		BEGIN " & vbCrLf
        ret &= " 			ALTER TABLE TB_PAF " & vbCrLf
        ret &= " 				ADD NRO_SEQUENCIAL VARCHAR(10) " & vbCrLf
        ret &= " 		END " & vbCrLf
        ret &= " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_CNPJ_DESENVOLVEDOR' AND " & vbCrLf
        ret &= " 							OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PAF')) " & vbCrLf
        ret &= " 		BEGIN " & vbCrLf
        ret &= " 			ALTER TABLE TB_PAF " & vbCrLf
        ret &= " 				ADD NRO_CNPJ_DESENVOLVEDOR VARCHAR(15) " & vbCrLf
        ret &= " 		END " & vbCrLf
        ret &= " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DSC_ESTADUAL_DESENVOLVEDOR' AND " & vbCrLf
        ret &= " 							OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PAF')) " & vbCrLf
        ret &= " 		BEGIN " & vbCrLf
        ret &= " 			ALTER TABLE TB_PAF " & vbCrLf
        ret &= " 				ADD DSC_ESTADUAL_DESENVOLVEDOR VARCHAR(15) " & vbCrLf
        ret &= " 		END " & vbCrLf
        ret &= " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DSC_MUNICIPAL_DESENVOLVEDOR' AND " & vbCrLf
        ret &= " 							OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PAF')) " & vbCrLf
        ret &= " 		BEGIN " & vbCrLf
        ret &= " 			ALTER TABLE TB_PAF " & vbCrLf
        ret &= " 				ADD DSC_MUNICIPAL_DESENVOLVEDOR VARCHAR(15) " & vbCrLf
        ret &= " 		END " & vbCrLf
        ret &= " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DSC_DENOMINACAO_DESENVOLVEDORA' AND " & vbCrLf
        ret &= " 							OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PAF')) " & vbCrLf
        ret &= " 		BEGIN " & vbCrLf
        ret &= " 			ALTER TABLE TB_PAF " & vbCrLf
        ret &= " 				ADD DSC_DENOMINACAO_DESENVOLVEDORA VARCHAR(50) " & vbCrLf
        ret &= " 		END " & vbCrLf
        ret &= " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_MD5' AND " & vbCrLf
        ret &= " 							OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PAF')) " & vbCrLf
        ret &= " 		BEGIN " & vbCrLf
        ret &= " 			ALTER TABLE TB_PAF " & vbCrLf
        ret &= " 				ADD COD_MD5 VARCHAR(32) " & vbCrLf
        ret &= " 		END " & vbCrLf
        ret &= " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DSC_VERSAO_REQUESITO' AND " & vbCrLf
        ret &= " 							OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PAF')) " & vbCrLf
        ret &= " 		BEGIN " & vbCrLf
        ret &= " 			ALTER TABLE TB_PAF " & vbCrLf
        ret &= " 				ADD DSC_VERSAO_REQUESITO VARCHAR(10) " & vbCrLf
        ret &= " 		END " & vbCrLf
        ret &= " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'FLG_MEMORIA_ADICIONAL' AND " & vbCrLf
        ret &= " 							OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PAF')) " & vbCrLf
        ret &= " 		BEGIN " & vbCrLf
        ret &= " 			ALTER TABLE TB_PAF " & vbCrLf
        ret &= " 				ADD  FLG_MEMORIA_ADICIONAL VARCHAR(3) " & vbCrLf
        ret &= " 		END " & vbCrLf
        ret &= " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_USUARIO' AND " & vbCrLf
        ret &= " 							OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PAF')) " & vbCrLf
        ret &= " 		BEGIN " & vbCrLf
        ret &= " 			ALTER TABLE TB_PAF " & vbCrLf
        ret &= " 				ADD NRO_USUARIO VARCHAR(3) " & vbCrLf
        ret &= " 		END " & vbCrLf
        ret &= " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_LAUDO_PAF' AND " & vbCrLf
        ret &= " 							OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PAF')) " & vbCrLf
        ret &= " 		BEGIN " & vbCrLf
        ret &= " 			ALTER TABLE TB_PAF " & vbCrLf
        ret &= " 				ADD NRO_LAUDO_PAF VARCHAR(15) " & vbCrLf
        ret &= " 		END " & vbCrLf
        ret &= " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DSC_LAUDO_PAF' AND " & vbCrLf
        ret &= " 							OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PAF')) " & vbCrLf
        ret &= " 		BEGIN " & vbCrLf
        ret &= " 			ALTER TABLE TB_PAF " & vbCrLf
        ret &= " 				ADD  DSC_LAUDO_PAF VARCHAR(50) " & vbCrLf
        ret &= " 		END " & vbCrLf
        ' The upgrade blocks are not in CREATE order (DSC_VERSAO_ECF comes before DTA_VERSAO_PAF
        ' here, and DSC_VERSAO_PAF near the end), and ALTER TABLE ADD appends at the end, so
        ' column positions in an upgraded table can differ from a freshly created one. Code
        ' reading TB_PAF should name columns rather than rely on position.
        ret &= " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DSC_VERSAO_ECF' AND " & vbCrLf
        ret &= " 							OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PAF')) " & vbCrLf
        ret &= " 		BEGIN " & vbCrLf
        ret &= " 			ALTER TABLE TB_PAF " & vbCrLf
        ret &= " 				ADD  DSC_VERSAO_ECF VARCHAR(20) " & vbCrLf
        ret &= " 		END " & vbCrLf
        ret &= " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DTA_VERSAO_PAF' AND " & vbCrLf
        ret &= " 							OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PAF')) " & vbCrLf
        ret &= " 		BEGIN " & vbCrLf
        ret &= " 			ALTER TABLE TB_PAF " & vbCrLf
        ret &= " 				ADD  DTA_VERSAO_PAF DATETIME " & vbCrLf
        ret &= " 		END " & vbCrLf
        ret &= " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_NACIONAL' AND " & vbCrLf
        ret &= " 							OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PAF')) " & vbCrLf
        ret &= " 		BEGIN " & vbCrLf
        ret &= " 			ALTER TABLE TB_PAF " & vbCrLf
        ret &= " 				ADD  COD_NACIONAL VARCHAR(20) " & vbCrLf
        ret &= " 		END " & vbCrLf
        ret &= " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DTA_ULT_ALTERACAO' AND " & vbCrLf
        ret &= " 							OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PAF')) " & vbCrLf
        ret &= " 		BEGIN " & vbCrLf
        ret &= " 			ALTER TABLE TB_PAF " & vbCrLf
        ret &= " 				ADD DTA_ULT_ALTERACAO DATETIME " & vbCrLf
        ret &= " 		END " & vbCrLf
        ret &= " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DSC_VERSAO_PAF' AND " & vbCrLf
        ret &= " 							OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PAF')) " & vbCrLf
        ret &= " 		BEGIN " & vbCrLf
        ret &= " 			ALTER TABLE TB_PAF " & vbCrLf
        ret &= " 				ADD  DSC_VERSAO_PAF VARCHAR(20) " & vbCrLf
        ret &= " 		END " & vbCrLf
        ret &= " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DTA_VERSAO_ECF' AND " & vbCrLf
        ret &= " 							OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PAF')) " & vbCrLf
        ret &= " 		BEGIN " & vbCrLf
        ret &= " 			ALTER TABLE TB_PAF " & vbCrLf
        ret &= " 				ADD DTA_VERSAO_ECF DATETIME " & vbCrLf
        ret &= " 		END " & vbCrLf
        ' Closes the ELSE branch; everything after this point runs whichever branch was taken, so
        ' the table is expected to exist by now.
        ret &= " END " & vbCrLf

        ' The key is found by constraint name in sys.objects, not by checking TB_PAF's own
        ' constraints; any object already named TB_PAF_PK causes the ADD to be skipped.
        ret &= " IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_PAF_PK') " & vbCrLf
        ret &= " BEGIN " & vbCrLf
        ret &= " 		ALTER TABLE TB_PAF " & vbCrLf
        ' Adding the key fails if existing rows repeat a (COD_LOJA, COD_TERMINAL) pair, so
        ' duplicates would have to be removed before this script can complete on an older
        ' database.
        ret &= " 			ADD CONSTRAINT TB_PAF_PK PRIMARY KEY(COD_LOJA,COD_TERMINAL) " & vbCrLf
        ret &= " END " & vbCrLf

        ' The full script text is returned as one string, holding the create-or-upgrade block
        ' followed by the key block.
        Return ret
    End Function

    ''' <summary>
    ''' Returns the script for TB_PAGAMENTOS using the same create-else-upgrade-then-key sequence as
    ''' PAF. The body is wrapped in Try, and any exception while building the text makes the
    ''' function return String.Empty instead of propagating, so a caller receives either the
    ''' complete script or an empty string.
    ''' </summary>
    Private Shared Function Pagamentos() As String
        Dim ret As String
        Try
            ' Fragments here carry no leading space, so each relies on the trailing vbCrLf of the
            ' previous one to keep keywords such as TB_PAGAMENTOS and BEGIN separate.
            ret = "IF NOT EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_PAGAMENTOS')" & vbCrLf
            ret &= "BEGIN" & vbCrLf
            ret &= "	CREATE TABLE TB_PAGAMENTOS(" & vbCrLf
            ' NRO_PAGAMENTO, COD_LOJA, DTA_HRA_MOVIMENTACAO, IDE_SEQFIS and COD_MEIO_PAGAMENTO are
            ' NOT NULL because all five form the primary key declared at the end.
            ret &= "			NRO_PAGAMENTO VARCHAR(10) NOT NULL," & vbCrLf
            ret &= "			COD_LOJA VARCHAR(10) NOT NULL," & vbCrLf
            ret &= "			DTA_HRA_MOVIMENTACAO DATETIME NOT NULL ," & vbCrLf
            ret &= "			IDE_SEQFIS INT NOT NULL," & vbCrLf
            ' DECIMAL(2, 0) stores whole numbers only, from -99 to 99; a value such as 100
            ' overflows and is rejected on insert.
            ret &= "			COD_MEIO_PAGAMENTO DECIMAL(2, 0) NOT NULL," & vbCrLf
            ret &= "			COD_CLIENTE VARCHAR(7)," & vbCrLf
            ret &= "			COD_CONSUMIDOR VARCHAR(15)," & vbCrLf
            ' DECIMAL(13, 3) keeps three digits after the point and ten before it, so the largest
            ' storable amount is 9999999999.999; a value like 12.3456 is rounded to 12.346.
            ret &= "			VLR_PAGAMENTO DECIMAL(13, 3) NOT NULL," & vbCrLf
            ret &= "			QTD_PARCELAS INT," & vbCrLf
            ret &= "			COD_USUARIO_SISTEMA VARCHAR(5)," & vbCrLf
            ret &= "			STS_PAGAMENTO VARCHAR(1), " & vbCrLf
            ret &= "       COD_RELACIONADO VARCHAR(15) , " & vbCrLf
            ret &= "       FLG_RELACIONADO VARCHAR(2), " & vbCrLf
            ret &= "       FLG_SANGRIA VARCHAR(2), " & vbCrLf
            ret &= "       TEF_COD_TEF VARCHAR(10), " & vbCrLf
            ret &= "       TEF_NOME_PRODUTO VARCHAR(25), " & vbCrLf
            ret &= "       TEF_NRO_NSU VARCHAR(20), " & vbCrLf
            ret &= "       TEF_FINALIZACAO VARCHAR(40), " & vbCrLf
            ' Last column of the CREATE list, holding the closing parenthesis; appending a column
            ' means adding a comma here and moving the parenthesis.
            ret &= "       TEF_NRO_AUTORIZACAO VARCHAR(20))" & vbCrLf
            ' T-SQL keywords are case-insensitive, so the mixed "End", "Else" and "If Not"
            ' spellings in this script parse the same as their upper-case forms.
            ret &= "End" & vbCrLf
            ' Upgrade path for an existing TB_PAGAMENTOS: columns are added individually, and only
            ' those given a block below can be added this way.
            ret &= "Else" & vbCrLf
            ret &= "BEGIN" & vbCrLf
            ' Each probe limits sys.columns to TB_PAGAMENTOS's OBJECT_ID, so only columns of this
            ' table count as present.
            ret &= "	  If Not EXISTS ( Select NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_PAGAMENTO' AND OBJECT_ID = " & vbCrLf
            ret &= "							(SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PAGAMENTOS'))" & vbCrLf
            ret &= "	  BEGIN" & vbCrLf
            ret &= "			ALTER TABLE TB_PAGAMENTOS" & vbCrLf
            ' NRO_PAGAMENTO, COD_LOJA, DTA_HRA_MOVIMENTACAO, IDE_SEQFIS and COD_MEIO_PAGAMENTO are
            ' added NOT NULL with no DEFAULT, which succeeds only while the table is empty.
            ret &= "				ADD NRO_PAGAMENTO VARCHAR(10) NOT NULL" & vbCrLf
            ret &= "	  END" & vbCrLf
            ret &= "	  IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_LOJA' AND OBJECT_ID = " & vbCrLf
            ret &= "							(SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PAGAMENTOS'))" & vbCrLf
            ret &= "	  BEGIN" & vbCrLf
            ret &= "			ALTER TABLE TB_PAGAMENTOS" & vbCrLf
            ret &= "				ADD COD_LOJA VARCHAR(10) NOT NULL" & vbCrLf
            ret &= "	  END" & vbCrLf
            ret &= "	  IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DTA_HRA_MOVIMENTACAO' AND OBJECT_ID = " & vbCrLf
            ret &= "							(SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PAGAMENTOS'))" & vbCrLf
            ret &= "	  BEGIN" & vbCrLf
            ret &= "			ALTER TABLE TB_PAGAMENTOS" & vbCrLf
            ret &= "				ADD DTA_HRA_MOVIMENTACAO DATETIME NOT NULL" & vbCrLf
            ret &= "	  END" & vbCrLf
            ret &= "	  IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'IDE_SEQFIS' AND OBJECT_ID = " & vbCrLf
            ret &= "							(SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PAGAMENTOS'))" & vbCrLf
            ret &= "	  BEGIN" & vbCrLf
            ret &= "			ALTER TABLE TB_PAGAMENTOS" & vbCrLf
            ret &= "				ADD IDE_SEQFIS INT NOT NULL" & vbCrLf
            ret &= "	  END" & vbCrLf
            ret &= "	  IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_MEIO_PAGAMENTO' AND OBJECT_ID = " & vbCrLf
            ret &= "							(SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PAGAMENTOS'))" & vbCrLf
            ret &= "	  BEGIN" & vbCrLf
            ret &= "			ALTER TABLE TB_PAGAMENTOS" & vbCrLf
            ret &= "				ADD COD_MEIO_PAGAMENTO DECIMAL(2, 0) NOT NULL" & vbCrLf
            ret &= "	  END" & vbCrLf
            ret &= "	  IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_CLIENTE' AND OBJECT_ID = " & vbCrLf
            ret &= "							(SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PAGAMENTOS'))" & vbCrLf
            ret &= "	  BEGIN" & vbCrLf
            ret &= "			ALTER TABLE TB_PAGAMENTOS" & vbCrLf
            ret &= "				ADD COD_CLIENTE VARCHAR(7)" & vbCrLf
            ret &= "	  END" & vbCrLf
            ret &= "	  IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_CONSUMIDOR' AND OBJECT_ID = " & vbCrLf
            ret &= "							(SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PAGAMENTOS'))" & vbCrLf
            ret &= "	  BEGIN" & vbCrLf
            ret &= "			ALTER TABLE TB_PAGAMENTOS" & vbCrLf
            ret &= "				ADD COD_CONSUMIDOR VARCHAR(15)" & vbCrLf
            ret &= "	  END" & vbCrLf
            ret &= "	  IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'VLR_PAGAMENTO' AND OBJECT_ID = " & vbCrLf
            ret &= "							(SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PAGAMENTOS'))" & vbCrLf
            ret &= "	  BEGIN" & vbCrLf
            ret &= "			ALTER TABLE TB_PAGAMENTOS" & vbCrLf
            ' Also added NOT NULL without a DEFAULT, so on an existing table this ADD has the same
            ' empty-table precondition as the key columns.
            ret &= "				ADD VLR_PAGAMENTO DECIMAL(13, 3) NOT NULL" & vbCrLf
            ret &= "	  END" & vbCrLf
            ret &= "	  IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'QTD_PARCELAS' AND OBJECT_ID = " & vbCrLf
            ret &= "							(SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PAGAMENTOS'))" & vbCrLf
            ret &= "	  BEGIN" & vbCrLf
            ret &= "			ALTER TABLE TB_PAGAMENTOS" & vbCrLf
            ret &= "				ADD QTD_PARCELAS INT" & vbCrLf
            ret &= "	  END" & vbCrLf
            ' ALTER TABLE ADD appends each column at the end of the table, so the final column
            ' order of an upgraded table depends on which of these blocks actually ran.
            ret &= "	  IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'STS_PAGAMENTO' AND OBJECT_ID = " & vbCrLf
            ret &= "							(SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PAGAMENTOS'))" & vbCrLf
            ret &= "	  BEGIN" & vbCrLf
            ret &= "			ALTER TABLE TB_PAGAMENTOS" & vbCrLf
            ret &= "				ADD STS_PAGAMENTO VARCHAR(1)" & vbCrLf
            ret &= "	  END" & vbCrLf
            ret &= "	  IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_RELACIONADO' AND OBJECT_ID = " & vbCrLf
            ret &= "							(SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PAGAMENTOS'))" & vbCrLf
            ret &= "	  BEGIN" & vbCrLf
            ret &= "			ALTER TABLE TB_PAGAMENTOS" & vbCrLf
            ret &= "				ADD COD_RELACIONADO VARCHAR(15)" & vbCrLf
            ret &= "	  END" & vbCrLf
            ret &= "	  IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'FLG_RELACIONADO' AND OBJECT_ID = " & vbCrLf
            ret &= "							(SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PAGAMENTOS'))" & vbCrLf
            ret &= "	  BEGIN" & vbCrLf
            ret &= "			ALTER TABLE TB_PAGAMENTOS" & vbCrLf
            ret &= "				ADD FLG_RELACIONADO VARCHAR(2) " & vbCrLf
            ret &= "	  END" & vbCrLf
            ret &= "	  IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'FLG_SANGRIA' AND OBJECT_ID = " & vbCrLf
            ret &= "							(SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PAGAMENTOS'))" & vbCrLf
            ret &= "	  BEGIN" & vbCrLf
            ret &= "			ALTER TABLE TB_PAGAMENTOS" & vbCrLf
            ret &= "				ADD FLG_SANGRIA VARCHAR(2) " & vbCrLf
            ret &= "	  END" & vbCrLf
            ret &= "	  IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'TEF_COD_TEF' AND OBJECT_ID = " & vbCrLf
            ret &= "							(SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PAGAMENTOS'))" & vbCrLf
            ret &= "	  BEGIN" & vbCrLf
            ret &= "			ALTER TABLE TB_PAGAMENTOS" & vbCrLf
            ret &= "				ADD TEF_COD_TEF VARCHAR(10) " & vbCrLf
            ret &= "	  END" & vbCrLf
            ret &= "	  IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'TEF_NOME_PRODUTO' AND OBJECT_ID = " & vbCrLf
            ret &= "							(SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PAGAMENTOS'))" & vbCrLf
            ret &= "	  BEGIN" & vbCrLf
            ret &= "			ALTER TABLE TB_PAGAMENTOS" & vbCrLf
            ret &= "				ADD TEF_NOME_PRODUTO VARCHAR(25) " & vbCrLf
            ret &= "	  END" & vbCrLf
            ret &= "	  IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'TEF_NRO_NSU' AND OBJECT_ID = " & vbCrLf
            ret &= "							(SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PAGAMENTOS'))" & vbCrLf
            ret &= "	  BEGIN" & vbCrLf
            ret &= "			ALTER TABLE TB_PAGAMENTOS" & vbCrLf
            ret &= "				ADD TEF_NRO_NSU VARCHAR(20) " & vbCrLf
            ret &= "	  END" & vbCrLf
            ret &= "	  IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'TEF_FINALIZACAO' AND OBJECT_ID = " & vbCrLf
            ret &= "							(SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PAGAMENTOS'))" & vbCrLf
            ret &= "	  BEGIN" & vbCrLf
            ret &= "			ALTER TABLE TB_PAGAMENTOS" & vbCrLf
            ret &= "				ADD TEF_FINALIZACAO VARCHAR(40) " & vbCrLf
            ret &= "	  END" & vbCrLf
            ret &= "	  IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'TEF_NRO_AUTORIZACAO' AND OBJECT_ID = " & vbCrLf
            ret &= "							(SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PAGAMENTOS'))" & vbCrLf
            ret &= "	  BEGIN" & vbCrLf
            ret &= "			ALTER TABLE TB_PAGAMENTOS" & vbCrLf
            ret &= "				ADD TEF_NRO_AUTORIZACAO VARCHAR(20) " & vbCrLf
            ret &= "	  END" & vbCrLf
            ' Closes the ELSE branch; the key block below runs after either the CREATE or the
            ' upgrade.
            ret &= "END" & vbCrLf

            ' As with TB_PAF, the key is detected by constraint name through sys.objects, so any
            ' object already called TB_PAGAMENTOS_PK makes this step a no-op.
            ret &= "IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_PAGAMENTOS_PK')" & vbCrLf
            ret &= "BEGIN" & vbCrLf
            ret &= "		ALTER TABLE TB_PAGAMENTOS" & vbCrLf
            ' Five-column key: a row is unique per payment number, store, timestamp, payment means
            ' and IDE_SEQFIS. For example, payment '10' at store '0001' at the same instant with
            ' means codes 1 and 3 gives two distinct rows, while repeating means 1 with the same
            ' IDE_SEQFIS is rejected. Existing duplicates make this ADD fail.
            ret &= "			ADD CONSTRAINT TB_PAGAMENTOS_PK PRIMARY KEY (NRO_PAGAMENTO," & vbCrLf
            ret &= "														 COD_LOJA," & vbCrLf
            ret &= "														 DTA_HRA_MOVIMENTACAO," & vbCrLf
            ret &= "														 COD_MEIO_PAGAMENTO," & vbCrLf
            ret &= "														 IDE_SEQFIS)" & vbCrLf
            ret &= "END" & vbCrLf
        Catch ex As Exception
            ' Any exception thrown while the string is being built discards the partial text, so a
            ' caller never receives a half-built script; an empty result means nothing should be
            ' run.
            ret = String.Empty
        End Try
        ' Returns either the full script or String.Empty, as set above.
        Return ret
    End Function

#End Region


End Class
