' Builds SQL Server T-SQL text that creates or upgrades the tables TB_VENDAS and TB_VIA_APLICACAO,
' counts the tables in the database and drops a fixed set of tables; none of the functions runs
' anything, each only returns the script text. The two schema builders share one shape: create the
' table whole when sys.tables lacks it, otherwise add each missing column one by one, then add the
' primary key when no object of that name exists. Because every step is guarded, running a script
' again on an up-to-date database changes nothing. On an exception a builder returns String.Empty
' instead of throwing.
Partial Public Class Script

    ''' <summary>
    ''' Returns one batch of three parts, joined in order: CREATE TABLE when TB_VENDAS is missing,
    ''' an ELSE branch that adds each missing column to an existing table, and a primary-key step
    ''' that runs after either branch. The string is split over several &amp;= statements only for
    ''' length, so the pieces must stay in this order: the ELSE has to follow the END of the CREATE
    ''' block directly, and the final " END" of the third piece closes the ELSE's BEGIN. Each piece
    ''' ends with vbNewLine, and that separator matters: without it, fragments such as "END" and
    ''' "ELSE" would fuse into one token and the batch would not parse. The tabs and spaces inside
    ''' the strings are layout only, since SQL Server ignores the extra whitespace.
    ''' </summary>
    Private Shared Function Vendas() As String

        ' String building alone gives the Try little to catch; whatever it does catch turns into
        ' an empty script in the Catch below, not an exception for the caller.
        Try

            ' The CREATE branch runs only when no table named TB_VENDAS exists; the lookup in
            ' sys.tables is by name alone, so a table with that name in any schema counts.
            ' NRO_VENDA, DTA_HRA_VENDA and COD_LOJA are declared NOT NULL because SQL Server
            ' accepts only non-nullable columns in a primary key, and those three form the key
            ' added at the end. A column added here must also get a matching IF NOT EXISTS … ALTER
            ' TABLE block in the ELSE branch; otherwise newly created and upgraded databases end
            ' up with different columns. Sizes bound the data, for example DECIMAL(5,2) holds at
            ' most 999.99 and DECIMAL(12,4) holds at most 99,999,999.9999.
            Vendas = "IF NOT EXISTS( SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_VENDAS')" & vbNewLine &
                 " BEGIN" & vbNewLine &
                            vbTab & vbTab & "CREATE TABLE TB_VENDAS(" & vbNewLine &
                            vbTab & vbTab & vbTab & vbTab & vbTab & " NRO_VENDA VARCHAR(7) NOT NULL, " & vbNewLine &
                            vbTab & vbTab & vbTab & vbTab & vbTab & " DTA_HRA_VENDA DATETIME NOT NULL, " & vbNewLine &
                            vbTab & vbTab & vbTab & vbTab & vbTab & " COD_LOJA VARCHAR(10) NOT NULL, " & vbNewLine &
                            vbTab & vbTab & vbTab & vbTab & vbTab & " STS_VENDA VARCHAR(1) NOT NULL, " & vbNewLine &
                            vbTab & vbTab & vbTab & vbTab & vbTab & " COD_CAIXA VARCHAR(5), " & vbNewLine &
                            vbTab & vbTab & vbTab & vbTab & vbTab & " FLG_COMISSAO VARCHAR(1), " & vbNewLine &
                            vbTab & vbTab & vbTab & vbTab & vbTab & " COO INT, " & vbNewLine &
                            vbTab & vbTab & vbTab & vbTab & vbTab & " CCF INT, " & vbNewLine &
                            vbTab & vbTab & vbTab & vbTab & vbTab & " PER_FATURA DECIMAL(5,2), " & vbNewLine &
                            vbTab & vbTab & vbTab & vbTab & vbTab & " PER_DSC_CAIXA DECIMAL(5,2), " & vbNewLine &
                            vbTab & vbTab & vbTab & vbTab & vbTab & " VLR_VENDA DECIMAL(12,4), " & vbNewLine &
                            "               FLG_NOTA VARCHAR(2), " & vbNewLine &
                            vbTab & vbTab & vbTab & vbTab & vbTab & " VLR_TROCA DECIMAL(12,4), " & vbNewLine &
                            vbTab & vbTab & vbTab & vbTab & vbTab & " VLR_FRETE DECIMAL(12,4), " & vbNewLine &
                            "               STS_DEVOLUCAO VARCHAR(1), " & vbNewLine &
                            "               DTA_LIBERADO DATETIME, " & vbNewLine &
                            "               DTA_RECEBIDO DATETIME, " & vbNewLine &
                            "               VLR_TROCO DECIMAL(18,3), " & vbNewLine &
                            "               COD_ENTREGADOR VARCHAR(5), " & vbNewLine &
                            "               IDE_NOTA INT, " & vbNewLine &
                            "               FLG_TIPO VARCHAR(2), " & vbNewLine &
                            "               COD_TERMINAL VARCHAR(2), " & vbNewLine &
                            "               NRO_ORCAMENTO VARCHAR(7), " & vbNewLine &
                            "               DTA_ORCAMENTO DATETIME, " & vbNewLine &
                            "               COD_TIPO_ORCAMENTO VARCHAR(2), " & vbNewLine &
                            "               NRO_TITULO VARCHAR(15), " & vbNewLine &
                            "               DTA_PAGAMENTO DATETIME, " & vbNewLine &
                            "               DSC_TOKEN VARCHAR(100),  " & vbNewLine &
                            "               COD_TIPO_FIDELIDADE VARCHAR(2), " & vbNewLine &
                            "               IDE_TRANSACAO VARCHAR(100), " & vbNewLine &
                            "               DTA_ULT_ALTERACAO DATETIME DEFAULT(GETDATE()), " & vbNewLine &
                            " " & vbTab & vbTab & vbTab & vbTab & vbTab & " PER_SERVICO DECIMAL(7,2),   " & vbNewLine &
                            " " & vbTab & vbTab & vbTab & vbTab & vbTab & " VLR_SERVICO DECIMAL(12,2),   " & vbNewLine &
                            "               COD_TIPO_FRETE VARCHAR(2), " & vbNewLine &
                            vbTab & vbTab & vbTab & "       FLG_TIPO_SERVICO VARCHAR(1), " & vbNewLine &
                            "               COD_USUARIO_LIBERADO VARCHAR(5), " & vbNewLine &
                            "               COD_USUARIO_RECEBIDO VARCHAR(5), " & vbNewLine &
                            "               NRO_DIAS_PRAZO INT, " & vbNewLine &
                            "               NRO_DIAS_ENTREGA INT, " & vbNewLine &
                            "               VLR_IMPOSTO DECIMAL(12,2), " & vbNewLine &
                            "               IMG_VENDA VARCHAR(MAX)) " & vbNewLine &
                            vbTab & vbTab & vbTab & vbTab & vbTab & " " & vbNewLine &
                            " END" & vbNewLine
            ' The ELSE branch brings an existing TB_VENDAS up to date one column at a time. Each
            ' block looks the column name up in sys.columns under the table's OBJECT_ID and runs
            ' ALTER TABLE … ADD only when that lookup finds nothing. For example, on a table that
            ' holds only NRO_VENDA, DTA_HRA_VENDA and COD_LOJA, the first three checks do nothing
            ' and every later one adds its column; a second run finds all the columns and adds
            ' none. Columns added NOT NULL carry a DEFAULT because SQL Server cannot add a
            ' non-nullable column to a table that already has rows unless it can fill them.
            ' Existing rows get '' for NRO_VENDA, COD_LOJA and STS_VENDA, and the time of the
            ' ALTER for DTA_HRA_VENDA.
            Vendas &= " ELSE" & vbNewLine &
                            " BEGIN" & vbNewLine &
                            vbTab & vbTab & "IF Not EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_VENDA' AND OBJECT_ID = " & vbNewLine &
                            vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_VENDAS'))" & vbNewLine &
                            vbTab & "    BEGIN" & vbNewLine &
                            vbTab & vbTab & vbTab & vbTab & "ALTER TABLE TB_VENDAS" & vbNewLine &
                            vbTab & vbTab & vbTab & vbTab & vbTab & "ADD NRO_VENDA VARCHAR(7) NOT NULL DEFAULT ''" & vbNewLine &
                            vbTab & "    END" & vbNewLine &
                            vbTab & "    IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DTA_HRA_VENDA' AND OBJECT_ID = " & vbNewLine &
                            vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_VENDAS'))" & vbNewLine &
                            vbTab & "    BEGIN" & vbNewLine &
                            vbTab & vbTab & vbTab & vbTab & "ALTER TABLE TB_VENDAS" & vbNewLine &
                            vbTab & vbTab & vbTab & vbTab & vbTab & "ADD DTA_HRA_VENDA DATETIME NOT NULL DEFAULT GETDATE()" & vbNewLine &
                            vbTab & "    END" & vbNewLine &
                            vbTab & "    IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_LOJA' AND OBJECT_ID = " & vbNewLine &
                            vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_VENDAS'))" & vbNewLine &
                            vbTab & "    BEGIN" & vbNewLine &
                            vbTab & vbTab & vbTab & vbTab & "ALTER TABLE TB_VENDAS" & vbNewLine &
                            vbTab & vbTab & vbTab & vbTab & vbTab & "ADD COD_LOJA VARCHAR(10) NOT NULL DEFAULT ''" & vbNewLine &
                            vbTab & "    END" & vbNewLine &
                            vbTab & "    IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_CAIXA' AND OBJECT_ID = " & vbNewLine &
                            vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_VENDAS'))" & vbNewLine &
                            vbTab & "    BEGIN" & vbNewLine &
                            vbTab & vbTab & vbTab & vbTab & "ALTER TABLE TB_VENDAS" & vbNewLine &
                            vbTab & vbTab & vbTab & vbTab & vbTab & "ADD COD_CAIXA VARCHAR(5)" & vbNewLine &
                            vbTab & "    END" & vbNewLine &
                            vbTab & "    IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'STS_VENDA' AND OBJECT_ID = " & vbNewLine &
                            vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_VENDAS'))" & vbNewLine &
                            vbTab & "    BEGIN" & vbNewLine &
                            vbTab & vbTab & vbTab & vbTab & "ALTER TABLE TB_VENDAS" & vbNewLine &
                            vbTab & vbTab & vbTab & vbTab & vbTab & "ADD STS_VENDA VARCHAR(1) NOT NULL DEFAULT ''" & vbNewLine &
                            vbTab & "    END" & vbNewLine &
                            vbTab & "    IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'FLG_COMISSAO' AND OBJECT_ID = " & vbNewLine &
                            vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_VENDAS'))" & vbNewLine &
                            vbTab & "    BEGIN" & vbNewLine &
                            vbTab & vbTab & vbTab & vbTab & "ALTER TABLE TB_VENDAS" & vbNewLine &
                            vbTab & vbTab & vbTab & vbTab & vbTab & "ADD FLG_COMISSAO VARCHAR(1)" & vbNewLine &
                            vbTab & "    END" & vbNewLine &
                            vbTab & "    IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COO' AND OBJECT_ID = " & vbNewLine &
                            vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_VENDAS'))" & vbNewLine &
                            vbTab & "    BEGIN" & vbNewLine &
                            vbTab & vbTab & vbTab & vbTab & "ALTER TABLE TB_VENDAS" & vbNewLine &
                            vbTab & vbTab & vbTab & vbTab & vbTab & "ADD COO INT" & vbNewLine &
                            vbTab & "    END" & vbNewLine &
                            vbTab & "    IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'CCF' AND OBJECT_ID = " & vbNewLine &
                            vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_VENDAS'))" & vbNewLine &
                            vbTab & "    BEGIN" & vbNewLine &
                            vbTab & vbTab & vbTab & vbTab & "ALTER TABLE TB_VENDAS" & vbNewLine &
                            vbTab & vbTab & vbTab & vbTab & vbTab & "ADD CCF INT" & vbNewLine &
                            vbTab & "    END" & vbNewLine &
                            vbTab & "    IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'PER_FATURA' AND OBJECT_ID = " & vbNewLine &
                            vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_VENDAS'))" & vbNewLine &
                            vbTab & "    BEGIN" & vbNewLine &
                            vbTab & vbTab & vbTab & vbTab & "ALTER TABLE TB_VENDAS" & vbNewLine &
                            vbTab & vbTab & vbTab & vbTab & vbTab & "ADD PER_FATURA DECIMAL(5,2)" & vbNewLine &
                            vbTab & "    END" & vbNewLine &
                            vbTab & "    IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'PER_DSC_CAIXA' AND OBJECT_ID = " & vbNewLine &
                            vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_VENDAS'))" & vbNewLine &
                            vbTab & "    BEGIN" & vbNewLine &
                            vbTab & vbTab & vbTab & vbTab & "ALTER TABLE TB_VENDAS" & vbNewLine &
                            vbTab & vbTab & vbTab & vbTab & vbTab & "ADD PER_DSC_CAIXA DECIMAL(5,2)" & vbNewLine &
                            vbTab & "    END" & vbNewLine

            ' The blocks continue in the same pattern, each an independent check-then-add. Because
            ' ALTER TABLE ADD appends at the end of the table, columns in an upgraded table follow
            ' the order the ALTERs ran, which is not the CREATE list's order. For instance,
            ' COD_ENTREGADOR comes before DTA_LIBERADO here but after VLR_TROCO in the CREATE.
            ' COD_ENTREGADOR is checked twice in this piece; when the second check runs, the first
            ' has already added the column, so the second finds it and adds nothing. The blocks
            ' from NRO_TITULO onward test OBJECT_ID on the line after the name test; this changes
            ' only the layout of the SQL text.
            Vendas &= vbTab & "    IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'VLR_VENDA' AND OBJECT_ID = " & vbNewLine &
                            vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_VENDAS'))" & vbNewLine &
                            vbTab & "    BEGIN" & vbNewLine &
                            vbTab & vbTab & vbTab & vbTab & "ALTER TABLE TB_VENDAS" & vbNewLine &
                            vbTab & vbTab & vbTab & vbTab & vbTab & "ADD VLR_VENDA DECIMAL(12,4)" & vbNewLine &
                            vbTab & "    END" & vbNewLine &
                            vbTab & "    IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'FLG_NOTA' AND OBJECT_ID = " & vbNewLine &
                            vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_VENDAS'))" & vbNewLine &
                            vbTab & "    BEGIN" & vbNewLine &
                            vbTab & vbTab & vbTab & vbTab & "ALTER TABLE TB_VENDAS" & vbNewLine &
                            vbTab & vbTab & vbTab & vbTab & vbTab & "ADD FLG_NOTA VARCHAR(2)" & vbNewLine &
                            vbTab & "    END" & vbNewLine &
                            vbTab & "    IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'VLR_TROCA' AND OBJECT_ID = " & vbNewLine &
                            vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_VENDAS'))" & vbNewLine &
                            vbTab & "    BEGIN" & vbNewLine &
                            vbTab & vbTab & vbTab & vbTab & "ALTER TABLE TB_VENDAS" & vbNewLine &
                            vbTab & vbTab & vbTab & vbTab & vbTab & "ADD VLR_TROCA DECIMAL(12,4)" & vbNewLine &
                            vbTab & "    END" & vbNewLine &
                            vbTab & "    IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'VLR_FRETE' AND OBJECT_ID = " & vbNewLine &
                            vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_VENDAS'))" & vbNewLine &
                            vbTab & "    BEGIN" & vbNewLine &
                            vbTab & vbTab & vbTab & vbTab & "ALTER TABLE TB_VENDAS" & vbNewLine &
                            vbTab & vbTab & vbTab & vbTab & vbTab & "ADD VLR_FRETE DECIMAL(12,4)" & vbNewLine &
                            vbTab & "    END" & vbNewLine &
                            vbTab & "    IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'STS_DEVOLUCAO' AND OBJECT_ID = " & vbNewLine &
                            vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_VENDAS'))" & vbNewLine &
                            vbTab & "    BEGIN" & vbNewLine &
                            vbTab & vbTab & vbTab & vbTab & "ALTER TABLE TB_VENDAS" & vbNewLine &
                            vbTab & vbTab & vbTab & vbTab & vbTab & "ADD STS_DEVOLUCAO VARCHAR(1)" & vbNewLine &
                            vbTab & "    END" & vbNewLine &
                            "      IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_ENTREGADOR' AND OBJECT_ID =  " & vbNewLine &
                            vbTab & vbTab & vbTab & vbTab & "           (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_VENDAS')) " & vbNewLine &
                            "      BEGIN " & vbNewLine &
                            vbTab & vbTab & "         ALTER TABLE TB_VENDAS " & vbNewLine &
                            vbTab & vbTab & vbTab & "         ADD COD_ENTREGADOR VARCHAR(5) " & vbNewLine &
                            "      END " & vbNewLine &
                            "      IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DTA_LIBERADO' AND OBJECT_ID = " & vbNewLine &
                            vbTab & vbTab & vbTab & vbTab & "         (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_VENDAS')) " & vbNewLine &
                            "      BEGIN " & vbNewLine &
                            vbTab & vbTab & "      ALTER TABLE TB_VENDAS " & vbNewLine &
                            vbTab & vbTab & vbTab & "      ADD DTA_LIBERADO DATETIME " & vbNewLine &
                            "      END " & vbNewLine &
                            "      IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DTA_RECEBIDO' AND OBJECT_ID =  " & vbNewLine &
                            vbTab & vbTab & vbTab & vbTab & "         (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_VENDAS')) " & vbNewLine &
                            "      BEGIN " & vbNewLine &
                            vbTab & vbTab & "      ALTER TABLE TB_VENDAS " & vbNewLine &
                            vbTab & vbTab & vbTab & "         ADD DTA_RECEBIDO DATETIME " & vbNewLine &
                            "      END " & vbNewLine &
                            "      IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'VLR_TROCO' AND OBJECT_ID = " & vbNewLine &
                            vbTab & vbTab & vbTab & vbTab & "         (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_VENDAS')) " & vbNewLine &
                            "      BEGIN " & vbNewLine &
                            vbTab & vbTab & "      ALTER TABLE TB_VENDAS " & vbNewLine &
                            vbTab & vbTab & vbTab & "         ADD VLR_TROCO DECIMAL(18,3) " & vbNewLine &
                            "      END " & vbNewLine &
                            "      IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_ENTREGADOR' AND OBJECT_ID = " & vbNewLine &
                            vbTab & vbTab & vbTab & vbTab & "         (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_VENDAS')) " & vbNewLine &
                            "      BEGIN " & vbNewLine &
                            vbTab & vbTab & "      ALTER TABLE TB_VENDAS " & vbNewLine &
                            vbTab & vbTab & vbTab & "         ADD COD_ENTREGADOR VARCHAR(5) " & vbNewLine &
                            "      END " & vbNewLine &
                            "      IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'IDE_NOTA' AND OBJECT_ID = " & vbNewLine &
                            vbTab & vbTab & vbTab & vbTab & "         (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_VENDAS')) " & vbNewLine &
                            "      BEGIN " & vbNewLine &
                            vbTab & vbTab & "      ALTER TABLE TB_VENDAS " & vbNewLine &
                            vbTab & vbTab & vbTab & "         ADD IDE_NOTA INT " & vbNewLine &
                            "      END " & vbNewLine &
                            "      IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'FLG_TIPO' AND OBJECT_ID = " & vbNewLine &
                            vbTab & vbTab & vbTab & vbTab & "         (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_VENDAS')) " & vbNewLine &
                            "      BEGIN " & vbNewLine &
                            vbTab & vbTab & "      ALTER TABLE TB_VENDAS " & vbNewLine &
                            vbTab & vbTab & vbTab & "         ADD FLG_TIPO VARCHAR(2) " & vbNewLine &
                            "      END " & vbNewLine &
                            "      IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_TERMINAL' AND OBJECT_ID = " & vbNewLine &
                            vbTab & vbTab & vbTab & vbTab & "         (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_VENDAS')) " & vbNewLine &
                            "      BEGIN " & vbNewLine &
                            vbTab & vbTab & "      ALTER TABLE TB_VENDAS " & vbNewLine &
                            vbTab & vbTab & vbTab & "         ADD COD_TERMINAL VARCHAR(2) " & vbNewLine &
                            "      END " & vbNewLine &
                            "      IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_ORCAMENTO' AND OBJECT_ID = " & vbNewLine &
                            vbTab & vbTab & vbTab & vbTab & "         (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_VENDAS')) " & vbNewLine &
                            "      BEGIN " & vbNewLine &
                            vbTab & vbTab & "      ALTER TABLE TB_VENDAS " & vbNewLine &
                            vbTab & vbTab & vbTab & "         ADD NRO_ORCAMENTO VARCHAR(7) " & vbNewLine &
                            "      END " & vbNewLine &
                            "      IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DTA_ORCAMENTO' AND OBJECT_ID = " & vbNewLine &
                            vbTab & vbTab & vbTab & vbTab & "         (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_VENDAS')) " & vbNewLine &
                            "      BEGIN " & vbNewLine &
                            vbTab & vbTab & "      ALTER TABLE TB_VENDAS " & vbNewLine &
                            vbTab & vbTab & vbTab & "         ADD DTA_ORCAMENTO DATETIME " & vbNewLine &
                            "      END " & vbNewLine &
                            "      IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_TIPO_ORCAMENTO' AND OBJECT_ID = " & vbNewLine &
                            vbTab & vbTab & vbTab & vbTab & "         (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_VENDAS')) " & vbNewLine &
                            "      BEGIN " & vbNewLine &
                            vbTab & vbTab & "      ALTER TABLE TB_VENDAS " & vbNewLine &
                            vbTab & vbTab & vbTab & "         ADD COD_TIPO_ORCAMENTO VARCHAR(2) " & vbNewLine &
                            "      END " & vbNewLine &
                            "      IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_TITULO' AND " & vbNewLine &
                            " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_VENDAS')) " & vbNewLine &
                            " " & vbTab & "    BEGIN " & vbNewLine &
                            " " & vbTab & vbTab & "      ALTER TABLE TB_VENDAS " & vbNewLine &
                            " " & vbTab & vbTab & vbTab & "      ADD NRO_TITULO VARCHAR(15) " & vbNewLine &
                            " " & vbTab & "    END " & vbNewLine &
                            " " & vbTab & "    IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DTA_PAGAMENTO' AND " & vbNewLine &
                            " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_VENDAS')) " & vbNewLine &
                            " " & vbTab & "    BEGIN " & vbNewLine &
                            " " & vbTab & "      " & vbTab & "ALTER TABLE TB_VENDAS " & vbNewLine &
                            " " & vbTab & vbTab & vbTab & "      ADD DTA_PAGAMENTO DATETIME " & vbNewLine &
                            " " & vbTab & "    END " & vbNewLine &
                            " " & vbTab & "    IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DSC_TOKEN' AND " & vbNewLine &
                            " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_VENDAS')) " & vbNewLine &
                            " " & vbTab & "    BEGIN " & vbNewLine &
                            " " & vbTab & "      " & vbTab & "ALTER TABLE TB_VENDAS " & vbNewLine &
                            " " & vbTab & vbTab & vbTab & "      ADD DSC_TOKEN VARCHAR(100) " & vbNewLine &
                            " " & vbTab & "    END " & vbNewLine &
                            " " & vbTab & "    IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_TIPO_FIDELIDADE' AND " & vbNewLine &
                            " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_VENDAS')) " & vbNewLine &
                            " " & vbTab & "    BEGIN " & vbNewLine &
                            " " & vbTab & "      " & vbTab & "ALTER TABLE TB_VENDAS " & vbNewLine &
                            " " & vbTab & vbTab & vbTab & "      ADD COD_TIPO_FIDELIDADE VARCHAR(2) " & vbNewLine &
                            " " & vbTab & "    END " & vbNewLine &
                            " " & vbTab & "    IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'IDE_TRANSACAO' AND " & vbNewLine &
                            " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_VENDAS')) " & vbNewLine &
                            " " & vbTab & "    BEGIN " & vbNewLine &
                            " " & vbTab & "      " & vbTab & "ALTER TABLE TB_VENDAS " & vbNewLine &
                            " " & vbTab & vbTab & vbTab & "      ADD IDE_TRANSACAO VARCHAR(100) " & vbNewLine &
                            " " & vbTab & "    END " & vbNewLine

            ' DTA_ULT_ALTERACAO is added as a nullable column with DEFAULT(GETDATE()) and no WITH
            ' VALUES. SQL Server therefore leaves the rows already in the table NULL in that
            ' column, and only rows inserted later without a value get the current time. This
            ' differs from DTA_HRA_VENDA above, whose NOT NULL definition fills existing rows. The
            ' last line of this piece, " END", closes the BEGIN opened after the ELSE. Any new
            ' column block must go before that line, or it would run on every execution, outside
            ' the ELSE branch.
            Vendas &= " " & vbTab & "    IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DTA_ULT_ALTERACAO' AND " & vbNewLine &
                            " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_VENDAS')) " & vbNewLine &
                            " " & vbTab & "    BEGIN " & vbNewLine &
                            " " & vbTab & "      " & vbTab & "ALTER TABLE TB_VENDAS " & vbNewLine &
                            " " & vbTab & vbTab & vbTab & "      ADD DTA_ULT_ALTERACAO DATETIME DEFAULT(GETDATE()) " & vbNewLine &
                            " " & vbTab & "    END " & vbNewLine &
                            " " & vbTab & "    IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_USUARIO_LIBERADO' AND " & vbNewLine &
                            " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_VENDAS')) " & vbNewLine &
                            " " & vbTab & "    BEGIN " & vbNewLine &
                            " " & vbTab & "      " & vbTab & "ALTER TABLE TB_VENDAS " & vbNewLine &
                            " " & vbTab & vbTab & vbTab & "      ADD COD_USUARIO_LIBERADO VARCHAR(5) " & vbNewLine &
                            " " & vbTab & "    END " & vbNewLine &
                            " " & vbTab & "    IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_USUARIO_RECEBIDO' AND " & vbNewLine &
                            " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_VENDAS')) " & vbNewLine &
                            " " & vbTab & "    BEGIN " & vbNewLine &
                            " " & vbTab & "      " & vbTab & "ALTER TABLE TB_VENDAS " & vbNewLine &
                            " " & vbTab & vbTab & vbTab & "      ADD COD_USUARIO_RECEBIDO VARCHAR(5) " & vbNewLine &
                            " " & vbTab & "    END " & vbNewLine &
                            " " & vbTab & "    IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'PER_SERVICO' AND " & vbNewLine &
                            " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_VENDAS')) " & vbNewLine &
                            " " & vbTab & "    BEGIN " & vbNewLine &
                            " " & vbTab & "      " & vbTab & "ALTER TABLE TB_VENDAS " & vbNewLine &
                            " " & vbTab & vbTab & vbTab & "      ADD PER_SERVICO DECIMAL(7,2) " & vbNewLine &
                            " " & vbTab & "    END " & vbNewLine &
                            " " & vbTab & "    IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'VLR_SERVICO' AND " & vbNewLine &
                            " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_VENDAS')) " & vbNewLine &
                            " " & vbTab & "    BEGIN " & vbNewLine &
                            " " & vbTab & "      " & vbTab & "ALTER TABLE TB_VENDAS " & vbNewLine &
                            " " & vbTab & vbTab & vbTab & "      ADD VLR_SERVICO DECIMAL(12,2) " & vbNewLine &
                            " " & vbTab & "    END " & vbNewLine &
                            " " & vbTab & "    IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_TIPO_FRETE' AND " & vbNewLine &
                            " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_VENDAS')) " & vbNewLine &
                            " " & vbTab & "    BEGIN " & vbNewLine &
                            " " & vbTab & "      " & vbTab & "ALTER TABLE TB_VENDAS " & vbNewLine &
                            " " & vbTab & vbTab & vbTab & "      ADD COD_TIPO_FRETE VARCHAR(2) " & vbNewLine &
                            " " & vbTab & "    END " & vbNewLine &
                            " " & vbTab & "    IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'FLG_TIPO_SERVICO' AND " & vbNewLine &
                            " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_VENDAS')) " & vbNewLine &
                            " " & vbTab & "    BEGIN " & vbNewLine &
                            " " & vbTab & "      " & vbTab & "ALTER TABLE TB_VENDAS " & vbNewLine &
                            " " & vbTab & vbTab & vbTab & "      ADD FLG_TIPO_SERVICO VARCHAR(1) " & vbNewLine &
                            " " & vbTab & "    END " & vbNewLine &
                            " " & vbTab & "    IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_DIAS_PRAZO' AND " & vbNewLine &
                            " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_VENDAS')) " & vbNewLine &
                            " " & vbTab & "    BEGIN " & vbNewLine &
                            " " & vbTab & "      " & vbTab & "ALTER TABLE TB_VENDAS " & vbNewLine &
                            " " & vbTab & vbTab & vbTab & "      ADD NRO_DIAS_PRAZO INT " & vbNewLine &
                            " " & vbTab & "    END " & vbNewLine &
                            " " & vbTab & "    IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_DIAS_ENTREGA' AND " & vbNewLine &
                            " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_VENDAS')) " & vbNewLine &
                            " " & vbTab & "    BEGIN " & vbNewLine &
                            " " & vbTab & "      " & vbTab & "ALTER TABLE TB_VENDAS " & vbNewLine &
                            " " & vbTab & vbTab & vbTab & "      ADD NRO_DIAS_ENTREGA INT " & vbNewLine &
                            " " & vbTab & "    END " & vbNewLine &
                            vbTab & "    IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'VLR_IMPOSTO' AND OBJECT_ID = " & vbNewLine &
                            vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_VENDAS'))" & vbNewLine &
                            vbTab & "    BEGIN" & vbNewLine &
                            vbTab & vbTab & vbTab & vbTab & "ALTER TABLE TB_VENDAS" & vbNewLine &
                            vbTab & vbTab & vbTab & vbTab & vbTab & "ADD VLR_IMPOSTO DECIMAL(12,2)" & vbNewLine &
                            vbTab & "    END" & vbNewLine &
                            vbTab & "    IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'IMG_VENDA' AND OBJECT_ID = " & vbNewLine &
                            vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_VENDAS'))" & vbNewLine &
                            vbTab & "    BEGIN" & vbNewLine &
                            vbTab & vbTab & vbTab & vbTab & "ALTER TABLE TB_VENDAS" & vbNewLine &
                            vbTab & vbTab & vbTab & vbTab & vbTab & "ADD IMG_VENDA VARCHAR(MAX)" & vbNewLine &
                            vbTab & "    END" & vbNewLine &
                            " END" & vbNewLine

            ' The key step follows the IF/ELSE, so it runs whether the table was just created or
            ' upgraded. The check looks for any object named TB_VENDAS_PK in sys.objects. If one
            ' exists, the step is skipped, even when that object belongs to a different table. The
            ' ADD CONSTRAINT fails if TB_VENDAS already has a primary key under another name,
            ' since a table has at most one. It also fails if two existing rows share the same
            ' NRO_VENDA, DTA_HRA_VENDA and COD_LOJA. For example, two rows given '' and the same
            ' GETDATE() value by the column defaults above would block the key.
            Vendas &= "IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_VENDAS_PK')" & vbNewLine &
                      "BEGIN" & vbNewLine &
                      vbTab & "  ALTER TABLE TB_VENDAS" & vbNewLine &
                      vbTab & vbTab & "ADD CONSTRAINT TB_VENDAS_PK PRIMARY KEY (NRO_VENDA, " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "                             DTA_HRA_VENDA, " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "                          COD_LOJA) " & vbNewLine &
                      vbTab & vbTab & "" & vbNewLine &
                      "END" & vbNewLine

        Catch ex As Exception
            ' Any failure while building the text yields an empty script instead of a partial one,
            ' so no half-built batch is ever returned.
            Vendas = String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Returns a query whose result is one row with one column, TABELA, that holds the number of
    ''' tables listed in sys.tables for the current database. A database that has no tables yet
    ''' gives 0. It is Public, whereas Vendas and Via_Aplicacao are Private and can be reached only
    ''' from inside Script.
    ''' </summary>
    Public Shared Function Verifica_Tabela() As String

        Try

            ' COUNT(*) always returns exactly one row, even when sys.tables is empty. A reader of
            ' the result can therefore take the first row without checking whether any row came
            ' back.
            Verifica_Tabela = "SELECT COUNT(*) AS TABELA FROM SYS.TABLES"

        Catch ex As Exception

            ' The assignment above is a constant, so this branch returns String.Empty only if that
            ' assignment somehow throws.
            Verifica_Tabela = String.Empty

        End Try

    End Function

    ''' <summary>
    ''' Drops the tables the structure scripts retire, where one is still there, after the general
    ''' script has run.
    ''' </summary>
    Public Shared Function DeletaTabela() As String
        ' One DropTable is built per table name, and the combined SQL comes from
        ' DropTable.StringSQL over the whole list, not from each entry by itself. The list keeps
        ' the order of the array below, so that order is the order in which the entries reach
        ' StringSQL.
        Dim lTabelas As New List(Of DropTable)
        ' The names are fixed in code; to retire another table, add its name to this array, and it
        ' is passed to StringSQL along with the others.
        For Each sTabela As String In {"TB_SUBGRUPO_FINANCEIRO", "TB_COFIS", "TB_ECOMMERCE", "TB_ECOMMERCE_VENDA"}
            ' Every entry is constructed with True as its second argument. This loop passes no
            ' per-table option; all four names are treated the same way.
            lTabelas.Add(New DropTable(sTabela, True))
        Next
        ' The result is whatever StringSQL builds from the list. Unlike the schema builders here,
        ' this function has no Try, so an exception from DropTable reaches the caller instead of
        ' turning into an empty string.
        Return DropTable.StringSQL(lTabelas)
    End Function

    ''' <summary>
    ''' Builds the script for TB_VIA_APLICACAO with the same three-step shape as Vendas: create the
    ''' table if missing, otherwise add missing columns, then add the primary key if no object named
    ''' TB_VIA_APLICACAO_PK exists. The result is one string joined from three pieces, and each
    ''' piece must keep its vbNewLine separators so that keywords such as END and ELSE stay apart.
    ''' </summary>
    Private Shared Function Via_Aplicacao() As String

        ' Every piece is plain concatenation, so on an exception the Catch returns an empty string
        ' instead of part of the script.
        Try

            ' COD_TB_VIA_APLICACAO is NOT NULL because it becomes the sole primary-key column
            ' below. Its DEFAULT '' lets an INSERT that omits the column still succeed, but only
            ' one such row can exist once the key is in place. DSC_TB_VIA_APLICACAO holds up to 20
            ' characters. DTA_ULT_ALTERACAO has no default here, unlike the column of the same
            ' name in TB_VENDAS, so it stays NULL unless an insert or update writes it.
            Via_Aplicacao =
                     "IF NOT EXISTS( SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_VIA_APLICACAO')" & vbNewLine &
           "BEGIN" & vbNewLine &
                   vbTab & vbTab & "CREATE TABLE TB_VIA_APLICACAO(" & vbNewLine &
                   vbTab & vbTab & vbTab & vbTab & vbTab & "COD_TB_VIA_APLICACAO VARCHAR(2) NOT NULL DEFAULT ''," & vbNewLine &
                   vbTab & vbTab & vbTab & vbTab & vbTab & "DSC_TB_VIA_APLICACAO VARCHAR(20)," & vbNewLine &
                   vbTab & vbTab & vbTab & vbTab & vbTab & "DTA_ULT_ALTERACAO DATETIME)" & vbNewLine &
           "END" & vbNewLine

            ' As in Vendas, each column is added only when sys.columns shows it missing for the
            ' table's OBJECT_ID, and this branch runs only for a table that already exists. Adding
            ' COD_TB_VIA_APLICACAO NOT NULL to a table with rows works only because of DEFAULT '',
            ' which fills every existing row. That also means the key step below succeeds only if
            ' the table had at most one row at that moment, since two rows would both hold '' and
            ' break uniqueness.
            Via_Aplicacao &=
           "ELSE" & vbNewLine &
           "BEGIN" & vbNewLine &
                   vbTab & vbTab & "IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS " & vbNewLine &
                                   vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " WHERE NAME = 'COD_TB_VIA_APLICACAO' AND " & vbNewLine &
                                   vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_VIA_APLICACAO'))" & vbNewLine &
                   vbTab & vbTab & "BEGIN" & vbNewLine &
                   vbTab & vbTab & vbTab & "   ALTER TABLE TB_VIA_APLICACAO" & vbNewLine &
                   vbTab & vbTab & vbTab & vbTab & "  ADD COD_TB_VIA_APLICACAO VARCHAR(2) NOT NULL DEFAULT ''" & vbNewLine &
                   vbTab & vbTab & "END" & vbNewLine &
                   vbTab & vbTab & "IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS " & vbNewLine &
                                   vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " WHERE NAME = 'DSC_TB_VIA_APLICACAO' AND " & vbNewLine &
                                   vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_VIA_APLICACAO'))" & vbNewLine &
                   vbTab & vbTab & "BEGIN" & vbNewLine &
                   vbTab & vbTab & vbTab & "   ALTER TABLE TB_VIA_APLICACAO" & vbNewLine &
                   vbTab & vbTab & vbTab & vbTab & "  ADD DSC_TB_VIA_APLICACAO VARCHAR(20)" & vbNewLine &
                   vbTab & vbTab & "END" & vbNewLine &
                   vbTab & vbTab & "IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS " & vbNewLine &
                                   vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " WHERE NAME = 'DTA_ULT_ALTERACAO' AND " & vbNewLine &
                                   vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_VIA_APLICACAO'))" & vbNewLine &
                   vbTab & vbTab & "BEGIN" & vbNewLine &
                   vbTab & vbTab & vbTab & "   ALTER TABLE TB_VIA_APLICACAO" & vbNewLine &
                   vbTab & vbTab & vbTab & vbTab & "  ADD DTA_ULT_ALTERACAO DATETIME" & vbNewLine &
                   vbTab & vbTab & "END" & vbNewLine &
           "END" & vbNewLine

            ' This step runs after either branch. It is skipped when any object named
            ' TB_VIA_APLICACAO_PK already exists. The ADD CONSTRAINT fails when the table already
            ' has a primary key under another name, or when COD_TB_VIA_APLICACAO contains
            ' duplicate values.
            Via_Aplicacao &=
                "IF NOT EXISTS ( SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_VIA_APLICACAO_PK')" & vbNewLine &
        "BEGIN" & vbNewLine &
                vbTab & vbTab & "ALTER TABLE TB_VIA_APLICACAO" & vbNewLine &
                vbTab & vbTab & vbTab & "ADD CONSTRAINT TB_VIA_APLICACAO_PK PRIMARY KEY (COD_TB_VIA_APLICACAO)" & vbNewLine &
        "END" & vbNewLine

        Catch ex As Exception

            ' An exception during building discards everything built so far and returns the empty
            ' string.
            Via_Aplicacao = String.Empty
            ' Nothing follows the Try block, so leaving here returns the same value as letting the
            ' Catch end normally.
            Exit Function

        End Try

    End Function

End Class
