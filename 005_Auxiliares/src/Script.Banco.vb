' Builds T-SQL scripts for SQL Server, as plain text, that bring three tables to a fixed shape
' without dropping data. Each function follows the same pattern. If the table is missing from
' SYS.TABLES, it is created whole. Otherwise each expected column is looked up in SYS.COLUMNS and
' added only when missing. Last, a primary key constraint is added when no object with its name
' exists in SYS.OBJECTS. Because every step is guarded, running a script again on an up-to-date
' database changes nothing. The functions only return the text and do not execute it, and each
' returns String.Empty instead of throwing if building the string fails.
Imports System.Security.Cryptography
Imports Auxiliares.Constantes.Esquema

Partial Public Class Script


#Region "Banco"
    ''' <summary>
    ''' Returns the script for TB_BANCO. The column list in the CREATE TABLE and the list of guarded
    ''' ALTER TABLE blocks must be kept in step. A column added to one list and not the other leaves
    ''' new databases and upgraded ones with different shapes. Example: a database whose TB_BANCO
    ''' lacks only COD_CARTAO runs just the last ALTER TABLE block, adding COD_CARTAO VARCHAR(10),
    ''' and every other block is skipped.
    ''' </summary>
    Private Shared Function Banco() As String

        Dim Instrucao As String

        ' The Try covers only the string building. Any exception raised here is turned into an
        ' empty result by the Catch below.
        Try

            ' This literal is one IF ... ELSE statement. The CREATE branch runs only when the
            ' table is absent, and the ELSE branch only when it already exists. Each column check
            ' filters SYS.COLUMNS by the OBJECT_ID of TB_BANCO, because SYS.COLUMNS lists the
            ' columns of every object; a same-named column on another table would otherwise
            ' satisfy the check and skip the ADD. The numeric sizes bound the values: NUMERIC(6,2)
            ' holds up to 9999.99, NUMERIC(11,2) up to 999999999.99, NUMERIC(3,0) up to 999 and
            ' NUMERIC(1,0) a single digit.
            Instrucao = " IF NOT EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_BANCO')" & vbNewLine & _
                            " BEGIN" & vbNewLine & _
                            "	 CREATE TABLE TB_BANCO(" & vbNewLine & _
                            "				  COD_BANCO VARCHAR(4) NOT NULL,		" & vbNewLine & _
                            "				  DSC_BANCO VARCHAR(30) NOT NULL,		" & vbNewLine & _
                            "				  IDE_TRANSACAO NUMERIC(1,0),			" & vbNewLine & _
                            "				  NRO_CGCPF VARCHAR(15),			" & vbNewLine & _
                            "				  NRO_DIAPRC NUMERIC(3,0),			" & vbNewLine & _
                            "				  NRO_DIAS NUMERIC(3,0),			" & vbNewLine & _
                            "				  PER_TAXA_FINANCEIRA NUMERIC(6,2),		" & vbNewLine & _
                            "				  STS_BANCO VARCHAR(1),				" & vbNewLine & _
                            "				  VLR_LIMITE NUMERIC(11,2),			" & vbNewLine & _
                            "				  FLG_TIPO VARCHAR(1) NOT NULL,			" & vbNewLine & _
                            "				  DSC_CONTATO VARCHAR(50),			" & vbNewLine & _
                            "				  DSC_EMAIL VARCHAR(100),			" & vbNewLine & _
                            "				  INS_ESTADUAL VARCHAR(50),			" & vbNewLine & _
                            "				  NRO_CEP VARCHAR(9),				" & vbNewLine & _
                            "				  DSC_ENDERECO VARCHAR(100),			" & vbNewLine & _
                            "				  DSC_BAIRRO VARCHAR(50),			" & vbNewLine & _
                            "				  DSC_CIDADE VARCHAR(50),			" & vbNewLine & _
                            "				  UF VARCHAR(2),				" & vbNewLine & _
                            "				  DSC_COMPLEMENTO VARCHAR(50),			" & vbNewLine & _
                            "				  NRO_FONE VARCHAR(9),				" & vbNewLine & _
                            "				  NRO_DDD VARCHAR(3),				" & vbNewLine & _
                            "				  NRO_MAQUINA VARCHAR(9),			" & vbNewLine & _
                            "				  DTA_ULT_ALTERACAO DATETIME, " & vbNewLine & _
                            "              COD_CARTAO VARCHAR(10))			" & vbNewLine & _
                         " END" & vbNewLine & _
                         " ELSE" & vbNewLine & _
                         " BEGIN" & vbNewLine & _
                         "	 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_BANCO' AND " & vbNewLine & _
                         "				OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_BANCO'))" & vbNewLine & _
                         "	 BEGIN" & vbNewLine & _
                         "			ALTER TABLE TB_BANCO" & vbNewLine & _
                         "				ADD COD_BANCO VARCHAR(4) NOT NULL" & vbNewLine & _
                         "				  " & vbNewLine & _
                         "	 END " & vbNewLine & _
                         "	 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DSC_BANCO' AND " & vbNewLine & _
                         "				OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_BANCO'))" & vbNewLine & _
                         "	 BEGIN" & vbNewLine & _
                         "			ALTER TABLE TB_BANCO" & vbNewLine & _
                         "				ADD DSC_BANCO VARCHAR(30) NOT NULL" & vbNewLine & _
                         "	 END " & vbNewLine & _
                         "	 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'IDE_TRANSACAO' AND " & vbNewLine & _
                         "				OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_BANCO'))" & vbNewLine & _
                         "	 BEGIN" & vbNewLine & _
                         "			ALTER TABLE TB_BANCO" & vbNewLine & _
                         "				ADD IDE_TRANSACAO NUMERIC(1,0)" & vbNewLine & _
                         "	 END " & vbNewLine & _
                         "	 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_CGCPF' AND " & vbNewLine & _
                         "				OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_BANCO'))" & vbNewLine & _
                         "	 BEGIN" & vbNewLine & _
                         "			ALTER TABLE TB_BANCO" & vbNewLine & _
                         "				ADD NRO_CGCPF VARCHAR(15)" & vbNewLine & _
                         "	 END " & vbNewLine & _
                         "	 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_DIAPRC' AND " & vbNewLine & _
                         "				OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_BANCO'))" & vbNewLine & _
                         "	 BEGIN" & vbNewLine & _
                         "			ALTER TABLE TB_BANCO" & vbNewLine & _
                         "				ADD NRO_DIAPRC NUMERIC(3,0)" & vbNewLine & _
                         "	 END " & vbNewLine & _
                         "	 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_DIAS' AND " & vbNewLine & _
                         "				OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_BANCO'))" & vbNewLine & _
                         "	 BEGIN" & vbNewLine & _
                         "			ALTER TABLE TB_BANCO" & vbNewLine & _
                         "				ADD NRO_DIAS NUMERIC(3,0)" & vbNewLine & _
                         "	 END " & vbNewLine & _
                         "	 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'PER_TAXA_FINANCEIRA' AND " & vbNewLine & _
                         "				OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_BANCO'))" & vbNewLine & _
                         "	 BEGIN" & vbNewLine & _
                         "			ALTER TABLE TB_BANCO" & vbNewLine & _
                         "				ADD PER_TAXA_FINANCEIRA NUMERIC(6,2)" & vbNewLine & _
                         "	 END " & vbNewLine & _
                         "	 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'STS_BANCO' AND " & vbNewLine & _
                         "				OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_BANCO'))" & vbNewLine & _
                         "	 BEGIN" & vbNewLine & _
                         "			ALTER TABLE TB_BANCO" & vbNewLine & _
                         "				ADD STS_BANCO VARCHAR(1)" & vbNewLine & _
                         "	 END " & vbNewLine & _
                         "	 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'VLR_LIMITE' AND " & vbNewLine & _
                         "				OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_BANCO'))" & vbNewLine & _
                         "	 BEGIN" & vbNewLine & _
                         "			ALTER TABLE TB_BANCO" & vbNewLine & _
                         "				ADD VLR_LIMITE NUMERIC(11,2)" & vbNewLine & _
                         "	 END " & vbNewLine & _
                         "	 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'FLG_TIPO' AND " & vbNewLine & _
                         "				OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_BANCO'))" & vbNewLine & _
                         "	 BEGIN" & vbNewLine & _
                         "			ALTER TABLE TB_BANCO" & vbNewLine & _
                         "				ADD FLG_TIPO VARCHAR(1) NOT NULL" & vbNewLine & _
                         "	 END " & vbNewLine & _
                         "	 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DSC_CONTATO' AND " & vbNewLine & _
                         "				OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_BANCO'))" & vbNewLine & _
                         "	 BEGIN" & vbNewLine & _
                         "			ALTER TABLE TB_BANCO" & vbNewLine & _
                         "				ADD DSC_CONTATO VARCHAR(50)" & vbNewLine & _
                         "	 END " & vbNewLine & _
                         "	 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DSC_EMAIL' AND " & vbNewLine & _
                         "				OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_BANCO'))" & vbNewLine & _
                         "	 BEGIN" & vbNewLine & _
                         "			ALTER TABLE TB_BANCO" & vbNewLine & _
                         "				ADD DSC_EMAIL VARCHAR(100)" & vbNewLine & _
                         "	 END " & vbNewLine & _
                         "	 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'INS_ESTADUAL' AND " & vbNewLine & _
                         "				OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_BANCO'))" & vbNewLine & _
                         "	 BEGIN" & vbNewLine & _
                         "			ALTER TABLE TB_BANCO" & vbNewLine & _
                         "				ADD INS_ESTADUAL VARCHAR(50)" & vbNewLine & _
                         "	 END " & vbNewLine & _
                         "	 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_CEP' AND " & vbNewLine & _
                         "				OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_BANCO'))" & vbNewLine & _
                         "	 BEGIN" & vbNewLine & _
                         "			ALTER TABLE TB_BANCO" & vbNewLine & _
                         "				ADD NRO_CEP VARCHAR(9)" & vbNewLine & _
                         "	 END " & vbNewLine & _
                         "	 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DSC_ENDERECO' AND " & vbNewLine & _
                         "				OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_BANCO'))" & vbNewLine & _
                         "	 BEGIN" & vbNewLine & _
                         "			ALTER TABLE TB_BANCO" & vbNewLine & _
                         "				ADD DSC_ENDERECO VARCHAR(100)" & vbNewLine & _
                         "	 END " & vbNewLine & _
                         "	 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DSC_BAIRRO' AND " & vbNewLine & _
                         "				OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_BANCO'))" & vbNewLine & _
                         "	 BEGIN" & vbNewLine & _
                         "			ALTER TABLE TB_BANCO" & vbNewLine & _
                         "				ADD DSC_BAIRRO VARCHAR(50)" & vbNewLine & _
                         "	 END " & vbNewLine & _
                         "	 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DSC_CIDADE' AND " & vbNewLine & _
                         "				OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_BANCO'))" & vbNewLine & _
                         "	 BEGIN" & vbNewLine & _
                         "			ALTER TABLE TB_BANCO" & vbNewLine & _
                         "				ADD DSC_CIDADE VARCHAR(50)" & vbNewLine & _
                         "	 END " & vbNewLine & _
                         "	 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'UF' AND " & vbNewLine & _
                         "				OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_BANCO'))" & vbNewLine & _
                         "	 BEGIN" & vbNewLine & _
                         "			ALTER TABLE TB_BANCO" & vbNewLine & _
                         "				ADD UF VARCHAR(2)" & vbNewLine & _
                         "	 END " & vbNewLine & _
                         "	 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DSC_COMPLEMENTO' AND " & vbNewLine & _
                         "				OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_BANCO'))" & vbNewLine & _
                         "	 BEGIN" & vbNewLine & _
                         "			ALTER TABLE TB_BANCO" & vbNewLine & _
                         "				ADD DSC_COMPLEMENTO VARCHAR(50)" & vbNewLine & _
                         "	 END " & vbNewLine & _
                         "	 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_FONE' AND " & vbNewLine & _
                         "				OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_BANCO'))" & vbNewLine & _
                         "	 BEGIN" & vbNewLine & _
                         "			ALTER TABLE TB_BANCO" & vbNewLine & _
                         "				ADD NRO_FONE VARCHAR(9)" & vbNewLine & _
                         "	 END " & vbNewLine & _
                         "	 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_DDD' AND " & vbNewLine & _
                         "				OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_BANCO'))" & vbNewLine & _
                         "	 BEGIN" & vbNewLine & _
                         "			ALTER TABLE TB_BANCO" & vbNewLine & _
                         "				ADD NRO_DDD VARCHAR(3)" & vbNewLine & _
                         "	 END " & vbNewLine & _
                         "	 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_MAQUINA' AND " & vbNewLine & _
                         "				OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_BANCO'))" & vbNewLine & _
                         "	 BEGIN" & vbNewLine & _
                         "			ALTER TABLE TB_BANCO" & vbNewLine & _
                         "				ADD NRO_MAQUINA VARCHAR(9)" & vbNewLine & _
                         "	 END " & vbNewLine & _
                         "	 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DTA_ULT_ALTERACAO' AND " & vbNewLine & _
                         "				OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_BANCO'))" & vbNewLine & _
                         "	 BEGIN" & vbNewLine & _
                         "			ALTER TABLE TB_BANCO" & vbNewLine & _
                         "				ADD DTA_ULT_ALTERACAO DATETIME" & vbNewLine & _
                         "	 END  " & vbNewLine & _
                         "	 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_CARTAO' AND " & vbNewLine & _
                         "				OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_BANCO'))" & vbNewLine & _
                         "	 BEGIN" & vbNewLine & _
                         "			ALTER TABLE TB_BANCO" & vbNewLine & _
                         "				ADD COD_CARTAO VARCHAR(10)" & vbNewLine & _
                         "	 END " & vbNewLine & _
                         " END" & vbNewLine

            ' Appended after the whole IF ... ELSE, so it runs in both paths once both key columns
            ' exist. The key is composite: two rows may share COD_BANCO as long as FLG_TIPO
            ' differs, e.g. ('001','C') and ('001','F'), but the same pair twice is rejected. The
            ' existence test matches the constraint name alone in SYS.OBJECTS, so any object
            ' already named TB_BANCO_PK causes this step to be skipped.
            Instrucao = Instrucao & _
                                "IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_BANCO_PK')" & vbNewLine & _
                                    "BEGIN" & vbNewLine & _
                                    "	 ALTER TABLE TB_BANCO" & vbNewLine & _
                            "		ADD CONSTRAINT TB_BANCO_PK PRIMARY KEY (COD_BANCO, FLG_TIPO)" & vbNewLine & _
                                "END" & vbNewLine

        Catch ex As Exception
            ' A failed build reaches the caller as an empty string rather than as an exception, so
            ' callers should test for it before executing.
            Instrucao = String.Empty
        End Try

        ' The text contains no GO separators, so it forms a single batch meant to be sent as one
        ' command.
        Return Instrucao

    End Function
#End Region

#Region "Brinde"
    ''' <summary>
    ''' Returns the script for TB_BRINDE. It is assembled from several concatenations rather than
    ''' one literal, but forms the same IF ... ELSE structure as the TB_BANCO script. IDE_BRINDE is
    ''' IDENTITY(1,1), so SQL Server numbers new rows 1, 2, 3 and so on. Inserts must leave that
    ''' column out unless identity insert is switched on.
    ''' </summary>
    Private Shared Function Brinde() As String

        Dim Instrucao As String

        Try

            ' This piece ends with the END of the CREATE branch. The ELSE appended next must
            ' follow it directly, so no other statement may be placed between these two
            ' concatenations.
            Instrucao = " IF NOT EXISTS (SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_BRINDE') " & vbNewLine & _
                         " BEGIN " & vbNewLine & _
                         " 		CREATE TABLE TB_BRINDE( " & vbNewLine & _
                         " 					 IDE_BRINDE INT IDENTITY(1,1) NOT NULL, " & vbNewLine & _
                         " 					 COD_CLIENTE VARCHAR(7) NOT NULL, " & vbNewLine & _
                         " 					 COD_CONSUMIDOR VARCHAR(15), " & vbNewLine & _
                         " 					 QTD_PONTO DECIMAL(14,3)) " & vbNewLine & _
                         " END " & vbNewLine

            ' Opens the upgrade branch. This BEGIN is closed by the END appended with the
            ' QTD_PONTO block, so every column check for this table must be appended between those
            ' two points.
            Instrucao = Instrucao & _
                                " ELSE " & vbNewLine & _
                                " BEGIN " & vbNewLine

            ' Each column check is its own concatenation. To add a column, copy one block, change
            ' the name and type, and add the same column to the CREATE TABLE above.
            Instrucao = Instrucao & _
                                " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'IDE_BRINDE' AND  " & vbNewLine & _
                                " 							OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_BRINDE')) " & vbNewLine & _
                                " 		BEGIN " & vbNewLine & _
                                " 				ALTER TABLE TB_BRINDE " & vbNewLine & _
                                " 					ADD IDE_BRINDE INT IDENTITY(1,1) NOT NULL " & vbNewLine & _
                                " 		END " & vbNewLine

            ' COD_CLIENTE is added as NOT NULL, matching its definition in the CREATE branch, so
            ' both paths give the column the same nullability.
            Instrucao = Instrucao & _
                                " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_CLIENTE' AND  " & vbNewLine & _
                                " 							OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_BRINDE')) " & vbNewLine & _
                                " 		BEGIN " & vbNewLine & _
                                " 				ALTER TABLE TB_BRINDE " & vbNewLine & _
                                " 					ADD COD_CLIENTE VARCHAR(7) NOT NULL " & vbNewLine & _
                                " 		END " & vbNewLine

            ' COD_CONSUMIDOR is nullable, so a row may carry a COD_CLIENTE with no COD_CONSUMIDOR
            ' value.
            Instrucao = Instrucao & _
                                " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_CONSUMIDOR' AND  " & vbNewLine & _
                                " 							OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_BRINDE')) " & vbNewLine & _
                                " 		BEGIN " & vbNewLine & _
                                " 				ALTER TABLE TB_BRINDE " & vbNewLine & _
                                " 					ADD COD_CONSUMIDOR VARCHAR(15) " & vbNewLine & _
                                " 		END " & vbNewLine

            ' DECIMAL(14,3) allows 11 integer digits and 3 decimals, e.g. 12345678901.234. The
            ' trailing END closes the ELSE branch opened earlier.
            Instrucao = Instrucao & _
                                " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'QTD_PONTO' AND  " & vbNewLine & _
                                " 							OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_BRINDE')) " & vbNewLine & _
                                " 		BEGIN " & vbNewLine & _
                                " 				ALTER TABLE TB_BRINDE " & vbNewLine & _
                                " 					ADD QTD_PONTO DECIMAL(14,3) " & vbNewLine & _
                                " 		END " & vbNewLine & _
                                " END " & vbNewLine

            ' Runs after the IF ... ELSE in both paths, so IDE_BRINDE exists by this point. The
            ' key is the single identity column, and the name check skips this step when
            ' TB_BRINDE_PK already exists.
            Instrucao = Instrucao & _
                                " IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_BRINDE_PK') " & vbNewLine & _
                                " BEGIN " & vbNewLine & _
                                " 		ALTER TABLE TB_BRINDE " & vbNewLine & _
                                " 			ADD CONSTRAINT TB_BRINDE_PK PRIMARY KEY (IDE_BRINDE) " & vbNewLine & _
                                " END " & vbNewLine

        Catch ex As Exception
            ' Same fallback as the other builders: an empty string instead of an exception.
            Instrucao = String.Empty
        End Try

        ' The returned text has the same shape as the TB_BANCO script: create-or-upgrade, then
        ' primary key.
        Return Instrucao

    End Function
#End Region

#Region "Brinde_Premio"
    ''' <summary>
    ''' Returns the script for TB_BRINDE_PREMIO, using the same pattern of separate concatenations.
    ''' The primary key spans three columns, so one IDE_BRINDE value may appear many times as long
    ''' as DTA_BRINDE_PREMIO or COD_BRINDE_PREMIO differs. Example: (5, same date, 'A01') and (5,
    ''' same date, 'A02') are both accepted, but repeating either row is rejected.
    ''' </summary>
    Private Shared Function Brinde_Premio() As String

        Dim Instrucao As String

        Try

            ' DSC_OBSERVACAO uses the TEXT type, which SQL Server does not allow in a primary key
            ' or in an = comparison; that is why it stays outside the key. DATETIME values in the
            ' key compare at that type's precision, so two rows with the same IDE_BRINDE and code
            ' need distinct stored times.
            Instrucao = " IF NOT EXISTS (SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_BRINDE_PREMIO') " & vbNewLine & _
                         " BEGIN " & vbNewLine & _
                         " 		CREATE TABLE TB_BRINDE_PREMIO( " & vbNewLine & _
                         " 						IDE_BRINDE INT NOT NULL, " & vbNewLine & _
                         " 						DTA_BRINDE_PREMIO DATETIME NOT NULL, " & vbNewLine & _
                         " 						COD_BRINDE_PREMIO VARCHAR(3) NOT NULL, " & vbNewLine & _
                         " 						DSC_OBSERVACAO TEXT,  " & vbNewLine & _
                         " 						QTD_PONTO_USADO DECIMAL(14,3)) " & vbNewLine & _
                         " END " & vbNewLine

            ' ELSE must come right after the END that closes the CREATE branch above, and the
            ' BEGIN opened here is closed by the END appended with the QTD_PONTO_USADO block.
            Instrucao = Instrucao & _
                                " ELSE " & vbNewLine & _
                                " BEGIN " & vbNewLine

            ' IDE_BRINDE is an INT NOT NULL here, not an identity column; its values are supplied
            ' by whoever inserts the rows.
            Instrucao = Instrucao & _
                                " 		IF NOT EXISTS (SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'IDE_BRINDE' AND " & vbNewLine & _
                                " 								OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_BRINDE_PREMIO')) " & vbNewLine & _
                                " 		BEGIN " & vbNewLine & _
                                " 				ALTER TABLE TB_BRINDE_PREMIO " & vbNewLine & _
                                " 					ADD IDE_BRINDE INT NOT NULL " & vbNewLine & _
                                " 		END " & vbNewLine

            ' DTA_BRINDE_PREMIO is added as NOT NULL because it is part of the primary key created
            ' afterwards, and key columns must not accept nulls.
            Instrucao = Instrucao & _
                                " 		IF NOT EXISTS (SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DTA_BRINDE_PREMIO' AND " & vbNewLine & _
                                " 								OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_BRINDE_PREMIO')) " & vbNewLine & _
                                " 		BEGIN " & vbNewLine & _
                                " 				ALTER TABLE TB_BRINDE_PREMIO " & vbNewLine & _
                                " 					ADD DTA_BRINDE_PREMIO DATETIME NOT NULL " & vbNewLine & _
                                " 		END " & vbNewLine

            ' COD_BRINDE_PREMIO allows at most 3 characters and is also a key column, hence NOT
            ' NULL in both the CREATE and ALTER paths.
            Instrucao = Instrucao & _
                                " 		IF NOT EXISTS (SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_BRINDE_PREMIO' AND " & vbNewLine & _
                                " 								OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_BRINDE_PREMIO')) " & vbNewLine & _
                                " 		BEGIN " & vbNewLine & _
                                " 				ALTER TABLE TB_BRINDE_PREMIO " & vbNewLine & _
                                " 					ADD COD_BRINDE_PREMIO VARCHAR(3) NOT NULL" & vbNewLine & _
                                " 		END " & vbNewLine

            ' The TEXT type here must match the CREATE TABLE definition so that upgraded and newly
            ' created tables end up alike.
            Instrucao = Instrucao & _
                                " 		IF NOT EXISTS (SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DSC_OBSERVACAO' AND " & vbNewLine & _
                                " 								OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_BRINDE_PREMIO')) " & vbNewLine & _
                                " 		BEGIN " & vbNewLine & _
                                " 				ALTER TABLE TB_BRINDE_PREMIO " & vbNewLine & _
                                " 					ADD DSC_OBSERVACAO TEXT " & vbNewLine & _
                                " 		END " & vbNewLine

            ' QTD_PONTO_USADO has the same DECIMAL(14,3) size as QTD_PONTO in TB_BRINDE, so values
            ' can move between the two columns without rounding or overflow. The END after it
            ' closes the upgrade branch.
            Instrucao = Instrucao & _
                                " 		IF NOT EXISTS (SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'QTD_PONTO_USADO' AND " & vbNewLine & _
                                " 								OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_BRINDE_PREMIO')) " & vbNewLine & _
                                " 		BEGIN " & vbNewLine & _
                                " 				ALTER TABLE TB_BRINDE_PREMIO " & vbNewLine & _
                                " 					ADD QTD_PONTO_USADO DECIMAL(14,3) " & vbNewLine & _
                                " 		END " & vbNewLine & _
                                " END " & vbNewLine

            ' Added last, when all three key columns are present in either path. Column order in
            ' the key follows the list as written: IDE_BRINDE first, then date, then code.
            Instrucao = Instrucao & _
                                " IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_BRINDE_PREMIO_PK') " & vbNewLine & _
                                " BEGIN " & vbNewLine & _
                                " 		ALTER TABLE TB_BRINDE_PREMIO " & vbNewLine & _
                                " 			ADD CONSTRAINT TB_BRINDE_PREMIO_PK PRIMARY KEY (IDE_BRINDE,DTA_BRINDE_PREMIO, COD_BRINDE_PREMIO) " & vbNewLine & _
                                " END " & vbNewLine

        Catch ex As Exception
            ' An exception during string building yields an empty script rather than a partial
            ' one.
            Instrucao = String.Empty
        End Try

        ' Callers receive the full create-or-upgrade text followed by the primary key step, or an
        ' empty string.
        Return Instrucao

    End Function
#End Region


End Class
