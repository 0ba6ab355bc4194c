' Builds one T-SQL script, as a single string, that brings the SQL Server table TB_PRODUTO_ESTOQUE
' to a known shape from whatever state it is in. If the table is absent, it is created with every
' column. If it exists, each column is added only when sys.columns lacks it. After either path,
' the primary key on store code and product code is added if no object with that name exists. The
' pieces go into a StringBuilder from System.Text in a fixed order, because the create block and
' the ELSE block that follows form one IF/ELSE statement spread over several Append calls. Running
' the returned text a second time finds everything already present and changes nothing.
Imports System.Text

Partial Public Class Script


#Region "TABELAS"

#Region "TABELA DE PRODUTO"

#Region "TABELA PRODUTO ESTOQUE"

    ''' <summary>
    ''' Shared and private, so other members of the partial Script class can call it without an
    ''' instance. The function takes no input because every decision it encodes (create or alter,
    ''' add a column or skip it, add the key or not) is made by the database when the text runs, by
    ''' querying its catalog views. The function itself only produces text and does not touch any
    ''' connection.
    ''' </summary>
    Private Shared Function Produto_Estoque() As String
        ' Only string building happens inside the Try. With literal text and no input, about the
        ' only realistic failure is running out of memory. Any exception is swallowed here, and
        ' the Catch below turns it into an empty result rather than a partially built script.
        Try
            ' Receives the chunks strictly in the order they are appended. The default capacity
            ' grows as needed, so the result of several kilobytes needs no preset size.
            Dim SQL AS New StringBuilder


            ' Creation branch, taken only when sys.tables has no table with this name. Only
            ' COD_PRODUTO and COD_LOJA are NOT NULL, which SQL Server requires of the columns in
            ' the primary key added at the end. Most other columns say NULL explicitly. The few
            ' written without it take the session's default nullability. This chunk ends with END
            ' and no terminator, so the ELSE appended next binds to this IF. Any column added here
            ' must also get a matching guarded ALTER in the ELSE branch, or tables that already
            ' existed will never receive it.
            SQL.Append("IF NOT EXISTS (SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_ESTOQUE')  " & vbNewLine &
                           "BEGIN " & vbNewLine &
                           " " & vbNewLine &
                           "CREATE TABLE TB_PRODUTO_ESTOQUE( " & vbNewLine &
                           vbTab & vbTab & vbTab & " COD_PRODUTO VARCHAR(14) NOT NULL," & vbNewLine &
                           vbTab & vbTab & vbTab & " COD_LOJA VARCHAR(10) NOT NULL," & vbNewLine &
                           vbTab & vbTab & vbTab & " DTA_COMPRA DATETIME NULL," & vbNewLine &
                           vbTab & vbTab & vbTab & " DTA_ATUAL DATETIME NULL," & vbNewLine &
                           vbTab & vbTab & vbTab & " DTA_VALIDADE DATETIME NULL," & vbNewLine &
                           vbTab & vbTab & vbTab & " FLAG_MAXIMO CHAR(1) NULL," & vbNewLine &
                           vbTab & vbTab & vbTab & " PORCENTO_DESCONTO DECIMAL(5, 2) NULL," & vbNewLine &
                           vbTab & vbTab & vbTab & " DESCONTO_MAXIMO DECIMAL(5, 2) NULL," & vbNewLine &
                           vbTab & vbTab & vbTab & " VALOR_PRECO_ANTERIOR DECIMAL(12, 3) NULL," & vbNewLine &
                           vbTab & vbTab & vbTab & " VALOR_VENDA DECIMAL(12, 3) NULL," & vbNewLine &
                           vbTab & vbTab & vbTab & " VALOR_DESCONTO_1 DECIMAL(12, 3) NULL," & vbNewLine &
                           vbTab & vbTab & vbTab & " VALOR_COMPRA DECIMAL(12, 3) NULL," & vbNewLine &
                           vbTab & vbTab & vbTab & " COD_ENDERECO_PRODUTO VARCHAR(10) NULL," & vbNewLine &
                           vbTab & vbTab & vbTab & " COD_SITUACAO VARCHAR(10) NULL," & vbNewLine &
                           vbTab & vbTab & vbTab & " CURVA_ABCQ CHAR(1) NULL," & vbNewLine &
                           vbTab & vbTab & vbTab & " CURVA_ABCV CHAR(1) NULL," & vbNewLine &
                           vbTab & vbTab & vbTab & " CURVA_RANKQ VARCHAR(6) NULL," & vbNewLine &
                           vbTab & vbTab & vbTab & " CURVA_RANKV VARCHAR(6) NULL," & vbNewLine &
                           vbTab & vbTab & vbTab & " DTA_ESTOQUE_ZERADO DATETIME NULL," & vbNewLine &
                           vbTab & vbTab & vbTab & " DTA_ULTIMA_COMPRA DATETIME NULL," & vbNewLine &
                           vbTab & vbTab & vbTab & " DTA_ULTIMA_ENTRADA DATETIME NULL," & vbNewLine &
                           vbTab & vbTab & vbTab & " DTA_ULTIMA_VENDA DATETIME NULL," & vbNewLine &
                           vbTab & vbTab & vbTab & " COD_TRIBUTACAO CHAR(1) NULL," & vbNewLine &
                           vbTab & vbTab & vbTab & " TRIBUTACAO DECIMAL(5,2) NULL," & vbNewLine &
                           vbTab & vbTab & vbTab & " FLAG_ENDERECO CHAR(1) NULL," & vbNewLine &
                           vbTab & vbTab & vbTab & " QTA_DEMANDA_CALCULADA DECIMAL(12, 4) NULL," & vbNewLine &
                           vbTab & vbTab & vbTab & " QTA_DEMANDA_INFORMADA DECIMAL(12, 4) NULL," & vbNewLine &
                           vbTab & vbTab & vbTab & " QTA_EMPE DECIMAL(11, 3) NULL," & vbNewLine &
                           vbTab & vbTab & vbTab & " QTA_FALTA DECIMAL(11, 3) NULL," & vbNewLine &
                           vbTab & vbTab & vbTab & " QTA_ESTOQUE DECIMAL(11, 3) NULL," & vbNewLine &
                           vbTab & vbTab & vbTab & " QTA_ESTOQUE_MINIMO DECIMAL(12, 4) NULL," & vbNewLine &
                           vbTab & vbTab & vbTab & " QTA_PENDENTE DECIMAL(12, 4) NULL," & vbNewLine &
                           vbTab & vbTab & vbTab & " VALOR_PMU DECIMAL(18, 8) NULL," & vbNewLine &
                           vbTab & vbTab & vbTab & " VALOR_IPI DECIMAL(7, 3) NULL," & vbNewLine &
                           vbTab & vbTab & vbTab & " COD_LOTE VARCHAR(15) NULL," & vbNewLine &
                           vbTab & vbTab & vbTab & " FLAG_ETIQUETA CHAR(1) NULL," & vbNewLine &
                           vbTab & vbTab & vbTab & " DTA_ALTERACAO_VALOR DATETIME NULL," & vbNewLine &
                           vbTab & vbTab & vbTab & " DTA_ULT_ALTERACAO DATETIME NULL," & vbNewLine &
                           vbTab & vbTab & vbTab & " QTA_EMBALAGEM DECIMAL(11, 2) NULL," & vbNewLine &
                           vbTab & vbTab & vbTab & " PER_MARGEM DECIMAL(8, 4) NULL," & vbNewLine &
                           vbTab & vbTab & vbTab & " PER_CONVERSOR DECIMAL(6, 2) NULL," & vbNewLine &
                           vbTab & vbTab & vbTab & " STATUS_PRODUTO CHAR(1) NULL," & vbNewLine &
                           vbTab & vbTab & vbTab & " FLAG_CONTROLE CHAR(1) NULL," & vbNewLine &
                           "         PER_SITUACAO DECIMAL(6,3), " & vbNewLine &
                           "         FLG_MARGEM VARCHAR(2), " & vbNewLine &
                           "         FLG_CONCILIACAO VARCHAR(2), " & vbNewLine &
                           "         FLG_EXCLUSAO VARCHAR(2), " & vbNewLine &
                           vbTab & vbTab & vbTab & " FLAG_KIT CHAR(1) NULL," & vbNewLine &
                           "         QTD_CONCILIACAO DECIMAL(12,4), " & vbNewLine &
                           "         FLAG_CODIGO CHAR(1) NULL, " & vbNewLine &
                           vbTab & vbTab & vbTab & " DTA_ALTERACAO_VENDA DATETIME NULL, " & vbNewLine &
                           "         VALOR_VENDA_ANTERIOR DECIMAL(12, 3) NULL, " & vbNewLine &
                           "         FLAG_FIDELIDADE VARCHAR(2), " & vbNewLine &
                           "         VALOR_SUBSTITUICAO_RETIDA DECIMAL(12, 3) NULL, " & vbNewLine &
                           "         VALOR_ICMS_RETIDA Decimal(12, 3) NULL, " & vbNewLine &
                           "         VALOR_ICMS_SUBSTITUTO DECIMAL(12, 3) NULL)" & vbNewLine &
                           vbNewLine &
                           "END" & vbNewLine)



            ' Opens the ELSE branch, run only when the table already exists. Each column gets the
            ' same pattern: look up the table's object_id by name, check sys.columns for that
            ' column name, and ALTER TABLE ADD only if the column is missing. Example: a table
            ' holding only COD_PRODUTO and COD_LOJA skips the first two blocks, then adds
            ' DTA_COMPRA, DTA_ATUAL and every later column one by one. A complete table skips
            ' every block. Types here repeat those in the create block, so upgraded and fresh
            ' tables end up with the same definitions.
            SQL.Append("ELSE" & vbNewLine &
                           "BEGIN" & vbNewLine &
                           vbNewLine &
                           "	IF Not EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine &
                           "					WHERE OBJECT_ID =   " & vbNewLine &
                           "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_ESTOQUE') AND " & vbNewLine &
                           "						  NAME = 'COD_PRODUTO') " & vbNewLine &
                           "		BEGIN   " & vbNewLine &
                           "			ALTER TABLE  TB_PRODUTO_ESTOQUE" & vbNewLine &
                           "				ADD  COD_PRODUTO VARCHAR(14) NOT NULL " & vbNewLine &
                           vbNewLine &
                           "		END   " & vbNewLine &
                           "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine &
                           "					WHERE OBJECT_ID =   " & vbNewLine &
                           "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_ESTOQUE') AND " & vbNewLine &
                           "						  NAME = 'COD_LOJA') " & vbNewLine &
                           "		BEGIN   " & vbNewLine &
                           "			ALTER TABLE  TB_PRODUTO_ESTOQUE" & vbNewLine &
                           "				ADD  COD_LOJA VARCHAR(10) NOT NULL " & vbNewLine &
                           vbNewLine &
                           "		END   " & vbNewLine &
                           "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine &
                           "					WHERE OBJECT_ID =   " & vbNewLine &
                           "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_ESTOQUE') AND " & vbNewLine &
                           "						  NAME = 'DTA_COMPRA') " & vbNewLine &
                           "		BEGIN   " & vbNewLine &
                           "			ALTER TABLE  TB_PRODUTO_ESTOQUE" & vbNewLine &
                           "				ADD  DTA_COMPRA DATETIME NULL " & vbNewLine &
                           vbNewLine &
                           "		END   " & vbNewLine &
                           "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine &
                           "					WHERE OBJECT_ID =   " & vbNewLine &
                           "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_ESTOQUE') AND " & vbNewLine &
                           "						  NAME = 'DTA_ATUAL') " & vbNewLine &
                           "		BEGIN   " & vbNewLine &
                           "			ALTER TABLE  TB_PRODUTO_ESTOQUE" & vbNewLine &
                           "				ADD  DTA_ATUAL DATETIME NULL " & vbNewLine &
                           vbNewLine &
                           "		END   " & vbNewLine &
                           "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine &
                           "					WHERE OBJECT_ID =   " & vbNewLine &
                           "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_ESTOQUE') AND " & vbNewLine &
                           "						  NAME = 'DTA_VALIDADE') " & vbNewLine &
                           "		BEGIN   " & vbNewLine &
                           "			ALTER TABLE  TB_PRODUTO_ESTOQUE" & vbNewLine &
                           "				ADD  DTA_VALIDADE DATETIME NULL " & vbNewLine &
                           vbNewLine &
                           "		END   " & vbNewLine &
                           "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine &
                           "					WHERE OBJECT_ID =   " & vbNewLine &
                           "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_ESTOQUE') AND " & vbNewLine &
                           "						  NAME = 'FLAG_MAXIMO') " & vbNewLine &
                           "		BEGIN   " & vbNewLine &
                           "			ALTER TABLE  TB_PRODUTO_ESTOQUE" & vbNewLine &
                           "				ADD  FLAG_MAXIMO CHAR(1) NULL " & vbNewLine &
                           vbNewLine &
                           "		END   " & vbNewLine)
            ' Continues the same ELSE block with no separator. The previous chunk ended right
            ' after an END, and this one starts with the next IF. DECIMAL(5, 2) holds at most
            ' 999.99, so a percentage such as 12.5 is stored as 12.50. DECIMAL(12, 3) allows nine
            ' integer digits, up to 999999999.999. A larger value raises an arithmetic overflow
            ' error on insert or update, rather than being truncated.
            SQL.Append("	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine &
                           "					WHERE OBJECT_ID =   " & vbNewLine &
                           "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_ESTOQUE') AND " & vbNewLine &
                           "						  NAME = 'PORCENTO_DESCONTO') " & vbNewLine &
                           "		BEGIN   " & vbNewLine &
                           "			ALTER TABLE  TB_PRODUTO_ESTOQUE" & vbNewLine &
                           "				ADD  PORCENTO_DESCONTO DECIMAL(5, 2) NULL " & vbNewLine &
                           vbNewLine &
                           "		END   " & vbNewLine &
                           "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine &
                           "					WHERE OBJECT_ID =   " & vbNewLine &
                           "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_ESTOQUE') AND " & vbNewLine &
                           "						  NAME = 'DESCONTO_MAXIMO') " & vbNewLine &
                           "		BEGIN   " & vbNewLine &
                           "			ALTER TABLE  TB_PRODUTO_ESTOQUE" & vbNewLine &
                           "				ADD  DESCONTO_MAXIMO DECIMAL(5, 2) NULL " & vbNewLine &
                           vbNewLine &
                           "		END   " & vbNewLine &
                           "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine &
                           "					WHERE OBJECT_ID =   " & vbNewLine &
                           "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_ESTOQUE') AND " & vbNewLine &
                           "						  NAME = 'VALOR_PRECO_ANTERIOR') " & vbNewLine &
                           "		BEGIN   " & vbNewLine &
                           "			ALTER TABLE  TB_PRODUTO_ESTOQUE" & vbNewLine &
                           "				ADD  VALOR_PRECO_ANTERIOR DECIMAL(12, 3) NULL " & vbNewLine &
                           vbNewLine &
                           "		END   " & vbNewLine &
                           "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine &
                           "					WHERE OBJECT_ID =   " & vbNewLine &
                           "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_ESTOQUE') AND " & vbNewLine &
                           "						  NAME = 'VALOR_VENDA') " & vbNewLine &
                           "		BEGIN   " & vbNewLine &
                           "			ALTER TABLE  TB_PRODUTO_ESTOQUE" & vbNewLine &
                           "				ADD  VALOR_VENDA DECIMAL(12, 3) NULL " & vbNewLine &
                           vbNewLine &
                           "		END   " & vbNewLine &
                           "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine &
                           "					WHERE OBJECT_ID =   " & vbNewLine &
                           "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_ESTOQUE') AND " & vbNewLine &
                           "						  NAME = 'VALOR_DESCONTO_1') " & vbNewLine &
                           "		BEGIN   " & vbNewLine &
                           "			ALTER TABLE  TB_PRODUTO_ESTOQUE" & vbNewLine &
                           "				ADD  VALOR_DESCONTO_1 DECIMAL(12, 3) NULL " & vbNewLine &
                           vbNewLine &
                           "		END   " & vbNewLine &
                           "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine &
                           "					WHERE OBJECT_ID =   " & vbNewLine &
                           "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_ESTOQUE') AND " & vbNewLine &
                           "						  NAME = 'VALOR_COMPRA') " & vbNewLine &
                           "		BEGIN   " & vbNewLine &
                           "			ALTER TABLE  TB_PRODUTO_ESTOQUE" & vbNewLine &
                           "				ADD  VALOR_COMPRA DECIMAL(12, 3) NULL " & vbNewLine &
                           vbNewLine &
                           "		END   " & vbNewLine &
                           "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine &
                           "					WHERE OBJECT_ID =   " & vbNewLine &
                           "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_ESTOQUE') AND " & vbNewLine &
                           "						  NAME = 'COD_ENDERECO_PRODUTO') " & vbNewLine &
                           "		BEGIN   " & vbNewLine &
                           "			ALTER TABLE  TB_PRODUTO_ESTOQUE" & vbNewLine &
                           "				ADD  COD_ENDERECO_PRODUTO VARCHAR(10) NULL " & vbNewLine &
                           vbNewLine &
                           "		END   " & vbNewLine)
            ' Still inside the ELSE block. The curve columns are CHAR(1), holding exactly one
            ' character, and the rank columns are VARCHAR(6), holding up to six. A fixed-length
            ' CHAR(1) pads shorter input, so an empty string is stored as a single space. Longer
            ' text is rejected with a truncation error under SQL Server's default settings. The
            ' three date columns in this chunk are plain DATETIME NULL, so rows created before
            ' these columns were added simply read NULL.
            SQL.Append("	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine &
                           "					WHERE OBJECT_ID =   " & vbNewLine &
                           "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_ESTOQUE') AND " & vbNewLine &
                           "						  NAME = 'COD_SITUACAO') " & vbNewLine &
                           "		BEGIN   " & vbNewLine &
                           "			ALTER TABLE  TB_PRODUTO_ESTOQUE" & vbNewLine &
                           "				ADD  COD_SITUACAO VARCHAR(10) NULL " & vbNewLine &
                           vbNewLine &
                           "		END   " & vbNewLine &
                           "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine &
                           "					WHERE OBJECT_ID =   " & vbNewLine &
                           "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_ESTOQUE') AND " & vbNewLine &
                           "						  NAME = 'CURVA_ABCQ') " & vbNewLine &
                           "		BEGIN   " & vbNewLine &
                           "			ALTER TABLE  TB_PRODUTO_ESTOQUE" & vbNewLine &
                           "				ADD  CURVA_ABCQ CHAR(1) NULL " & vbNewLine &
                           vbNewLine &
                           "		END   " & vbNewLine &
                           "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine &
                           "					WHERE OBJECT_ID =   " & vbNewLine &
                           "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_ESTOQUE') AND " & vbNewLine &
                           "						  NAME = 'CURVA_ABCV') " & vbNewLine &
                           "		BEGIN   " & vbNewLine &
                           "			ALTER TABLE  TB_PRODUTO_ESTOQUE" & vbNewLine &
                           "				ADD  CURVA_ABCV CHAR(1) NULL " & vbNewLine &
                           vbNewLine &
                           "		END   " & vbNewLine &
                           "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine &
                           "					WHERE OBJECT_ID =   " & vbNewLine &
                           "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_ESTOQUE') AND " & vbNewLine &
                           "						  NAME = 'CURVA_RANKQ') " & vbNewLine &
                           "		BEGIN   " & vbNewLine &
                           "			ALTER TABLE  TB_PRODUTO_ESTOQUE" & vbNewLine &
                           "				ADD  CURVA_RANKQ VARCHAR(6) NULL " & vbNewLine &
                           vbNewLine &
                           "		END   " & vbNewLine &
                           "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine &
                           "					WHERE OBJECT_ID =   " & vbNewLine &
                           "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_ESTOQUE') AND " & vbNewLine &
                           "						  NAME = 'CURVA_RANKV') " & vbNewLine &
                           "		BEGIN   " & vbNewLine &
                           "			ALTER TABLE  TB_PRODUTO_ESTOQUE" & vbNewLine &
                           "				ADD  CURVA_RANKV VARCHAR(6) NULL " & vbNewLine &
                           vbNewLine &
                           "		END   " & vbNewLine &
                           "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine &
                           "					WHERE OBJECT_ID =   " & vbNewLine &
                           "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_ESTOQUE') AND " & vbNewLine &
                           "						  NAME = 'DTA_ESTOQUE_ZERADO') " & vbNewLine &
                           "		BEGIN   " & vbNewLine &
                           "			ALTER TABLE  TB_PRODUTO_ESTOQUE" & vbNewLine &
                           "				ADD  DTA_ESTOQUE_ZERADO DATETIME NULL " & vbNewLine &
                           vbNewLine &
                           "		END   " & vbNewLine &
                           "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine &
                           "					WHERE OBJECT_ID =   " & vbNewLine &
                           "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_ESTOQUE') AND " & vbNewLine &
                           "						  NAME = 'DTA_ULTIMA_COMPRA') " & vbNewLine &
                           "		BEGIN   " & vbNewLine &
                           "			ALTER TABLE  TB_PRODUTO_ESTOQUE" & vbNewLine &
                           "				ADD  DTA_ULTIMA_COMPRA DATETIME NULL " & vbNewLine &
                           vbNewLine &
                           "		END   " & vbNewLine &
                           "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine &
                           "					WHERE OBJECT_ID =   " & vbNewLine &
                           "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_ESTOQUE') AND " & vbNewLine &
                           "						  NAME = 'DTA_ULTIMA_ENTRADA') " & vbNewLine &
                           "		BEGIN   " & vbNewLine &
                           "			ALTER TABLE  TB_PRODUTO_ESTOQUE" & vbNewLine &
                           "				ADD  DTA_ULTIMA_ENTRADA DATETIME NULL " & vbNewLine &
                           vbNewLine &
                           "		END   " & vbNewLine)
            ' Still inside the ELSE block. TRIBUTACAO is DECIMAL(5,2), while COD_TRIBUTACAO is a
            ' one-character code. The demand quantities use DECIMAL(12, 4): up to 99999999.9999,
            ' with four fractional digits. For example, 1.23456 is rounded to 1.2346 when stored.
            ' QTA_EMPE, added at the end of this chunk, uses DECIMAL(11, 3) instead, so quantities
            ' in this table do not share one precision.
            SQL.Append("	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine &
                           "					WHERE OBJECT_ID =   " & vbNewLine &
                           "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_ESTOQUE') AND " & vbNewLine &
                           "						  NAME = 'DTA_ULTIMA_VENDA') " & vbNewLine &
                           "		BEGIN   " & vbNewLine &
                           "			ALTER TABLE  TB_PRODUTO_ESTOQUE" & vbNewLine &
                           "				ADD  DTA_ULTIMA_VENDA DATETIME NULL " & vbNewLine &
                           vbNewLine &
                           "		END   " & vbNewLine &
                           "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine &
                           "					WHERE OBJECT_ID =   " & vbNewLine &
                           "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_ESTOQUE') AND " & vbNewLine &
                           "						  NAME = 'COD_TRIBUTACAO') " & vbNewLine &
                           "		BEGIN   " & vbNewLine &
                           "			ALTER TABLE  TB_PRODUTO_ESTOQUE" & vbNewLine &
                           "				ADD  COD_TRIBUTACAO CHAR(1) NULL " & vbNewLine &
                           vbNewLine &
                           "		END   " & vbNewLine &
                           "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine &
                           "					WHERE OBJECT_ID =   " & vbNewLine &
                           "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_ESTOQUE') AND " & vbNewLine &
                           "						  NAME = 'TRIBUTACAO') " & vbNewLine &
                           "		BEGIN   " & vbNewLine &
                           "			ALTER TABLE  TB_PRODUTO_ESTOQUE" & vbNewLine &
                           "				ADD  TRIBUTACAO DECIMAL(5,2) NULL " & vbNewLine &
                           vbNewLine &
                           "		END   " & vbNewLine &
                           "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine &
                           "					WHERE OBJECT_ID =   " & vbNewLine &
                           "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_ESTOQUE') AND " & vbNewLine &
                           "						  NAME = 'FLAG_ENDERECO') " & vbNewLine &
                           "		BEGIN   " & vbNewLine &
                           "			ALTER TABLE  TB_PRODUTO_ESTOQUE" & vbNewLine &
                           "				ADD  FLAG_ENDERECO CHAR(1) NULL " & vbNewLine &
                           vbNewLine &
                           "		END   " & vbNewLine &
                           "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine &
                           "					WHERE OBJECT_ID =   " & vbNewLine &
                           "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_ESTOQUE') AND " & vbNewLine &
                           "						  NAME = 'QTA_DEMANDA_CALCULADA') " & vbNewLine &
                           "		BEGIN   " & vbNewLine &
                           "			ALTER TABLE  TB_PRODUTO_ESTOQUE" & vbNewLine &
                           "				ADD  QTA_DEMANDA_CALCULADA DECIMAL(12, 4) NULL " & vbNewLine &
                           vbNewLine &
                           "		END   " & vbNewLine &
                           "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine &
                           "					WHERE OBJECT_ID =   " & vbNewLine &
                           "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_ESTOQUE') AND " & vbNewLine &
                           "						  NAME = 'QTA_DEMANDA_INFORMADA') " & vbNewLine &
                           "		BEGIN   " & vbNewLine &
                           "			ALTER TABLE  TB_PRODUTO_ESTOQUE" & vbNewLine &
                           "				ADD  QTA_DEMANDA_INFORMADA DECIMAL(12, 4) NULL " & vbNewLine &
                           vbNewLine &
                           "		END   " & vbNewLine &
                           "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine &
                           "					WHERE OBJECT_ID =   " & vbNewLine &
                           "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_ESTOQUE') AND " & vbNewLine &
                           "						  NAME = 'QTA_EMPE') " & vbNewLine &
                           "		BEGIN   " & vbNewLine &
                           "			ALTER TABLE  TB_PRODUTO_ESTOQUE" & vbNewLine &
                           "				ADD  QTA_EMPE DECIMAL(11, 3) NULL " & vbNewLine &
                           vbNewLine &
                           "		END   " & vbNewLine)
            ' Still inside the ELSE block. QTA_FALTA and QTA_ESTOQUE are DECIMAL(11, 3), with
            ' eight integer digits and a maximum of 99999999.999. QTA_ESTOQUE_MINIMO and
            ' QTA_PENDENTE are DECIMAL(12, 4). VALOR_PMU keeps eight fractional digits in
            ' DECIMAL(18, 8), leaving ten integer digits. VALOR_IPI is DECIMAL(7, 3), so its
            ' largest value is 9999.999.
            SQL.Append("	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine &
                           "					WHERE OBJECT_ID =   " & vbNewLine &
                           "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_ESTOQUE') AND " & vbNewLine &
                           "						  NAME = 'QTA_FALTA') " & vbNewLine &
                           "		BEGIN   " & vbNewLine &
                           "			ALTER TABLE  TB_PRODUTO_ESTOQUE" & vbNewLine &
                           "				ADD  QTA_FALTA DECIMAL(11, 3) NULL " & vbNewLine &
                           vbNewLine &
                           "		END   " & vbNewLine &
                           "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine &
                           "					WHERE OBJECT_ID =   " & vbNewLine &
                           "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_ESTOQUE') AND " & vbNewLine &
                           "						  NAME = 'QTA_ESTOQUE') " & vbNewLine &
                           "		BEGIN   " & vbNewLine &
                           "			ALTER TABLE  TB_PRODUTO_ESTOQUE" & vbNewLine &
                           "				ADD  QTA_ESTOQUE DECIMAL(11, 3) NULL " & vbNewLine &
                           vbNewLine &
                           "		END   " & vbNewLine &
                           "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine &
                           "					WHERE OBJECT_ID =   " & vbNewLine &
                           "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_ESTOQUE') AND " & vbNewLine &
                           "						  NAME = 'QTA_ESTOQUE_MINIMO') " & vbNewLine &
                           "		BEGIN   " & vbNewLine &
                           "			ALTER TABLE  TB_PRODUTO_ESTOQUE" & vbNewLine &
                           "				ADD  QTA_ESTOQUE_MINIMO DECIMAL(12, 4) NULL " & vbNewLine &
                           vbNewLine &
                           "		END   " & vbNewLine &
                           "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine &
                           "					WHERE OBJECT_ID =   " & vbNewLine &
                           "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_ESTOQUE') AND " & vbNewLine &
                           "						  NAME = 'QTA_PENDENTE') " & vbNewLine &
                           "		BEGIN   " & vbNewLine &
                           "			ALTER TABLE  TB_PRODUTO_ESTOQUE" & vbNewLine &
                           "				ADD  QTA_PENDENTE DECIMAL(12, 4) NULL " & vbNewLine &
                           vbNewLine &
                           "		END   " & vbNewLine &
                           "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine &
                           "					WHERE OBJECT_ID =   " & vbNewLine &
                           "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_ESTOQUE') AND " & vbNewLine &
                           "						  NAME = 'VALOR_PMU') " & vbNewLine &
                           "		BEGIN   " & vbNewLine &
                           "			ALTER TABLE  TB_PRODUTO_ESTOQUE" & vbNewLine &
                           "				ADD  VALOR_PMU DECIMAL(18, 8) NULL " & vbNewLine &
                           vbNewLine &
                           "		END   " & vbNewLine &
                           "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine &
                           "					WHERE OBJECT_ID =   " & vbNewLine &
                           "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_ESTOQUE') AND " & vbNewLine &
                           "						  NAME = 'VALOR_IPI') " & vbNewLine &
                           "		BEGIN   " & vbNewLine &
                           "			ALTER TABLE  TB_PRODUTO_ESTOQUE" & vbNewLine &
                           "				ADD  VALOR_IPI DECIMAL(7, 3) NULL " & vbNewLine &
                           vbNewLine &
                           "		END   " & vbNewLine)
            ' Still inside the ELSE block. PER_SITUACAO and FLG_MARGEM are added without a NULL
            ' keyword, exactly as in the create block, so both paths give them the same default
            ' nullability. The blocks here are ordered FLG_MARGEM then FLAG_KIT, while the create
            ' block has the two reconciliation and exclusion flags between them. ALTER TABLE ADD
            ' always appends at the end of the table, so column positions can differ between
            ' upgraded and freshly created tables. Code reading this table should refer to columns
            ' by name.
            SQL.Append("	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine &
                           "					WHERE OBJECT_ID =   " & vbNewLine &
                           "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_ESTOQUE') AND " & vbNewLine &
                           "						  NAME = 'COD_LOTE') " & vbNewLine &
                           "		BEGIN   " & vbNewLine &
                           "			ALTER TABLE  TB_PRODUTO_ESTOQUE" & vbNewLine &
                           "				ADD  COD_LOTE VARCHAR(15) NULL " & vbNewLine &
                           vbNewLine &
                           "		END   " & vbNewLine &
                           "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine &
                           "					WHERE OBJECT_ID =   " & vbNewLine &
                           "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_ESTOQUE') AND " & vbNewLine &
                           "						  NAME = 'FLAG_ETIQUETA') " & vbNewLine &
                           "		BEGIN   " & vbNewLine &
                           "			ALTER TABLE  TB_PRODUTO_ESTOQUE" & vbNewLine &
                           "				ADD  FLAG_ETIQUETA CHAR(1) NULL " & vbNewLine &
                           vbNewLine &
                           "		END   " & vbNewLine &
                           "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine &
                           "					WHERE OBJECT_ID =   " & vbNewLine &
                           "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_ESTOQUE') AND " & vbNewLine &
                           "						  NAME = 'DTA_ALTERACAO_VALOR') " & vbNewLine &
                           "		BEGIN   " & vbNewLine &
                           "			ALTER TABLE  TB_PRODUTO_ESTOQUE" & vbNewLine &
                           "				ADD  DTA_ALTERACAO_VALOR DATETIME NULL " & vbNewLine &
                           vbNewLine &
                           "		END   " & vbNewLine &
                           "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine &
                           "					WHERE OBJECT_ID =   " & vbNewLine &
                           "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_ESTOQUE') AND " & vbNewLine &
                           "						  NAME = 'DTA_ULT_ALTERACAO') " & vbNewLine &
                           "		BEGIN   " & vbNewLine &
                           "			ALTER TABLE  TB_PRODUTO_ESTOQUE" & vbNewLine &
                           "				ADD  DTA_ULT_ALTERACAO DATETIME NULL " & vbNewLine &
                           vbNewLine &
                           "		END   " & vbNewLine &
                           "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine &
                           "					WHERE OBJECT_ID =   " & vbNewLine &
                           "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_ESTOQUE') AND " & vbNewLine &
                           "						  NAME = 'QTA_EMBALAGEM') " & vbNewLine &
                           "		BEGIN   " & vbNewLine &
                           "			ALTER TABLE  TB_PRODUTO_ESTOQUE" & vbNewLine &
                           "				ADD  QTA_EMBALAGEM DECIMAL(11, 2) NULL " & vbNewLine &
                           vbNewLine &
                           "		END   " & vbNewLine &
                           "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine &
                           "					WHERE OBJECT_ID =   " & vbNewLine &
                           "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_ESTOQUE') AND " & vbNewLine &
                           "						  NAME = 'PER_MARGEM') " & vbNewLine &
                           "		BEGIN   " & vbNewLine &
                           "			ALTER TABLE  TB_PRODUTO_ESTOQUE" & vbNewLine &
                           "				ADD  PER_MARGEM DECIMAL(8, 4) NULL " & vbNewLine &
                           vbNewLine &
                           "		END   " & vbNewLine &
                           "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine &
                           "					WHERE OBJECT_ID =   " & vbNewLine &
                           "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_ESTOQUE') AND " & vbNewLine &
                           "						  NAME = 'PER_CONVERSOR') " & vbNewLine &
                           "		BEGIN   " & vbNewLine &
                           "			ALTER TABLE  TB_PRODUTO_ESTOQUE" & vbNewLine &
                           "				ADD  PER_CONVERSOR DECIMAL(6, 2) NULL " & vbNewLine &
                           vbNewLine &
                           "		END   " & vbNewLine &
                           "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine &
                           "					WHERE OBJECT_ID =   " & vbNewLine &
                           "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_ESTOQUE') AND " & vbNewLine &
                           "						  NAME = 'STATUS_PRODUTO') " & vbNewLine &
                           "		BEGIN   " & vbNewLine &
                           "			ALTER TABLE  TB_PRODUTO_ESTOQUE" & vbNewLine &
                           "				ADD  STATUS_PRODUTO CHAR(1) NULL " & vbNewLine &
                           vbNewLine &
                           "		END   " & vbNewLine &
                           "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine &
                           "					WHERE OBJECT_ID =   " & vbNewLine &
                           "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_ESTOQUE') AND " & vbNewLine &
                           "						  NAME = 'FLAG_CONTROLE') " & vbNewLine &
                           "		BEGIN   " & vbNewLine &
                           "			ALTER TABLE  TB_PRODUTO_ESTOQUE" & vbNewLine &
                           "				ADD  FLAG_CONTROLE CHAR(1) NULL " & vbNewLine &
                           " " & vbNewLine &
                           "		END   " & vbNewLine &
                           "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine &
                           "					WHERE OBJECT_ID =   " & vbNewLine &
                           "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_ESTOQUE') AND " & vbNewLine &
                           "						  NAME = 'PER_SITUACAO') " & vbNewLine &
                           "		BEGIN   " & vbNewLine &
                           "			ALTER TABLE  TB_PRODUTO_ESTOQUE" & vbNewLine &
                           "				ADD  PER_SITUACAO DECIMAL(6,3) " & vbNewLine &
                           vbNewLine &
                           "		END   " & vbNewLine &
                           vbNewLine &
                           "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine &
                           "					WHERE OBJECT_ID =   " & vbNewLine &
                           "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_ESTOQUE') AND " & vbNewLine &
                           "						  NAME = 'FLG_MARGEM') " & vbNewLine &
                           "		BEGIN   " & vbNewLine &
                           "			ALTER TABLE  TB_PRODUTO_ESTOQUE" & vbNewLine &
                           "				ADD FLG_MARGEM VARCHAR(2) " & vbNewLine &
                           vbNewLine &
                           "		END   " & vbNewLine &
                           "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine &
                           "					WHERE OBJECT_ID =   " & vbNewLine &
                           "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_ESTOQUE') AND " & vbNewLine &
                           "						  NAME = 'FLAG_KIT') " & vbNewLine &
                           "		BEGIN   " & vbNewLine &
                           "			ALTER TABLE  TB_PRODUTO_ESTOQUE" & vbNewLine &
                           "				ADD  FLAG_KIT CHAR(1) NULL " & vbNewLine &
                           " " & vbNewLine &
                           "		END   " & vbNewLine)
            ' Last chunk of the ELSE branch. The QTD_CONCILIACAO test is written differently but
            ' checks the same thing: a sys.columns row with that name for this table's object_id.
            ' The final " END " closes the ELSE BEGIN opened two chunks earlier. Removing or
            ' moving it leaves the statement unbalanced and the whole batch fails to parse. New
            ' columns belong before that END, and also in the create block.
            SQL.Append("	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine &
                           "					WHERE OBJECT_ID =   " & vbNewLine &
                           "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_ESTOQUE') AND " & vbNewLine &
                           "						  NAME = 'FLG_CONCILIACAO') " & vbNewLine &
                           "		BEGIN   " & vbNewLine &
                           "			ALTER TABLE  TB_PRODUTO_ESTOQUE" & vbNewLine &
                           "				ADD FLG_CONCILIACAO VARCHAR(2) " & vbNewLine &
                           vbNewLine &
                           "     END " & vbNewLine &
                           "	   IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine &
                           "					WHERE OBJECT_ID =   " & vbNewLine &
                           "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_ESTOQUE') AND " & vbNewLine &
                           "						  NAME = 'FLG_EXCLUSAO') " & vbNewLine &
                           "		BEGIN   " & vbNewLine &
                           "			ALTER TABLE  TB_PRODUTO_ESTOQUE" & vbNewLine &
                           "				ADD FLG_EXCLUSAO VARCHAR(2) " & vbNewLine &
                           vbNewLine &
                           "		END   " & vbNewLine &
                           "    IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'QTD_CONCILIACAO' AND " & vbNewLine &
                           "    				OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_ESTOQUE')) " & vbNewLine &
                           "    BEGIN " & vbNewLine &
                           " 	   	ALTER TABLE TB_PRODUTO_ESTOQUE " & vbNewLine &
                           " 		   	ADD QTD_CONCILIACAO DECIMAL(12,4) " & vbNewLine &
                           "    END " & vbNewLine &
                           "	   IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine &
                           "					WHERE OBJECT_ID =   " & vbNewLine &
                           "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_ESTOQUE') AND " & vbNewLine &
                           "						  NAME = 'FLAG_CODIGO') " & vbNewLine &
                           "		BEGIN   " & vbNewLine &
                           "			ALTER TABLE  TB_PRODUTO_ESTOQUE" & vbNewLine &
                           "				ADD FLAG_CODIGO CHAR(1) NULL " & vbNewLine &
                           "		END   " & vbNewLine &
                           "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine &
                           "					WHERE OBJECT_ID =   " & vbNewLine &
                           "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_ESTOQUE') AND " & vbNewLine &
                           "						  NAME = 'DTA_ALTERACAO_VENDA') " & vbNewLine &
                           "		BEGIN   " & vbNewLine &
                           "			ALTER TABLE  TB_PRODUTO_ESTOQUE" & vbNewLine &
                           "				ADD  DTA_ALTERACAO_VENDA DATETIME NULL " & vbNewLine &
                           "    END " & vbNewLine &
                           "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine &
                           "					WHERE OBJECT_ID =   " & vbNewLine &
                           "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_ESTOQUE') AND " & vbNewLine &
                           "						  NAME = 'VALOR_VENDA_ANTERIOR') " & vbNewLine &
                           "		BEGIN   " & vbNewLine &
                           "			ALTER TABLE  TB_PRODUTO_ESTOQUE" & vbNewLine &
                           "				ADD  VALOR_VENDA_ANTERIOR DECIMAL(12, 3) NULL " & vbNewLine &
                           "		END   " & vbNewLine &
                           "	   IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine &
                           "					WHERE OBJECT_ID =   " & vbNewLine &
                           "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_ESTOQUE') AND " & vbNewLine &
                           "						  NAME = 'FLAG_FIDELIDADE') " & vbNewLine &
                           "		BEGIN   " & vbNewLine &
                           "			ALTER TABLE  TB_PRODUTO_ESTOQUE" & vbNewLine &
                           "				ADD FLAG_FIDELIDADE VARCHAR(2) " & vbNewLine &
                           "		END   " & vbNewLine &
                           "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine &
                           "					WHERE OBJECT_ID =   " & vbNewLine &
                           "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_ESTOQUE') AND " & vbNewLine &
                           "						  NAME = 'VALOR_SUBSTITUICAO_RETIDA') " & vbNewLine &
                           "		BEGIN   " & vbNewLine &
                           "			ALTER TABLE  TB_PRODUTO_ESTOQUE" & vbNewLine &
                           "				ADD VALOR_SUBSTITUICAO_RETIDA  DECIMAL(12, 3) NULL " & vbNewLine &
                           vbNewLine &
                           "		END   " & vbNewLine &
                           "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine &
                           "					WHERE OBJECT_ID =   " & vbNewLine &
                           "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_ESTOQUE') AND " & vbNewLine &
                           "						  NAME = 'VALOR_ICMS_RETIDA') " & vbNewLine &
                           "		BEGIN   " & vbNewLine &
                           "			ALTER TABLE  TB_PRODUTO_ESTOQUE" & vbNewLine &
                           "				ADD VALOR_ICMS_RETIDA  DECIMAL(12, 3) NULL " & vbNewLine &
                           vbNewLine &
                           "		END   " & vbNewLine &
                           "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine &
                           "					WHERE OBJECT_ID =   " & vbNewLine &
                           "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_ESTOQUE') AND " & vbNewLine &
                           "						  NAME = 'VALOR_ICMS_SUBSTITUTO') " & vbNewLine &
                           "		BEGIN   " & vbNewLine &
                           "			ALTER TABLE  TB_PRODUTO_ESTOQUE" & vbNewLine &
                           "				ADD  VALOR_ICMS_SUBSTITUTO DECIMAL(12, 3) NULL " & vbNewLine &
                           vbNewLine &
                           "		END   " & vbNewLine &
                           vbNewLine &
                           " END " & vbNewLine)
            ' Sits after the whole IF/ELSE, so it runs both for a table just created and for one
            ' that already existed. The test matches the constraint name in sys.objects only. The
            ' key orders rows by COD_LOJA first, then COD_PRODUTO. SQL Server makes a primary key
            ' clustered by default when the table has no clustered index yet. If existing rows
            ' contain a duplicate store and product pair, or a NULL in either column, ADD
            ' CONSTRAINT fails with an error and no key is created.
            SQL.Append(" IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_PRODUTO_ESTOQUE_PK') " & vbNewLine &
                           " BEGIN " & vbNewLine &
                           "    ALTER TABLE TB_PRODUTO_ESTOQUE " & vbNewLine &
                           "	      ADD CONSTRAINT TB_PRODUTO_ESTOQUE_PK PRIMARY KEY (COD_LOJA, COD_PRODUTO)" & vbNewLine &
                           " END " & vbNewLine)

            ' Returns the complete script. The line breaks and tabs are only layout for anyone
            ' reading the generated text. T-SQL treats them as ordinary whitespace, so they do not
            ' change what the script does.
            Return SQL.ToString
        Catch
            ' Any failure while building yields an empty string, and no exception reaches the
            ' caller. A caller that needs to know whether a script was produced has to test for
            ' the empty value itself before sending anything to the database.
            Return String.Empty
        End Try

    End Function

#End Region

#End Region

#End Region

End Class
