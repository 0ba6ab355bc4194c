' Builds T-SQL scripts that bring four SQL Server tables to a known shape without dropping
' anything. Each function only returns one text batch and leaves running it to its caller. Every
' script follows the same order. It creates the table when it is absent; otherwise it adds each
' column that sys.columns does not list. Then it adds the primary key only when no object with
' that key's name exists, so running a script again changes nothing already in place. The two
' TB_ORCAMENTO_PBM tables share one column list and key. The Ocorrencia scripts catch any
' exception while building and return an empty string instead.
Imports System.Data.SqlClient
Imports System.Net.Sockets, System.Threading, System.IO, System.Text, System.Text.RegularExpressions

Partial Public Class Script

#Region "Create Tables"

    ''' <summary>
    ''' Returns the script for TB_ORCAMENTO_PBM. It only builds text and opens no connection, so the
    ''' caller decides when and where it runs and how errors reported by SQL Server are handled.
    ''' </summary>
    Private Shared Function Orcamento_Pbm() As String

        ' The IF/ELSE splits two cases. On a database without the table, CREATE TABLE declares all
        ' eleven columns at once and the ELSE part is skipped. On an existing table, each column
        ' is checked on its own by name in sys.columns, so a table with an older layout gains only
        ' the columns it lacks. Only presence is tested, so a column that exists with another type
        ' or nullability is left as it is. QTD_PONTOS as DECIMAL(12,4) keeps 8 digits before the
        ' point and 4 after, e.g. 12345678.1234.
        Dim strSql As String = " IF NOT EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTO_PBM')
 BEGIN
	CREATE TABLE TB_ORCAMENTO_PBM(
				 NRO_ORCAMENTO VARCHAR(15) NOT NULL,
				 DTA_ORCAMENTO DATETIME NOT NULL,
				 COD_LOJA VARCHAR(10) NOT NULL,
				 COD_PBM VARCHAR(2) NOT NULL,
				 NRO_CARTAO VARCHAR(30),
				 NRO_AUTORIZACAO VARCHAR(50),
				 FLG_FIDELIDADE VARCHAR(2),
				 FLG_PROGRAMA VARCHAR(2),
				 FLG_SENHA VARCHAR(2),
				 QTD_PONTOS DECIMAL(12,4),
				 COD_CONVENIO VARCHAR(10))
 END
 ELSE
 BEGIN
	 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS 
						  WHERE 
						  NAME = 'NRO_ORCAMENTO' AND 
						  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES 
											  WHERE NAME = 'TB_ORCAMENTO_PBM'))
	 BEGIN
			ALTER TABLE TB_ORCAMENTO_PBM
				ADD  NRO_ORCAMENTO VARCHAR(15) NOT NULL
	 END
	 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS 
						  WHERE 
						  NAME = 'DTA_ORCAMENTO' AND 
						  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES 
											  WHERE NAME = 'TB_ORCAMENTO_PBM'))
	 BEGIN
			ALTER TABLE TB_ORCAMENTO_PBM
				ADD DTA_ORCAMENTO DATETIME NOT NULL
	 END
	 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS 
						  WHERE 
						  NAME = 'COD_LOJA' AND 
						  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES 
											  WHERE NAME = 'TB_ORCAMENTO_PBM'))
	 BEGIN
			ALTER TABLE TB_ORCAMENTO_PBM
				ADD COD_LOJA VARCHAR(10) NOT NULL
	 END
	 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS 
						  WHERE 
						  NAME = 'COD_PBM' AND 
						  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES 
											  WHERE NAME = 'TB_ORCAMENTO_PBM'))
	 BEGIN
			ALTER TABLE TB_ORCAMENTO_PBM
				ADD COD_PBM VARCHAR(2) NOT NULL
	 END
	 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS 
						  WHERE 
						  NAME = 'NRO_CARTAO' AND 
						  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES 
											  WHERE NAME = 'TB_ORCAMENTO_PBM'))
	 BEGIN
			ALTER TABLE TB_ORCAMENTO_PBM
				ADD NRO_CARTAO VARCHAR(30)
	 END
	 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS 
						  WHERE 
						  NAME = 'NRO_AUTORIZACAO' AND 
						  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES 
											  WHERE NAME = 'TB_ORCAMENTO_PBM'))
	 BEGIN
			ALTER TABLE TB_ORCAMENTO_PBM
				ADD NRO_AUTORIZACAO VARCHAR(50)
	 END
	 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS 
						  WHERE 
						  NAME = 'FLG_FIDELIDADE' AND 
						  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES 
											  WHERE NAME = 'TB_ORCAMENTO_PBM'))
	 BEGIN
			ALTER TABLE TB_ORCAMENTO_PBM
				ADD  FLG_FIDELIDADE VARCHAR(2)
	 END
	 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS 
						  WHERE 
						  NAME = 'FLG_PROGRAMA' AND 
						  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES 
											  WHERE NAME = 'TB_ORCAMENTO_PBM'))
	 BEGIN
			ALTER TABLE TB_ORCAMENTO_PBM
				ADD  FLG_PROGRAMA VARCHAR(2)
	 END
	 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS 
						  WHERE 
						  NAME = 'FLG_SENHA' AND 
						  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES 
											  WHERE NAME = 'TB_ORCAMENTO_PBM'))
	 BEGIN
			ALTER TABLE TB_ORCAMENTO_PBM
				ADD FLG_SENHA VARCHAR(2)
	 END
	 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS 
						  WHERE 
						  NAME = 'QTD_PONTOS' AND 
						  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES 
											  WHERE NAME = 'TB_ORCAMENTO_PBM'))
	 BEGIN
			ALTER TABLE TB_ORCAMENTO_PBM
				ADD  QTD_PONTOS DECIMAL(12,4)
	 END
	 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS 
						  WHERE 
						  NAME = 'COD_CONVENIO' AND 
						  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES 
											  WHERE NAME = 'TB_ORCAMENTO_PBM'))
	 BEGIN
			ALTER TABLE TB_ORCAMENTO_PBM
				ADD  COD_CONVENIO VARCHAR(10)
	 END
 END
"

        ' The key step sits outside the IF/ELSE, so it runs both for a table just created and for
        ' one that already existed. The four key columns are exactly the ones declared NOT NULL,
        ' as SQL Server requires of primary key columns. Uniqueness is per combination: the same
        ' NRO_ORCAMENTO may repeat for a different DTA_ORCAMENTO, COD_LOJA or COD_PBM.
        strSql &= "IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_ORCAMENTO_PBM_PK')
BEGIN
		ALTER TABLE TB_ORCAMENTO_PBM
			ADD CONSTRAINT TB_ORCAMENTO_PBM_PK PRIMARY KEY (NRO_ORCAMENTO, 
														DTA_ORCAMENTO, 
														COD_LOJA,
														COD_PBM)
END
"

        ' The two literals are joined with no GO between them, so the caller receives one batch in
        ' which the key step always follows the table step.
        Return strSql

    End Function

    ''' <summary>
    ''' Returns the script for TB_ORCAMENTO_PBM_REMOTO. It is built the same way as Orcamento_Pbm,
    ''' with the same columns, types, nullability and key columns, so rows of one table have the
    ''' shape of the other. A column changed in one list needs the same change in the other to keep
    ''' them alike.
    ''' </summary>
    Private Shared Function Orcamento_Pbm_Remoto() As String

        ' Each IF NOT EXISTS looks the table up again by name in sys.tables and then the column by
        ' name in sys.columns. The ELSE branch only runs once the table is known to exist, so that
        ' subquery finds its object_id.
        Dim strSql As String = " IF NOT EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTO_PBM_REMOTO')
 BEGIN
	CREATE TABLE TB_ORCAMENTO_PBM_REMOTO(
				 NRO_ORCAMENTO VARCHAR(15) NOT NULL,
				 DTA_ORCAMENTO DATETIME NOT NULL,
				 COD_LOJA VARCHAR(10) NOT NULL,
				 COD_PBM VARCHAR(2) NOT NULL,
				 NRO_CARTAO VARCHAR(30),
				 NRO_AUTORIZACAO VARCHAR(50),
				 FLG_FIDELIDADE VARCHAR(2),
				 FLG_PROGRAMA VARCHAR(2),
				 FLG_SENHA VARCHAR(2),
				 QTD_PONTOS DECIMAL(12,4),
				 COD_CONVENIO VARCHAR(10))
 END
 ELSE
 BEGIN
	 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS 
						  WHERE 
						  NAME = 'NRO_ORCAMENTO' AND 
						  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES 
											  WHERE NAME = 'TB_ORCAMENTO_PBM_REMOTO'))
	 BEGIN
			ALTER TABLE TB_ORCAMENTO_PBM_REMOTO
				ADD  NRO_ORCAMENTO VARCHAR(15) NOT NULL
	 END
	 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS 
						  WHERE 
						  NAME = 'DTA_ORCAMENTO' AND 
						  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES 
											  WHERE NAME = 'TB_ORCAMENTO_PBM_REMOTO'))
	 BEGIN
			ALTER TABLE TB_ORCAMENTO_PBM_REMOTO
				ADD DTA_ORCAMENTO DATETIME NOT NULL
	 END
	 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS 
						  WHERE 
						  NAME = 'COD_LOJA' AND 
						  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES 
											  WHERE NAME = 'TB_ORCAMENTO_PBM_REMOTO'))
	 BEGIN
			ALTER TABLE TB_ORCAMENTO_PBM_REMOTO
				ADD COD_LOJA VARCHAR(10) NOT NULL
	 END
	 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS 
						  WHERE 
						  NAME = 'COD_PBM' AND 
						  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES 
											  WHERE NAME = 'TB_ORCAMENTO_PBM_REMOTO'))
	 BEGIN
			ALTER TABLE TB_ORCAMENTO_PBM_REMOTO
				ADD COD_PBM VARCHAR(2) NOT NULL
	 END
	 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS 
						  WHERE 
						  NAME = 'NRO_CARTAO' AND 
						  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES 
											  WHERE NAME = 'TB_ORCAMENTO_PBM_REMOTO'))
	 BEGIN
			ALTER TABLE TB_ORCAMENTO_PBM_REMOTO
				ADD NRO_CARTAO VARCHAR(30)
	 END
	 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS 
						  WHERE 
						  NAME = 'NRO_AUTORIZACAO' AND 
						  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES 
											  WHERE NAME = 'TB_ORCAMENTO_PBM_REMOTO'))
	 BEGIN
			ALTER TABLE TB_ORCAMENTO_PBM_REMOTO
				ADD NRO_AUTORIZACAO VARCHAR(50)
	 END
	 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS 
						  WHERE 
						  NAME = 'FLG_FIDELIDADE' AND 
						  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES 
											  WHERE NAME = 'TB_ORCAMENTO_PBM_REMOTO'))
	 BEGIN
			ALTER TABLE TB_ORCAMENTO_PBM_REMOTO
				ADD  FLG_FIDELIDADE VARCHAR(2)
	 END
	 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS 
						  WHERE 
						  NAME = 'FLG_PROGRAMA' AND 
						  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES 
											  WHERE NAME = 'TB_ORCAMENTO_PBM_REMOTO'))
	 BEGIN
			ALTER TABLE TB_ORCAMENTO_PBM_REMOTO
				ADD  FLG_PROGRAMA VARCHAR(2)
	 END
	 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS 
						  WHERE 
						  NAME = 'FLG_SENHA' AND 
						  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES 
											  WHERE NAME = 'TB_ORCAMENTO_PBM_REMOTO'))
	 BEGIN
			ALTER TABLE TB_ORCAMENTO_PBM_REMOTO
				ADD FLG_SENHA VARCHAR(2)
	 END
	 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS 
						  WHERE 
						  NAME = 'QTD_PONTOS' AND 
						  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES 
											  WHERE NAME = 'TB_ORCAMENTO_PBM_REMOTO'))
	 BEGIN
			ALTER TABLE TB_ORCAMENTO_PBM_REMOTO
				ADD  QTD_PONTOS DECIMAL(12,4)
	 END
	 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS 
						  WHERE 
						  NAME = 'COD_CONVENIO' AND 
						  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES 
											  WHERE NAME = 'TB_ORCAMENTO_PBM_REMOTO'))
	 BEGIN
			ALTER TABLE TB_ORCAMENTO_PBM_REMOTO
				ADD  COD_CONVENIO VARCHAR(10)
	 END
 END
"

        ' Constraint names must be unique within a schema, which is why this key gets its own
        ' name, distinct from TB_ORCAMENTO_PBM_PK. The name is also what the existence test in
        ' sys.objects matches on.
        strSql &= "IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_ORCAMENTO_PBM_REMOTO_PK')
BEGIN
		ALTER TABLE TB_ORCAMENTO_PBM_REMOTO
			ADD CONSTRAINT TB_ORCAMENTO_PBM_REMOTO_PK PRIMARY KEY (NRO_ORCAMENTO, 
														DTA_ORCAMENTO, 
														COD_LOJA,
														COD_PBM)
END
"

        ' Returned as is: unlike the Ocorrencia functions, building here is not wrapped in Try, so
        ' any exception reaches the caller.
        Return strSql

    End Function

    ''' <summary>
    ''' Returns the script for TB_OCORRENCIA, whose row codes are generated by the database, plus a
    ''' trailing step from AlterColumnName for the cod_usuario column.
    ''' </summary>
    Private Shared Function Ocorrencia() As String

        ' Any exception raised while assembling the text, including one from
        ' AlterColumnName.AlterarTamanhoColuna, is caught below. It turns the whole result into an
        ' empty string, so a caller never gets half a script.
        Try
            ' Built by concatenating lines with vbNewLine instead of one multi-line literal, but
            ' the T-SQL has the same create-or-add shape. COD_OCORRENCIA is INT IDENTITY(1,1): the
            ' first row inserted gets 1 and each later row the previous value plus 1, so inserts
            ' normally leave that column out. COD_TIPO_OCORRENCIA is the only other NOT NULL
            ' column, so every insert must supply it. COD_USUARIO is declared here as VARCHAR(5).
            Dim strSql As String = "IF NOT EXISTS (SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_OCORRENCIA')  " & vbNewLine &
                                       "BEGIN " & vbNewLine &
                                       "CREATE TABLE TB_OCORRENCIA( " & vbNewLine &
                                                "			 COD_OCORRENCIA INT IDENTITY(1,1) NOT NULL," & vbNewLine &
                                                "			 DSC_OCORRENCIA TEXT NULL," & vbNewLine &
                                                "			 DTA_OCORRENCIA DATETIME NULL," & vbNewLine &
                                                "			 COD_LOJA VARCHAR(10) NULL," & vbNewLine &
                                                "			 COD_TIPO_OCORRENCIA VARCHAR(2) NOT NULL," & vbNewLine &
                                                "			 COD_RELACIONADO VARCHAR(14) NULL," & vbNewLine &
                                                "			 DTA_ULT_ALTERACAO DATETIME NULL, " & vbNewLine &
                                                "         COD_USUARIO VARCHAR(5) NULL ) " & vbNewLine &
                                       " " & vbNewLine &
                                       "END " & vbNewLine &
                                       "ELSE " & vbNewLine &
                                       "BEGIN " & vbNewLine &
                                       " " & vbNewLine &
                                       "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine &
                                       "					WHERE OBJECT_ID =   " & vbNewLine &
                                       "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_OCORRENCIA') AND " & vbNewLine &
                                       "						  NAME = 'COD_OCORRENCIA') " & vbNewLine &
                                       "		BEGIN   " & vbNewLine &
                                       "			ALTER TABLE  TB_OCORRENCIA " & vbNewLine &
                                       "				ADD  COD_OCORRENCIA INT IDENTITY(1,1) NOT NULL " & vbNewLine &
                                       " " & vbNewLine &
                                       "		END   " & vbNewLine &
                                       "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine &
                                       "					WHERE OBJECT_ID =   " & vbNewLine &
                                       "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_OCORRENCIA') AND " & vbNewLine &
                                       "						  NAME = 'DSC_OCORRENCIA') " & vbNewLine &
                                       "		BEGIN   " & vbNewLine &
                                       "			ALTER TABLE  TB_OCORRENCIA " & vbNewLine &
                                       "				ADD  DSC_OCORRENCIA TEXT NULL " & vbNewLine & vbNewLine &
                                       "		END   " & vbNewLine &
                                       "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine &
                                       "					WHERE OBJECT_ID =   " & vbNewLine &
                                       "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_OCORRENCIA') AND " & vbNewLine &
                                       "						  NAME = 'DTA_OCORRENCIA') " & vbNewLine &
                                       "		BEGIN   " & vbNewLine &
                                       "			ALTER TABLE  TB_OCORRENCIA " & vbNewLine &
                                       "				ADD  DTA_OCORRENCIA DATETIME NULL " & vbNewLine &
                                       " " & vbNewLine &
                                       "		END   " & vbNewLine &
                                       "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine &
                                       "					WHERE OBJECT_ID =   " & vbNewLine &
                                       "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_OCORRENCIA') AND " & vbNewLine &
                                       "						  NAME = 'COD_LOJA') " & vbNewLine &
                                       "		BEGIN   " & vbNewLine &
                                       "			ALTER TABLE  TB_OCORRENCIA " & vbNewLine &
                                       "				ADD  COD_LOJA VARCHAR(10) NULL " & vbNewLine &
                                       " " & vbNewLine &
                                       "		END   " & vbNewLine &
                                       "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine &
                                       "					WHERE OBJECT_ID =   " & vbNewLine &
                                       "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_OCORRENCIA') AND " & vbNewLine &
                                       "						  NAME = 'COD_TIPO_OCORRENCIA') " & vbNewLine &
                                       "		BEGIN   " & vbNewLine &
                                       "			ALTER TABLE  TB_OCORRENCIA " & vbNewLine &
                                       "				ADD  COD_TIPO_OCORRENCIA VARCHAR(2) NOT NULL " & vbNewLine &
                                       " " & vbNewLine &
                                       "		END   " & vbNewLine &
                                       "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine &
                                       "					WHERE OBJECT_ID =   " & vbNewLine &
                                       "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_OCORRENCIA') AND " & vbNewLine &
                                       "						  NAME = 'COD_RELACIONADO') " & vbNewLine &
                                       "		BEGIN   " & vbNewLine &
                                       "			ALTER TABLE  TB_OCORRENCIA " & vbNewLine &
                                       "				ADD  COD_RELACIONADO VARCHAR(14) NULL " & vbNewLine &
                                       " " & vbNewLine &
                                       "		END   " & vbNewLine &
                                       "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine &
                                       "					WHERE OBJECT_ID =   " & vbNewLine &
                                       "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_OCORRENCIA') AND " & vbNewLine &
                                       "						  NAME = 'DTA_ULT_ALTERACAO') " & vbNewLine &
                                       "		BEGIN   " & vbNewLine &
                                       "			ALTER TABLE  TB_OCORRENCIA" & vbNewLine &
                                       "				ADD  DTA_ULT_ALTERACAO DATETIME NULL " & vbNewLine &
                                       " " & vbNewLine &
                                       "		END   " & vbNewLine &
                                       " " & vbNewLine &
                                       "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine &
                                       "					WHERE OBJECT_ID =   " & vbNewLine &
                                       "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_OCORRENCIA') AND " & vbNewLine &
                                       "						  NAME = 'COD_USUARIO') " & vbNewLine &
                                       "		BEGIN   " & vbNewLine &
                                       "			ALTER TABLE  TB_OCORRENCIA" & vbNewLine &
                                       "				ADD  COD_USUARIO VARCHAR(5) NULL " & vbNewLine &
                                       " " & vbNewLine &
                                       "		END   " & vbNewLine &
                                       " " & vbNewLine &
                                       "END " & vbNewLine

            ' As in the other scripts, the key block follows the IF/ELSE, so it applies both to a
            ' new and to an existing table. The identity column alone forms the key.
            strSql += " IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_OCORRENCIA_PK') " & vbNewLine

            strSql += " BEGIN " & vbNewLine
            strSql += "      ALTER TABLE TB_OCORRENCIA " & vbNewLine
            strSql += "	      ADD CONSTRAINT TB_OCORRENCIA_PK PRIMARY KEY (COD_OCORRENCIA)  " & vbNewLine
            strSql += " END " & vbNewLine
            ' The background programs record their occurrences as user "OBDALIN" or "VALNEVIK".
            strSql += AlterColumnName.AlterarTamanhoColuna("TB_OCORRENCIA", New List(Of AlterColumnName) From {New AlterColumnName("cod_usuario", "varchar(10)", "", "", 5, 0)})

            ' By this point the text holds the create-or-add block, then the key block, then
            ' whatever AlterarTamanhoColuna produced for cod_usuario with varchar(10), in that
            ' order. That order means the column is sure to exist, as VARCHAR(5), before the
            ' appended step runs.
            Return strSql
        Catch ex As Exception
            ' A successful build never yields empty text, so an empty result means building
            ' failed. The exception itself is neither logged nor rethrown here.
            Return String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Returns the script for TB_OCORRENCIA_ESTOQUE. It is structured like Ocorrencia, with the
    ''' same catch-all that returns an empty string on any exception.
    ''' </summary>
    Private Shared Function Ocorrencia_Estoque() As String

        ' Only string concatenation runs inside this Try; no other method is called while
        ' building.
        Try
            ' The first check looks in sys.objects, which lists objects of any kind named
            ' TB_OCORRENCIA_ESTOQUE, while the column checks in the ELSE branch look the name up
            ' in sys.tables. The first three columns are NOT NULL. The last three may stay null,
            ' so a row can be inserted without DTA_ULT_ALTERACAO, FLAG_OPERACAO or FLAG_PSICO.
            Dim strSql As String = "IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_OCORRENCIA_ESTOQUE') " & vbNewLine &
                                       "BEGIN " & vbNewLine &
                                       "CREATE TABLE TB_OCORRENCIA_ESTOQUE( " & vbNewLine &
                                                "			 COD_OCORRENCIA_ESTOQUE VARCHAR(10) NOT NULL," & vbNewLine &
                                                "			 DSC_OCORRENCIA_ESTOQUE VARCHAR(50) NOT NULL," & vbNewLine &
                                                "			 TIP_OCORRENCIA_ESTOQUE CHAR(1) NOT NULL," & vbNewLine &
                                                "			 DTA_ULT_ALTERACAO DATETIME, " & vbNewLine &
                                                "			 FLAG_OPERACAO CHAR(1), " & vbNewLine &
                                                "         FLAG_PSICO CHAR(1)) " & vbNewLine &
                                       " " & vbNewLine &
                                       "END " & vbNewLine &
                                       "ELSE " & vbNewLine &
                                       "BEGIN " & vbNewLine &
                                       " " & vbNewLine &
                                       "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine &
                                       "					WHERE OBJECT_ID =   " & vbNewLine &
                                       "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_OCORRENCIA_ESTOQUE') AND " & vbNewLine &
                                       "						  NAME = 'COD_OCORRENCIA_ESTOQUE') " & vbNewLine &
                                       "		BEGIN   " & vbNewLine &
                                       "			ALTER TABLE  TB_OCORRENCIA_ESTOQUE " & vbNewLine &
                                       "				ADD  COD_OCORRENCIA_ESTOQUE VARCHAR(10) NOT NULL " & vbNewLine &
                                       " " & vbNewLine &
                                       "		END   " & vbNewLine &
                                       "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine &
                                       "					WHERE OBJECT_ID =   " & vbNewLine &
                                       "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_OCORRENCIA_ESTOQUE') AND " & vbNewLine &
                                       "						  NAME = 'DSC_OCORRENCIA_ESTOQUE') " & vbNewLine &
                                       "		BEGIN   " & vbNewLine &
                                       "			ALTER TABLE  TB_OCORRENCIA_ESTOQUE " & vbNewLine &
                                       "				ADD  DSC_OCORRENCIA_ESTOQUE VARCHAR(50) NOT NULL " & vbNewLine &
                                       " " & vbNewLine &
                                       "		END   " & vbNewLine &
                                       "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine &
                                       "					WHERE OBJECT_ID =   " & vbNewLine &
                                       "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_OCORRENCIA_ESTOQUE') AND " & vbNewLine &
                                       "						  NAME = 'TIP_OCORRENCIA_ESTOQUE') " & vbNewLine &
                                       "		BEGIN   " & vbNewLine &
                                       "			ALTER TABLE  TB_OCORRENCIA_ESTOQUE " & vbNewLine &
                                       "				ADD  TIP_OCORRENCIA_ESTOQUE CHAR(1) NOT NULL " & vbNewLine &
                                       " " & vbNewLine &
                                       "		END   " & vbNewLine &
                                       "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine &
                                       "					WHERE OBJECT_ID =   " & vbNewLine &
                                       "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_OCORRENCIA_ESTOQUE') AND " & vbNewLine &
                                       "						  NAME = 'DTA_ULT_ALTERACAO') " & vbNewLine &
                                       "		BEGIN   " & vbNewLine &
                                       "			ALTER TABLE  TB_OCORRENCIA_ESTOQUE " & vbNewLine &
                                       "				ADD  DTA_ULT_ALTERACAO DATETIME " & vbNewLine &
                                       " " & vbNewLine &
                                       "		END   " & vbNewLine &
                                       "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine &
                                       "					WHERE OBJECT_ID =   " & vbNewLine &
                                       "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_OCORRENCIA_ESTOQUE') AND " & vbNewLine &
                                       "						  NAME = 'FLAG_OPERACAO') " & vbNewLine &
                                       "		BEGIN   " & vbNewLine &
                                       "			ALTER TABLE  TB_OCORRENCIA_ESTOQUE " & vbNewLine &
                                       "				ADD  FLAG_OPERACAO CHAR(1) " & vbNewLine &
                                       " " & vbNewLine &
                                       "		END   " & vbNewLine &
                                       " " & vbNewLine &
                                       "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine &
                                       "					WHERE OBJECT_ID =   " & vbNewLine &
                                       "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_OCORRENCIA_ESTOQUE') AND " & vbNewLine &
                                       "						  NAME = 'FLAG_PSICO') " & vbNewLine &
                                       "		BEGIN   " & vbNewLine &
                                       "			ALTER TABLE  TB_OCORRENCIA_ESTOQUE " & vbNewLine &
                                       "				ADD  FLAG_PSICO CHAR(1) " & vbNewLine &
                                       " " & vbNewLine &
                                       "		END   " & vbNewLine &
                                       " " & vbNewLine &
                                       "END " & vbNewLine


            ' The key pairs the code with its one-character type, so the same
            ' COD_OCORRENCIA_ESTOQUE may appear once for each distinct TIP_OCORRENCIA_ESTOQUE
            ' value. Both columns are declared NOT NULL above, as a primary key requires. The key
            ' is checked by name and added after the IF/ELSE, as in the other scripts.
            strSql += " IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_OCORRENCIA_ESTOQUE_PK') " & vbNewLine

            strSql += " BEGIN " & vbNewLine
            strSql += "     ALTER TABLE TB_OCORRENCIA_ESTOQUE " & vbNewLine
            strSql += "	      ADD CONSTRAINT TB_OCORRENCIA_ESTOQUE_PK PRIMARY KEY (COD_OCORRENCIA_ESTOQUE, TIP_OCORRENCIA_ESTOQUE) " & vbNewLine
            strSql += " END " & vbNewLine

            ' The text is returned unexecuted. None of the four scripts in this file refers to
            ' another one's table, so the order in which a caller runs them does not matter for
            ' these tables.
            Return strSql
        Catch ex As Exception
            ' Same empty-string signal as in Ocorrencia; the caught exception is discarded.
            Return String.Empty
        End Try

    End Function

#End Region

End Class
