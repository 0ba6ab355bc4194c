' Builds SQL Server schema scripts as strings for three product tables, and none of the methods
' runs any SQL itself. Each method returns one T-SQL batch for its table. The batch creates the
' table when SYS.TABLES has no row for it. Otherwise it adds any column that SYS.COLUMNS lacks,
' and it then makes sure a named primary key constraint exists. Every method is Private Shared, so
' only code inside Script, including its other partial files, can call them. Each method builds
' its string inside a Try and returns String.Empty on any exception, and the methods share no
' state, so their batches can be produced in any order.
Partial Public Class Script

    ''' <summary>
    ''' Returns the batch for TB_PRODUTO_FISCAL_REMOTO. The CREATE TABLE column list and the ELSE
    ''' branch's per-column checks both cover the same 24 columns. A column added to one must also
    ''' be added to the other, with the same type, or fresh databases and upgraded ones will end up
    ''' with different shapes.
    ''' </summary>
    Private Shared Function ProdutoFiscalRemoto() As String
        ' Holds the batch text. It is assigned once from the table section and then extended with
        ' &= by the key section, so the key check always comes after the END that closes the ELSE
        ' branch.
        Dim retorno As String
        ' The Try wraps only string concatenation, with no database access, so the Catch below can
        ' only see failures raised while the text is being built.
        Try
            ' The table section starts with IF NOT EXISTS against SYS.TABLES. It picks CREATE
            ' TABLE for a database without the table, or the ELSE branch for one that has it. In
            ' the ELSE branch each column is looked up in SYS.COLUMNS by the table's OBJECT_ID and
            ' added with ALTER TABLE only when absent, so a second run finds everything and
            ' changes nothing. The tabs, spaces and blank lines are only whitespace to SQL Server.
            ' DECIMAL(6,2) columns reach 9999.99, and VLR_PER_IPI as DECIMAL(11,3) reaches
            ' 99999999.999.
            retorno = "IF NOT EXISTS (SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_FISCAL_REMOTO')  " & vbCrLf &
          "BEGIN " & vbCrLf &
          "CREATE TABLE TB_PRODUTO_FISCAL_REMOTO(COD_LOJA VARCHAR(10) NOT NULL, " & vbCrLf &
          "                                      COD_PRODUTO VARCHAR(14) NOT NULL," & vbCrLf &
          "                                      FLG_FISCAL VARCHAR(2) NOT NULL," & vbCrLf &
          "                                      FLG_OPERACAO VARCHAR(2) NOT NULL," & vbCrLf &
          "                                      FLG_STATUS_REMOTO VARCHAR(2) NOT NULL," & vbCrLf &
          "                                      DSC_CLASSIFICACAO VARCHAR(20) NULL," & vbCrLf &
          "                                      COD_CFOP VARCHAR(5) NULL," & vbCrLf &
          " " & vbTab & "            " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "   COD_TRIBUTACAO CHAR(1) NULL," & vbTab & vbCrLf &
          "                                      COD_SITUACAO VARCHAR(10) NULL," & vbCrLf &
          "                                      COD_ORIGEM VARCHAR(2)," & vbCrLf &
          "                                      PER_TRIBUTACAO DECIMAL(6,2)," & vbCrLf &
          "                                      PER_SITUACAO DECIMAL (6,2)," & vbCrLf &
          "                                      PER_MVA DECIMAL (6,2)," & vbCrLf &
          "                                      VLR_PER_IPI DECIMAL(11,3)," & vbCrLf &
          "                                      COD_PIS VARCHAR(2)," & vbCrLf &
          "                                      PER_PIS DECIMAL(6,2)," & vbCrLf &
          "                                      COD_COFINS VARCHAR(2)," & vbCrLf &
          "                                      PER_COFINS DECIMAL(6,2)," & vbCrLf &
          "                                      DTA_ULT_ALTERACAO DATETIME NULL, " & vbCrLf &
          "                                      COD_GRUPO_PRODUTO VARCHAR(2), " & vbCrLf &
          "                                      COD_CFOP_FORA VARCHAR(5), " & vbCrLf &
          "                                      PER_REDUCAO DECIMAL(6,2)," & vbCrLf &
          "                                      PER_REDUCAOST DECIMAL(6,2), " & vbCrLf &
          "                                      PER_DESONERADO DECIMAL(6,2)) " & vbCrLf &
          "END " & vbCrLf &
          "ELSE " & vbCrLf &
          "BEGIN " & vbCrLf &
          "	IF Not EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
          "					WHERE OBJECT_ID =   " & vbCrLf &
          "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_FISCAL_REMOTO') AND " & vbCrLf &
          "						  NAME = 'COD_LOJA') " & vbCrLf &
          "		BEGIN   " & vbCrLf &
          "			ALTER TABLE  TB_PRODUTO_FISCAL_REMOTO " & vbCrLf &
          "				ADD  COD_LOJA VARCHAR(10) NOT NULL " & vbCrLf &
          "  	END   " & vbCrLf &
          " " & vbCrLf &
          "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
          "					WHERE OBJECT_ID =   " & vbCrLf &
          "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_FISCAL_REMOTO') AND " & vbCrLf &
          "						  NAME = 'COD_PRODUTO') " & vbCrLf &
          "		BEGIN   " & vbCrLf &
          "			ALTER TABLE  TB_PRODUTO_FISCAL_REMOTO " & vbCrLf &
          "				ADD  COD_PRODUTO VARCHAR(14) NOT NULL " & vbCrLf &
          "		END   " & vbCrLf &
          " " & vbCrLf &
          "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
          "					WHERE OBJECT_ID =   " & vbCrLf &
          "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_FISCAL_REMOTO') AND " & vbCrLf &
          "						  NAME = 'FLG_FISCAL') " & vbCrLf &
          "		BEGIN   " & vbCrLf &
          "			ALTER TABLE  TB_PRODUTO_FISCAL_REMOTO " & vbCrLf &
          "				ADD  FLG_FISCAL VARCHAR(2) NOT NULL " & vbCrLf & " " & vbCrLf &
          "		END   " & vbCrLf &
          "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
          "					WHERE OBJECT_ID =   " & vbCrLf &
          "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_FISCAL_REMOTO') AND " & vbCrLf &
          "						  NAME = 'FLG_OPERACAO') " & vbCrLf &
          "		BEGIN   " & vbCrLf &
          "			ALTER TABLE  TB_PRODUTO_FISCAL_REMOTO " & vbCrLf &
          "				ADD  FLG_OPERACAO VARCHAR(2) NOT NULL " & vbCrLf & " " & vbCrLf &
          "		END   " & vbCrLf &
          "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
          "					WHERE OBJECT_ID =   " & vbCrLf &
          "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_FISCAL_REMOTO') AND " & vbCrLf &
          "						  NAME = 'FLG_STATUS_REMOTO') " & vbCrLf &
          "		BEGIN   " & vbCrLf &
          "			ALTER TABLE  TB_PRODUTO_FISCAL_REMOTO " & vbCrLf &
          "				ADD  FLG_STATUS_REMOTO  VARCHAR(2) NOT NULL  " & vbCrLf & " " & vbCrLf &
          "		END   " & vbCrLf &
          " " & vbCrLf &
          "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
          "					WHERE OBJECT_ID =   " & vbCrLf &
          "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_FISCAL_REMOTO') AND " & vbCrLf &
          "						  NAME = 'DSC_CLASSIFICACAO') " & vbCrLf &
          "		BEGIN   " & vbCrLf &
          "			ALTER TABLE  TB_PRODUTO_FISCAL_REMOTO " & vbCrLf &
          "				ADD  DSC_CLASSIFICACAO  VARCHAR(20)  NULL  " & vbCrLf & " " & vbCrLf &
          "		END   " & vbCrLf &
          " " & vbCrLf &
          "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
          "					WHERE OBJECT_ID =   " & vbCrLf &
          "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_FISCAL_REMOTO') AND " & vbCrLf &
          "						  NAME = 'COD_CFOP') " & vbCrLf &
          "		BEGIN   " & vbCrLf &
          "			ALTER TABLE  TB_PRODUTO_FISCAL_REMOTO " & vbCrLf &
          "				ADD  COD_CFOP  VARCHAR(5)  NULL  " & vbCrLf & " " & vbCrLf &
          "		END   " & vbCrLf &
          " " & vbCrLf &
          "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
          "					WHERE OBJECT_ID =   " & vbCrLf &
          "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_FISCAL_REMOTO') AND " & vbCrLf &
          "						  NAME = 'COD_TRIBUTACAO') " & vbCrLf &
          "		BEGIN   " & vbCrLf &
          "			ALTER TABLE  TB_PRODUTO_FISCAL_REMOTO " & vbCrLf &
          "				ADD  COD_TRIBUTACAO  CHAR(1)  NULL  " & vbCrLf & " " & vbCrLf &
          "		END   " & vbCrLf &
          "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
          "					WHERE OBJECT_ID =   " & vbCrLf &
          "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_FISCAL_REMOTO') AND " & vbCrLf &
          "						  NAME = 'COD_SITUACAO') " & vbCrLf &
          "		BEGIN   " & vbCrLf &
          "			ALTER TABLE  TB_PRODUTO_FISCAL_REMOTO " & vbCrLf &
          "				ADD  COD_SITUACAO  VARCHAR(10)  NULL  " & vbCrLf & " " & vbCrLf &
          "		END   " & vbCrLf &
          "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
          "					WHERE OBJECT_ID =   " & vbCrLf &
          "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_FISCAL_REMOTO') AND " & vbCrLf &
          "						  NAME = 'COD_ORIGEM') " & vbCrLf &
          "		BEGIN   " & vbCrLf &
          "			ALTER TABLE  TB_PRODUTO_FISCAL_REMOTO " & vbCrLf &
          "				ADD  COD_ORIGEM  VARCHAR(2)  NULL  " & vbCrLf & " " & vbCrLf &
          "		END   " & vbCrLf &
          "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
          "					WHERE OBJECT_ID =   " & vbCrLf &
          "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_FISCAL_REMOTO') AND " & vbCrLf &
          "						  NAME = 'PER_TRIBUTACAO') " & vbCrLf &
          "		BEGIN   " & vbCrLf &
          "			ALTER TABLE  TB_PRODUTO_FISCAL_REMOTO " & vbCrLf &
          "				ADD  PER_TRIBUTACAO  DECIMAL(6,2) " & vbCrLf & " " & vbCrLf &
          "		END   " & vbCrLf &
          "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
          "					WHERE OBJECT_ID =   " & vbCrLf &
          "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_FISCAL_REMOTO') AND " & vbCrLf &
          "						  NAME = 'PER_SITUACAO') " & vbCrLf &
          "		BEGIN   " & vbCrLf &
          "			ALTER TABLE  TB_PRODUTO_FISCAL_REMOTO " & vbCrLf &
          "				ADD  PER_SITUACAO  DECIMAL(6,2) " & vbCrLf & " " & vbCrLf &
          "		END   " & vbCrLf &
          "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
          "					WHERE OBJECT_ID =   " & vbCrLf &
          "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_FISCAL_REMOTO') AND " & vbCrLf &
          "						  NAME = 'PER_MVA') " & vbCrLf &
          "		BEGIN   " & vbCrLf &
          "			ALTER TABLE  TB_PRODUTO_FISCAL_REMOTO " & vbCrLf &
          "				ADD  PER_MVA  DECIMAL(6,2) " & vbCrLf & " " & vbCrLf &
          "		END   " & vbCrLf &
          "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
          "					WHERE OBJECT_ID =   " & vbCrLf &
          "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_FISCAL_REMOTO') AND " & vbCrLf &
          "						  NAME = 'VLR_PER_IPI') " & vbCrLf &
          "		BEGIN   " & vbCrLf &
          "			ALTER TABLE  TB_PRODUTO_FISCAL_REMOTO " & vbCrLf &
          "				ADD  VLR_PER_IPI  DECIMAL(11,3) " & vbCrLf & " " & vbCrLf &
          "		END   " & vbCrLf &
          "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
          "					WHERE OBJECT_ID =   " & vbCrLf &
          "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_FISCAL_REMOTO') AND " & vbCrLf &
          "						  NAME = 'COD_PIS') " & vbCrLf &
          "		BEGIN   " & vbCrLf &
          "			ALTER TABLE  TB_PRODUTO_FISCAL_REMOTO " & vbCrLf &
          "				ADD  COD_PIS  VARCHAR(2)  NULL  " & vbCrLf & " " & vbCrLf &
          "		END   " & vbCrLf &
          "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
          "					WHERE OBJECT_ID =   " & vbCrLf &
          "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_FISCAL_REMOTO') AND " & vbCrLf &
          "						  NAME = 'PER_PIS') " & vbCrLf &
          "		BEGIN   " & vbCrLf &
          "			ALTER TABLE  TB_PRODUTO_FISCAL_REMOTO " & vbCrLf &
          "				ADD  PER_PIS  DECIMAL(6,2) " & vbCrLf & " " & vbCrLf &
          "		END   " & vbCrLf &
          "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
          "					WHERE OBJECT_ID =   " & vbCrLf &
          "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_FISCAL_REMOTO') AND " & vbCrLf &
          "						  NAME = 'COD_COFINS') " & vbCrLf &
          "		BEGIN   " & vbCrLf &
          "			ALTER TABLE  TB_PRODUTO_FISCAL_REMOTO " & vbCrLf &
          "				ADD  COD_COFINS  VARCHAR(2)  NULL  " & vbCrLf & " " & vbCrLf &
          "		END   " & vbCrLf &
          "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
          "					WHERE OBJECT_ID =   " & vbCrLf &
          "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_FISCAL_REMOTO') AND " & vbCrLf &
          "						  NAME = 'PER_COFINS') " & vbCrLf &
          "		BEGIN   " & vbCrLf &
          "			ALTER TABLE  TB_PRODUTO_FISCAL_REMOTO " & vbCrLf &
          "				ADD  PER_COFINS  DECIMAL(6,2) " & vbCrLf & " " & vbCrLf &
          "		END   " & vbCrLf &
          "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
          "					WHERE OBJECT_ID =   " & vbCrLf &
          "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_FISCAL_REMOTO') AND " & vbCrLf &
          "						  NAME = 'DTA_ULT_ALTERACAO') " & vbCrLf &
          "		BEGIN   " & vbCrLf &
          "			ALTER TABLE  TB_PRODUTO_FISCAL_REMOTO " & vbCrLf &
          "				ADD  DTA_ULT_ALTERACAO DATETIME NULL " & vbCrLf & " " & vbCrLf &
          "		END   " & vbCrLf &
          "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
          "					WHERE OBJECT_ID =   " & vbCrLf &
          "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_FISCAL_REMOTO') AND " & vbCrLf &
          "						  NAME = 'COD_GRUPO_PRODUTO') " & vbCrLf &
          "		BEGIN   " & vbCrLf &
          "			ALTER TABLE  TB_PRODUTO_FISCAL_REMOTO " & vbCrLf &
          "				ADD  COD_GRUPO_PRODUTO VARCHAR(2) " & vbCrLf & " " & vbCrLf &
          "		END   " & vbCrLf &
          "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
          "					WHERE OBJECT_ID =   " & vbCrLf &
          "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_FISCAL_REMOTO') AND " & vbCrLf &
          "						  NAME = 'COD_CFOP_FORA') " & vbCrLf &
          "		BEGIN   " & vbCrLf &
          "			ALTER TABLE  TB_PRODUTO_FISCAL_REMOTO " & vbCrLf &
          "				ADD  COD_CFOP_FORA  VARCHAR(5)  NULL  " & vbCrLf & " " & vbCrLf &
          "		END   " & vbCrLf &
          "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
          "					WHERE OBJECT_ID =   " & vbCrLf &
          "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_FISCAL_REMOTO') AND " & vbCrLf &
          "						  NAME = 'PER_REDUCAO') " & vbCrLf &
          "		BEGIN   " & vbCrLf &
          "			ALTER TABLE  TB_PRODUTO_FISCAL_REMOTO " & vbCrLf &
          "				ADD  PER_REDUCAO  DECIMAL(6,2) " & vbCrLf & " " & vbCrLf &
          "		END   " & vbCrLf &
          "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
          "					WHERE OBJECT_ID =   " & vbCrLf &
          "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_FISCAL_REMOTO') AND " & vbCrLf &
          "						  NAME = 'PER_REDUCAOST') " & vbCrLf &
          "		BEGIN   " & vbCrLf &
          "			ALTER TABLE  TB_PRODUTO_FISCAL_REMOTO " & vbCrLf &
          "				ADD  PER_REDUCAOST  DECIMAL(6,2) " & vbCrLf & " " & vbCrLf &
          "		END   " & vbCrLf &
          "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
          "					WHERE OBJECT_ID =   " & vbCrLf &
          "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_FISCAL_REMOTO') AND " & vbCrLf &
          "						  NAME = 'PER_DESONERADO') " & vbCrLf &
          "		BEGIN   " & vbCrLf &
          "			ALTER TABLE  TB_PRODUTO_FISCAL_REMOTO " & vbCrLf &
          "				ADD  PER_DESONERADO  DECIMAL(6,2) " & vbCrLf & " " & vbCrLf &
          "		END   " & vbCrLf &
          "END " & vbCrLf
            ' The primary key section comes after the statements that create or add the four key
            ' columns. The constraint name is looked up in SYS.OBJECTS, so a database that already
            ' has TB_PRODUTO_FISCAL_REMOTO_PK skips the ALTER. For example, store 1 and product
            ' 123 may have two rows that differ only in FLG_OPERACAO, but a second row matching
            ' all four key values is rejected. All four key columns are NOT NULL, which a primary
            ' key requires.
            retorno &= " IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_PRODUTO_FISCAL_REMOTO_PK') " & vbCrLf & _
                   " BEGIN " & vbCrLf & _
                   "    ALTER TABLE TB_PRODUTO_FISCAL_REMOTO  " & vbCrLf & _
                   "			ADD CONSTRAINT TB_PRODUTO_FISCAL_REMOTO_PK PRIMARY KEY (COD_LOJA, COD_PRODUTO, FLG_FISCAL, FLG_OPERACAO) " & vbCrLf & _
                   " END " & vbCrLf
        Catch ex As Exception
            ' On any exception the caller gets String.Empty instead of a partly built script. The
            ' exception itself is discarded and not logged or rethrown.
            retorno = String.Empty
        End Try
        ' Both paths assign retorno, so the result is either the complete batch or String.Empty
        ' and never Nothing.
        Return retorno
    End Function

    ''' <summary>
    ''' Returns the batch for TB_PRODUTO_FORNECEDOR. It follows the same pattern as
    ''' ProdutoFiscalRemoto: create the table or add missing columns, then make sure the key exists.
    ''' All five columns of the CREATE TABLE are also checked one by one in the ELSE branch.
    ''' </summary>
    Private Shared Function Produto_Fornecedor() As String
        ' Accumulates the batch, with the table section first and the key section appended after
        ' it.
        Dim retorno As String
        Try
            ' COD_PRODUTO keeps the VARCHAR(14) width used in the other two tables, and COD_LOJA
            ' matches the VARCHAR(10) width in TB_PRODUTO_FISCAL_REMOTO. COD_FABRICANTE is
            ' VARCHAR(7). STATUS_PROFAB is a required CHAR(1), so every insert must supply exactly
            ' one character or a value that pads to one. DTA_ULT_ALTERACAO is the only nullable
            ' column. An existing table that is missing any of these columns gets it through the
            ' matching IF NOT EXISTS block.
            retorno = "IF NOT EXISTS (SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_FORNECEDOR')  " & vbCrLf &
          "BEGIN " & vbCrLf &
          "CREATE TABLE TB_PRODUTO_FORNECEDOR( " & vbCrLf &
          "			 COD_PRODUTO VARCHAR(14) NOT NULL," & vbCrLf &
          "			 COD_FABRICANTE VARCHAR(7) NOT NULL," & vbCrLf &
          "			 COD_LOJA VARCHAR(10) NOT NULL," & vbCrLf &
          "			 STATUS_PROFAB CHAR(1) NOT NULL," & vbCrLf &
          "			 DTA_ULT_ALTERACAO DATETIME NULL) " & vbCrLf &
          "  " & vbCrLf &
          "END " & vbCrLf &
          "ELSE " & vbCrLf &
          "BEGIN " & vbCrLf &
          " " & vbCrLf &
          "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
          "					WHERE OBJECT_ID =   " & vbCrLf &
          "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_FORNECEDOR') AND " & vbCrLf &
          "						  NAME = 'COD_PRODUTO') " & vbCrLf &
          "		BEGIN   " & vbCrLf &
          "			ALTER TABLE  TB_PRODUTO_FORNECEDOR " & vbCrLf &
          "				ADD  COD_PRODUTO VARCHAR(14) NOT NULL " & vbCrLf & " " & vbCrLf &
          "		END   " & vbCrLf &
          "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
          "					WHERE OBJECT_ID =   " & vbCrLf &
          "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_FORNECEDOR') AND " & vbCrLf &
          "						  NAME = 'COD_FABRICANTE') " & vbCrLf &
          "		BEGIN   " & vbCrLf &
          "			ALTER TABLE  TB_PRODUTO_FORNECEDOR " & vbCrLf &
          "				ADD  COD_FABRICANTE VARCHAR(7) NOT NULL " & vbCrLf & " " & vbCrLf &
          "		END   " & vbCrLf &
          "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
          "					WHERE OBJECT_ID =   " & vbCrLf &
          "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_FORNECEDOR') AND " & vbCrLf &
          "						  NAME = 'COD_LOJA') " & vbCrLf &
          "		BEGIN   " & vbCrLf &
          "			ALTER TABLE  TB_PRODUTO_FORNECEDOR " & vbCrLf &
          "				ADD  COD_LOJA VARCHAR(10) NOT NULL " & vbCrLf & " " & vbCrLf &
          "		END   " & vbCrLf &
          "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
          "					WHERE OBJECT_ID =   " & vbCrLf &
          "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_FORNECEDOR') AND " & vbCrLf &
          "						  NAME = 'STATUS_PROFAB') " & vbCrLf &
          "		BEGIN   " & vbCrLf &
          "			ALTER TABLE  TB_PRODUTO_FORNECEDOR " & vbCrLf &
          "				ADD  STATUS_PROFAB CHAR(1) NOT NULL " & vbCrLf & " " & vbCrLf &
          "		END   " & vbCrLf &
          "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
          "					WHERE OBJECT_ID =   " & vbCrLf &
          "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_FORNECEDOR') AND " & vbCrLf &
          "						  NAME = 'DTA_ULT_ALTERACAO') " & vbCrLf &
          "		BEGIN   " & vbCrLf &
          "			ALTER TABLE  TB_PRODUTO_FORNECEDOR " & vbCrLf &
          "				ADD  DTA_ULT_ALTERACAO DATETIME NULL " & vbCrLf & " " & vbCrLf &
          "		END   " & vbCrLf &
          " " & vbCrLf &
          "END " & vbCrLf
            ' Adds TB_PRODUTO_FORNECEDOR_PK over (COD_PRODUTO, COD_FABRICANTE, COD_LOJA) only when
            ' no object of that name exists. One product can therefore be linked to several
            ' COD_FABRICANTE values in the same store, but each product, COD_FABRICANTE and store
            ' triple appears once. For example, a second insert of product 123 with code 45 in
            ' store 1 is rejected.
            retorno &= " IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_PRODUTO_FORNECEDOR_PK') " & vbCrLf & _
                   " BEGIN " & vbCrLf & _
                   "    ALTER TABLE TB_PRODUTO_FORNECEDOR  " & vbCrLf & _
                   "			ADD CONSTRAINT TB_PRODUTO_FORNECEDOR_PK PRIMARY KEY (COD_PRODUTO, COD_FABRICANTE, COD_LOJA) " & vbCrLf & _
                   " END " & vbCrLf
        Catch ex As Exception
            ' As in the other methods, any exception yields String.Empty rather than a partial
            ' batch.
            retorno = String.Empty
        End Try
        ' Returns the full batch or String.Empty.
        Return retorno
    End Function

    ''' <summary>
    ''' Returns the batch for TB_PRODUTO_RELACIONA. Unlike the other two methods, its primary key
    ''' covers COD_PRODUTO alone, so each product has at most one row in this table. On an existing
    ''' table the key is rebuilt rather than only added when missing.
    ''' </summary>
    Private Shared Function Produto_Relaciona() As String
        ' Accumulates the batch across three appends after the first assignment.
        Dim retorno As String
        Try
            ' For an existing table, the ELSE branch adds whichever of the seven columns are
            ' missing. Then, if TB_PRODUTO_RELACIONA_PK exists, it drops the constraint and
            ' re-adds it on COD_PRODUTO. This happens on every run against such a table, so a key
            ' that was defined on other columns is replaced by the single-column one, and the
            ' re-add fails if COD_PRODUTO holds duplicates. The drop must come first because a
            ' constraint name can exist only once. QTA_DETALHE as DECIMAL(10,3) reaches
            ' 9999999.999.
            retorno = "IF NOT EXISTS (SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_RELACIONA') " & vbCrLf &
          "BEGIN" & vbCrLf &
          "CREATE TABLE TB_PRODUTO_RELACIONA(" & vbCrLf &
          "			 COD_PRODUTO VARCHAR(14) NOT NULL," & vbCrLf &
          "			 COD_DETALHE VARCHAR(14) NULL," & vbCrLf &
          "			 FLAG_DETALHE VARCHAR(1) NULL," & vbCrLf &
          "			 QTA_DETALHE DECIMAL(10, 3) NULL," & vbCrLf &
          "         QTD_DURACAO INT, " & vbCrLf &
          "			 DTA_ULT_DETALHE DATETIME NULL," & vbCrLf &
          "			 DTA_ULT_ALTERACAO DATETIME) " & vbCrLf &
          vbCrLf &
          "END" & vbCrLf &
          "ELSE" & vbCrLf &
          "BEGIN" & vbCrLf & vbCrLf &
          "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
          "					WHERE OBJECT_ID =   " & vbCrLf &
          "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_RELACIONA') AND " & vbCrLf &
          "						  NAME = 'COD_PRODUTO') " & vbCrLf &
          "		BEGIN   " & vbCrLf &
          "			ALTER TABLE  TB_PRODUTO_RELACIONA" & vbCrLf &
          "				ADD  COD_PRODUTO VARCHAR(14) NOT NULL " & vbCrLf & vbCrLf &
          "		END   " & vbCrLf &
          "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
          "					WHERE OBJECT_ID =   " & vbCrLf &
          "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_RELACIONA') AND " & vbCrLf &
          "						  NAME = 'COD_DETALHE') " & vbCrLf &
          "		BEGIN   " & vbCrLf &
          "			ALTER TABLE  TB_PRODUTO_RELACIONA" & vbCrLf &
          "				ADD  COD_DETALHE VARCHAR(14)NULL " & vbCrLf & vbCrLf &
          "		END   " & vbCrLf &
          "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
          "					WHERE OBJECT_ID =   " & vbCrLf &
          "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_RELACIONA') AND " & vbCrLf &
          "						  NAME = 'FLAG_DETALHE') " & vbCrLf &
          "		BEGIN   " & vbCrLf &
          "			ALTER TABLE  TB_PRODUTO_RELACIONA" & vbCrLf &
          "				ADD  FLAG_DETALHE VARCHAR(1) NULL " & vbCrLf & vbCrLf &
          "		END   " & vbCrLf &
          "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
          "					WHERE OBJECT_ID =   " & vbCrLf &
          "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_RELACIONA') AND " & vbCrLf &
          "						  NAME = 'QTA_DETALHE') " & vbCrLf &
          "		BEGIN   " & vbCrLf &
          "			ALTER TABLE  TB_PRODUTO_RELACIONA" & vbCrLf &
          "				ADD  QTA_DETALHE DECIMAL(10, 3) NULL " & vbCrLf & vbCrLf &
          "		END   " & vbCrLf &
          "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
          "					WHERE OBJECT_ID =   " & vbCrLf &
          "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_RELACIONA') AND " & vbCrLf &
          "						  NAME = 'QTD_DURACAO') " & vbCrLf &
          "		BEGIN   " & vbCrLf &
          "			ALTER TABLE  TB_PRODUTO_RELACIONA" & vbCrLf &
          "				ADD  QTD_DURACAO INT " & vbCrLf & vbCrLf &
          "		END   " & vbCrLf &
          "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
          "					WHERE OBJECT_ID =   " & vbCrLf &
          "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_RELACIONA') AND " & vbCrLf &
          "						  NAME = 'DTA_ULT_DETALHE') " & vbCrLf &
          "		BEGIN   " & vbCrLf &
          "			ALTER TABLE  TB_PRODUTO_RELACIONA" & vbCrLf &
          "				ADD  DTA_ULT_DETALHE DATETIME NULL " & vbCrLf & vbCrLf &
          "		END   " & vbCrLf &
          "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
          "					WHERE OBJECT_ID =   " & vbCrLf &
          "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_RELACIONA') AND " & vbCrLf &
          "						  NAME = 'DTA_ULT_ALTERACAO') " & vbCrLf &
          "		BEGIN   " & vbCrLf &
          "			ALTER TABLE  TB_PRODUTO_RELACIONA" & vbCrLf &
          "				ADD  DTA_ULT_ALTERACAO DATETIME " & vbCrLf & vbCrLf &
          "		END   " & vbCrLf & vbCrLf &
          "  IF EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_PRODUTO_RELACIONA_PK')" & vbCrLf &
          "     BEGIN" & vbCrLf &
          "        ALTER TABLE TB_PRODUTO_RELACIONA " & vbCrLf &
          "              DROP CONSTRAINT TB_PRODUTO_RELACIONA_PK" & vbCrLf & vbCrLf &
          "        ALTER TABLE TB_PRODUTO_RELACIONA" & vbCrLf &
          "              ADD CONSTRAINT TB_PRODUTO_RELACIONA_PK PRIMARY KEY (COD_PRODUTO)" & vbCrLf &
          "  END " & vbCrLf &
          "END " & vbCrLf
            ' Handles the cases the ELSE branch leaves out: a table just made by CREATE TABLE, or
            ' an existing table that had no key. In both cases no object named
            ' TB_PRODUTO_RELACIONA_PK exists yet, so the key is added here. After the rebuild
            ' above, the name exists and this block is skipped. The IF, the ALTER and the END are
            ' appended in three steps but form one block.
            retorno &= " IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_PRODUTO_RELACIONA_PK') " & vbCrLf &
                   " BEGIN " & vbCrLf
            ' COD_PRODUTO is NOT NULL both in CREATE TABLE and in its ALTER TABLE ADD, which lets
            ' it serve as the sole key column.
            retorno &= "ALTER TABLE TB_PRODUTO_RELACIONA" & vbCrLf & _
                    vbTab & "ADD CONSTRAINT TB_PRODUTO_RELACIONA_PK PRIMARY KEY (COD_PRODUTO)" & vbCrLf
            ' Closes the BEGIN opened after the existence check, keeping the batch's BEGIN and END
            ' pairs balanced.
            retorno &= " END " & vbCrLf
        Catch ex As Exception
            ' Any exception discards the partly built text and returns String.Empty.
            retorno = String.Empty
        End Try
        ' Returns the complete batch or String.Empty.
        Return retorno
    End Function

End Class
