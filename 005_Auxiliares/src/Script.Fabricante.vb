' Builds a SQL Server script that brings the TB_FABRICANTE table to one known shape, whether or
' not the table already exists, so the same text can run against both new and existing databases.
' The script first checks SYS.TABLES. If the table is absent, it creates it with every column.
' Otherwise it looks up each column name in SYS.COLUMNS and adds only the ones missing. After
' either branch, it adds the primary key on COD_FABRICANTE unless an object named TB_FABRICANTE_PK
' already exists. The text is only built and returned here; nothing in this code opens a
' connection or executes it.
Imports System.Security.Cryptography
Imports System.Drawing.Printing
Imports Microsoft.Win32
Imports Auxiliares.Fornecedor

Partial Public Class Script
    ''' <summary>
    ''' Private Shared, so only members of the partial class Script can call it, and no instance is
    ''' needed. The result is assigned to the function name, which in Visual Basic acts as the
    ''' return variable. Each later statement appends to that variable, so the pieces must stay in
    ''' the order shown for the generated BEGIN/END pairs to balance. The returned text is a single
    ''' T-SQL batch with no GO separators and no parameters. Every table name, column name and type
    ''' in it is a literal.
    ''' </summary>
    Private Shared Function Fabricante() As String
        ' The body only concatenates string literals, so there is little for this Try to trap. If
        ' anything does throw, the Catch below replaces the whole result rather than returning a
        ' partially built script. A caller therefore receives either the complete text or
        ' String.Empty, never a truncated batch.
        Try
            ' Opens the outer IF, which is true only when SYS.TABLES has no table named
            ' TB_FABRICANTE; the table is then created with all 47 columns in one statement.
            ' COD_FABRICANTE is the only column declared NOT NULL, which the closing primary-key
            ' step depends on, because SQL Server requires primary key columns to be non-nullable.
            ' The last column, FLAG_INDIEDEST, has no trailing comma, so a column added after it
            ' needs a comma on the line before. Each vbCrLf also separates keywords such as BEGIN
            ' and CREATE, which would otherwise fuse into one token. On an empty database, this
            ' branch runs and the ELSE below is skipped entirely.
            Fabricante = "IF NOT EXISTS (SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_FABRICANTE') " & vbCrLf &
                         "BEGIN" & vbCrLf & vbCrLf &
                         "CREATE TABLE TB_FABRICANTE(" & vbCrLf &
                         "			 COD_FABRICANTE VARCHAR(7) NOT NULL," & vbCrLf &
                         "			 COD_INTERNO VARCHAR(20) NULL," & vbCrLf &
                         "			 DSC_BAIRRO VARCHAR(20) NULL," & vbCrLf &
                         "			 DSC_ESPECIALISTA VARCHAR(25) NULL," & vbCrLf &
                         "			 DSC_ENDERECO VARCHAR(50) NULL," & vbCrLf &
                         "			 DSC_FANTASIA VARCHAR(50) NULL," & vbCrLf &
                         "			 DSC_MUNICIPIO VARCHAR(25) NULL," & vbCrLf &
                         "			 DSC_RAZAO VARCHAR(50) NULL," & vbCrLf &
                         "			 COD_ORGAO VARCHAR(4) NULL," & vbCrLf &
                         "			 COD_ORGAOUF VARCHAR(2) NULL," & vbCrLf &
                         "			 NRO_CEP VARCHAR(9) NULL," & vbCrLf &
                         "			 CNPJCPF VARCHAR(15) NULL," & vbCrLf &
                         "			 INSCRICAO_ESTADUAL VARCHAR(15) NULL," & vbCrLf &
                         "			 DTA_VALIDADE DATETIME NULL," & vbCrLf &
                         "			 DDD_FAX VARCHAR(3) NULL," & vbCrLf &
                         "			 NRO_FAX VARCHAR(15) NULL," & vbCrLf &
                         "			 DDD_TELEFONE NVARCHAR(3) NULL," & vbCrLf &
                         "			 NRO_TELEFONE VARCHAR(15) NULL," & vbCrLf &
                         "			 STATUS_FABRICANTE CHAR(1) NULL," & vbCrLf &
                         "			 COD_TIPO_FABRICANTE CHAR(1) NULL," & vbCrLf &
                         "			 FLAG_PRECO CHAR(1) NULL," & vbCrLf &
                         "			 FLAG_CADASTRO CHAR(1) NULL," & vbCrLf &
                         "			 FLAG_PEDIDO CHAR(1) NULL," & vbCrLf &
                         "			 FLAG_CONSIGNADO CHAR(1) NULL," & vbCrLf &
                         "			 FLAG_NOTA CHAR(1) NULL," & vbCrLf &
                         "			 FLAG_SISTEMA_PRECO CHAR(1) NULL," & vbCrLf &
                         "			 FLAG_SISTEMA_PEDIDO CHAR(1) NULL," & vbCrLf &
                         "			 FLAG_SISTEMA_NOTA CHAR(1) NULL," & vbCrLf &
                         "			 DSC_PRECO VARCHAR(120) NULL," & vbCrLf &
                         "			 DSC_PEDIDO_PROGRAMA VARCHAR(120) NULL," & vbCrLf &
                         "			 DSC_PEDIDO_ENVIAR VARCHAR(120) NULL," & vbCrLf &
                         "			 DSC_PEDIDO_RECEBER VARCHAR(120) NULL," & vbCrLf &
                         "			 DSC_NOTA VARCHAR(120) NULL," & vbCrLf &
                         "			 DDD_CELULAR NVARCHAR(3) NULL," & vbCrLf &
                         "			 NRO_CELULAR VARCHAR(15) NULL," & vbCrLf &
                         "			 NRO_AGENCIA VARCHAR(10) NULL," & vbCrLf &
                         "			 NRO_CONTA VARCHAR(10) NULL," & vbCrLf &
                         "			 DSC_EMAIL VARCHAR(100) NULL," & vbCrLf &
                         "			 DSC_SITE VARCHAR(100) NULL," & vbCrLf &
                         "			 UF VARCHAR(2) NULL," & vbCrLf &
                         "			 NRO_BANCO NVARCHAR(4) NULL," & vbCrLf &
                         "			 DTA_ULT_ALTERACAO DATETIME NULL, " & vbCrLf &
                         "         FLAG_ESTOQUE VARCHAR(2) NULL," & vbCrLf &
                         "         FLAG_PEDIDO_TXT VARCHAR(2) NULL, " & vbCrLf &
                         "         DSC_PARAMETRO_ENVIAR VARCHAR(120) NULL," & vbCrLf &
                         "         DSC_PARAMETRO_RECEBER VARCHAR(120) NULL," & vbCrLf &
                         "         FLAG_INDIEDEST VARCHAR(2) " & vbCrLf &
                         "         )" & vbCrLf & vbCrLf &
                         "END" & vbCrLf
            ' Starts the ELSE branch, taken when TB_FABRICANTE already exists. The vbCrLf ending
            ' the previous piece keeps END and ELSE apart. This BEGIN is closed only by the bare
            ' End at the very tail of the piece that starts with the DSC_EMAIL check, so every
            ' column check in between sits inside this branch. Each check repeats one pattern:
            ' fetch the table's object id from SYS.TABLES, search SYS.COLUMNS for a row with that
            ' id and the column name, and run ALTER TABLE ... ADD only when no row is found. This
            ' piece covers the first five CREATE columns, COD_FABRICANTE through DSC_ENDERECO.
            Fabricante = Fabricante & "ELSE" & vbCrLf &
                         "BEGIN" & vbCrLf & vbCrLf &
                         "	IF Not EXISTS (SELECT * FROM SYS.COLUMNS" & vbCrLf &
                         "					WHERE OBJECT_ID = " & vbCrLf &
                         "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_FABRICANTE') AND " & vbCrLf &
                         "						  NAME = 'COD_FABRICANTE')" & vbCrLf &
                         "        BEGIN" & vbCrLf &
                         "			ALTER TABLE TB_FABRICANTE" & vbCrLf &
                         "				ADD  COD_FABRICANTE VARCHAR(7) NOT NULL" & vbCrLf & vbCrLf &
                         "        End" & vbCrLf &
                         "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                         "					WHERE OBJECT_ID = " & vbCrLf &
                         "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_FABRICANTE') AND " & vbCrLf &
                         "						  NAME = 'COD_INTERNO')" & vbCrLf &
                         "        BEGIN" & vbCrLf &
                         "			ALTER TABLE TB_FABRICANTE" & vbCrLf &
                         "				ADD  COD_INTERNO VARCHAR(20) NULL" & vbCrLf & vbCrLf &
                         "        End" & vbCrLf &
                         "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                         "					WHERE OBJECT_ID = " & vbCrLf &
                         "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_FABRICANTE') AND " & vbCrLf &
                         "						  NAME = 'DSC_BAIRRO')" & vbCrLf &
                         "        BEGIN" & vbCrLf &
                         "			ALTER TABLE TB_FABRICANTE" & vbCrLf &
                         "				ADD  DSC_BAIRRO VARCHAR(20) NULL" & vbCrLf & vbCrLf &
                         "        End" & vbCrLf &
                         "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                         "					WHERE OBJECT_ID = " & vbCrLf &
                         "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_FABRICANTE') AND " & vbCrLf &
                         "						  NAME = 'DSC_ESPECIALISTA')" & vbCrLf &
                         "        BEGIN" & vbCrLf &
                         "			ALTER TABLE TB_FABRICANTE" & vbCrLf &
                         "				ADD  DSC_ESPECIALISTA VARCHAR(25) NULL" & vbCrLf & vbCrLf &
                         "        End" & vbCrLf &
                         "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                         "					WHERE OBJECT_ID = " & vbCrLf &
                         "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_FABRICANTE') AND " & vbCrLf &
                         "						  NAME = 'DSC_ENDERECO')" & vbCrLf &
                         "        BEGIN" & vbCrLf &
                         "			ALTER TABLE TB_FABRICANTE" & vbCrLf &
                         "				ADD  DSC_ENDERECO VARCHAR(50) NULL" & vbCrLf & vbCrLf &
                         "        End" & vbCrLf
            ' Continues with the next seven columns, DSC_FANTASIA through CNPJCPF, in the same
            ' order as the CREATE list. Example: take a table that already holds only
            ' COD_FABRICANTE, DSC_FANTASIA and CNPJCPF. The outer IF is false, and the checks for
            ' those three names find rows in SYS.COLUMNS and do nothing. Every other column in the
            ' list is added by its own ALTER TABLE ... ADD. The extra tabs or spaces before some
            ' IF keywords, as in the COD_ORGAO check, are ignored by SQL Server. The mixed casing
            ' of End, END and Not is also ignored, because T-SQL keywords are case-insensitive.
            Fabricante = Fabricante & "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS" & vbCrLf &
                         "					WHERE OBJECT_ID = " & vbCrLf &
                         "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_FABRICANTE') AND " & vbCrLf &
                         "						  NAME = 'DSC_FANTASIA')" & vbCrLf &
                         "        BEGIN" & vbCrLf &
                         "			ALTER TABLE TB_FABRICANTE" & vbCrLf &
                         "				ADD  DSC_FANTASIA VARCHAR(50) NULL" & vbCrLf & vbCrLf &
                         "        End" & vbCrLf &
                         "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS" & vbCrLf &
                         "					WHERE OBJECT_ID = " & vbCrLf &
                         "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_FABRICANTE') AND " & vbCrLf &
                         "						  NAME = 'DSC_MUNICIPIO')" & vbCrLf &
                         "        BEGIN" & vbCrLf &
                         "			ALTER TABLE TB_FABRICANTE" & vbCrLf &
                         "				ADD  DSC_MUNICIPIO VARCHAR(25) NULL" & vbCrLf & vbCrLf &
                         "        End" & vbCrLf &
                         "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                         "					WHERE OBJECT_ID = " & vbCrLf &
                         "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_FABRICANTE') AND " & vbCrLf &
                         "						  NAME = 'DSC_RAZAO')" & vbCrLf &
                         "        BEGIN" & vbCrLf &
                         "			ALTER TABLE TB_FABRICANTE" & vbCrLf &
                         "				ADD  DSC_RAZAO VARCHAR(50) NULL" & vbCrLf & vbCrLf &
                         "        End" & vbCrLf &
                         "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                         "					WHERE OBJECT_ID = " & vbCrLf &
                         "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_FABRICANTE') AND " & vbCrLf &
                         "						  NAME = 'COD_ORGAO')" & vbCrLf &
                         "        BEGIN" & vbCrLf &
                         "			ALTER TABLE TB_FABRICANTE" & vbCrLf &
                         "				ADD  COD_ORGAO NVARCHAR(4) NULL" & vbCrLf & vbCrLf &
                         "        End" & vbCrLf &
                         "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS" & vbCrLf &
                         "					WHERE OBJECT_ID = " & vbCrLf &
                         "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_FABRICANTE') AND " & vbCrLf &
                         "						  NAME = 'COD_ORGAOUF')" & vbCrLf &
                         "        BEGIN" & vbCrLf &
                         "			ALTER TABLE TB_FABRICANTE" & vbCrLf &
                         "				ADD  COD_ORGAOUF NVARCHAR(2) NULL" & vbCrLf & vbCrLf &
                         "        End" & vbCrLf &
                         "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                         "					WHERE OBJECT_ID = " & vbCrLf &
                         "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_FABRICANTE') AND " & vbCrLf &
                         "						  NAME = 'NRO_CEP')" & vbCrLf &
                         "        BEGIN" & vbCrLf &
                         "			ALTER TABLE TB_FABRICANTE" & vbCrLf &
                         "				ADD  NRO_CEP NVARCHAR(9) NULL" & vbCrLf & vbCrLf &
                         "        End" & vbCrLf &
                         "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                         "					WHERE OBJECT_ID = " & vbCrLf &
                         "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_FABRICANTE') AND " & vbCrLf &
                         "						  NAME = 'CNPJCPF')" & vbCrLf &
                         "        BEGIN" & vbCrLf &
                         "			ALTER TABLE TB_FABRICANTE" & vbCrLf &
                         "				ADD  CNPJCPF VARCHAR(15) NULL" & vbCrLf & vbCrLf &
                         "        End" & vbCrLf
            ' Adds the checks for INSCRICAO_ESTADUAL through DDD_TELEFONE. Each column is tested
            ' and added on its own, so a second run of the generated script finds every column and
            ' executes no ALTER in this branch. This branch only adds columns that are missing; it
            ' never changes the type, length or nullability of a column that already exists. The
            ' types written here are separate from those in the CREATE list above. A change to a
            ' column's definition therefore has to be made in both places for newly created and
            ' upgraded tables to match.
            Fabricante = Fabricante & "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                         "					WHERE OBJECT_ID = " & vbCrLf &
                         "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_FABRICANTE') AND " & vbCrLf &
                         "						  NAME = 'INSCRICAO_ESTADUAL')" & vbCrLf &
                         "        BEGIN" & vbCrLf &
                         "			ALTER TABLE TB_FABRICANTE" & vbCrLf &
                         "				ADD  INSCRICAO_ESTADUAL VARCHAR(15) NULL" & vbCrLf & vbCrLf &
                         "        End" & vbCrLf &
                         "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                         "					WHERE OBJECT_ID = " & vbCrLf &
                         "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_FABRICANTE') AND " & vbCrLf &
                         "						  NAME = 'DTA_VALIDADE')" & vbCrLf &
                         "        BEGIN" & vbCrLf &
                         "			ALTER TABLE TB_FABRICANTE" & vbCrLf &
                         "				ADD  DTA_VALIDADE DATETIME NULL" & vbCrLf & vbCrLf &
                         "        End" & vbCrLf &
                         "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                         "					WHERE OBJECT_ID = " & vbCrLf &
                         "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_FABRICANTE') AND " & vbCrLf &
                         "						  NAME = 'DDD_FAX')" & vbCrLf &
                         "        BEGIN" & vbCrLf &
                         "			ALTER TABLE TB_FABRICANTE" & vbCrLf &
                         "				ADD  DDD_FAX NVARCHAR(3) NULL" & vbCrLf & vbCrLf &
                         "        End" & vbCrLf &
                         "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                         "					WHERE OBJECT_ID = " & vbCrLf &
                         "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_FABRICANTE') AND " & vbCrLf &
                         "						  NAME = 'NRO_FAX')" & vbCrLf &
                         "        BEGIN" & vbCrLf &
                         "			ALTER TABLE TB_FABRICANTE" & vbCrLf &
                         "				ADD  NRO_FAX VARCHAR(15) NULL" & vbCrLf &
                         "        End" & vbCrLf &
                         "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                         "					WHERE OBJECT_ID = " & vbCrLf &
                         "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_FABRICANTE') AND " & vbCrLf &
                         "						  NAME = 'DDD_TELEFONE')" & vbCrLf &
                         "        BEGIN" & vbCrLf &
                         "			ALTER TABLE TB_FABRICANTE" & vbCrLf &
                         "				ADD  DDD_TELEFONE NVARCHAR(3) NULL" & vbCrLf & vbCrLf &
                         "        End" & vbCrLf
            ' Covers NRO_TELEFONE, STATUS_FABRICANTE, COD_TIPO_FABRICANTE and the first three
            ' single-character flag columns. This is another append of the form Fabricante =
            ' Fabricante & ..., and the joined result equals one long concatenation. A boundary
            ' between pieces can therefore be moved without changing the generated SQL, as long as
            ' each piece still ends with vbCrLf so the next line's keyword stays separate. The
            ' BEGIN and End inside each column check belong to that check's IF alone; none of them
            ' closes the outer ELSE block.
            Fabricante = Fabricante & "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS" & vbCrLf &
                         "					WHERE OBJECT_ID = " & vbCrLf &
                         "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_FABRICANTE') AND " & vbCrLf &
                         "						  NAME = 'NRO_TELEFONE')" & vbCrLf &
                         "        BEGIN" & vbCrLf &
                         "			ALTER TABLE TB_FABRICANTE" & vbCrLf &
                         "				ADD  NRO_TELEFONE VARCHAR(15) NULL" & vbCrLf & vbCrLf &
                         "        End" & vbCrLf &
                         "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                         "					WHERE OBJECT_ID = " & vbCrLf &
                         "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_FABRICANTE') AND " & vbCrLf &
                         "						  NAME = 'STATUS_FABRICANTE')" & vbCrLf &
                         "        BEGIN" & vbCrLf &
                         "			ALTER TABLE TB_FABRICANTE" & vbCrLf &
                         "				ADD  STATUS_FABRICANTE CHAR(1) NULL" & vbCrLf & vbCrLf &
                         "        End" & vbCrLf &
                         "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                         "					WHERE OBJECT_ID = " & vbCrLf &
                         "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_FABRICANTE') AND " & vbCrLf &
                         "						  NAME = 'COD_TIPO_FABRICANTE')" & vbCrLf &
                         "        BEGIN" & vbCrLf &
                         "			ALTER TABLE TB_FABRICANTE" & vbCrLf &
                         "				ADD  COD_TIPO_FABRICANTE CHAR(1) NULL" & vbCrLf & vbCrLf &
                         "        End" & vbCrLf &
                         "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS" & vbCrLf &
                         "					WHERE OBJECT_ID = " & vbCrLf &
                         "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_FABRICANTE') AND " & vbCrLf &
                         "						  NAME = 'FLAG_PRECO')" & vbCrLf &
                         "        BEGIN" & vbCrLf &
                         "			ALTER TABLE TB_FABRICANTE" & vbCrLf &
                         "				ADD  FLAG_PRECO CHAR(1) NULL" & vbCrLf & vbCrLf &
                         "        End" & vbCrLf &
                         "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS" & vbCrLf &
                         "					WHERE OBJECT_ID = " & vbCrLf &
                         "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_FABRICANTE') AND " & vbCrLf &
                         "						  NAME = 'FLAG_CADASTRO')" & vbCrLf &
                         "        BEGIN" & vbCrLf &
                         "			ALTER TABLE TB_FABRICANTE" & vbCrLf &
                         "				ADD  FLAG_CADASTRO CHAR(1) NULL" & vbCrLf & vbCrLf &
                         "        End" & vbCrLf &
                         "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                         "					WHERE OBJECT_ID = " & vbCrLf &
                         "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_FABRICANTE') AND " & vbCrLf &
                         "						  NAME = 'FLAG_PEDIDO')" & vbCrLf &
                         "        BEGIN" & vbCrLf &
                         "			ALTER TABLE TB_FABRICANTE" & vbCrLf &
                         "				ADD  FLAG_PEDIDO CHAR(1) NULL" & vbCrLf & vbCrLf &
                         "        End" & vbCrLf
            ' Eight more checks, FLAG_CONSIGNADO through DSC_PEDIDO_ENVIAR. The first line of this
            ' piece starts with a space and a tab before IF, which SQL Server treats as ordinary
            ' whitespace. Across all pieces, the ELSE branch holds exactly one check for each of
            ' the 47 CREATE columns, in the same order, so the two lists can be compared line by
            ' line. A new column needs both a line in the CREATE list and a check in this branch.
            ' The check must go before the bare End that closes the ELSE.
            Fabricante = Fabricante & " 	 IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                         "					WHERE OBJECT_ID = " & vbCrLf &
                         "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_FABRICANTE') AND " & vbCrLf &
                         "						  NAME = 'FLAG_CONSIGNADO')" & vbCrLf &
                         "        BEGIN" & vbCrLf &
                         "			ALTER TABLE TB_FABRICANTE" & vbCrLf &
                         "				ADD  FLAG_CONSIGNADO CHAR(1) NULL" & vbCrLf & vbCrLf &
                         "        End" & vbCrLf &
                         "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                         "					WHERE OBJECT_ID = " & vbCrLf &
                         "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_FABRICANTE') AND " & vbCrLf &
                         "						  NAME = 'FLAG_NOTA')" & vbCrLf &
                         "        BEGIN" & vbCrLf &
                         "			ALTER TABLE TB_FABRICANTE" & vbCrLf &
                         "				ADD  FLAG_NOTA CHAR(1) NULL" & vbCrLf & vbCrLf &
                         "        End" & vbCrLf &
                         "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                         "					WHERE OBJECT_ID = " & vbCrLf &
                         "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_FABRICANTE') AND " & vbCrLf &
                         "						  NAME = 'FLAG_SISTEMA_PRECO')" & vbCrLf &
                         "        BEGIN" & vbCrLf &
                         "			ALTER TABLE TB_FABRICANTE" & vbCrLf &
                         "				ADD  FLAG_SISTEMA_PRECO CHAR(1) NULL" & vbCrLf & vbCrLf &
                         "        End" & vbCrLf &
                         "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS" & vbCrLf &
                         "					WHERE OBJECT_ID = " & vbCrLf &
                         "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_FABRICANTE') AND " & vbCrLf &
                         "						  NAME = 'FLAG_SISTEMA_PEDIDO')" & vbCrLf &
                         "        BEGIN" & vbCrLf &
                         "			ALTER TABLE TB_FABRICANTE" & vbCrLf &
                         "				ADD  FLAG_SISTEMA_PEDIDO CHAR(1) NULL" & vbCrLf & vbCrLf &
                         "        End" & vbCrLf &
                         "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                         "					WHERE OBJECT_ID = " & vbCrLf &
                         "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_FABRICANTE') AND " & vbCrLf &
                         "						  NAME = 'FLAG_SISTEMA_NOTA')" & vbCrLf &
                         "        BEGIN" & vbCrLf &
                         "			ALTER TABLE TB_FABRICANTE" & vbCrLf &
                         "				ADD  FLAG_SISTEMA_NOTA CHAR(1) NULL" & vbCrLf & vbCrLf &
                         "        End" & vbCrLf &
                         "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS" & vbCrLf &
                         "					WHERE OBJECT_ID = " & vbCrLf &
                         "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_FABRICANTE') AND " & vbCrLf &
                         "						  NAME = 'DSC_PRECO')" & vbCrLf &
                         "        BEGIN" & vbCrLf &
                         "			ALTER TABLE TB_FABRICANTE" & vbCrLf &
                         "				ADD  DSC_PRECO VARCHAR(120) NULL" & vbCrLf & vbCrLf &
                         "        End" & vbCrLf &
                         "	      IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                         "					WHERE OBJECT_ID = " & vbCrLf &
                         "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_FABRICANTE') AND " & vbCrLf &
                         "						  NAME = 'DSC_PEDIDO_PROGRAMA')" & vbCrLf &
                         "        BEGIN" & vbCrLf &
                         "			ALTER TABLE TB_FABRICANTE" & vbCrLf &
                         "				ADD  DSC_PEDIDO_PROGRAMA VARCHAR(120) NULL" & vbCrLf & vbCrLf &
                         "        End" & vbCrLf &
                         "	      IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                         "					WHERE OBJECT_ID = " & vbCrLf &
                         "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_FABRICANTE') AND " & vbCrLf &
                         "						  NAME = 'DSC_PEDIDO_ENVIAR')" & vbCrLf &
                         "        BEGIN" & vbCrLf &
                         "			ALTER TABLE TB_FABRICANTE" & vbCrLf &
                         "				ADD  DSC_PEDIDO_ENVIAR VARCHAR(120) NULL" & vbCrLf & vbCrLf &
                         "        End" & vbCrLf
            ' Six more checks, DSC_PEDIDO_RECEBER through NRO_CONTA. The End closing the
            ' DSC_PEDIDO_RECEBER check has one more leading space than its neighbours, which has
            ' no effect on parsing. The generated text contains no BEGIN TRAN and no TRY...CATCH.
            ' Whatever executes the batch therefore decides how a failing ALTER is handled, and
            ' columns added by earlier checks are not rolled back by this script itself.
            Fabricante = Fabricante & "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                         "					WHERE OBJECT_ID = " & vbCrLf &
                         "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_FABRICANTE') AND " & vbCrLf &
                         "						  NAME = 'DSC_PEDIDO_RECEBER')" & vbCrLf &
                         "        BEGIN" & vbCrLf &
                         "			ALTER TABLE TB_FABRICANTE" & vbCrLf &
                         "				ADD  DSC_PEDIDO_RECEBER VARCHAR(120) NULL " & vbCrLf & vbCrLf &
                         "         End" & vbCrLf &
                         "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                         "					WHERE OBJECT_ID = " & vbCrLf &
                         "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_FABRICANTE') AND " & vbCrLf &
                         "						  NAME = 'DSC_NOTA')" & vbCrLf &
                         "        BEGIN" & vbCrLf &
                         "			ALTER TABLE TB_FABRICANTE" & vbCrLf &
                         "				ADD  DSC_NOTA VARCHAR(120) NULL" & vbCrLf & vbCrLf &
                         "        End" & vbCrLf &
                         "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                         "					WHERE OBJECT_ID = " & vbCrLf &
                         "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_FABRICANTE') AND " & vbCrLf &
                         "						  NAME = 'DDD_CELULAR')" & vbCrLf &
                         "        BEGIN" & vbCrLf &
                         "			ALTER TABLE TB_FABRICANTE" & vbCrLf &
                         "				ADD  DDD_CELULAR NVARCHAR(3) NULL" & vbCrLf & vbCrLf &
                         "        End" & vbCrLf &
                         "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS" & vbCrLf &
                         "					WHERE OBJECT_ID = " & vbCrLf &
                         "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_FABRICANTE') AND " & vbCrLf &
                         "						  NAME = 'NRO_CELULAR')" & vbCrLf &
                         "        BEGIN" & vbCrLf &
                         "			ALTER TABLE TB_FABRICANTE" & vbCrLf &
                         "				ADD  NRO_CELULAR VARCHAR(15) NULL" & vbCrLf & vbCrLf &
                         "        End" & vbCrLf &
                         "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                         "					WHERE OBJECT_ID = " & vbCrLf &
                         "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_FABRICANTE') AND " & vbCrLf &
                         "						  NAME = 'NRO_AGENCIA')" & vbCrLf &
                         "        BEGIN" & vbCrLf &
                         "			ALTER TABLE TB_FABRICANTE" & vbCrLf &
                         "				ADD  NRO_AGENCIA VARCHAR(10) NULL" & vbCrLf & vbCrLf &
                         "        End" & vbCrLf &
                         "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                         "					WHERE OBJECT_ID = " & vbCrLf &
                         "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_FABRICANTE') AND " & vbCrLf &
                         "						  NAME = 'NRO_CONTA')" & vbCrLf &
                         "        BEGIN" & vbCrLf &
                         "			ALTER TABLE TB_FABRICANTE" & vbCrLf &
                         "				ADD  NRO_CONTA VARCHAR(10) NULL" & vbCrLf & vbCrLf &
                         "        End" & vbCrLf
            ' Final ten checks, DSC_EMAIL through FLAG_INDIEDEST. The DTA_ULT_ALTERACAO block is
            ' followed by an extra blank line, which is only whitespace. FLAG_INDIEDEST is added
            ' here, as in the CREATE list, with neither NULL nor NOT NULL, so its nullability
            ' follows the session's ANSI null-default settings. The indented End after it closes
            ' that column's BEGIN. The bare End on the next line closes the BEGIN opened right
            ' after ELSE. Removing or duplicating either would unbalance the IF/ELSE, and the
            ' whole batch would fail to parse.
            Fabricante = Fabricante & "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                         "					WHERE OBJECT_ID = " & vbCrLf &
                         "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_FABRICANTE') AND " & vbCrLf &
                         "						  NAME = 'DSC_EMAIL')" & vbCrLf &
                         "        BEGIN" & vbCrLf &
                         "			ALTER TABLE TB_FABRICANTE" & vbCrLf &
                         "				ADD  DSC_EMAIL VARCHAR(100) NULL" & vbCrLf & vbCrLf &
                         "        End" & vbCrLf &
                         "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                         "					WHERE OBJECT_ID = " & vbCrLf &
                         "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_FABRICANTE') AND " & vbCrLf &
                         "						  NAME = 'DSC_SITE')" & vbCrLf &
                         "        BEGIN" & vbCrLf &
                         "			ALTER TABLE TB_FABRICANTE" & vbCrLf &
                         "				ADD  DSC_SITE VARCHAR(100) NULL" & vbCrLf & vbCrLf &
                         "        End" & vbCrLf &
                         "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                         "					WHERE OBJECT_ID = " & vbCrLf &
                         "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_FABRICANTE') AND " & vbCrLf &
                         "						  NAME = 'UF')" & vbCrLf &
                         "        BEGIN" & vbCrLf &
                         "			ALTER TABLE TB_FABRICANTE" & vbCrLf &
                         "				ADD  UF VARCHAR(2) NULL" & vbCrLf & vbCrLf &
                         "        End" & vbCrLf &
                         "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                         "					WHERE OBJECT_ID = " & vbCrLf &
                         "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_FABRICANTE') AND " & vbCrLf &
                         "						  NAME = 'NRO_BANCO')" & vbCrLf &
                         "        BEGIN" & vbCrLf &
                         "			ALTER TABLE TB_FABRICANTE" & vbCrLf &
                         "				ADD  NRO_BANCO NVARCHAR(4) NULL" & vbCrLf & vbCrLf &
                         "        End" & vbCrLf &
                         "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                         "					WHERE OBJECT_ID = " & vbCrLf &
                         "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_FABRICANTE') AND " & vbCrLf &
                         "						  NAME = 'DTA_ULT_ALTERACAO')" & vbCrLf &
                         "        BEGIN" & vbCrLf &
                         "			ALTER TABLE TB_FABRICANTE" & vbCrLf &
                         "				ADD  DTA_ULT_ALTERACAO DATETIME NULL" & vbCrLf & vbCrLf &
                         "        End" & vbCrLf & vbCrLf &
                         "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS" & vbCrLf &
                         "					WHERE OBJECT_ID = " & vbCrLf &
                         "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_FABRICANTE') AND " & vbCrLf &
                         "						  NAME = 'FLAG_ESTOQUE')" & vbCrLf &
                         "        BEGIN" & vbCrLf &
                         "			ALTER TABLE TB_FABRICANTE" & vbCrLf &
                         "				ADD  FLAG_ESTOQUE VARCHAR(2) NULL" & vbCrLf & vbCrLf &
                         "        End" & vbCrLf &
                         "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS" & vbCrLf &
                         "					WHERE OBJECT_ID = " & vbCrLf &
                         "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_FABRICANTE') AND " & vbCrLf &
                         "						  NAME = 'FLAG_PEDIDO_TXT')" & vbCrLf &
                         "        BEGIN" & vbCrLf &
                         "			ALTER TABLE TB_FABRICANTE" & vbCrLf &
                         "				ADD  FLAG_PEDIDO_TXT VARCHAR(2) NULL" & vbCrLf & vbCrLf &
                         "        End" & vbCrLf &
                         "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS" & vbCrLf &
                         "					WHERE OBJECT_ID = " & vbCrLf &
                         "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_FABRICANTE') AND " & vbCrLf &
                         "						  NAME = 'DSC_PARAMETRO_ENVIAR')" & vbCrLf &
                         "        BEGIN" & vbCrLf &
                         "			ALTER TABLE TB_FABRICANTE" & vbCrLf &
                         "				ADD  DSC_PARAMETRO_ENVIAR VARCHAR(120) NULL" & vbCrLf & vbCrLf &
                         "        End" & vbCrLf &
                         "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS" & vbCrLf &
                         "					WHERE OBJECT_ID = " & vbCrLf &
                         "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_FABRICANTE') AND " & vbCrLf &
                         "						  NAME = 'DSC_PARAMETRO_RECEBER')" & vbCrLf &
                         "        BEGIN" & vbCrLf &
                         "			ALTER TABLE TB_FABRICANTE" & vbCrLf &
                         "				ADD  DSC_PARAMETRO_RECEBER VARCHAR(120) NULL" & vbCrLf & vbCrLf &
                         "        End" & vbCrLf &
                         "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS" & vbCrLf &
                         "					WHERE OBJECT_ID = " & vbCrLf &
                         "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_FABRICANTE') AND " & vbCrLf &
                         "						  NAME = 'FLAG_INDIEDEST')" & vbCrLf &
                         " BEGIN" & vbCrLf &
                         "    ALTER TABLE TB_FABRICANTE" & vbCrLf &
                         "       ADD FLAG_INDIEDEST VARCHAR(2) " & vbCrLf & vbCrLf &
                         " End" & vbCrLf &
                         "End" & vbCrLf
            ' Appended after the IF/ELSE has closed, so it runs for both branches. A freshly
            ' created table and an upgraded one both end up with the primary key on
            ' COD_FABRICANTE. The guard searches SYS.OBJECTS, where SQL Server lists key
            ' constraints, for any object named TB_FABRICANTE_PK. Once that constraint exists,
            ' later runs skip the ALTER. The test is by name only; it does not look at which table
            ' or column the existing object belongs to. This is the last text appended, so the
            ' returned script ends with this END.
            Fabricante = Fabricante & " IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_FABRICANTE_PK') " & vbCrLf &
                         " BEGIN " & vbCrLf &
                         "      ALTER TABLE TB_FABRICANTE" & vbCrLf &
                         "	         ADD CONSTRAINT TB_FABRICANTE_PK PRIMARY KEY (COD_FABRICANTE)" & vbCrLf &
                         " END " & vbCrLf
        Catch ex As Exception
            ' Swallows any exception raised while building the text. The function then returns
            ' String.Empty, and the exception and its message are discarded here. A caller that
            ' needs to know whether building failed must test the returned string's length rather
            ' than catch an exception.
            Fabricante = String.Empty
        End Try
    End Function
End Class
