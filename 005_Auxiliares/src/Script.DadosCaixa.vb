' Builds the SQL Server script that creates or upgrades the table TB_DADOS_CAIXA, held as one
' string. The script is written to be run many times: it first creates the whole table when it is
' missing, or otherwise adds each missing column one at a time. A second part then adds the
' composite primary key when no object with that key's name exists yet. Nothing is run against a
' database here. The shared function only puts the text together and returns it, and whatever code
' holds the connection runs it.
Partial Public Class Script

#Region "Comércio"

    ''' <summary>
    ''' Returns T-SQL text in two parts joined in a fixed order: first the table or column part,
    ''' then the primary key part. The key part has to come second, because its ALTER TABLE needs
    ''' the table and the columns COD_LOJA, COD_USUARIO_SISTEMA and DTA_ABERTURA to exist already.
    ''' The vbTab and vbCrLf pieces, and the tab characters inside the literals, only lay out the
    ''' text for anyone who reads it; SQL Server ignores that whitespace. Because each part ends
    ''' with vbCrLf, the result can be joined to other scripts without two statements running
    ''' together on one line.
    ''' </summary>
    Private Shared Function Dados_Caixa() As String
        ' Collects the script. The first assignment sets the table or column block, and the later
        ' &= appends the key block to it, so the two statements must keep this order.
        Dim Str As String

        ' When sys.tables has no TB_DADOS_CAIXA, the BEGIN branch creates it with every column in
        ' a single CREATE TABLE. Otherwise the ELSE branch checks sys.columns for each column name
        ' under that table's object id and runs ALTER TABLE ADD only for the names it does not
        ' find. A new column therefore has to be added in both places, in the CREATE list and as
        ' its own IF NOT EXISTS block, or new and upgraded databases will end up with different
        ' shapes. ADD always puts a column at the end of the table. This means that on an upgraded
        ' database the column order can differ from the CREATE order; for example,
        ' FLG_DIGITA_QUANTIDADE is checked after VLR_SALDO here. In DECIMAL(16,4), 16 − 4 = 12
        ' digits sit before the point, so the largest value is 999999999999.9999. In DECIMAL(5,2),
        ' 5 − 2 = 3 digits sit before the point, so PER_DESCONTO_MAXIMO can hold at most 999.99.
        Str = " IF NOT EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_DADOS_CAIXA') " & vbCrLf &
              " BEGIN " & vbCrLf &
              " 	" & vbTab & "CREATE TABLE TB_DADOS_CAIXA( " & vbCrLf &
              " 	" & vbTab & vbTab & "COD_LOJA VARCHAR(10) NOT NULL, " & vbCrLf &
              " 	" & vbTab & vbTab & "COD_USUARIO_SISTEMA VARCHAR(5) NOT NULL, " & vbCrLf &
              " 	" & vbTab & vbTab & "COD_TERMINAL VARCHAR(3), " & vbCrLf &
              " 	" & vbTab & vbTab & "DTA_ABERTURA DATETIME NOT NULL, " & vbCrLf &
              " 	" & vbTab & vbTab & "DTA_FECHAMENTO DATETIME, " & vbCrLf &
              " 	" & vbTab & vbTab & "DSC_MAQ VARCHAR(50), " & vbCrLf &
              " 	" & vbTab & vbTab & "FLG_DESCONTO VARCHAR(2), " & vbCrLf &
              " 	" & vbTab & vbTab & "FLG_DINHEIRO VARCHAR(2), " & vbCrLf &
              " 	" & vbTab & vbTab & "FLG_CHEQUE VARCHAR(2), " & vbCrLf &
              " 	" & vbTab & vbTab & "FLG_CHEQUE_ON VARCHAR(2), " & vbCrLf &
              " 	" & vbTab & vbTab & "FLG_CARTAO VARCHAR(2), " & vbCrLf &
              " 	" & vbTab & vbTab & "FLG_CARTAO_ON VARCHAR(2), " & vbCrLf &
              " 	" & vbTab & vbTab & "FLG_CONTA_CORRENTE VARCHAR(2), " & vbCrLf &
              " 	" & vbTab & vbTab & "FLG_OUTROS VARCHAR(2), " & vbCrLf &
              " 	" & vbTab & vbTab & "FLG_PIX VARCHAR(2), " & vbCrLf &
              " 	" & vbTab & vbTab & "FLG_ALTERA_VENDEDOR VARCHAR(2), " & vbCrLf &
              " 	" & vbTab & vbTab & "FLG_DIGITA_QUANTIDADE VARCHAR(2), " & vbCrLf &
              " 	" & vbTab & vbTab & "FLG_IMPRIME VARCHAR(2), " & vbCrLf &
              " 	" & vbTab & vbTab & "PER_DESCONTO_MAXIMO DECIMAL(5,2), " & vbCrLf &
              " 	" & vbTab & vbTab & "STS_CAIXA VARCHAR(2), " & vbCrLf &
              " 	" & vbTab & vbTab & "VLR_SALDO DECIMAL(16,4), " & vbCrLf &
              " 	" & vbTab & vbTab & "VLR_LIMITE_SANGRIA DECIMAL(16,4), " & vbCrLf &
              " 	" & vbTab & vbTab & "VLR_DINHEIRO_VENDAS DECIMAL(16,4), " & vbCrLf &
              " 	" & vbTab & vbTab & "VLR_DINHEIRO_ENTRADA DECIMAL(16,4), " & vbCrLf &
              " 	" & vbTab & vbTab & "VLR_DINHEIRO_SAIDA DECIMAL(16,4), " & vbCrLf &
              " 	" & vbTab & vbTab & "VLR_DINHEIRO_DEVOLUCAO DECIMAL(16,4), " & vbCrLf &
              " 	" & vbTab & vbTab & "VLR_CHEQUE_VENDAS DECIMAL(16,4), " & vbCrLf &
              " 	" & vbTab & vbTab & "VLR_CHEQUE_ENTRADA DECIMAL(16,4), " & vbCrLf &
              " 	" & vbTab & vbTab & "VLR_CHEQUE_SAIDA DECIMAL(16,4), " & vbCrLf &
              " 	" & vbTab & vbTab & "VLR_CHEQUE_DEVOLUCAO DECIMAL(16,4), " & vbCrLf &
              " 	" & vbTab & vbTab & "VLR_CHEQUEON_VENDAS DECIMAL(16,4), " & vbCrLf &
              " 	" & vbTab & vbTab & "VLR_CHEQUEON_ENTRADA DECIMAL(16,4), " & vbCrLf &
              " 	" & vbTab & vbTab & "VLR_CHEQUEON_SAIDA DECIMAL(16,4), " & vbCrLf &
              " 	" & vbTab & vbTab & "VLR_CHEQUEON_DEVOLUCAO DECIMAL(16,4), " & vbCrLf &
              " 	" & vbTab & vbTab & "VLR_CARTAO_VENDAS DECIMAL(16,4), " & vbCrLf &
              " 	" & vbTab & vbTab & "VLR_CARTAO_ENTRADA DECIMAL(16,4), " & vbCrLf &
              " 	" & vbTab & vbTab & "VLR_CARTAO_SAIDA DECIMAL(16,4), " & vbCrLf &
              " 	" & vbTab & vbTab & "VLR_CARTAO_DEVOLUCAO DECIMAL(16,4), " & vbCrLf &
              " 	" & vbTab & vbTab & "VLR_CARTAOON_VENDAS DECIMAL(16,4), " & vbCrLf &
              " 	" & vbTab & vbTab & "VLR_CARTAOON_ENTRADA DECIMAL(16,4), " & vbCrLf &
              " 	" & vbTab & vbTab & "VLR_CARTAOON_SAIDA DECIMAL(16,4), " & vbCrLf &
              " 	" & vbTab & vbTab & "VLR_CARTAOON_DEVOLUCAO DECIMAL(16,4), " & vbCrLf &
              " 	" & vbTab & vbTab & "VLR_CONVENIO_VENDAS DECIMAL(16,4), " & vbCrLf &
              " 	" & vbTab & vbTab & "VLR_CONVENIO_ENTRADA DECIMAL(16,4), " & vbCrLf &
              " 	" & vbTab & vbTab & "VLR_CONVENIO_SAIDA DECIMAL(16,4), " & vbCrLf &
              " 	" & vbTab & vbTab & "VLR_CONVENIO_DEVOLUCAO DECIMAL(16,4), " & vbCrLf &
              " 	" & vbTab & vbTab & "VLR_CORRENTE_VENDAS DECIMAL(16,4), " & vbCrLf &
              " 	" & vbTab & vbTab & "VLR_CORRENTE_ENTRADA DECIMAL(16,4), " & vbCrLf &
              " 	" & vbTab & vbTab & "VLR_CORRENTE_SAIDA DECIMAL(16,4), " & vbCrLf &
              " 	" & vbTab & vbTab & "VLR_CORRENTE_DEVOLUCAO DECIMAL(16,4), " & vbCrLf &
              " 	" & vbTab & vbTab & "VLR_CLIENTE_VENDAS DECIMAL(16,4), " & vbCrLf &
              " 	" & vbTab & vbTab & "VLR_CLIENTE_ENTRADA DECIMAL(16,4), " & vbCrLf &
              " 	" & vbTab & vbTab & "VLR_CLIENTE_SAIDA DECIMAL(16,4), " & vbCrLf &
              " 	" & vbTab & vbTab & "VLR_CLIENTE_DEVOLUCAO DECIMAL(16,4), " & vbCrLf &
              " 	" & vbTab & vbTab & "VLR_OUTROS_VENDAS DECIMAL(16,4), " & vbCrLf &
              " 	" & vbTab & vbTab & "VLR_OUTROS_ENTRADA DECIMAL(16,4), " & vbCrLf &
              " 	" & vbTab & vbTab & "VLR_OUTROS_SAIDA DECIMAL(16,4), " & vbCrLf &
              " 	" & vbTab & vbTab & "VLR_OUTROS_DEVOLUCAO DECIMAL(16,4), " & vbCrLf &
              " 	" & vbTab & vbTab & "VLR_PIX_VENDAS DECIMAL(16,4), " & vbCrLf &
              " 	" & vbTab & vbTab & "VLR_PIX_ENTRADA DECIMAL(16,4), " & vbCrLf &
              " 	" & vbTab & vbTab & "VLR_PIX_SAIDA DECIMAL(16,4), " & vbCrLf &
              " 	" & vbTab & vbTab & "VLR_PIX_DEVOLUCAO DECIMAL(16,4), " & vbCrLf &
              "        DSC_HANDLE VARCHAR(50), " & vbCrLf &
              " 	" & vbTab & vbTab & "DTA_ULT_ALTERACAO DATETIME) " & vbCrLf &
              " END " & vbCrLf &
              " ELSE " & vbCrLf &
              " BEGIN " & vbCrLf &
              " 	" & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_LOJA' AND " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_CAIXA')) " & vbCrLf &
              " 	" & vbTab & "BEGIN " & vbCrLf &
              " 	" & vbTab & vbTab & "ALTER TABLE TB_DADOS_CAIXA " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & "ADD COD_LOJA VARCHAR(10) NOT NULL " & vbCrLf &
              " 	" & vbTab & "END " & vbCrLf &
              " 	" & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_USUARIO_SISTEMA' AND " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_CAIXA')) " & vbCrLf &
              " 	" & vbTab & "BEGIN " & vbCrLf &
              " 	" & vbTab & vbTab & "ALTER TABLE TB_DADOS_CAIXA " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & "ADD COD_USUARIO_SISTEMA VARCHAR(5) NOT NULL " & vbCrLf &
              " 	" & vbTab & "END " & vbCrLf &
              " 	" & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_TERMINAL' AND " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_CAIXA')) " & vbCrLf &
              " 	" & vbTab & "BEGIN " & vbCrLf &
              " 	" & vbTab & vbTab & "ALTER TABLE TB_DADOS_CAIXA " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & "ADD COD_TERMINAL VARCHAR(3) " & vbCrLf &
              " 	" & vbTab & "END " & vbCrLf &
              " 	" & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DTA_ABERTURA' AND " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_CAIXA')) " & vbCrLf &
              " 	" & vbTab & "BEGIN " & vbCrLf &
              " 	" & vbTab & vbTab & "ALTER TABLE TB_DADOS_CAIXA " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & "ADD DTA_ABERTURA DATETIME NOT NULL" & vbCrLf &
              " 	" & vbTab & "END " & vbCrLf &
              " 	" & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DTA_FECHAMENTO' AND " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_CAIXA')) " & vbCrLf &
              " 	" & vbTab & "BEGIN " & vbCrLf &
              " 	" & vbTab & vbTab & "ALTER TABLE TB_DADOS_CAIXA " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & "ADD DTA_FECHAMENTO DATETIME " & vbCrLf &
              " 	" & vbTab & "END " & vbCrLf &
              " 	" & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DSC_MAQ' AND " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_CAIXA')) " & vbCrLf &
              " 	" & vbTab & "BEGIN " & vbCrLf &
              " 	" & vbTab & vbTab & "ALTER TABLE TB_DADOS_CAIXA " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & "ADD DSC_MAQ VARCHAR(50) " & vbCrLf &
              " 	" & vbTab & "END " & vbCrLf &
              " 	" & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'FLG_DESCONTO' AND " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_CAIXA')) " & vbCrLf &
              " 	" & vbTab & "BEGIN " & vbCrLf &
              " 	" & vbTab & vbTab & "ALTER TABLE TB_DADOS_CAIXA " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & "ADD FLG_DESCONTO VARCHAR(2) " & vbCrLf &
              " 	" & vbTab & "END " & vbCrLf &
              " 	" & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'FLG_DINHEIRO' AND " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_CAIXA')) " & vbCrLf &
              " 	" & vbTab & "BEGIN " & vbCrLf &
              " 	" & vbTab & vbTab & "ALTER TABLE TB_DADOS_CAIXA " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & "ADD FLG_DINHEIRO VARCHAR(2) " & vbCrLf &
              " 	" & vbTab & "END " & vbCrLf &
              " 	" & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'FLG_CHEQUE' AND " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_CAIXA')) " & vbCrLf &
              " 	" & vbTab & "BEGIN " & vbCrLf &
              " 	" & vbTab & vbTab & "ALTER TABLE TB_DADOS_CAIXA " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & "ADD FLG_CHEQUE VARCHAR(2) " & vbCrLf &
              " 	" & vbTab & "END " & vbCrLf &
              " 	" & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'FLG_CHEQUE_ON' AND " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_CAIXA')) " & vbCrLf &
              " 	" & vbTab & "BEGIN " & vbCrLf &
              " 	" & vbTab & vbTab & "ALTER TABLE TB_DADOS_CAIXA " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & "ADD FLG_CHEQUE_ON VARCHAR(2) " & vbCrLf &
              " 	" & vbTab & "END " & vbCrLf &
              " 	" & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'FLG_CARTAO' AND " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_CAIXA')) " & vbCrLf &
              " 	" & vbTab & "BEGIN " & vbCrLf &
              " 	" & vbTab & vbTab & "ALTER TABLE TB_DADOS_CAIXA " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & "ADD FLG_CARTAO VARCHAR(2) " & vbCrLf &
              " 	" & vbTab & "END " & vbCrLf &
              " 	" & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'FLG_CARTAO_ON' AND " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_CAIXA')) " & vbCrLf &
              " 	" & vbTab & "BEGIN " & vbCrLf &
              " 	" & vbTab & vbTab & "ALTER TABLE TB_DADOS_CAIXA " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & "ADD FLG_CARTAO_ON VARCHAR(2) " & vbCrLf &
              " 	" & vbTab & "END " & vbCrLf &
              " 	" & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'FLG_CONTA_CORRENTE' AND " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_CAIXA')) " & vbCrLf &
              " 	" & vbTab & "BEGIN " & vbCrLf &
              " 	" & vbTab & vbTab & "ALTER TABLE TB_DADOS_CAIXA " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & "ADD FLG_CONTA_CORRENTE VARCHAR(2) " & vbCrLf &
              " 	" & vbTab & "END " & vbCrLf &
              " 	" & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'FLG_OUTROS' AND " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_CAIXA')) " & vbCrLf &
              " 	" & vbTab & "BEGIN " & vbCrLf &
              " 	" & vbTab & vbTab & "ALTER TABLE TB_DADOS_CAIXA " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & "ADD FLG_OUTROS VARCHAR(2) " & vbCrLf &
              " 	" & vbTab & "END " & vbCrLf &
              " 	" & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'FLG_PIX' AND " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_CAIXA')) " & vbCrLf &
              " 	" & vbTab & "BEGIN " & vbCrLf &
              " 	" & vbTab & vbTab & "ALTER TABLE TB_DADOS_CAIXA " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & "ADD FLG_PIX VARCHAR(2) " & vbCrLf &
              " 	" & vbTab & "END " & vbCrLf &
              " 	" & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'FLG_ALTERA_VENDEDOR' AND " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_CAIXA')) " & vbCrLf &
              " 	" & vbTab & "BEGIN " & vbCrLf &
              " 	" & vbTab & vbTab & "ALTER TABLE TB_DADOS_CAIXA " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & "ADD FLG_ALTERA_VENDEDOR VARCHAR(2) " & vbCrLf &
              " 	" & vbTab & "END " & vbCrLf &
              " 	" & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'FLG_IMPRIME' AND " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_CAIXA')) " & vbCrLf &
              " 	" & vbTab & "BEGIN " & vbCrLf &
              " 	" & vbTab & vbTab & "ALTER TABLE TB_DADOS_CAIXA " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & "ADD FLG_IMPRIME VARCHAR(2) " & vbCrLf &
              " 	" & vbTab & "END " & vbCrLf &
              " 	" & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'PER_DESCONTO_MAXIMO' AND " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_CAIXA')) " & vbCrLf &
              " 	" & vbTab & "BEGIN " & vbCrLf &
              " 	" & vbTab & vbTab & "ALTER TABLE TB_DADOS_CAIXA " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & "ADD PER_DESCONTO_MAXIMO DECIMAL(5,2) " & vbCrLf &
              " 	" & vbTab & "END " & vbCrLf &
              " 	" & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'STS_CAIXA' AND " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_CAIXA')) " & vbCrLf &
              " 	" & vbTab & "BEGIN " & vbCrLf &
              " 	" & vbTab & vbTab & "ALTER TABLE TB_DADOS_CAIXA " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & "ADD STS_CAIXA VARCHAR(2) " & vbCrLf &
              " 	" & vbTab & "END " & vbCrLf &
              " 	" & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'VLR_SALDO' AND " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_CAIXA')) " & vbCrLf &
              " 	" & vbTab & "BEGIN " & vbCrLf &
              " 	" & vbTab & vbTab & "ALTER TABLE TB_DADOS_CAIXA " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & "ADD VLR_SALDO DECIMAL(16,4) " & vbCrLf &
              " 	" & vbTab & "END " & vbCrLf &
              " 	" & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'FLG_DIGITA_QUANTIDADE' AND " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_CAIXA')) " & vbCrLf &
              " 	" & vbTab & "BEGIN " & vbCrLf &
              " 	" & vbTab & vbTab & "ALTER TABLE TB_DADOS_CAIXA " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & "ADD FLG_DIGITA_QUANTIDADE VARCHAR(2) " & vbCrLf &
              " 	" & vbTab & "END " & vbCrLf &
              " 	" & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'VLR_LIMITE_SANGRIA' AND " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_CAIXA')) " & vbCrLf &
              " 	" & vbTab & "BEGIN " & vbCrLf &
              " 	" & vbTab & vbTab & "ALTER TABLE TB_DADOS_CAIXA " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & "ADD VLR_LIMITE_SANGRIA DECIMAL(16,4) " & vbCrLf &
              " 	" & vbTab & "END " & vbCrLf &
              " 	" & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'VLR_DINHEIRO_VENDAS' AND " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_CAIXA')) " & vbCrLf &
              " 	" & vbTab & "BEGIN " & vbCrLf &
              " 	" & vbTab & vbTab & "ALTER TABLE TB_DADOS_CAIXA " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & "ADD VLR_DINHEIRO_VENDAS DECIMAL(16,4) " & vbCrLf &
              " 	" & vbTab & "END " & vbCrLf &
              " 	" & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'VLR_DINHEIRO_ENTRADA' AND " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_CAIXA')) " & vbCrLf &
              " 	" & vbTab & "BEGIN " & vbCrLf &
              " 	" & vbTab & vbTab & "ALTER TABLE TB_DADOS_CAIXA " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & "ADD VLR_DINHEIRO_ENTRADA DECIMAL(16,4) " & vbCrLf &
              " 	" & vbTab & "END " & vbCrLf &
              " 	" & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'VLR_DINHEIRO_SAIDA' AND " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_CAIXA')) " & vbCrLf &
              " 	" & vbTab & "BEGIN " & vbCrLf &
              " 	" & vbTab & vbTab & "ALTER TABLE TB_DADOS_CAIXA " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & "ADD VLR_DINHEIRO_SAIDA DECIMAL(16,4) " & vbCrLf &
              " 	" & vbTab & "END " & vbCrLf &
              " 	" & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'VLR_DINHEIRO_DEVOLUCAO' AND " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_CAIXA')) " & vbCrLf &
              " 	" & vbTab & "BEGIN " & vbCrLf &
              " 	" & vbTab & vbTab & "ALTER TABLE TB_DADOS_CAIXA " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & "ADD VLR_DINHEIRO_DEVOLUCAO DECIMAL(16,4) " & vbCrLf &
              " 	" & vbTab & "END " & vbCrLf &
              " 	" & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'VLR_CHEQUE_VENDAS' AND " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_CAIXA')) " & vbCrLf &
              " 	" & vbTab & "BEGIN " & vbCrLf &
              " 	" & vbTab & vbTab & "ALTER TABLE TB_DADOS_CAIXA " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & "ADD VLR_CHEQUE_VENDAS DECIMAL(16,4) " & vbCrLf &
              " 	" & vbTab & "END " & vbCrLf &
              " 	" & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'VLR_CHEQUE_ENTRADA' AND " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_CAIXA')) " & vbCrLf &
              " 	" & vbTab & "BEGIN " & vbCrLf &
              " 	" & vbTab & vbTab & "ALTER TABLE TB_DADOS_CAIXA " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & "ADD VLR_CHEQUE_ENTRADA DECIMAL(16,4) " & vbCrLf &
              " 	" & vbTab & "END " & vbCrLf &
              " 	" & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'VLR_CHEQUE_SAIDA' AND " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_CAIXA')) " & vbCrLf &
              " 	" & vbTab & "BEGIN " & vbCrLf &
              " 	" & vbTab & vbTab & "ALTER TABLE TB_DADOS_CAIXA " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & "ADD VLR_CHEQUE_SAIDA DECIMAL(16,4) " & vbCrLf &
              " 	" & vbTab & "END " & vbCrLf &
              " 	" & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'VLR_CHEQUE_DEVOLUCAO' AND " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_CAIXA')) " & vbCrLf &
              " 	" & vbTab & "BEGIN " & vbCrLf &
              " 	" & vbTab & vbTab & "ALTER TABLE TB_DADOS_CAIXA " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & "ADD VLR_CHEQUE_DEVOLUCAO DECIMAL(16,4) " & vbCrLf &
              " 	" & vbTab & "END " & vbCrLf &
              " 	" & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'VLR_CHEQUEON_VENDAS' AND " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_CAIXA')) " & vbCrLf &
              " 	" & vbTab & "BEGIN " & vbCrLf &
              " 	" & vbTab & vbTab & "ALTER TABLE TB_DADOS_CAIXA " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & "ADD VLR_CHEQUEON_VENDAS DECIMAL(16,4) " & vbCrLf &
              " 	" & vbTab & "END " & vbCrLf &
              " 	" & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'VLR_CHEQUEON_ENTRADA' AND " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_CAIXA')) " & vbCrLf &
              " 	" & vbTab & "BEGIN " & vbCrLf &
              " 	" & vbTab & vbTab & "ALTER TABLE TB_DADOS_CAIXA " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & "ADD VLR_CHEQUEON_ENTRADA DECIMAL(16,4) " & vbCrLf &
              " 	" & vbTab & "END " & vbCrLf &
              " 	" & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'VLR_CHEQUEON_SAIDA' AND " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_CAIXA')) " & vbCrLf &
              " 	" & vbTab & "BEGIN " & vbCrLf &
              " 	" & vbTab & vbTab & "ALTER TABLE TB_DADOS_CAIXA " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & "ADD VLR_CHEQUEON_SAIDA DECIMAL(16,4) " & vbCrLf &
              " 	" & vbTab & "END " & vbCrLf &
              " 	" & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'VLR_CHEQUEON_DEVOLUCAO' AND " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_CAIXA')) " & vbCrLf &
              " 	" & vbTab & "BEGIN " & vbCrLf &
              " 	" & vbTab & vbTab & "ALTER TABLE TB_DADOS_CAIXA " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & "ADD VLR_CHEQUEON_DEVOLUCAO DECIMAL(16,4) " & vbCrLf &
              " 	" & vbTab & "END " & vbCrLf &
              " 	" & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'VLR_CARTAO_VENDAS' AND " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_CAIXA')) " & vbCrLf &
              " 	" & vbTab & "BEGIN " & vbCrLf &
              " 	" & vbTab & vbTab & "ALTER TABLE TB_DADOS_CAIXA " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & "ADD VLR_CARTAO_VENDAS DECIMAL(16,4) " & vbCrLf &
              " 	" & vbTab & "END " & vbCrLf &
              " 	" & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'VLR_CARTAO_ENTRADA' AND " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_CAIXA')) " & vbCrLf &
              " 	" & vbTab & "BEGIN " & vbCrLf &
              " 	" & vbTab & vbTab & "ALTER TABLE TB_DADOS_CAIXA " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & "ADD VLR_CARTAO_ENTRADA DECIMAL(16,4) " & vbCrLf &
              " 	" & vbTab & "END " & vbCrLf &
              " 	" & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'VLR_CARTAO_SAIDA' AND " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_CAIXA')) " & vbCrLf &
              " 	" & vbTab & "BEGIN " & vbCrLf &
              " 	" & vbTab & vbTab & "ALTER TABLE TB_DADOS_CAIXA " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & "ADD VLR_CARTAO_SAIDA DECIMAL(16,4) " & vbCrLf &
              " 	" & vbTab & "END " & vbCrLf &
              " 	" & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'VLR_CARTAO_DEVOLUCAO' AND " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_CAIXA')) " & vbCrLf &
              " 	" & vbTab & "BEGIN " & vbCrLf &
              " 	" & vbTab & vbTab & "ALTER TABLE TB_DADOS_CAIXA " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & "ADD VLR_CARTAO_DEVOLUCAO DECIMAL(16,4) " & vbCrLf &
              " 	" & vbTab & "END " & vbCrLf &
              " 	" & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'VLR_CARTAOON_VENDAS' AND " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_CAIXA')) " & vbCrLf &
              " 	" & vbTab & "BEGIN " & vbCrLf &
              " 	" & vbTab & vbTab & "ALTER TABLE TB_DADOS_CAIXA " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & "ADD VLR_CARTAOON_VENDAS DECIMAL(16,4) " & vbCrLf &
              " 	" & vbTab & "END " & vbCrLf &
              " 	" & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'VLR_CARTAOON_ENTRADA' AND " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_CAIXA')) " & vbCrLf &
              " 	" & vbTab & "BEGIN " & vbCrLf &
              " 	" & vbTab & vbTab & "ALTER TABLE TB_DADOS_CAIXA " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & "ADD VLR_CARTAOON_ENTRADA DECIMAL(16,4) " & vbCrLf &
              " 	" & vbTab & "END " & vbCrLf &
              " 	" & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'VLR_CARTAOON_SAIDA' AND " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_CAIXA')) " & vbCrLf &
              " 	" & vbTab & "BEGIN " & vbCrLf &
              " 	" & vbTab & vbTab & "ALTER TABLE TB_DADOS_CAIXA " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & "ADD VLR_CARTAOON_SAIDA DECIMAL(16,4) " & vbCrLf &
              " 	" & vbTab & "END " & vbCrLf &
              " 	" & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'VLR_CARTAOON_DEVOLUCAO' AND " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_CAIXA')) " & vbCrLf &
              " 	" & vbTab & "BEGIN " & vbCrLf &
              " 	" & vbTab & vbTab & "ALTER TABLE TB_DADOS_CAIXA " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & "ADD VLR_CARTAOON_DEVOLUCAO DECIMAL(16,4) " & vbCrLf &
              " 	" & vbTab & "END " & vbCrLf &
              " 	" & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'VLR_CONVENIO_VENDAS' AND " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_CAIXA')) " & vbCrLf &
              " 	" & vbTab & "BEGIN " & vbCrLf &
              " 	" & vbTab & vbTab & "ALTER TABLE TB_DADOS_CAIXA " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & "ADD VLR_CONVENIO_VENDAS DECIMAL(16,4) " & vbCrLf &
              " 	" & vbTab & "END " & vbCrLf &
              " 	" & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'VLR_CONVENIO_ENTRADA' AND " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_CAIXA')) " & vbCrLf &
              " 	" & vbTab & "BEGIN " & vbCrLf &
              " 	" & vbTab & vbTab & "ALTER TABLE TB_DADOS_CAIXA " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & "ADD VLR_CONVENIO_ENTRADA DECIMAL(16,4) " & vbCrLf &
              " 	" & vbTab & "END " & vbCrLf &
              " 	" & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'VLR_CONVENIO_SAIDA' AND " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_CAIXA')) " & vbCrLf &
              " 	" & vbTab & "BEGIN " & vbCrLf &
              " 	" & vbTab & vbTab & "ALTER TABLE TB_DADOS_CAIXA " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & "ADD VLR_CONVENIO_SAIDA DECIMAL(16,4) " & vbCrLf &
              " 	" & vbTab & "END " & vbCrLf &
              " 	" & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'VLR_CONVENIO_DEVOLUCAO' AND " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_CAIXA')) " & vbCrLf &
              " 	" & vbTab & "BEGIN " & vbCrLf &
              " 	" & vbTab & vbTab & "ALTER TABLE TB_DADOS_CAIXA " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & "ADD VLR_CONVENIO_DEVOLUCAO DECIMAL(16,4) " & vbCrLf &
              " 	" & vbTab & "END " & vbCrLf &
              " 	" & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'VLR_CORRENTE_VENDAS' AND " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_CAIXA')) " & vbCrLf &
              " 	" & vbTab & "BEGIN " & vbCrLf &
              " 	" & vbTab & vbTab & "ALTER TABLE TB_DADOS_CAIXA " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & "ADD VLR_CORRENTE_VENDAS DECIMAL(16,4) " & vbCrLf &
              " 	" & vbTab & "END " & vbCrLf &
              " 	" & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'VLR_CORRENTE_ENTRADA' AND " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_CAIXA')) " & vbCrLf &
              " 	" & vbTab & "BEGIN " & vbCrLf &
              " 	" & vbTab & vbTab & "ALTER TABLE TB_DADOS_CAIXA " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & "ADD VLR_CORRENTE_ENTRADA DECIMAL(16,4) " & vbCrLf &
              " 	" & vbTab & "END " & vbCrLf &
              " 	" & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'VLR_CORRENTE_SAIDA' AND " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_CAIXA')) " & vbCrLf &
              " 	" & vbTab & "BEGIN " & vbCrLf &
              " 	" & vbTab & vbTab & "ALTER TABLE TB_DADOS_CAIXA " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & "ADD VLR_CORRENTE_SAIDA DECIMAL(16,4) " & vbCrLf &
              " 	" & vbTab & "END " & vbCrLf &
              " 	" & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'VLR_CORRENTE_DEVOLUCAO' AND " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_CAIXA')) " & vbCrLf &
              " 	" & vbTab & "BEGIN " & vbCrLf &
              " 	" & vbTab & vbTab & "ALTER TABLE TB_DADOS_CAIXA " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & "ADD VLR_CORRENTE_DEVOLUCAO DECIMAL(16,4) " & vbCrLf &
              " 	" & vbTab & "END " & vbCrLf &
              " 	" & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'VLR_CLIENTE_VENDAS' AND " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_CAIXA')) " & vbCrLf &
              " 	" & vbTab & "BEGIN " & vbCrLf &
              " 	" & vbTab & vbTab & "ALTER TABLE TB_DADOS_CAIXA " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & "ADD VLR_CLIENTE_VENDAS DECIMAL(16,4) " & vbCrLf &
              " 	" & vbTab & "END " & vbCrLf &
              " 	" & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'VLR_CLIENTE_ENTRADA' AND " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_CAIXA')) " & vbCrLf &
              " 	" & vbTab & "BEGIN " & vbCrLf &
              " 	" & vbTab & vbTab & "ALTER TABLE TB_DADOS_CAIXA " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & "ADD VLR_CLIENTE_ENTRADA DECIMAL(16,4) " & vbCrLf &
              " 	" & vbTab & "END " & vbCrLf &
              " 	" & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'VLR_CLIENTE_SAIDA' AND " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_CAIXA')) " & vbCrLf &
              " 	" & vbTab & "BEGIN " & vbCrLf &
              " 	" & vbTab & vbTab & "ALTER TABLE TB_DADOS_CAIXA " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & "ADD VLR_CLIENTE_SAIDA DECIMAL(16,4) " & vbCrLf &
              " 	" & vbTab & "END " & vbCrLf &
              " 	" & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'VLR_CLIENTE_DEVOLUCAO' AND " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_CAIXA')) " & vbCrLf &
              " 	" & vbTab & "BEGIN " & vbCrLf &
              " 	" & vbTab & vbTab & "ALTER TABLE TB_DADOS_CAIXA " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & "ADD VLR_CLIENTE_DEVOLUCAO DECIMAL(16,4) " & vbCrLf &
              " 	" & vbTab & "END " & vbCrLf &
              " 	" & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'VLR_OUTROS_VENDAS' AND " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_CAIXA')) " & vbCrLf &
              " 	" & vbTab & "BEGIN " & vbCrLf &
              " 	" & vbTab & vbTab & "ALTER TABLE TB_DADOS_CAIXA " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & "ADD VLR_OUTROS_VENDAS DECIMAL(16,4) " & vbCrLf &
              " 	" & vbTab & "END " & vbCrLf &
              " 	" & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'VLR_OUTROS_ENTRADA' AND " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_CAIXA')) " & vbCrLf &
              " 	" & vbTab & "BEGIN " & vbCrLf &
              " 	" & vbTab & vbTab & "ALTER TABLE TB_DADOS_CAIXA " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & "ADD VLR_OUTROS_ENTRADA DECIMAL(16,4) " & vbCrLf &
              " 	" & vbTab & "END " & vbCrLf &
              " 	" & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'VLR_OUTROS_SAIDA' AND " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_CAIXA')) " & vbCrLf &
              " 	" & vbTab & "BEGIN " & vbCrLf &
              " 	" & vbTab & vbTab & "ALTER TABLE TB_DADOS_CAIXA " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & "ADD VLR_OUTROS_SAIDA DECIMAL(16,4) " & vbCrLf &
              " 	" & vbTab & "END " & vbCrLf &
              " 	" & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'VLR_OUTROS_DEVOLUCAO' AND " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_CAIXA')) " & vbCrLf &
              " 	" & vbTab & "BEGIN " & vbCrLf &
              " 	" & vbTab & vbTab & "ALTER TABLE TB_DADOS_CAIXA " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & "ADD VLR_OUTROS_DEVOLUCAO DECIMAL(16,4) " & vbCrLf &
              " 	" & vbTab & "END " & vbCrLf &
              " 	" & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'VLR_PIX_VENDAS' AND " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_CAIXA')) " & vbCrLf &
              " 	" & vbTab & "BEGIN " & vbCrLf &
              " 	" & vbTab & vbTab & "ALTER TABLE TB_DADOS_CAIXA " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & "ADD VLR_PIX_VENDAS DECIMAL(16,4) " & vbCrLf &
              " 	" & vbTab & "END " & vbCrLf &
              " 	" & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'VLR_PIX_ENTRADA' AND " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_CAIXA')) " & vbCrLf &
              " 	" & vbTab & "BEGIN " & vbCrLf &
              " 	" & vbTab & vbTab & "ALTER TABLE TB_DADOS_CAIXA " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & "ADD VLR_PIX_ENTRADA DECIMAL(16,4) " & vbCrLf &
              " 	" & vbTab & "END " & vbCrLf &
              " 	" & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'VLR_PIX_SAIDA' AND " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_CAIXA')) " & vbCrLf &
              " 	" & vbTab & "BEGIN " & vbCrLf &
              " 	" & vbTab & vbTab & "ALTER TABLE TB_DADOS_CAIXA " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & "ADD VLR_PIX_SAIDA DECIMAL(16,4) " & vbCrLf &
              " 	" & vbTab & "END " & vbCrLf &
              " 	" & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'VLR_PIX_DEVOLUCAO' AND " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_CAIXA')) " & vbCrLf &
              " 	" & vbTab & "BEGIN " & vbCrLf &
              " 	" & vbTab & vbTab & "ALTER TABLE TB_DADOS_CAIXA " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & "ADD VLR_PIX_DEVOLUCAO DECIMAL(16,4) " & vbCrLf &
              " 	" & vbTab & "END " & vbCrLf &
              " 	" & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DSC_HANDLE' AND " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_CAIXA')) " & vbCrLf &
              " 	" & vbTab & "BEGIN " & vbCrLf &
              " 	" & vbTab & vbTab & "ALTER TABLE TB_DADOS_CAIXA " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & "ADD DSC_HANDLE VARCHAR(50) " & vbCrLf &
              " 	" & vbTab & "END " & vbCrLf &
              " 	" & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DTA_ULT_ALTERACAO' AND " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DADOS_CAIXA')) " & vbCrLf &
              " 	" & vbTab & "BEGIN " & vbCrLf &
              " 	" & vbTab & vbTab & "ALTER TABLE TB_DADOS_CAIXA " & vbCrLf &
              " 	" & vbTab & vbTab & vbTab & "ADD DTA_ULT_ALTERACAO DATETIME " & vbCrLf &
              " 	" & vbTab & "END " & vbCrLf &
              " END " & vbCrLf

        ' Adds the composite primary key over store, system user and opening time. A primary key
        ' forces each of those three values to be unique as a combination per row, and SQL Server
        ' requires key columns to be NOT NULL, which is why the three columns are declared NOT
        ' NULL in both the CREATE and the ALTER branches. The existence check looks the key up in
        ' sys.objects by name only. So the name in this IF and the name in the CONSTRAINT clause
        ' must stay the same, or every run will try to add the key again.
        Str &= " IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_DADOS_CAIXA_PK') " & vbCrLf &
              " BEGIN " & vbCrLf &
              " 	" & vbTab & "ALTER TABLE TB_DADOS_CAIXA " & vbCrLf &
              " 	" & vbTab & vbTab & "ADD CONSTRAINT TB_DADOS_CAIXA_PK PRIMARY KEY(COD_LOJA, COD_USUARIO_SISTEMA, DTA_ABERTURA) " & vbCrLf &
              " END " & vbCrLf

        ' Gives back the finished script without running it. Running the same text a second time
        ' after a first successful run finds the table, every column and the key already present,
        ' so none of its CREATE or ALTER statements runs.
        Return Str
    End Function

#End Region

End Class
