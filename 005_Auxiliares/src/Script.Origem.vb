' Builds T-SQL batch text that makes sure a table exists with its expected columns and primary
' key, one shared function per table, and returns the text without running it. Every batch has the
' same shape. If the table is missing from SYS.TABLES, it is created whole. Otherwise each column
' is looked up in SYS.COLUMNS and added only when absent. Then the primary key is added if no
' object with the constraint's name exists in SYS.OBJECTS. These guards let the same text run
' again without re-creating anything that already exists. Any exception while building a batch
' makes its function return an empty string instead of partial text.
Partial Public Class Script

    ''' <summary>
    ''' Produces the batch for TB_ORIGEM, a two-column table keyed on COD_ORIGEM.
    ''' </summary>
    Private Shared Function Origem() As String
        ' The batch is built in two pieces, joined with &=: first the create-or-add-columns
        ' section, then the primary key section.
        Dim Sql As String
        Try
            ' The column lookups filter SYS.COLUMNS by the table's OBJECT_ID, not by name alone.
            ' COD_ORIGEM also exists in TB_OPERACAO_FISCAL, so a name-only check would see that
            ' column and skip adding it here. COD_ORIGEM is added as NOT NULL DEFAULT (''),
            ' because SQL Server only lets a NOT NULL column be added to a table that may hold
            ' rows when a default is given; the default fills those rows. The key section that
            ' follows needs COD_ORIGEM to be NOT NULL, which both the CREATE path and the ALTER
            ' path guarantee. If two existing rows end up with the same COD_ORIGEM, for example
            ' both defaulted to '', the key ALTER fails.
            Sql = " IF NOT EXISTS (SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_ORIGEM') " & vbCrLf &
                  " BEGIN " & vbCrLf &
                  "     CREATE TABLE TB_ORIGEM( " & vbCrLf &
                  "     COD_ORIGEM VARCHAR(2) NOT NULL, " & vbCrLf &
                  "     DSC_ORIGEM VARCHAR(50)) " & vbCrLf &
                  " END " & vbCrLf &
                  " ELSE " & vbCrLf &
                  " BEGIN " & vbCrLf &
                  "     IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_ORIGEM' AND " & vbCrLf &
                  "	               		OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORIGEM')) " & vbCrLf &
                  "     BEGIN " & vbCrLf &
                  "           ALTER TABLE TB_ORIGEM " & vbCrLf &
                  "		      ADD COD_ORIGEM VARCHAR(2) NOT NULL DEFAULT ('') " & vbCrLf &
                  "     END " & vbCrLf &
                  "     IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DSC_ORIGEM' AND " & vbCrLf &
                  "              			OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORIGEM')) " & vbCrLf &
                  "     BEGIN " & vbCrLf &
                  "           ALTER TABLE TB_ORIGEM " & vbCrLf &
                  "           ADD DSC_ORIGEM VARCHAR(50) " & vbCrLf &
                  "     END " & vbCrLf &
                  " END " & vbCrLf
            '--------------------------------------------------------------------'Chave Primária
            Sql &= " IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_ORIGEM_PK') " & vbCrLf &
              " BEGIN " & vbCrLf &
              "     ALTER TABLE TB_ORIGEM " & vbCrLf &
              "           ADD CONSTRAINT TB_ORIGEM_PK PRIMARY KEY (COD_ORIGEM) " & vbCrLf &
              " END " & vbCrLf
        Catch ex As Exception
            ' Whatever was built before the exception is thrown away, so a caller gets either the
            ' full batch or String.Empty and never half a script.
            Sql = String.Empty
        End Try
        ' Only the text is returned; running it and handling SQL errors is up to the caller.
        Return Sql
    End Function

    ''' <summary>
    ''' Produces the batch for TB_ORIGEM_DOCUMENTO, a five-column table keyed on
    ''' COD_ORIGEM_DOCUMENTO, using the same create, add-missing-columns and add-key sequence as
    ''' Origem.
    ''' </summary>
    Private Shared Function Origem_Documento() As String
        ' Sql grows in three pieces: the CREATE branch, the ELSE branch with the column checks,
        ' and the key section.
        Dim Sql As String
        ' All three appends sit inside this Try, so an exception in any of them empties the whole
        ' result.
        Try
            ' This first piece ends right after END of the IF, with no ELSE. It only forms a valid
            ' statement once the ELSE piece below is appended, so nothing may be placed between
            ' the two appends. Every piece ends in vbCrLf, which keeps END and the following ELSE
            ' or IF apart once joined.
            Sql = " IF NOT EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_ORIGEM_DOCUMENTO') " & vbCrLf &
                    " BEGIN " & vbCrLf &
                    " 			CREATE TABLE TB_ORIGEM_DOCUMENTO( " & vbCrLf &
                    " 						 COD_ORIGEM_DOCUMENTO VARCHAR(7) NOT NULL, " & vbCrLf &
                    " 						 DSC_ORIGEM_DOCUMENTO VARCHAR(30),  " & vbCrLf &
                    " 						 DTA_ULT_ALTERACAO DATETIME,  " & vbCrLf &
                    " 						 COD_USUARIO VARCHAR(5),  " & vbCrLf &
                    " 						 COD_LOJA VARCHAR(10))  " & vbCrLf &
                    " END " & vbCrLf

            ' Only COD_ORIGEM_DOCUMENTO is added as NOT NULL with a '' default. The other four
            ' columns are nullable, so they are added without defaults and existing rows get NULL
            ' in them. COD_USUARIO and COD_LOJA are common names (COD_LOJA also appears in
            ' TB_OPERACAO_FISCAL and TB_PADRAO_SELECAO), so their checks depend on the OBJECT_ID
            ' filter to look only at this table. After this piece, the key on COD_ORIGEM_DOCUMENTO
            ' is added if no object named TB_ORIGEM_DOCUMENTO_PK exists.
            Sql &= " ELSE " & vbCrLf &
                    " BEGIN " & vbCrLf &
                    " 	 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_ORIGEM_DOCUMENTO' AND  " & vbCrLf &
                    " 						OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORIGEM_DOCUMENTO')) " & vbCrLf &
                    " 	 BEGIN " & vbCrLf &
                    " 			ALTER TABLE TB_ORIGEM_DOCUMENTO " & vbCrLf &
                    " 				ADD COD_ORIGEM_DOCUMENTO VARCHAR(7) NOT NULL DEFAULT ('') " & vbCrLf &
                    " 						  " & vbCrLf &
                    " 	 END " & vbCrLf &
                    " 	 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DSC_ORIGEM_DOCUMENTO' AND  " & vbCrLf &
                    " 						OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORIGEM_DOCUMENTO')) " & vbCrLf &
                    " 	 BEGIN " & vbCrLf &
                    " 			ALTER TABLE TB_ORIGEM_DOCUMENTO " & vbCrLf &
                    " 				ADD DSC_ORIGEM_DOCUMENTO VARCHAR(30) " & vbCrLf &
                    " 	 END " & vbCrLf &
                    " 	 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DTA_ULT_ALTERACAO' AND  " & vbCrLf &
                    " 						OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORIGEM_DOCUMENTO')) " & vbCrLf &
                    " 	 BEGIN " & vbCrLf &
                    " 			ALTER TABLE TB_ORIGEM_DOCUMENTO " & vbCrLf &
                    " 				ADD DTA_ULT_ALTERACAO DATETIME " & vbCrLf &
                    " 	 END " & vbCrLf &
                    " 	 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_USUARIO' AND  " & vbCrLf &
                    " 						OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORIGEM_DOCUMENTO')) " & vbCrLf &
                    " 	 BEGIN " & vbCrLf &
                    " 			ALTER TABLE TB_ORIGEM_DOCUMENTO " & vbCrLf &
                    " 				ADD COD_USUARIO VARCHAR(5) " & vbCrLf &
                    " 						  " & vbCrLf &
                    " 	 END " & vbCrLf &
                    " 	 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_LOJA' AND  " & vbCrLf &
                    " 						OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORIGEM_DOCUMENTO')) " & vbCrLf &
                    " 	 BEGIN " & vbCrLf &
                    " 			ALTER TABLE TB_ORIGEM_DOCUMENTO " & vbCrLf &
                    " 				ADD COD_LOJA VARCHAR(10) " & vbCrLf &
                    " 	 END " & vbCrLf &
                    " END " & vbCrLf

            '--------------------------------------------------------------------'Chave Primária
            Sql &= " IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_ORIGEM_DOCUMENTO_PK' ) " & vbCrLf &
                    " BEGIN " & vbCrLf &
                    " 		ALTER TABLE TB_ORIGEM_DOCUMENTO " & vbCrLf &
                    " 			ADD CONSTRAINT TB_ORIGEM_DOCUMENTO_PK PRIMARY KEY (COD_ORIGEM_DOCUMENTO) " & vbCrLf &
                    " END " & vbCrLf

        Catch ex As Exception
            ' As in Origem, an exception returns String.Empty so callers can tell a failed build
            ' from a real batch.
            Sql = String.Empty
        End Try
        ' The returned text is only the DDL for TB_ORIGEM_DOCUMENTO; no other table is touched.
        Return Sql
    End Function

    ''' <summary>
    ''' Produces the batch for TB_OPERACAO_FISCAL, the widest table here, whose primary key spans
    ''' six columns.
    ''' </summary>
    Private Shared Function Operacao_Fiscal() As String
        ' Sql is again assembled in three appends: CREATE, ELSE with per-column checks, then the
        ' composite key.
        Dim Sql As String
        ' An exception in any of the three appends leaves the caller with String.Empty.
        Try
            ' In the CREATE path the NOT NULL columns get no defaults, so inserts into a freshly
            ' created table must supply COD_CLASSIFICACAO, IDE_CFOP, COD_TRIBUTACAO, COD_SITUACAO,
            ' FLG_TIPO_OPERACAO, FLG_OPERACAO, FLG_CGCPF, FLG_ESTADO and COD_LOJA. A table
            ' upgraded through the ELSE path instead has default constraints on those columns. To
            ' add a column, it must go both in this list and in a matching IF NOT EXISTS block
            ' below, or one of the two paths will not have it.
            Sql = " IF NOT EXISTS (SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_OPERACAO_FISCAL')" & vbCrLf &
                  " BEGIN" & vbCrLf &
                  "		CREATE TABLE TB_OPERACAO_FISCAL(" & vbCrLf &
                  "		COD_CLASSIFICACAO VARCHAR(2) NOT NULL," & vbCrLf &
                  "		IDE_CFOP INT NOT NULL," & vbCrLf &
                  "		COD_TRIBUTACAO CHAR(1) NOT NULL," & vbCrLf &
                  "		COD_SITUACAO VARCHAR(10) NOT NULL," & vbCrLf &
                  "		FLG_TIPO_OPERACAO VARCHAR(2) NOT NULL," & vbCrLf &
                  "		FLG_OPERACAO VARCHAR(1) NOT NULL," & vbCrLf &
                  "		COD_ORIGEM VARCHAR(2)," & vbCrLf &
                  "		COD_MVA VARCHAR(7)," & vbCrLf &
                  "		PER_TRIBUTACAO DECIMAL(6,2)," & vbCrLf &
                  "		PER_SITUACAO DECIMAL (6,2)," & vbCrLf &
                  "		FLG_CGCPF VARCHAR(1) NOT NULL," & vbCrLf &
                  "		FLG_PRINCIPAL VARCHAR(1)," & vbCrLf &
                  "		FLG_ESTADO VARCHAR(1) NOT NULL," & vbCrLf &
                  "		VLR_IPI DECIMAL(11,3)," & vbCrLf &
                  "		DSC_OPERACAO VARCHAR(100)," & vbCrLf &
                  "		FLG_DEFAULT VARCHAR(1)," & vbCrLf &
                  "		COD_PIS VARCHAR(2)," & vbCrLf &
                  "		FLG_PIS VARCHAR(2)," & vbCrLf &
                  "		COD_COFINS VARCHAR(2)," & vbCrLf &
                  "		FLG_COFINS VARCHAR(2)," & vbCrLf &
                  "		COD_LOJA VARCHAR(10) NOT NULL," & vbCrLf &
                  "		DTA_ULT_ALTERACAO DATETIME, " & vbCrLf &
                  "		PER_REDUCAO DECIMAL (6,2)," & vbCrLf &
                  "     PER_REDUCAOST DECIMAL (6,2), " & vbCrLf &
                  "     PER_DESONERADO DECIMAL(6,2), " & vbCrLf &
                  "     FLG_DESONERADO VARCHAR(2))" & vbCrLf &
                  " END" & vbCrLf
            ' This piece starts with ELSE without a leading space. That is still valid because the
            ' previous piece ends in vbCrLf. The ELSE branch has one check for each column of the
            ' CREATE list, in the same order. Each NOT NULL column is added with a default that
            ' fills existing rows: COD_CLASSIFICACAO '1', IDE_CFOP 0, COD_TRIBUTACAO 'T',
            ' COD_SITUACAO '040', FLG_TIPO_OPERACAO 'V', FLG_OPERACAO 'S', and '' for FLG_CGCPF,
            ' FLG_ESTADO and COD_LOJA. Example: an existing table lacking all six key columns gets
            ' ('1','V','S','','','') on every row. With two or more rows, the key added in the
            ' next piece then hits a duplicate and fails.
            Sql &= "ELSE" & vbCrLf &
                  "BEGIN" & vbCrLf &
                  "	   IF Not EXISTS (SELECT NAME FROM SYS.COLUMNS WHERE OBJECT_ID = " & vbCrLf &
                  "									(SELECT OBJECT_ID FROM SYS.TABLES " & vbCrLf &
                  "									        WHERE NAME = 'TB_OPERACAO_FISCAL') AND NAME = 'COD_CLASSIFICACAO')" & vbCrLf &
                  "	   BEGIN" & vbCrLf &
                  "			 ALTER TABLE TB_OPERACAO_FISCAL" & vbCrLf &
                  "				ADD COD_CLASSIFICACAO VARCHAR(2) NOT NULL DEFAULT('1')" & vbCrLf &
                  "	   END" & vbCrLf &
                  "	   IF NOT EXISTS (SELECT NAME FROM SYS.COLUMNS WHERE OBJECT_ID = " & vbCrLf &
                  "									(SELECT OBJECT_ID FROM SYS.TABLES " & vbCrLf &
                  "									        WHERE NAME = 'TB_OPERACAO_FISCAL') AND NAME = 'IDE_CFOP')" & vbCrLf &
                  "	   BEGIN" & vbCrLf &
                  "			 ALTER TABLE TB_OPERACAO_FISCAL" & vbCrLf &
                  "				ADD IDE_CFOP INT NOT NULL DEFAULT (0)" & vbCrLf &
                  "	   END" & vbCrLf &
                  "	   IF NOT EXISTS (SELECT NAME FROM SYS.COLUMNS WHERE OBJECT_ID = " & vbCrLf &
                  "									(SELECT OBJECT_ID FROM SYS.TABLES " & vbCrLf &
                  "									        WHERE NAME = 'TB_OPERACAO_FISCAL') AND NAME = 'COD_TRIBUTACAO')" & vbCrLf &
                  "	   BEGIN" & vbCrLf &
                  "			 ALTER TABLE TB_OPERACAO_FISCAL" & vbCrLf &
                  "				ADD COD_TRIBUTACAO CHAR(1) NOT NULL DEFAULT ('T')" & vbCrLf &
                  "	   END" & vbCrLf &
                  "	   IF NOT EXISTS (SELECT NAME FROM SYS.COLUMNS WHERE OBJECT_ID = " & vbCrLf &
                  "									(SELECT OBJECT_ID FROM SYS.TABLES " & vbCrLf &
                  "									        WHERE NAME = 'TB_OPERACAO_FISCAL') AND NAME = 'COD_SITUACAO')" & vbCrLf &
                  "	   BEGIN" & vbCrLf &
                  "			 ALTER TABLE TB_OPERACAO_FISCAL" & vbCrLf &
                  "				ADD COD_SITUACAO VARCHAR(10) NOT NULL DEFAULT ('040')" & vbCrLf &
                  "	   END" & vbCrLf &
                  "	   IF NOT EXISTS (SELECT NAME FROM SYS.COLUMNS WHERE OBJECT_ID = " & vbCrLf &
                  "									(SELECT OBJECT_ID FROM SYS.TABLES " & vbCrLf &
                  "									        WHERE NAME = 'TB_OPERACAO_FISCAL') AND NAME = 'FLG_TIPO_OPERACAO')" & vbCrLf &
                  "	   BEGIN" & vbCrLf &
                  "			 ALTER TABLE TB_OPERACAO_FISCAL" & vbCrLf &
                  "				ADD FLG_TIPO_OPERACAO VARCHAR(2) NOT NULL DEFAULT ('V')" & vbCrLf &
                  "	   END" & vbCrLf &
                  "	   IF NOT EXISTS (SELECT NAME FROM SYS.COLUMNS WHERE OBJECT_ID = " & vbCrLf &
                  "									(SELECT OBJECT_ID FROM SYS.TABLES " & vbCrLf &
                  "									        WHERE NAME = 'TB_OPERACAO_FISCAL') AND NAME = 'FLG_OPERACAO')" & vbCrLf &
                  "	   BEGIN" & vbCrLf &
                  "			 ALTER TABLE TB_OPERACAO_FISCAL" & vbCrLf &
                  "				ADD FLG_OPERACAO VARCHAR(1) NOT NULL DEFAULT ('S')" & vbCrLf &
                  "	   END" & vbCrLf &
                  "	   IF NOT EXISTS (SELECT NAME FROM SYS.COLUMNS WHERE OBJECT_ID = " & vbCrLf &
                  "									(SELECT OBJECT_ID FROM SYS.TABLES " & vbCrLf &
                  "									        WHERE NAME = 'TB_OPERACAO_FISCAL') AND NAME = 'COD_ORIGEM')" & vbCrLf &
                  "	   BEGIN" & vbCrLf &
                  "			 ALTER TABLE TB_OPERACAO_FISCAL" & vbCrLf &
                  "				ADD COD_ORIGEM VARCHAR(2)" & vbCrLf &
                  "	   END" & vbCrLf &
                  "	   IF NOT EXISTS (SELECT NAME FROM SYS.COLUMNS WHERE OBJECT_ID = " & vbCrLf &
                  "									(SELECT OBJECT_ID FROM SYS.TABLES " & vbCrLf &
                  "									        WHERE NAME = 'TB_OPERACAO_FISCAL') AND NAME = 'COD_MVA')" & vbCrLf &
                  "	   BEGIN" & vbCrLf &
                  "			 ALTER TABLE TB_OPERACAO_FISCAL" & vbCrLf &
                  "				ADD COD_MVA VARCHAR(7) " & vbCrLf &
                  "	   END" & vbCrLf &
                  "	   IF NOT EXISTS (SELECT NAME FROM SYS.COLUMNS WHERE OBJECT_ID = " & vbCrLf &
                  "									(SELECT OBJECT_ID FROM SYS.TABLES " & vbCrLf &
                  "									        WHERE NAME = 'TB_OPERACAO_FISCAL') AND NAME = 'PER_TRIBUTACAO')" & vbCrLf &
                  "	   BEGIN" & vbCrLf &
                  "			 ALTER TABLE TB_OPERACAO_FISCAL" & vbCrLf &
                  "				ADD PER_TRIBUTACAO DECIMAL(6,2)" & vbCrLf &
                  "	   END" & vbCrLf &
                  "	   IF NOT EXISTS (SELECT NAME FROM SYS.COLUMNS WHERE OBJECT_ID = " & vbCrLf &
                  "									(SELECT OBJECT_ID FROM SYS.TABLES " & vbCrLf &
                  "									        WHERE NAME = 'TB_OPERACAO_FISCAL') AND NAME = 'PER_SITUACAO')" & vbCrLf &
                  "	   BEGIN" & vbCrLf &
                  "			 ALTER TABLE TB_OPERACAO_FISCAL" & vbCrLf &
                  "				ADD PER_SITUACAO DECIMAL (6,2)" & vbCrLf &
                  "	   END" & vbCrLf &
                  "	   IF NOT EXISTS (SELECT NAME FROM SYS.COLUMNS WHERE OBJECT_ID = " & vbCrLf &
                  "									(SELECT OBJECT_ID FROM SYS.TABLES " & vbCrLf &
                  "									        WHERE NAME = 'TB_OPERACAO_FISCAL') AND NAME = 'FLG_CGCPF')" & vbCrLf &
                  "	   BEGIN" & vbCrLf &
                  "			 ALTER TABLE TB_OPERACAO_FISCAL" & vbCrLf &
                  "				ADD FLG_CGCPF VARCHAR(1) NOT NULL DEFAULT ('')" & vbCrLf &
                  "	   END" & vbCrLf &
                  "	   IF NOT EXISTS (SELECT NAME FROM SYS.COLUMNS WHERE OBJECT_ID = " & vbCrLf &
                  "									(SELECT OBJECT_ID FROM SYS.TABLES " & vbCrLf &
                  "									        WHERE NAME = 'TB_OPERACAO_FISCAL') AND NAME = 'FLG_PRINCIPAL')" & vbCrLf &
                  "	   BEGIN" & vbCrLf &
                  "			 ALTER TABLE TB_OPERACAO_FISCAL" & vbCrLf &
                  "				ADD FLG_PRINCIPAL VARCHAR(1)" & vbCrLf &
                  "	   END" & vbCrLf &
                  "	   IF NOT EXISTS (SELECT NAME FROM SYS.COLUMNS WHERE OBJECT_ID = " & vbCrLf &
                  "									(SELECT OBJECT_ID FROM SYS.TABLES " & vbCrLf &
                  "									        WHERE NAME = 'TB_OPERACAO_FISCAL') AND NAME = 'FLG_ESTADO')" & vbCrLf &
                  "	   BEGIN" & vbCrLf &
                  "			 ALTER TABLE TB_OPERACAO_FISCAL" & vbCrLf &
                  "				ADD FLG_ESTADO VARCHAR(1) NOT NULL DEFAULT ('') " & vbCrLf &
                  "	   END" & vbCrLf &
                  "	   IF NOT EXISTS (SELECT NAME FROM SYS.COLUMNS WHERE OBJECT_ID = " & vbCrLf &
                  "									(SELECT OBJECT_ID FROM SYS.TABLES " & vbCrLf &
                  "									        WHERE NAME = 'TB_OPERACAO_FISCAL') AND NAME = 'VLR_IPI')" & vbCrLf &
                  "	   BEGIN" & vbCrLf &
                  "			 ALTER TABLE TB_OPERACAO_FISCAL" & vbCrLf &
                  "				ADD VLR_IPI DECIMAL(11,3)" & vbCrLf &
                  "	   END" & vbCrLf &
                  "	   IF NOT EXISTS (SELECT NAME FROM SYS.COLUMNS WHERE OBJECT_ID = " & vbCrLf &
                  "									(SELECT OBJECT_ID FROM SYS.TABLES " & vbCrLf &
                  "									        WHERE NAME = 'TB_OPERACAO_FISCAL') AND NAME = 'DSC_OPERACAO')" & vbCrLf &
                  "	   BEGIN" & vbCrLf &
                  "			 ALTER TABLE TB_OPERACAO_FISCAL" & vbCrLf &
                  "				ADD DSC_OPERACAO VARCHAR(100)" & vbCrLf &
                  "	   END" & vbCrLf &
                  "	   IF NOT EXISTS (SELECT NAME FROM SYS.COLUMNS WHERE OBJECT_ID = " & vbCrLf &
                  "									(SELECT OBJECT_ID FROM SYS.TABLES " & vbCrLf &
                  "									        WHERE NAME = 'TB_OPERACAO_FISCAL') AND NAME = 'FLG_DEFAULT')" & vbCrLf &
                  "	   BEGIN" & vbCrLf &
                  "			 ALTER TABLE TB_OPERACAO_FISCAL" & vbCrLf &
                  "				ADD FLG_DEFAULT VARCHAR(1)" & vbCrLf &
                  "	   END" & vbCrLf &
                  "	   IF NOT EXISTS (SELECT NAME FROM SYS.COLUMNS WHERE OBJECT_ID = " & vbCrLf &
                  "									(SELECT OBJECT_ID FROM SYS.TABLES " & vbCrLf &
                  "									        WHERE NAME = 'TB_OPERACAO_FISCAL') AND NAME = 'COD_PIS')" & vbCrLf &
                  "	   BEGIN" & vbCrLf &
                  "			 ALTER TABLE TB_OPERACAO_FISCAL" & vbCrLf &
                  "				ADD COD_PIS VARCHAR(2)" & vbCrLf &
                  "	   END" & vbCrLf &
                  "	   IF NOT EXISTS (SELECT NAME FROM SYS.COLUMNS WHERE OBJECT_ID = " & vbCrLf &
                  "									(SELECT OBJECT_ID FROM SYS.TABLES " & vbCrLf &
                  "									        WHERE NAME = 'TB_OPERACAO_FISCAL') AND NAME = 'FLG_PIS')" & vbCrLf &
                  "	   BEGIN" & vbCrLf &
                  "			 ALTER TABLE TB_OPERACAO_FISCAL" & vbCrLf &
                  "				ADD FLG_PIS VARCHAR(2)" & vbCrLf &
                  "	   END" & vbCrLf &
                  "	   IF NOT EXISTS (SELECT NAME FROM SYS.COLUMNS WHERE OBJECT_ID = " & vbCrLf &
                  "									(SELECT OBJECT_ID FROM SYS.TABLES " & vbCrLf &
                  "									        WHERE NAME = 'TB_OPERACAO_FISCAL') AND NAME = 'COD_COFINS')" & vbCrLf &
                  "	   BEGIN" & vbCrLf &
                  "			 ALTER TABLE TB_OPERACAO_FISCAL" & vbCrLf &
                  "				ADD COD_COFINS VARCHAR(2)" & vbCrLf &
                  "	   END" & vbCrLf &
                  "	   IF NOT EXISTS (SELECT NAME FROM SYS.COLUMNS WHERE OBJECT_ID = " & vbCrLf &
                  "									(SELECT OBJECT_ID FROM SYS.TABLES " & vbCrLf &
                  "									        WHERE NAME = 'TB_OPERACAO_FISCAL') AND NAME = 'FLG_COFINS')" & vbCrLf &
                  "	   BEGIN" & vbCrLf &
                  "			 ALTER TABLE TB_OPERACAO_FISCAL" & vbCrLf &
                  "				ADD FLG_COFINS VARCHAR(2)" & vbCrLf &
                  "	   END" & vbCrLf &
                  "	   IF NOT EXISTS (SELECT NAME FROM SYS.COLUMNS WHERE OBJECT_ID = " & vbCrLf &
                  "									(SELECT OBJECT_ID FROM SYS.TABLES " & vbCrLf &
                  "									        WHERE NAME = 'TB_OPERACAO_FISCAL') AND NAME = 'COD_LOJA')" & vbCrLf &
                  "	   BEGIN" & vbCrLf &
                  "			 ALTER TABLE TB_OPERACAO_FISCAL" & vbCrLf &
                  "				ADD COD_LOJA VARCHAR(10) NOT NULL DEFAULT ('')" & vbCrLf &
                  "	   END" & vbCrLf &
                  "	   IF NOT EXISTS (SELECT NAME FROM SYS.COLUMNS WHERE OBJECT_ID = " & vbCrLf &
                  "									(SELECT OBJECT_ID FROM SYS.TABLES " & vbCrLf &
                  "									        WHERE NAME = 'TB_OPERACAO_FISCAL') AND NAME = 'DTA_ULT_ALTERACAO')" & vbCrLf &
                  "	   BEGIN" & vbCrLf &
                  "			 ALTER TABLE TB_OPERACAO_FISCAL" & vbCrLf &
                  "				ADD DTA_ULT_ALTERACAO DATETIME" & vbCrLf &
                  "	   END" & vbCrLf &
                  "	   IF NOT EXISTS (SELECT NAME FROM SYS.COLUMNS WHERE OBJECT_ID = " & vbCrLf &
                  "									(SELECT OBJECT_ID FROM SYS.TABLES " & vbCrLf &
                  "									        WHERE NAME = 'TB_OPERACAO_FISCAL') AND NAME = 'PER_REDUCAO')" & vbCrLf &
                  "	   BEGIN" & vbCrLf &
                  "			 ALTER TABLE TB_OPERACAO_FISCAL" & vbCrLf &
                  "				ADD PER_REDUCAO DECIMAL(6,2)" & vbCrLf &
                  "	   END" & vbCrLf &
                  "	   IF NOT EXISTS (SELECT NAME FROM SYS.COLUMNS WHERE OBJECT_ID = " & vbCrLf &
                  "									(SELECT OBJECT_ID FROM SYS.TABLES " & vbCrLf &
                  "									        WHERE NAME = 'TB_OPERACAO_FISCAL') AND NAME = 'PER_REDUCAOST')" & vbCrLf &
                  "	   BEGIN" & vbCrLf &
                  "			 ALTER TABLE TB_OPERACAO_FISCAL" & vbCrLf &
                  "				ADD PER_REDUCAOST DECIMAL(6,2)" & vbCrLf &
                  "	   END" & vbCrLf &
                  "	   IF NOT EXISTS (SELECT NAME FROM SYS.COLUMNS WHERE OBJECT_ID = " & vbCrLf &
                  "									(SELECT OBJECT_ID FROM SYS.TABLES " & vbCrLf &
                  "									        WHERE NAME = 'TB_OPERACAO_FISCAL') AND NAME = 'PER_DESONERADO')" & vbCrLf &
                  "	   BEGIN" & vbCrLf &
                  "			 ALTER TABLE TB_OPERACAO_FISCAL" & vbCrLf &
                  "				ADD PER_DESONERADO DECIMAL(6,2)" & vbCrLf &
                  "	   END" & vbCrLf &
                  "	   IF NOT EXISTS (SELECT NAME FROM SYS.COLUMNS WHERE OBJECT_ID = " & vbCrLf &
                  "									(SELECT OBJECT_ID FROM SYS.TABLES " & vbCrLf &
                  "									        WHERE NAME = 'TB_OPERACAO_FISCAL') AND NAME = 'FLG_DESONERADO')" & vbCrLf &
                  "	   BEGIN" & vbCrLf &
                  "			 ALTER TABLE TB_OPERACAO_FISCAL" & vbCrLf &
                  "				ADD FLG_DESONERADO VARCHAR(2)" & vbCrLf &
                  "	   END" & vbCrLf &
                  "END" & vbCrLf

            ' The key covers COD_CLASSIFICACAO, FLG_TIPO_OPERACAO, FLG_OPERACAO, FLG_CGCPF,
            ' FLG_ESTADO and COD_LOJA. All six are NOT NULL on both the CREATE and ALTER paths, as
            ' PRIMARY KEY requires. IDE_CFOP, COD_TRIBUTACAO and COD_SITUACAO are also NOT NULL
            ' but are not part of the key, so two rows may share them. The guard looks for the
            ' constraint name in SYS.OBJECTS only. If the table already has a primary key under
            ' another name, this ALTER fails, because a table can hold just one primary key. The
            ' wide spacing inside the string is only layout; SQL Server ignores it.
            Sql &= " IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_OPERACAO_FISCAL_PK')" & vbCrLf &
                  " BEGIN" & vbCrLf &
                  " 		      ALTER TABLE TB_OPERACAO_FISCAL " & vbCrLf &
                  " 			      ADD CONSTRAINT TB_OPERACAO_FISCAL_PK PRIMARY KEY (COD_CLASSIFICACAO, " & vbCrLf &
                  " 											      			                 FLG_TIPO_OPERACAO, " & vbCrLf &
                  " 													      	                 FLG_OPERACAO, " & vbCrLf &
                  " 														                       FLG_CGCPF, " & vbCrLf &
                  "                                                                  FLG_ESTADO, " & vbCrLf &
                  " 														                       COD_LOJA) " & vbCrLf &
                  " END " & vbCrLf
        Catch ex As Exception
            ' Same fallback as the other functions: any exception yields an empty batch.
            Sql = String.Empty
        End Try
        ' The caller receives one batch covering table, columns and key for TB_OPERACAO_FISCAL.
        Return Sql
    End Function

    ''' <summary>
    ''' Produces the batch for TB_PADRAO_SELECAO, a four-column table keyed on the pair COD_SELECAO
    ''' and COD_LOJA.
    ''' </summary>
    Private Shared Function Padrao_selecao() As String
        ' Sql is built in two appends: create-or-add-columns first, key second.
        Dim Sql As String
        ' An exception during either append turns the result into String.Empty.
        Try
            ' Explicit line continuations join the pieces here exactly as implicit ones do in the
            ' other functions. The existence checks use SELECT * instead of SELECT NAME, which
            ' behaves the same because EXISTS ignores the select list. FLAG_STATUS is a nullable
            ' CHAR(1), added with no default. COD_SELECAO and COD_LOJA are added as NOT NULL
            ' DEFAULT (''). If both are added this way, every existing row becomes ('',''), so the
            ' key added next succeeds only when the table holds zero or one row.
            Sql = " IF NOT EXISTS (SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_PADRAO_SELECAO')  " & vbCrLf & _
                  " BEGIN " & vbCrLf & _
                  " " & vbCrLf & _
                  "CREATE TABLE TB_PADRAO_SELECAO( " & vbCrLf & _
                  "			 COD_SELECAO VARCHAR(5) NOT NULL," & vbCrLf & _
                  "			 DSC_SELECAO VARCHAR(50), " & vbCrLf & _
                  "			 FLAG_STATUS CHAR(1), " & vbCrLf & _
                  "			 COD_LOJA VARCHAR(10) NOT NULL) " & vbCrLf & _
                  " " & vbCrLf & _
                  "END " & vbCrLf & _
                  "ELSE " & vbCrLf & _
                  "BEGIN " & vbCrLf & _
                  " " & vbCrLf & _
                  "	IF Not EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf & _
                  "					WHERE OBJECT_ID =   " & vbCrLf & _
                  "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PADRAO_SELECAO') AND " & vbCrLf & _
                  "						  NAME = 'COD_SELECAO') " & vbCrLf & _
                  "		BEGIN   " & vbCrLf & _
                  "			ALTER TABLE  TB_PADRAO_SELECAO " & vbCrLf & _
                  "				ADD  COD_SELECAO VARCHAR(5) NOT NULL DEFAULT ('') " & vbCrLf & _
                  " " & vbCrLf & _
                  "		END   " & vbCrLf & _
                  "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf & _
                  "					WHERE OBJECT_ID =   " & vbCrLf & _
                  "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PADRAO_SELECAO') AND " & vbCrLf & _
                  "						  NAME = 'DSC_SELECAO') " & vbCrLf & _
                  "		BEGIN   " & vbCrLf & _
                  "			ALTER TABLE  TB_PADRAO_SELECAO " & vbCrLf & _
                  "				ADD  DSC_SELECAO VARCHAR(50) " & vbCrLf & _
                  " " & vbCrLf & _
                  "		END   " & vbCrLf & _
                  "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf & _
                  "					WHERE OBJECT_ID =   " & vbCrLf & _
                  "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PADRAO_SELECAO') AND " & vbCrLf & _
                  "						  NAME = 'FLAG_STATUS') " & vbCrLf & _
                  "		BEGIN   " & vbCrLf & _
                  "			ALTER TABLE  TB_PADRAO_SELECAO " & vbCrLf & _
                  "				ADD  FLAG_STATUS CHAR(1) " & vbCrLf & _
                  " " & vbCrLf & _
                  "		END   " & vbCrLf & _
                  "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf & _
                  "					WHERE OBJECT_ID =   " & vbCrLf & _
                  "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PADRAO_SELECAO') AND " & vbCrLf & _
                  "						  NAME = 'COD_LOJA') " & vbCrLf & _
                  "		BEGIN   " & vbCrLf & _
                  "			ALTER TABLE  TB_PADRAO_SELECAO " & vbCrLf & _
                  "				ADD  COD_LOJA VARCHAR(10) NOT NULL DEFAULT ('') " & vbCrLf & _
                  " " & vbCrLf & _
                  "		END   " & vbCrLf & _
                  " " & vbCrLf & _
                  "END " & vbCrLf
            ' The composite key needs COD_SELECAO and COD_LOJA to be NOT NULL, which both paths
            ' above ensure. It makes each COD_SELECAO unique per COD_LOJA, so the same selection
            ' code may repeat across different COD_LOJA values. As with the other tables, the
            ' guard matches only the constraint name TB_PADRAO_SELECAO_PK.
            Sql &= " IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_PADRAO_SELECAO_PK') " & vbCrLf & _
                   " BEGIN " & vbCrLf & _
                   "        ALTER TABLE TB_PADRAO_SELECAO " & vbCrLf & _
                   "	         ADD CONSTRAINT TB_PADRAO_SELECAO_PK PRIMARY KEY (COD_SELECAO,COD_LOJA) " & vbCrLf & _
                   " END " & vbCrLf
        Catch ex As Exception
            ' Discards any partial text so the caller never runs an incomplete TB_PADRAO_SELECAO
            ' batch.
            Sql = String.Empty
        End Try
        ' Returns either the whole batch or String.Empty; nothing is executed here.
        Return Sql
    End Function
End Class
