' Builds SQL Server DDL scripts, as strings, that create or bring up to date three tables:
' TB_CUPOM, TB_CURVAS and TB_DADOS_BANCO. Each of the three private shared functions returns one
' script with the same three-part shape. First it creates the table when sys.tables has no row of
' that name. Otherwise it adds each expected column that sys.columns lacks. Finally it adds a
' named primary key when sys.objects has no object of that name. Nothing here runs the SQL or
' keeps state, so the functions can be called in any order. Cupom lets any exception propagate,
' while Curvas and Dados_Banco catch every exception and return String.Empty.
Partial Public Class Script

#Region "Funções de Script"
    ''' <summary>
    ''' Returns the script for TB_CUPOM, built in three appended pieces that must stay in this
    ''' order: the CREATE branch, the ELSE branch that patches columns, and the primary-key block.
    ''' The first two pieces form a single T-SQL IF...ELSE. The ELSE text must therefore follow the
    ''' first END directly; any other statement placed between them would leave the ELSE without its
    ''' IF, and the batch would not parse. Unlike the other two functions, this one has no Try
    ''' block, so any exception goes straight to the caller.
    ''' </summary>
    Private Shared Function Cupom() As String

        ' The table test matches by name alone, in any schema. The four NOT NULL columns are
        ' exactly the ones the primary key uses further down, and SQL Server does not accept a
        ' primary key over nullable columns. DECIMAL(12,3) keeps nine digits before the point and
        ' three after, so the largest payment or reversal it stores is 999999999.999. These 15
        ' columns must be kept in step with the ELSE branch by hand: a column added only here
        ' reaches new databases but not those where the table already exists.
        Dim _Cmd As String = " IF NOT EXISTS (SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_CUPOM') " &
                              vbCrLf & " BEGIN  " &
                              vbCrLf & "		CREATE TABLE TB_CUPOM( " &
                              vbCrLf & "					 COD_LOJA VARCHAR(10) NOT NULL, " &
                              vbCrLf & "					 COD_TERMINAL VARCHAR(10) NOT NULL, " &
                              vbCrLf & "					 DTA_EMISSAO DATETIME NOT NULL, " &
                              vbCrLf & "					 FLG_TIPO_CUPOM VARCHAR(3) NOT NULL, " &
                              vbCrLf & "					 DSC_CUPOM VARCHAR(30), " &
                              vbCrLf & "					 NRO_MOVIMENTACAO VARCHAR(15), " &
                              vbCrLf & "					 DTA_MOVIMENTACAO DATETIME, " &
                              vbCrLf & "					 COO INT, " &
                              vbCrLf & "					 CCF INT, " &
                              vbCrLf & "					 CDC INT, " &
                              vbCrLf & "					 GRG INT, " &
                              vbCrLf & "					 GNF INT, " &
                              vbCrLf & "                VLR_PAGAMENTO DECIMAL(12,3), " &
                              vbCrLf & "					 FLG_ESTORNO VARCHAR(2), " &
                              vbCrLf & "					 VLR_ESTORNO DECIMAL(12,3)) " &
                              vbCrLf & " END " & vbCrLf

        ' Runs only when TB_CUPOM already exists. It holds one guarded ALTER for each of the 15
        ' columns in the CREATE list, with the same type and nullability. Each ALTER adds its
        ' column only when sys.columns has no row of that name for the table's object id, so a
        ' rerun leaves present columns alone. Existing columns are never altered: a DSC_CUPOM of
        ' some other length stays as it is. The checks run in a different order from the CREATE
        ' list, which has no effect because an added column always goes to the end of the table.
        _Cmd &= "ELSE " &
                vbCrLf & "BEGIN " &
                vbCrLf & "		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_LOJA' AND  " &
                vbCrLf & "						OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CUPOM')) " &
                vbCrLf & "		BEGIN " &
                vbCrLf & "				ALTER TABLE TB_CUPOM " &
                vbCrLf & "					ADD COD_LOJA VARCHAR(10) NOT NULL " &
                vbCrLf & "		END " &
                vbCrLf & "		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_TERMINAL' AND  " &
                vbCrLf & "						OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CUPOM')) " &
                vbCrLf & "		BEGIN " &
                vbCrLf & "				ALTER TABLE TB_CUPOM " &
                vbCrLf & "					ADD COD_TERMINAL VARCHAR(10) NOT NULL " &
                vbCrLf & "		END " &
                vbCrLf & "		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DTA_EMISSAO' AND  " &
                vbCrLf & "						OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CUPOM')) " &
                vbCrLf & "		BEGIN " &
                vbCrLf & "				ALTER TABLE TB_CUPOM " &
                vbCrLf & "					ADD DTA_EMISSAO DATETIME NOT NULL " &
                vbCrLf & "		END " &
                vbCrLf & "		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'FLG_TIPO_CUPOM' AND  " &
                vbCrLf & "						OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CUPOM')) " &
                vbCrLf & "		BEGIN " &
                vbCrLf & "				ALTER TABLE TB_CUPOM " &
                vbCrLf & "					ADD FLG_TIPO_CUPOM VARCHAR(3) NOT NULL " &
                vbCrLf & "		END " &
                vbCrLf & "		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_MOVIMENTACAO' AND  " &
                vbCrLf & "						OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CUPOM')) " &
                vbCrLf & "		BEGIN " &
                vbCrLf & "				ALTER TABLE TB_CUPOM " &
                vbCrLf & "					ADD NRO_MOVIMENTACAO VARCHAR(15) " &
                vbCrLf & "		END " &
                vbCrLf & "		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DTA_MOVIMENTACAO' AND  " &
                vbCrLf & "						OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CUPOM')) " &
                vbCrLf & "		BEGIN " &
                vbCrLf & "				ALTER TABLE TB_CUPOM " &
                vbCrLf & "					ADD DTA_MOVIMENTACAO DATETIME " &
                vbCrLf & "		END " &
                vbCrLf & "		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DSC_CUPOM' AND  " &
                vbCrLf & "						OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CUPOM')) " &
                vbCrLf & "		BEGIN " &
                vbCrLf & "				ALTER TABLE TB_CUPOM " &
                vbCrLf & "					ADD DSC_CUPOM VARCHAR(30) " &
                vbCrLf & "		END " &
                vbCrLf & "		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COO' AND  " &
                vbCrLf & "						OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CUPOM')) " &
                vbCrLf & "		BEGIN " &
                vbCrLf & "				ALTER TABLE TB_CUPOM " &
                vbCrLf & "					ADD COO INT " &
                vbCrLf & "		END " &
                vbCrLf & "		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'CCF' AND  " &
                vbCrLf & "						OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CUPOM')) " &
                vbCrLf & "		BEGIN " &
                vbCrLf & "				ALTER TABLE TB_CUPOM " &
                vbCrLf & "					ADD CCF INT " &
                vbCrLf & "		END " &
                vbCrLf & "		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'CDC' AND  " &
                vbCrLf & "						OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CUPOM')) " &
                vbCrLf & "		BEGIN " &
                vbCrLf & "				ALTER TABLE TB_CUPOM " &
                vbCrLf & "					ADD CDC INT " &
                vbCrLf & "		END " &
                vbCrLf & "		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'GRG' AND  " &
                vbCrLf & "						OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CUPOM')) " &
                vbCrLf & "		BEGIN " &
                vbCrLf & "				ALTER TABLE TB_CUPOM " &
                vbCrLf & "					ADD GRG INT " &
                vbCrLf & "		END " &
                vbCrLf & "		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'GNF' AND  " &
                vbCrLf & "						OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CUPOM')) " &
                vbCrLf & "		BEGIN " &
                vbCrLf & "				ALTER TABLE TB_CUPOM " &
                vbCrLf & "					ADD  GNF INT " &
                vbCrLf & "		END " &
                vbCrLf & "		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'VLR_PAGAMENTO' AND  " &
                vbCrLf & "						OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CUPOM')) " &
                vbCrLf & "		BEGIN " &
                vbCrLf & "				ALTER TABLE TB_CUPOM " &
                vbCrLf & "					ADD VLR_PAGAMENTO DECIMAL(12,3) " &
                vbCrLf & "		END " &
                vbCrLf & "		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'FLG_ESTORNO' AND  " &
                vbCrLf & "						OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CUPOM')) " &
                vbCrLf & "		BEGIN " &
                vbCrLf & "				ALTER TABLE TB_CUPOM " &
                vbCrLf & "					ADD FLG_ESTORNO VARCHAR(2) " &
                vbCrLf & "		END " &
                vbCrLf & "		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'VLR_ESTORNO' AND  " &
                vbCrLf & "						OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CUPOM')) " &
                vbCrLf & "		BEGIN " &
                vbCrLf & "				ALTER TABLE TB_CUPOM " &
                vbCrLf & "					ADD VLR_ESTORNO DECIMAL(12,3) " &
                vbCrLf & "		END " &
                vbCrLf & "END " & vbCrLf

        ' Comes after both branches, so it runs whether the table was just created or already
        ' existed; a table that existed without a key gets one here. The test looks for any object
        ' named TB_CUPOM_PK in sys.objects, not specifically a key on this table. Adding the key
        ' fails when existing rows already repeat a combination of its four columns. DATETIME
        ' values are rounded to steps of about 3 milliseconds, so two coupons of the same store,
        ' terminal and type emitted within one step share a key.
        _Cmd &= "IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_CUPOM_PK') " &
                vbCrLf & "BEGIN " &
                vbCrLf & "		ALTER TABLE TB_CUPOM " &
                vbCrLf & "			ADD CONSTRAINT TB_CUPOM_PK PRIMARY KEY(COD_LOJA,  " &
                vbCrLf & "												            COD_TERMINAL,  " &
                vbCrLf & "												            DTA_EMISSAO,  " &
                vbCrLf & "												            FLG_TIPO_CUPOM) " &
                vbCrLf & "END " & vbCrLf

        ' Assigning to the function's own name sets its return value. The text holds the three
        ' parts joined by CRLF breaks, which T-SQL treats as ordinary whitespace.
        Cupom = _Cmd

    End Function

    ''' <summary>
    ''' Returns the script for TB_CURVAS in the same create, patch and key shape as Cupom. Its
    ''' CREATE and ELSE parts are separate concatenations, but they still form one IF...ELSE, so
    ''' they must stay adjacent and in this order. The whole build sits in a Try block, and its
    ''' handler turns any exception into an empty string.
    ''' </summary>
    Private Shared Function Curvas() As String

        ' Wraps every concatenation and the final assignment, so an exception raised while
        ' building leaves the function through the Catch below and does not reach the caller.
        Try

            ' When an insert omits IDE_ABC or FLG_ABC, SQL Server stores the defaults 'V' and 'D'
            ' instead. PER_ABC is DECIMAL(8,4), with four digits before the point and four after.
            ' The largest value it holds is therefore 9999.9999, and a value such as 12.34567 is
            ' stored rounded to 12.3457.
            Dim _Cmd As String = " IF NOT EXISTS ( SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_CURVAS')" & vbCrLf & _
                                 " BEGIN" & vbCrLf & _
                                 "		CREATE TABLE TB_CURVAS(" & vbCrLf & _
                                 "					 IDE_ABC VARCHAR(2) NOT NULL DEFAULT ('V')," & vbCrLf & _
                                 "					 FLG_ABC VARCHAR(2) NOT NULL DEFAULT ('D')," & vbCrLf & _
                                 "					 PER_ABC DECIMAL(8,4)," & vbCrLf & _
                                 "					 COD_LOJA VARCHAR(10) NOT NULL," & vbCrLf & _
                                 "					 DTA_ULT_ALTERACAO DATETIME)" & vbCrLf & _
                                 " END" & vbCrLf

            ' Patches an existing TB_CURVAS column by column in the same way as Cupom, with one
            ' guarded ALTER for each of the five CREATE columns. When a NOT NULL column with a
            ' DEFAULT is added to a table that already has rows, SQL Server fills those rows with
            ' the default. For example, a 10-row table that lacks IDE_ABC ends up with 'V' in that
            ' column on all 10 rows. The whitespace-only literal after the FLG_ABC ALTER only adds
            ' a blank line to the script.
            _Cmd &= " ELSE" & vbCrLf & _
                    " BEGIN" & vbCrLf & _
                    "		IF NOT EXISTS (SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'IDE_ABC' AND" & vbCrLf & _
                    "								   OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CURVAS'))" & vbCrLf & _
                    "		BEGIN" & vbCrLf & _
                    "				ALTER TABLE TB_CURVAS" & vbCrLf & _
                    "					ADD IDE_ABC VARCHAR(2) NOT NULL DEFAULT ('V')" & vbCrLf & _
                    "		END" & vbCrLf & _
                    "		IF NOT EXISTS (SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'FLG_ABC' AND" & vbCrLf & _
                    "								   OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CURVAS'))" & vbCrLf & _
                    "		BEGIN" & vbCrLf & _
                    "				ALTER TABLE TB_CURVAS" & vbCrLf & _
                    "					ADD FLG_ABC VARCHAR(2) NOT NULL DEFAULT ('D')" & vbCrLf & _
                    "					 " & vbCrLf & _
                    "		END" & vbCrLf & _
                    "		IF NOT EXISTS (SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'PER_ABC' AND" & vbCrLf & _
                    "								   OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CURVAS'))" & vbCrLf & _
                    "		BEGIN" & vbCrLf & _
                    "				ALTER TABLE TB_CURVAS" & vbCrLf & _
                    "					ADD PER_ABC DECIMAL(8,4)" & vbCrLf & _
                    "		END" & vbCrLf & _
                    "		IF NOT EXISTS (SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_LOJA' AND" & vbCrLf & _
                    "								   OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CURVAS'))" & vbCrLf & _
                    "		BEGIN" & vbCrLf & _
                    "				ALTER TABLE TB_CURVAS" & vbCrLf & _
                    "					ADD COD_LOJA VARCHAR(10) NOT NULL" & vbCrLf & _
                    "		END" & vbCrLf & _
                    "		IF NOT EXISTS (SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DTA_ULT_ALTERACAO' AND" & vbCrLf & _
                    "								   OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CURVAS'))" & vbCrLf & _
                    "		BEGIN" & vbCrLf & _
                    "				ALTER TABLE TB_CURVAS" & vbCrLf & _
                    "					ADD DTA_ULT_ALTERACAO DATETIME" & vbCrLf & _
                    "		END" & vbCrLf & _
                    " END" & vbCrLf

            ' The key (IDE_ABC, FLG_ABC, COD_LOJA) allows each store one row per pair of the two
            ' codes. Combined with the defaults, two inserts for store '001' that both omit the
            ' codes both resolve to ('V', 'D', '001'), and the second is rejected as a duplicate
            ' key. If the patch step has just filled both columns with defaults on a table holding
            ' two rows for the same store, those rows clash in the same way and this ALTER fails.
            _Cmd &= " IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_CURVAS_PK')" & vbCrLf & _
                    " BEGIN" & vbCrLf & _
                    "		ALTER TABLE TB_CURVAS" & vbCrLf & _
                    "			ADD CONSTRAINT TB_CURVAS_PK PRIMARY KEY (IDE_ABC, FLG_ABC, COD_LOJA)" & vbCrLf & _
                    " END" & vbCrLf

            ' Reached only after every concatenation above has completed, so the returned text
            ' always holds all three parts.
            Curvas = _Cmd
        Catch ex As Exception
            ' Any exception is swallowed here and the caller receives an empty string instead of
            ' an error. From the return value alone, the caller cannot tell a failed build apart
            ' from a script that has no text.
            Curvas = String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Returns the script for TB_DADOS_BANCO. Here the CREATE statement and the whole ELSE branch
    ''' form one initializer expression, which keeps the IF and its ELSE together in a single
    ''' literal chain; the primary-key block is appended afterwards. Errors are handled as in
    ''' Curvas, so any exception while building gives an empty string.
    ''' </summary>
    Private Shared Function Dados_Banco() As String

        ' Covers the initializer, the appended key block and the assignment, so any exception
        ' among them leads to the Catch at the end of the function.
        Try

            ' Of the 28 columns, seven are NOT NULL, including both key columns, IDE_DADOS_BANCO
            ' and COD_LOJA. NUMERIC(15,3) keeps twelve digits before the point, so VLR_SALDO and
            ' VLR_INICIAL hold at most 999999999999.999. NRO_DIAS is NUMERIC(5,0) and holds whole
            ' numbers up to 99999. The ELSE part has a guarded ALTER for every one of the 28
            ' columns, with the same type and nullability. When a column is added, both places
            ' must be edited; otherwise existing databases and new ones end up with different
            ' tables.
            Dim _Cmd As String = "IF NOT EXISTS ( SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_DADOS_BANCO')" & vbCrLf & _
                                 "BEGIN" & vbCrLf & _
                                 "	CREATE TABLE TB_DADOS_BANCO(" & vbCrLf & _
                                 "					IDE_DADOS_BANCO VARCHAR(10) NOT NULL, " & vbCrLf & _
                                 "					COD_LOJA VARCHAR(10) NOT NULL, " & vbCrLf & _
                                 "					COD_BANCO VARCHAR(4) NOT NULL, " & vbCrLf & _
                                 "					NRO_AGENCIA VARCHAR(6) NOT NULL, " & vbCrLf & _
                                 "					DIG_AGENCIA VARCHAR(1) NOT NULL, " & vbCrLf & _
                                 "					NRO_MODALIDADE VARCHAR(4), " & vbCrLf & _
                                 "					NRO_CONTA VARCHAR(15) NOT NULL, " & vbCrLf & _
                                 "					DIG_CONTA VARCHAR(1) NOT NULL, " & vbCrLf & _
                                 "					NRO_CARTEIRA VARCHAR(8), " & vbCrLf & _
                                 "					DSC_BAIRRO VARCHAR(50), " & vbCrLf & _
                                 "					DSC_COMPLEMENTO VARCHAR(50), " & vbCrLf & _
                                 "					DSC_ENDERECO VARCHAR(50), " & vbCrLf & _
                                 "					DSC_MUNICIPIO VARCHAR(50), " & vbCrLf & _
                                 "					NRO_CEP VARCHAR(9), " & vbCrLf & _
                                 "					NRO_TELEFONE VARCHAR(9), " & vbCrLf & _
                                 "					NRO_DDD VARCHAR(3), " & vbCrLf & _
                                 "					NRO_FAX VARCHAR(9), " & vbCrLf & _
                                 "					NRO_DDD_FAX VARCHAR(3), " & vbCrLf & _
                                 "					STS_DADOS VARCHAR(1), " & vbCrLf & _
                                 "					DSC_EMAIL VARCHAR(50), " & vbCrLf & _
                                 "					DSC_CONTATO VARCHAR(50), " & vbCrLf & _
                                 "					VLR_SALDO NUMERIC(15,3), " & vbCrLf & _
                                 "					NRO_DIAS NUMERIC(5,0), " & vbCrLf & _
                                 "					VLR_INICIAL NUMERIC(15,3), " & vbCrLf & _
                                 "					DTA_INICIAL DATETIME, " & vbCrLf & _
                                 "					UF VARCHAR(2), " & vbCrLf & _
                                 "					DTA_ULT_ALTERACAO DATETIME, " & vbCrLf & _
                                 "               FLG_TIPO VARCHAR(1)) " & vbCrLf & _
                                 "END" & vbCrLf & _
                                 "ELSE" & vbCrLf & _
                                 "BEGIN" & vbCrLf & _
                                 "	 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'IDE_DADOS_BANCO' AND " & vbCrLf & _
                                 "				OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_BANCO'))" & vbCrLf & _
                                 "	 BEGIN" & vbCrLf & _
                                 "			ALTER TABLE TB_DADOS_BANCO" & vbCrLf & _
                                 "				ADD IDE_DADOS_BANCO VARCHAR(10) NOT NULL" & vbCrLf & _
                                 "	 END" & vbCrLf & _
                                 "	 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_LOJA' AND " & vbCrLf & _
                                 "				OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_BANCO'))" & vbCrLf & _
                                 "	 BEGIN" & vbCrLf & _
                                 "			ALTER TABLE TB_DADOS_BANCO" & vbCrLf & _
                                 "				ADD COD_LOJA VARCHAR(10) NOT NULL" & vbCrLf & _
                                 "	 END" & vbCrLf & _
                                 "	 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_BANCO' AND " & vbCrLf & _
                                 "				OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_BANCO'))" & vbCrLf & _
                                 "	 BEGIN" & vbCrLf & _
                                 "			ALTER TABLE TB_DADOS_BANCO" & vbCrLf & _
                                 "				ADD COD_BANCO VARCHAR(4) NOT NULL" & vbCrLf & _
                                 "	 END" & vbCrLf & _
                                 "	 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_AGENCIA' AND " & vbCrLf & _
                                 "				OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_BANCO'))" & vbCrLf & _
                                 "	 BEGIN" & vbCrLf & _
                                 "			ALTER TABLE TB_DADOS_BANCO" & vbCrLf & _
                                 "				ADD NRO_AGENCIA VARCHAR(6) NOT NULL" & vbCrLf & _
                                 "	 END" & vbCrLf & _
                                 "	 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DIG_AGENCIA' AND " & vbCrLf & _
                                 "				OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_BANCO'))" & vbCrLf & _
                                 "	 BEGIN" & vbCrLf & _
                                 "			ALTER TABLE TB_DADOS_BANCO" & vbCrLf & _
                                 "				ADD DIG_AGENCIA VARCHAR(1) NOT NULL" & vbCrLf & _
                                 "					" & vbCrLf & _
                                 "	 END" & vbCrLf & _
                                 "	 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_MODALIDADE' AND " & vbCrLf & _
                                 "				OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_BANCO'))" & vbCrLf & _
                                 "	 BEGIN" & vbCrLf & _
                                 "			ALTER TABLE TB_DADOS_BANCO" & vbCrLf & _
                                 "				ADD NRO_MODALIDADE VARCHAR(4)" & vbCrLf & _
                                 "	 END" & vbCrLf & _
                                 "	 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_CONTA' AND " & vbCrLf & _
                                 "				OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_BANCO'))" & vbCrLf & _
                                 "	 BEGIN" & vbCrLf & _
                                 "			ALTER TABLE TB_DADOS_BANCO" & vbCrLf & _
                                 "				ADD NRO_CONTA VARCHAR(15) NOT NULL" & vbCrLf & _
                                 "	 END" & vbCrLf & _
                                 "	 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DIG_CONTA' AND " & vbCrLf & _
                                 "				OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_BANCO'))" & vbCrLf & _
                                 "	 BEGIN" & vbCrLf & _
                                 "			ALTER TABLE TB_DADOS_BANCO" & vbCrLf & _
                                 "				ADD DIG_CONTA VARCHAR(1) NOT NULL" & vbCrLf & _
                                 "	 END" & vbCrLf & _
                                 "	 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_CARTEIRA' AND " & vbCrLf & _
                                 "				OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_BANCO'))" & vbCrLf & _
                                 "	 BEGIN" & vbCrLf & _
                                 "			ALTER TABLE TB_DADOS_BANCO" & vbCrLf & _
                                 "				ADD NRO_CARTEIRA VARCHAR(8)" & vbCrLf & _
                                 "	 END" & vbCrLf & _
                                 "	 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DSC_BAIRRO' AND " & vbCrLf & _
                                 "				OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_BANCO'))" & vbCrLf & _
                                 "	 BEGIN" & vbCrLf & _
                                 "			ALTER TABLE TB_DADOS_BANCO" & vbCrLf & _
                                 "				ADD DSC_BAIRRO VARCHAR(50)" & vbCrLf & _
                                 "	 END" & vbCrLf & _
                                 "	 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DSC_COMPLEMENTO' AND " & vbCrLf & _
                                 "				OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_BANCO'))" & vbCrLf & _
                                 "	 BEGIN" & vbCrLf & _
                                 "			ALTER TABLE TB_DADOS_BANCO" & vbCrLf & _
                                 "				ADD DSC_COMPLEMENTO VARCHAR(50)" & vbCrLf & _
                                 "	 END" & vbCrLf & _
                                 "	 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DSC_ENDERECO' AND " & vbCrLf & _
                                 "				OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_BANCO'))" & vbCrLf & _
                                 "	 BEGIN" & vbCrLf & _
                                 "			ALTER TABLE TB_DADOS_BANCO" & vbCrLf & _
                                 "				ADD DSC_ENDERECO VARCHAR(50)" & vbCrLf & _
                                 "	 END" & vbCrLf & _
                                 "	 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DSC_MUNICIPIO' AND " & vbCrLf & _
                                 "				OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_BANCO'))" & vbCrLf & _
                                 "	 BEGIN" & vbCrLf & _
                                 "			ALTER TABLE TB_DADOS_BANCO" & vbCrLf & _
                                 "				ADD DSC_MUNICIPIO VARCHAR(50)" & vbCrLf & _
                                 "	 END" & vbCrLf & _
                                 "	 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_CEP' AND " & vbCrLf & _
                                 "				OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_BANCO'))" & vbCrLf & _
                                 "	 BEGIN" & vbCrLf & _
                                 "			ALTER TABLE TB_DADOS_BANCO" & vbCrLf & _
                                 "				ADD NRO_CEP VARCHAR(9)" & vbCrLf & _
                                 "	 END" & vbCrLf & _
                                 "	 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_TELEFONE' AND " & vbCrLf & _
                                 "				OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_BANCO'))" & vbCrLf & _
                                 "	 BEGIN" & vbCrLf & _
                                 "			ALTER TABLE TB_DADOS_BANCO" & vbCrLf & _
                                 "				ADD NRO_TELEFONE VARCHAR(9)" & vbCrLf & _
                                 "	 END" & vbCrLf & _
                                 "	 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_DDD' AND " & vbCrLf & _
                                 "				OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_BANCO'))" & vbCrLf & _
                                 "	 BEGIN" & vbCrLf & _
                                 "			ALTER TABLE TB_DADOS_BANCO" & vbCrLf & _
                                 "				ADD NRO_DDD VARCHAR(3)" & vbCrLf & _
                                 "	 END" & vbCrLf & _
                                 "	 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_FAX' AND " & vbCrLf & _
                                 "				OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_BANCO'))" & vbCrLf & _
                                 "	 BEGIN" & vbCrLf & _
                                 "			ALTER TABLE TB_DADOS_BANCO" & vbCrLf & _
                                 "				ADD NRO_FAX VARCHAR(9)" & vbCrLf & _
                                 "	 END" & vbCrLf & _
                                 "	 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_DDD_FAX' AND " & vbCrLf & _
                                 "				OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_BANCO'))" & vbCrLf & _
                                 "	 BEGIN" & vbCrLf & _
                                 "			ALTER TABLE TB_DADOS_BANCO" & vbCrLf & _
                                 "				ADD NRO_DDD_FAX VARCHAR(3)" & vbCrLf & _
                                 "	 END" & vbCrLf & _
                                 "	 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'STS_DADOS' AND " & vbCrLf & _
                                 "				OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_BANCO'))" & vbCrLf & _
                                 "	 BEGIN" & vbCrLf & _
                                 "			ALTER TABLE TB_DADOS_BANCO" & vbCrLf & _
                                 "				ADD STS_DADOS VARCHAR(1)" & vbCrLf & _
                                 "	 END" & vbCrLf & _
                                 "	 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DSC_EMAIL' AND " & vbCrLf & _
                                 "				OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_BANCO'))" & vbCrLf & _
                                 "	 BEGIN" & vbCrLf & _
                                 "			ALTER TABLE TB_DADOS_BANCO" & vbCrLf & _
                                 "				ADD DSC_EMAIL VARCHAR(50)" & vbCrLf & _
                                 "	 END" & vbCrLf & _
                                 "	 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DSC_CONTATO' AND " & vbCrLf & _
                                 "				OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_BANCO'))" & vbCrLf & _
                                 "	 BEGIN" & vbCrLf & _
                                 "			ALTER TABLE TB_DADOS_BANCO" & vbCrLf & _
                                 "				ADD DSC_CONTATO VARCHAR(50)" & vbCrLf & _
                                 "	 END" & vbCrLf & _
                                 "	 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'VLR_SALDO' AND " & vbCrLf & _
                                 "				OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_BANCO'))" & vbCrLf & _
                                 "	 BEGIN" & vbCrLf & _
                                 "			ALTER TABLE TB_DADOS_BANCO" & vbCrLf & _
                                 "				ADD VLR_SALDO NUMERIC(15,3)" & vbCrLf & _
                                 "	 END" & vbCrLf & _
                                 "	 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_DIAS' AND " & vbCrLf & _
                                 "				OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_BANCO'))" & vbCrLf & _
                                 "	 BEGIN" & vbCrLf & _
                                 "			ALTER TABLE TB_DADOS_BANCO" & vbCrLf & _
                                 "				ADD NRO_DIAS NUMERIC(5,0)" & vbCrLf & _
                                 "	 END" & vbCrLf & _
                                 "	 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'VLR_INICIAL' AND " & vbCrLf & _
                                 "				OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_BANCO'))" & vbCrLf & _
                                 "	 BEGIN" & vbCrLf & _
                                 "			ALTER TABLE TB_DADOS_BANCO" & vbCrLf & _
                                 "				ADD VLR_INICIAL NUMERIC(15,3)" & vbCrLf & _
                                 "	 END" & vbCrLf & _
                                 "	 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DTA_INICIAL' AND " & vbCrLf & _
                                 "				OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_BANCO'))" & vbCrLf & _
                                 "	 BEGIN" & vbCrLf & _
                                 "			ALTER TABLE TB_DADOS_BANCO" & vbCrLf & _
                                 "				ADD DTA_INICIAL DATETIME" & vbCrLf & _
                                 "	 END" & vbCrLf & _
                                 "	 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'UF' AND " & vbCrLf & _
                                 "				OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_BANCO'))" & vbCrLf & _
                                 "	 BEGIN" & vbCrLf & _
                                 "			ALTER TABLE TB_DADOS_BANCO" & vbCrLf & _
                                 "				ADD UF VARCHAR(2)" & vbCrLf & _
                                 "	 END" & vbCrLf & _
                                 "	 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DTA_ULT_ALTERACAO' AND " & vbCrLf & _
                                 "				OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_BANCO'))" & vbCrLf & _
                                 "	 BEGIN" & vbCrLf & _
                                 "			ALTER TABLE TB_DADOS_BANCO" & vbCrLf & _
                                 "				ADD DTA_ULT_ALTERACAO DATETIME" & vbCrLf & _
                                 "	 END  " & vbCrLf & _
                                 "	 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'FLG_TIPO' AND " & vbCrLf & _
                                 "				OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_BANCO'))" & vbCrLf & _
                                 "	 BEGIN" & vbCrLf & _
                                 "			ALTER TABLE TB_DADOS_BANCO" & vbCrLf & _
                                 "				ADD FLG_TIPO VARCHAR(1) " & vbCrLf & _
                                 "	 END  " & vbCrLf & _
                                 "END" & vbCrLf

            ' Appended after the IF...ELSE, so it runs on both paths. The key (IDE_DADOS_BANCO,
            ' COD_LOJA) lets an IDE_DADOS_BANCO value repeat across stores but not within one
            ' store. For example, rows ('A', '001') and ('A', '002') can coexist, but a second
            ' ('A', '001') is rejected. The test finds any object named TB_DADOS_BANCO_PK,
            ' whatever its kind or table, and in that case skips the ALTER.
            _Cmd &= "IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_DADOS_BANCO_PK')" & vbCrLf & _
                    "BEGIN" & vbCrLf & _
                    "	 ALTER TABLE TB_DADOS_BANCO" & vbCrLf & _
                    "		ADD CONSTRAINT TB_DADOS_BANCO_PK PRIMARY KEY (IDE_DADOS_BANCO,COD_LOJA)" & vbCrLf & _
                    "END	" & vbCrLf

            ' Sets the return value to the complete script: the CREATE branch, the ELSE patch
            ' branch and the key block, joined by CRLF breaks.
            Dados_Banco = _Cmd

        Catch ex As Exception
            ' As in Curvas, the caller gets an empty string rather than the exception. Whatever
            ' code runs the returned text has to allow for a script with nothing in it.
            Dados_Banco = String.Empty
        End Try

    End Function

#End Region

End Class
