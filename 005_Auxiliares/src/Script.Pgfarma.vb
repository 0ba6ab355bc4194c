' Builds SQL Server T-SQL scripts as text and hands them back to the caller to run; nothing here
' opens a connection or executes anything. PGFARMA picks one of two scripts by its Boolean flag.
' When the flag is False, the script creates or redefines fourteen views that rename and reshape
' columns from TB_ tables. When it is True, the script creates a SQL login and a matching database
' user with read access. Each object is guarded by a catalog lookup, so the same text works on a
' fresh database and on a re-run. No state is kept between calls, so the output depends only on
' the arguments.
Partial Public Class Script

    ''' <summary>
    ''' Returns the whole script as one CRLF-separated string. sBanco, sUsuario and sSenha are read
    ''' only in the True branch. With False, the views are created in whatever database the
    ''' executing connection is using. The text contains no GO separators and must be sent as one
    ''' batch. CREATE VIEW and ALTER VIEW each have to start their own batch, so every view body is
    ''' wrapped in sp_executesql; that lets the DDL sit inside an IF ... BEGIN ... END block.
    ''' </summary>
    Public Shared Function PGFARMA(ByVal sBanco As String, ByVal sUsuario As String, ByVal sSenha As String, ByVal bUser As Boolean) As String
        ' Starts empty. The False branch overwrites it with its first assignment, and the True
        ' branch appends to this empty value.
        Dim sql As String = ""

        If Not bUser Then

            ' Every view below follows one pattern: look the name up in sys.views, then run either
            ' CREATE VIEW or ALTER VIEW with the same body. The two bodies are separate copies, so
            ' any column change must be made in both. Otherwise a fresh database and an upgraded
            ' one end up with different view definitions. The lines starting with -- are SQL
            ' comments that travel into the generated script as section labels.
            sql = "--clientes" & vbCrLf
            sql = sql & "IF NOT EXISTS (SELECT NAME FROM SYS.VIEWS WHERE NAME = 'CLIENTES')" & vbCrLf
            sql = sql & "BEGIN" & vbCrLf
            ' The view text is a literal inside N'...', so each quote the view needs is doubled
            ' once more. VB '''' becomes '' in the dynamic SQL, which is an empty string in the
            ' view. Likewise '' - '' becomes the separator ' - ', and ''A'' becomes 'A'.
            sql = sql & "EXEC sp_executesql N'CREATE VIEW CLIENTES AS " & vbCrLf
            sql = sql & "SELECT" & vbCrLf
            sql = sql & "C.COD_CLIENTE AS codigocliente," & vbCrLf
            sql = sql & "C.COD_CLIENTE AS codigoclientevisual," & vbCrLf
            ' Only the name is wrapped in ISNULL. Code '42' with a NULL fantasy name gives '42 -
            ' ', while a NULL code makes the whole value NULL under the default NULL-concatenation
            ' behaviour.
            sql = sql & "C.COD_CLIENTE + '' - '' + ISNULL(C.NOME_FANTASIA,'''') AS CodigoVisualNomeCliente, " & vbCrLf
            sql = sql & "ISNULL(C.CNPJ_CPF,'''') AS CpfCnpj, " & vbCrLf
            sql = sql & "ISNULL(E.COD_LOJA,'''') AS codigoloja," & vbCrLf
            sql = sql & "ISNULL(C.NOME_FANTASIA,'''') AS nomecliente," & vbCrLf
            ' The area code and the number are joined with no separator. Either part may be NULL
            ' and becomes '', so a missing DDD still yields the bare number.
            sql = sql & "ISNULL(C.NRO_DDD,'''') + ISNULL(C.NRO_FONE,'''') AS telefone," & vbCrLf
            sql = sql & "C.DTA_NASCIMENTO AS DataNascimento, " & vbCrLf
            sql = sql & "ISNULL(C.FLAG_SEXO,'''') AS Sexo, " & vbCrLf
            ' EstadoCivil has no source column and is the empty string on every row.
            sql = sql & "'''' AS EstadoCivil," & vbCrLf
            sql = sql & "ISNULL(C.NRO_CEP,'''') AS Cep," & vbCrLf
            sql = sql & "ISNULL(C.NOME_LOGRADOURO,'''') AS endereco," & vbCrLf
            sql = sql & "ISNULL(C.NRO_IMOVEL,'''') AS Numero ," & vbCrLf
            sql = sql & "ISNULL(C.BAIRRO,'''') AS Bairro," & vbCrLf
            sql = sql & "ISNULL(C.MUNICIPIO,'''') AS Cidade, " & vbCrLf
            sql = sql & "ISNULL(TB_UF.DSC_UF,'''') AS Estado," & vbCrLf
            sql = sql & "ISNULL(C.NRO_CELULAR,'''') AS Celular," & vbCrLf
            ' Counts the TB_DADOS_VENDAS rows that match both the client and the paired store.
            ' COUNT on a column skips the NULLs a failed left join produces, so a client with no
            ' sales at a store shows 0, not 1.
            sql = sql & "COUNT(DV.COD_CLIENTE) AS QtdVendas" & vbCrLf
            sql = sql & "FROM TB_CLIENTE C (NOLOCK)" & vbCrLf
            ' This ON clause never references the client. Every client is paired with every
            ' TB_EMPRESAS row whose COD_LOJA is not NULL: with three stores, each client yields
            ' three rows, one per codigoloja, each with its own QtdVendas. If TB_EMPRESAS is
            ' empty, the left join still keeps one row per client, with codigoloja ''.
            sql = sql & "LEFT OUTER JOIN TB_EMPRESAS E (NOLOCK) ON " & vbCrLf
            sql = sql & "E.COD_LOJA IN (SELECT COD_LOJA FROM TB_EMPRESAS) " & vbCrLf
            sql = sql & "LEFT OUTER JOIN TB_DADOS_VENDAS DV (NOLOCK) ON" & vbCrLf
            sql = sql & "DV.COD_CLIENTE = C.COD_CLIENTE AND " & vbCrLf
            sql = sql & "DV.COD_LOJA = E.COD_LOJA " & vbCrLf
            sql = sql & "LEFT OUTER JOIN TB_UF (NOLOCK) ON " & vbCrLf
            sql = sql & "TB_UF.UF = C.UF " & vbCrLf
            sql = sql & "WHERE " & vbCrLf
            ' Keeps only clients whose code ISNUMERIC accepts. That function also returns 1 for
            ' strings such as '1e5', '-' or '$', so the filter admits more than plain digit
            ' strings.
            sql = sql & "ISNUMERIC(C.COD_CLIENTE) = 1" & vbCrLf
            ' Every non-aggregated SELECT expression must appear here exactly as written, because
            ' QtdVendas is an aggregate. A column added to CLIENTES needs a matching entry here,
            ' in both the CREATE and ALTER copies, or SQL Server rejects the view.
            sql = sql & "GROUP BY C.COD_CLIENTE," & vbCrLf
            sql = sql & "		 ISNULL(E.COD_LOJA,'''')," & vbCrLf
            sql = sql & "		 ISNULL(C.NOME_FANTASIA,'''')," & vbCrLf
            sql = sql & "		 ISNULL(C.NRO_DDD,'''') + ISNULL(C.NRO_FONE,'''')," & vbCrLf
            sql = sql & "		 ISNULL(C.NOME_LOGRADOURO,'''')," & vbCrLf
            sql = sql & "		 ISNULL(C.CNPJ_CPF,'''')," & vbCrLf
            sql = sql & "		 C.DTA_NASCIMENTO," & vbCrLf
            sql = sql & "		 ISNULL(C.NRO_IMOVEL,'''') ," & vbCrLf
            sql = sql & "		 ISNULL(C.FLAG_SEXO,'''')," & vbCrLf
            sql = sql & "		 ISNULL(C.NRO_CEP,'''')," & vbCrLf
            sql = sql & "		 ISNULL(C.BAIRRO,'''')," & vbCrLf
            sql = sql & "		 ISNULL(C.MUNICIPIO,''''), " & vbCrLf
            sql = sql & "		 ISNULL(TB_UF.DSC_UF,'''')," & vbCrLf
            ' The trailing single quote closes the N'...' literal opened at CREATE VIEW. Dropping
            ' it or doubling it leaves sp_executesql with an unterminated or mismatched string.
            sql = sql & "		 ISNULL(C.NRO_CELULAR,'''')'" & vbCrLf
            sql = sql & "END" & vbCrLf
            sql = sql & "ELSE" & vbCrLf
            sql = sql & "BEGIN" & vbCrLf
            ' Same body as the CREATE above. ALTER VIEW keeps the permissions already granted on
            ' the view, which dropping and recreating it would discard.
            sql = sql & "EXEC sp_executesql N'ALTER VIEW CLIENTES AS " & vbCrLf
            sql = sql & "SELECT" & vbCrLf
            sql = sql & "C.COD_CLIENTE AS codigocliente," & vbCrLf
            sql = sql & "C.COD_CLIENTE AS codigoclientevisual," & vbCrLf
            sql = sql & "C.COD_CLIENTE + '' - '' + ISNULL(C.NOME_FANTASIA,'''') AS CodigoVisualNomeCliente, " & vbCrLf
            sql = sql & "ISNULL(C.CNPJ_CPF,'''') AS CpfCnpj, " & vbCrLf
            sql = sql & "ISNULL(E.COD_LOJA,'''') AS codigoloja," & vbCrLf
            sql = sql & "ISNULL(C.NOME_FANTASIA,'''') AS nomecliente," & vbCrLf
            sql = sql & "ISNULL(C.NRO_DDD,'''') + ISNULL(C.NRO_FONE,'''') AS telefone," & vbCrLf
            sql = sql & "C.DTA_NASCIMENTO AS DataNascimento, " & vbCrLf
            sql = sql & "ISNULL(C.FLAG_SEXO,'''') AS Sexo, " & vbCrLf
            sql = sql & "'''' AS EstadoCivil," & vbCrLf
            sql = sql & "ISNULL(C.NRO_CEP,'''') AS Cep," & vbCrLf
            sql = sql & "ISNULL(C.NOME_LOGRADOURO,'''') AS endereco," & vbCrLf
            sql = sql & "ISNULL(C.NRO_IMOVEL,'''') AS Numero ," & vbCrLf
            sql = sql & "ISNULL(C.BAIRRO,'''') AS Bairro," & vbCrLf
            sql = sql & "ISNULL(C.MUNICIPIO,'''') AS Cidade, " & vbCrLf
            sql = sql & "ISNULL(TB_UF.DSC_UF,'''') AS Estado," & vbCrLf
            sql = sql & "ISNULL(C.NRO_CELULAR,'''') AS Celular," & vbCrLf
            sql = sql & "COUNT(DV.COD_CLIENTE) AS QtdVendas" & vbCrLf
            sql = sql & "FROM TB_CLIENTE C (NOLOCK)" & vbCrLf
            sql = sql & "LEFT OUTER JOIN TB_EMPRESAS E (NOLOCK) ON " & vbCrLf
            sql = sql & "E.COD_LOJA IN (SELECT COD_LOJA FROM TB_EMPRESAS) " & vbCrLf
            sql = sql & "LEFT OUTER JOIN TB_DADOS_VENDAS DV (NOLOCK) ON" & vbCrLf
            sql = sql & "DV.COD_CLIENTE = C.COD_CLIENTE AND " & vbCrLf
            sql = sql & "DV.COD_LOJA = E.COD_LOJA " & vbCrLf
            sql = sql & "LEFT OUTER JOIN TB_UF (NOLOCK) ON " & vbCrLf
            sql = sql & "TB_UF.UF = C.UF " & vbCrLf
            sql = sql & "WHERE " & vbCrLf
            sql = sql & "ISNUMERIC(C.COD_CLIENTE) = 1" & vbCrLf
            sql = sql & "GROUP BY C.COD_CLIENTE," & vbCrLf
            sql = sql & "		 ISNULL(E.COD_LOJA,'''')," & vbCrLf
            sql = sql & "		 ISNULL(C.NOME_FANTASIA,'''')," & vbCrLf
            sql = sql & "		 ISNULL(C.NRO_DDD,'''') + ISNULL(C.NRO_FONE,'''')," & vbCrLf
            sql = sql & "		 ISNULL(C.NOME_LOGRADOURO,'''')," & vbCrLf
            sql = sql & "		 ISNULL(C.CNPJ_CPF,'''')," & vbCrLf
            sql = sql & "		 C.DTA_NASCIMENTO," & vbCrLf
            sql = sql & "		 ISNULL(C.NRO_IMOVEL,'''') ," & vbCrLf
            sql = sql & "		 ISNULL(C.FLAG_SEXO,'''')," & vbCrLf
            sql = sql & "		 ISNULL(C.NRO_CEP,'''')," & vbCrLf
            sql = sql & "		 ISNULL(C.BAIRRO,'''')," & vbCrLf
            sql = sql & "		 ISNULL(C.MUNICIPIO,''''), " & vbCrLf
            sql = sql & "		 ISNULL(TB_UF.DSC_UF,'''')," & vbCrLf
            sql = sql & "		 ISNULL(C.NRO_CELULAR,'''')'" & vbCrLf
            sql = sql & "END" & vbCrLf

            sql = sql & "--codigobarras" & vbCrLf
            sql = sql & "IF NOT EXISTS (SELECT NAME FROM SYS.VIEWS WHERE NAME = 'CODIGOBARRAS')" & vbCrLf
            sql = sql & "BEGIN" & vbCrLf
            ' Both columns carry the product code. The view reads no separate barcode column.
            sql = sql & "EXEC sp_executesql N'CREATE VIEW CODIGOBARRAS AS" & vbCrLf
            sql = sql & "SELECT" & vbCrLf
            sql = sql & "PB.COD_PRODUTO AS CodigoProduto," & vbCrLf
            sql = sql & "PB.COD_PRODUTO AS CodigoBarras" & vbCrLf
            ' A condition on PE in WHERE after a LEFT JOIN discards products with no stock row,
            ' because their NULL status fails = 'A'. A product with several active stock rows
            ' appears once per such row.
            sql = sql & "FROM TB_PRODUTO_BASICO PB (NOLOCK)" & vbCrLf
            sql = sql & "LEFT OUTER JOIN TB_PRODUTO_ESTOQUE PE (NOLOCK) ON" & vbCrLf
            sql = sql & "PE.COD_PRODUTO = PB.COD_PRODUTO" & vbCrLf
            sql = sql & "WHERE" & vbCrLf
            sql = sql & "PE.STATUS_PRODUTO = ''A'' AND " & vbCrLf
            ' Of the five quotes, the first four become '' (an empty string in the view) and the
            ' fifth closes the literal. Products whose code is empty are excluded, and NULL codes
            ' also fail the <> test.
            sql = sql & "PB.COD_PRODUTO <> ''''' " & vbCrLf
            sql = sql & "END" & vbCrLf
            sql = sql & "ELSE" & vbCrLf
            sql = sql & "BEGIN" & vbCrLf
            sql = sql & "EXEC sp_executesql N'ALTER VIEW CODIGOBARRAS AS" & vbCrLf
            sql = sql & "SELECT" & vbCrLf
            sql = sql & "PB.COD_PRODUTO AS CodigoProduto," & vbCrLf
            sql = sql & "PB.COD_PRODUTO AS CodigoBarras" & vbCrLf
            sql = sql & "FROM TB_PRODUTO_BASICO PB (NOLOCK)" & vbCrLf
            sql = sql & "LEFT OUTER JOIN TB_PRODUTO_ESTOQUE PE (NOLOCK) ON" & vbCrLf
            sql = sql & "PE.COD_PRODUTO = PB.COD_PRODUTO" & vbCrLf
            sql = sql & "WHERE" & vbCrLf
            sql = sql & "PE.STATUS_PRODUTO = ''A'' AND " & vbCrLf
            sql = sql & "PB.COD_PRODUTO <> ''''' " & vbCrLf
            sql = sql & "END" & vbCrLf

            sql = sql & "--COMPRAS" & vbCrLf
            sql = sql & "IF NOT EXISTS (SELECT NAME FROM SYS.VIEWS WHERE NAME = 'COMPRAS')" & vbCrLf
            sql = sql & "BEGIN" & vbCrLf
            ' Yields one row per received movement item (FLG_MOVIMENTACAO 'R'), enriched with note
            ' and supplier data when a matching note exists.
            sql = sql & "EXEC sp_executesql N'CREATE VIEW COMPRAS AS" & vbCrLf
            sql = sql & "SELECT" & vbCrLf
            sql = sql & "I.COD_LOJA AS codigoloja," & vbCrLf
            sql = sql & "ISNULL(N.NRO_NOTA,'''') AS NroNf," & vbCrLf
            sql = sql & "I.NRO_MOVIMENTACAO AS codigocompra," & vbCrLf
            ' COD_PRODUTO, FLG_MOVIMENTACAO and STS_ITEM_MOVIMENTACAO are unqualified. Each must
            ' stay unique across the three joined tables, or SQL Server reports it as ambiguous
            ' when the view is compiled.
            sql = sql & "COD_PRODUTO AS codigoproduto," & vbCrLf
            sql = sql & "F.DSC_FANTASIA AS nomefornecedorfantasia," & vbCrLf
            sql = sql & "F.DSC_RAZAO AS nomerazaosocialfornecedor," & vbCrLf
            sql = sql & "ISNULL(I.NRO_CFOP,'''') AS Cfop," & vbCrLf
            sql = sql & "0 AS tipocompra," & vbCrLf
            ' Style 103 renders the emission date as day/month/year text. When no note matched,
            ' the NULL becomes '', so this column is a string, not a date.
            sql = sql & "ISNULL(CONVERT(VARCHAR,N.DTA_EMISSAO,103),'''') AS DataEmissaoNf," & vbCrLf
            ' When no note matched, both note date columns fall back to the movement's own date.
            sql = sql & "ISNULL(N.DTA_HRA_NOTA,I.DTA_MOVIMENTACAO) AS datahoranota," & vbCrLf
            sql = sql & "ISNULL(N.DTA_EMISSAO,I.DTA_MOVIMENTACAO) AS datahoraemissao," & vbCrLf
            ' A missing package quantity counts as 1.
            sql = sql & "ISNULL(I.QTD_EMBALAGEM,1) AS Fracao," & vbCrLf
            sql = sql & "I.QTD_PEDIDO AS Quantidade," & vbCrLf
            ' Unit value is the net value divided by quantity; a NULL or zero quantity divides by
            ' 1 instead. For example, net 30 over quantity 3 gives 10, while net 30 with quantity
            ' 0 gives 30. decimal(38,17) keeps long fractions such as 10/3 instead of rounding
            ' them to four places.
            sql = sql & "CONVERT(decimal(38,17),(I.VLR_LIQUIDO / CASE WHEN ISNULL(I.QTD_PEDIDO,0) = 0 THEN 1 ELSE ISNULL(I.QTD_PEDIDO,0) END)) AS vlrunitario," & vbCrLf
            ' No ISNULL here, so a NULL quantity or item value makes vlrtotal NULL.
            sql = sql & "CONVERT(decimal(19,4),(I.QTD_PEDIDO * I.VLR_ITEM)) AS vlrtotal," & vbCrLf
            ' Gross minus net, with NULLs counted as 0. Quantity 3 at item value 12 with net 30
            ' gives 36 - 30 = 6.
            sql = sql & "CONVERT(decimal(19,4),(ISNULL(I.QTD_PEDIDO,0) * ISNULL(I.VLR_ITEM,0)) - ISNULL(I.VLR_LIQUIDO,0)) AS vlrdesconto," & vbCrLf
            ' Adds the note's extra charges to the item gross without ISNULL. The result is NULL
            ' whenever no note matched or any of VLR_OUTROS, VLR_FRETE or VLR_DESPESAS is NULL.
            sql = sql & "CONVERT(decimal(19,4),(I.QTD_PEDIDO * I.VLR_ITEM) + N.VLR_OUTROS + N.VLR_FRETE + N.VLR_DESPESAS) vlrtotalnota," & vbCrLf
            ' The transfer columns are fixed constants on every purchase row: 0 for the codes and
            ' '' for the date and destination.
            sql = sql & "0 AS codigotransferencia," & vbCrLf
            sql = sql & "0 AS origemtransferencia," & vbCrLf
            sql = sql & "'''' AS datatransferencia," & vbCrLf
            sql = sql & "'''' AS destinotransfencia," & vbCrLf
            sql = sql & "CONVERT(decimal(19,4),I.VLR_LIQUIDO) AS vlrtotalliquido" & vbCrLf
            sql = sql & "FROM TB_ITENS_MOVIMENTACAO I (NOLOCK)" & vbCrLf
            sql = sql & "LEFT OUTER JOIN TB_NOTA N (NOLOCK) ON" & vbCrLf
            ' A note matches only on the same number and store and the exact same datetime as the
            ' movement. A timestamp that differs by a second leaves every N and F column NULL for
            ' that item.
            sql = sql & "N.NRO_NOTA = I.NRO_MOVIMENTACAO AND " & vbCrLf
            sql = sql & "N.COD_LOJA = I.COD_LOJA AND" & vbCrLf
            sql = sql & "N.DTA_HRA_NOTA = I.DTA_MOVIMENTACAO" & vbCrLf
            sql = sql & "LEFT OUTER JOIN TB_FABRICANTE F (NOLOCK) ON" & vbCrLf
            ' The supplier is reached through the note, so it is only filled when the note join
            ' succeeded.
            sql = sql & "F.COD_FABRICANTE = N.COD_RELACIONA" & vbCrLf
            sql = sql & "WHERE" & vbCrLf
            sql = sql & "FLG_MOVIMENTACAO = ''R'' AND" & vbCrLf
            ' A NULL item status is treated as 'A' and kept; only statuses 'C' and 'D' are
            ' removed. The final quote closes the dynamic-SQL literal.
            sql = sql & "ISNULL(STS_ITEM_MOVIMENTACAO,''A'') NOT IN (''C'',''D'')'" & vbCrLf
            sql = sql & "END" & vbCrLf
            sql = sql & "ELSE" & vbCrLf
            sql = sql & "BEGIN" & vbCrLf
            ' Same body as the CREATE branch above; edit both together.
            sql = sql & "EXEC sp_executesql N'ALTER VIEW COMPRAS AS" & vbCrLf
            sql = sql & "SELECT" & vbCrLf
            sql = sql & "I.COD_LOJA AS codigoloja," & vbCrLf
            sql = sql & "ISNULL(N.NRO_NOTA,'''') AS NroNf," & vbCrLf
            sql = sql & "I.NRO_MOVIMENTACAO AS codigocompra," & vbCrLf
            sql = sql & "COD_PRODUTO AS codigoproduto," & vbCrLf
            sql = sql & "F.DSC_FANTASIA AS nomefornecedorfantasia," & vbCrLf
            sql = sql & "F.DSC_RAZAO AS nomerazaosocialfornecedor," & vbCrLf
            sql = sql & "ISNULL(I.NRO_CFOP,'''') AS Cfop," & vbCrLf
            sql = sql & "0 AS tipocompra," & vbCrLf
            sql = sql & "ISNULL(CONVERT(VARCHAR,N.DTA_EMISSAO,103),'''') AS DataEmissaoNf," & vbCrLf
            sql = sql & "ISNULL(N.DTA_HRA_NOTA,I.DTA_MOVIMENTACAO) AS datahoranota," & vbCrLf
            sql = sql & "ISNULL(N.DTA_EMISSAO,I.DTA_MOVIMENTACAO) AS datahoraemissao," & vbCrLf
            sql = sql & "ISNULL(I.QTD_EMBALAGEM,1) AS Fracao," & vbCrLf
            sql = sql & "I.QTD_PEDIDO AS Quantidade," & vbCrLf
            sql = sql & "CONVERT(decimal(38,17),(I.VLR_LIQUIDO / CASE WHEN ISNULL(I.QTD_PEDIDO,0) = 0 THEN 1 ELSE ISNULL(I.QTD_PEDIDO,0) END)) AS vlrunitario," & vbCrLf
            sql = sql & "CONVERT(decimal(19,4),(I.QTD_PEDIDO * I.VLR_ITEM)) AS vlrtotal," & vbCrLf
            sql = sql & "CONVERT(decimal(19,4),(ISNULL(I.QTD_PEDIDO,0) * ISNULL(I.VLR_ITEM,0)) - ISNULL(I.VLR_LIQUIDO,0)) AS vlrdesconto," & vbCrLf
            sql = sql & "CONVERT(decimal(19,4),(I.QTD_PEDIDO * I.VLR_ITEM) + N.VLR_OUTROS + N.VLR_FRETE + N.VLR_DESPESAS) vlrtotalnota," & vbCrLf
            sql = sql & "0 AS codigotransferencia," & vbCrLf
            sql = sql & "0 AS origemtransferencia," & vbCrLf
            sql = sql & "'''' AS datatransferencia," & vbCrLf
            sql = sql & "'''' AS destinotransfencia," & vbCrLf
            sql = sql & "CONVERT(decimal(19,4),I.VLR_LIQUIDO) AS vlrtotalliquido" & vbCrLf
            sql = sql & "FROM TB_ITENS_MOVIMENTACAO I (NOLOCK)" & vbCrLf
            sql = sql & "LEFT OUTER JOIN TB_NOTA N (NOLOCK) ON" & vbCrLf
            sql = sql & "N.NRO_NOTA = I.NRO_MOVIMENTACAO AND " & vbCrLf
            sql = sql & "N.COD_LOJA = I.COD_LOJA AND" & vbCrLf
            sql = sql & "N.DTA_HRA_NOTA = I.DTA_MOVIMENTACAO" & vbCrLf
            sql = sql & "LEFT OUTER JOIN TB_FABRICANTE F (NOLOCK) ON" & vbCrLf
            sql = sql & "F.COD_FABRICANTE = N.COD_RELACIONA " & vbCrLf
            sql = sql & "WHERE" & vbCrLf
            sql = sql & "FLG_MOVIMENTACAO = ''R'' AND" & vbCrLf
            sql = sql & "ISNULL(STS_ITEM_MOVIMENTACAO,''A'') NOT IN (''C'',''D'')'" & vbCrLf
            sql = sql & "END" & vbCrLf

            sql = sql & "--EMPRESAS" & vbCrLf
            sql = sql & "IF NOT EXISTS (SELECT NAME FROM SYS.VIEWS WHERE NAME = 'EMPRESAS')" & vbCrLf
            sql = sql & "BEGIN" & vbCrLf
            ' Renames four TB_EMPRESAS columns with no filter, giving one row per company row.
            sql = sql & "EXEC sp_executesql N'CREATE VIEW EMPRESAS AS" & vbCrLf
            sql = sql & "SELECT" & vbCrLf
            sql = sql & "COD_LOJA AS codigoloja," & vbCrLf
            sql = sql & "DSC_LOJA AS nomeloja," & vbCrLf
            sql = sql & "DSC_RAZAO_SOCIAL AS RazaoSocial, " & vbCrLf
            sql = sql & "NRO_CNPJ AS Cnpj" & vbCrLf
            sql = sql & "FROM TB_EMPRESAS (NOLOCK)'" & vbCrLf
            sql = sql & "END" & vbCrLf
            sql = sql & "ELSE" & vbCrLf
            sql = sql & "BEGIN" & vbCrLf
            sql = sql & "EXEC sp_executesql N'ALTER VIEW EMPRESAS AS" & vbCrLf
            sql = sql & "SELECT" & vbCrLf
            sql = sql & "COD_LOJA AS codigoloja," & vbCrLf
            sql = sql & "DSC_LOJA AS nomeloja," & vbCrLf
            sql = sql & "DSC_RAZAO_SOCIAL AS RazaoSocial, " & vbCrLf
            sql = sql & "NRO_CNPJ AS Cnpj" & vbCrLf
            sql = sql & "FROM TB_EMPRESAS (NOLOCK)'" & vbCrLf
            sql = sql & "END" & vbCrLf

            sql = sql & "--ESTOQUE" & vbCrLf
            sql = sql & "IF NOT EXISTS (SELECT NAME FROM SYS.VIEWS WHERE NAME = 'ESTOQUE')" & vbCrLf
            sql = sql & "BEGIN" & vbCrLf
            ' Gives one row per active stock row of products whose code is non-empty. The same
            ' WHERE on PE discards products with no stock row, as in CODIGOBARRAS.
            sql = sql & "EXEC sp_executesql N'CREATE VIEW ESTOQUE AS" & vbCrLf
            sql = sql & "SELECT" & vbCrLf
            sql = sql & "PB.COD_PRODUTO AS codigoproduto," & vbCrLf
            sql = sql & "PE.COD_LOJA AS codigoloja," & vbCrLf
            sql = sql & "PB.DSC_PRODUTO AS nomeproduto," & vbCrLf
            ' permitecompra is the constant 1 on every row.
            sql = sql & "1 AS permitecompra," & vbCrLf
            sql = sql & "PE.QTA_ESTOQUE AS qtdestoque," & vbCrLf
            sql = sql & "PE.QTA_ESTOQUE_MINIMO AS qtdestoqueminimo," & vbCrLf
            ' Converts the purchase price to a per-unit price. VALOR_COMPRA 24 with QTA_EMBALAGEM
            ' 12 gives 2.0000. A package quantity that is NULL or 0 divides by 1, giving 24.0000.
            sql = sql & "CONVERT(DECIMAL(19,4),PE.VALOR_COMPRA / CASE WHEN ISNULL(PE.QTA_EMBALAGEM,1) = 0 THEN 1 ELSE ISNULL(PE.QTA_EMBALAGEM,1) END) AS vlrprecocompra," & vbCrLf
            sql = sql & "CONVERT(DECIMAL(19,4), PE.VALOR_VENDA) AS vlrprecovenda," & vbCrLf
            ' DSC_PRODUTO is unqualified and has no ISNULL, so a NULL description makes
            ' codigonomeproduto NULL.
            sql = sql & "PB.COD_PRODUTO + '' - '' + DSC_PRODUTO AS codigonomeproduto," & vbCrLf
            ' CONVERT(DATE, ...) drops the time part of the last purchase and last sale
            ' timestamps.
            sql = sql & "CONVERT(DATE,PE.DTA_ULTIMA_COMPRA) AS ultimacompra," & vbCrLf
            sql = sql & "CONVERT(DATE,PE.DTA_ULTIMA_VENDA) AS ultimavenda," & vbCrLf
            ' A stock of 0, a negative stock or a NULL stock gives 'Quebra'. A stock of 5 gives
            ' 'SemQuebra'.
            sql = sql & "CASE WHEN ISNULL(PE.QTA_ESTOQUE,0) <= 0 THEN ''Quebra'' ELSE ''SemQuebra'' END AS quebraestoque," & vbCrLf
            sql = sql & "PE.QTA_DEMANDA_CALCULADA AS qtddemanda" & vbCrLf
            sql = sql & "FROM TB_PRODUTO_BASICO PB (NOLOCK)" & vbCrLf
            sql = sql & "LEFT OUTER JOIN TB_PRODUTO_ESTOQUE PE (NOLOCK) ON" & vbCrLf
            sql = sql & "PE.COD_PRODUTO = PB.COD_PRODUTO" & vbCrLf
            sql = sql & "WHERE" & vbCrLf
            sql = sql & "PE.STATUS_PRODUTO = ''A'' AND " & vbCrLf
            sql = sql & "PB.COD_PRODUTO <> ''''' " & vbCrLf
            sql = sql & "END" & vbCrLf
            sql = sql & "ELSE" & vbCrLf
            sql = sql & "BEGIN" & vbCrLf
            sql = sql & "EXEC sp_executesql N'ALTER VIEW ESTOQUE AS" & vbCrLf
            sql = sql & "SELECT" & vbCrLf
            sql = sql & "PB.COD_PRODUTO AS codigoproduto," & vbCrLf
            sql = sql & "PE.COD_LOJA AS codigoloja," & vbCrLf
            sql = sql & "PB.DSC_PRODUTO AS nomeproduto," & vbCrLf
            sql = sql & "1 AS permitecompra," & vbCrLf
            sql = sql & "PE.QTA_ESTOQUE AS qtdestoque," & vbCrLf
            sql = sql & "PE.QTA_ESTOQUE_MINIMO AS qtdestoqueminimo," & vbCrLf
            sql = sql & "CONVERT(DECIMAL(19,4),PE.VALOR_COMPRA / CASE WHEN ISNULL(PE.QTA_EMBALAGEM,1) = 0 THEN 1 ELSE ISNULL(PE.QTA_EMBALAGEM,1) END) AS vlrprecocompra," & vbCrLf
            sql = sql & "CONVERT(DECIMAL(19,4), PE.VALOR_VENDA) AS vlrprecovenda," & vbCrLf
            sql = sql & "PB.COD_PRODUTO + '' - '' + DSC_PRODUTO AS codigonomeproduto," & vbCrLf
            sql = sql & "CONVERT(DATE,PE.DTA_ULTIMA_COMPRA) AS ultimacompra," & vbCrLf
            sql = sql & "CONVERT(DATE,PE.DTA_ULTIMA_VENDA) AS ultimavenda," & vbCrLf
            sql = sql & "CASE WHEN ISNULL(PE.QTA_ESTOQUE,0) <= 0 THEN ''Quebra'' ELSE ''SemQuebra'' END AS quebraestoque," & vbCrLf
            sql = sql & "PE.QTA_DEMANDA_CALCULADA AS qtddemanda" & vbCrLf
            sql = sql & "FROM TB_PRODUTO_BASICO PB (NOLOCK)" & vbCrLf
            sql = sql & "LEFT OUTER JOIN TB_PRODUTO_ESTOQUE PE (NOLOCK) ON" & vbCrLf
            sql = sql & "PE.COD_PRODUTO = PB.COD_PRODUTO" & vbCrLf
            sql = sql & "WHERE" & vbCrLf
            sql = sql & "PE.STATUS_PRODUTO = ''A'' AND " & vbCrLf
            sql = sql & "PB.COD_PRODUTO <> ''''' " & vbCrLf
            sql = sql & "END" & vbCrLf

            sql = sql & "--FINANCEIRO" & vbCrLf
            sql = sql & "IF NOT EXISTS (SELECT NAME FROM SYS.VIEWS WHERE NAME = 'FINANCEIRO')" & vbCrLf
            sql = sql & "BEGIN" & vbCrLf
            ' Gives one row per TB_TITULO_FINANCEIRO row with no status or date filter, so settled
            ' and open titles both appear.
            sql = sql & "EXEC sp_executesql N'CREATE VIEW FINANCEIRO AS" & vbCrLf
            sql = sql & "SELECT" & vbCrLf
            sql = sql & "T.COD_LOJA AS CodigoLoja," & vbCrLf
            sql = sql & "T.NRO_TITULO_FINANCEIRO AS CodigoLancamento," & vbCrLf
            sql = sql & "T.NRO_TITULO_FINANCEIRO AS NroDocumento," & vbCrLf
            ' Only flag 'C' gives RECEITA. A NULL flag or any other value gives DESPESA.
            sql = sql & "CASE WHEN T.FLG_TITULO_FINANCEIRO = ''C'' THEN ''RECEITA'' ELSE ''DESPESA'' END AS Tipo," & vbCrLf
            sql = sql & "T.STS_TITULO_FINANCEIRO AS Status," & vbCrLf
            sql = sql & "T.DTA_EMISSAO AS DataEmissao," & vbCrLf
            sql = sql & "T.DTA_VENCIMENTO AS DataVencimento," & vbCrLf
            sql = sql & "T.DTA_PAGAMENTO AS DataBaixa," & vbCrLf
            sql = sql & "'''' As Grupo,	" & vbCrLf
            sql = sql & "'''' AS Categoria," & vbCrLf
            sql = sql & "T.DSC_OBSERVACAO AS Historico," & vbCrLf
            ' VlrMulta comes from VLR_JUROS. VlrFinal and VlrDocumento below both repeat
            ' VLR_TITULO.
            sql = sql & "T.VLR_JUROS AS VlrMulta," & vbCrLf
            sql = sql & "T.VLR_TITULO AS VlrFinal," & vbCrLf
            ' Shows the instalment as current/total, with each NULL replaced by 1. Current 2 of 3
            ' gives '2/3', and both NULL gives '1/1'.
            sql = sql & "CONVERT(VARCHAR,ISNULL(T.NRO_PARCELA_ATUAL,1)) + ''/'' + CONVERT(VARCHAR,ISNULL(T.NRO_PARCELA,1)) AS Parcela," & vbCrLf
            ' Both joins run on COD_RELACIONADO for every title. These CASEs pick the client side
            ' for flag 'C' and the TB_FABRICANTE side otherwise, so a code that exists in both
            ' tables still shows only the side the flag selects.
            sql = sql & "CASE WHEN T.FLG_TITULO_FINANCEIRO = ''C'' THEN C.NOME_FANTASIA ELSE F.DSC_FANTASIA END AS NomeFantasiaFornecedor," & vbCrLf
            sql = sql & "CASE WHEN T.FLG_TITULO_FINANCEIRO = ''C'' THEN C.RAZAO_SOCIAL ELSE F.DSC_RAZAO END AS RazaoSocialFornecedor," & vbCrLf
            sql = sql & "CASE WHEN T.FLG_TITULO_FINANCEIRO = ''C'' THEN C.CNPJ_CPF ELSE F.CNPJCPF END AS CnpjFornecedor," & vbCrLf
            ' The group and category columns are empty-string constants.
            sql = sql & "'''' AS CodigoGrupo," & vbCrLf
            sql = sql & "'''' AS CodigoCategoria," & vbCrLf
            sql = sql & "T.VLR_TITULO AS VlrDocumento," & vbCrLf
            sql = sql & "T.VLR_DESCONTO AS VlrDesconto" & vbCrLf
            sql = sql & "FROM TB_TITULO_FINANCEIRO T (NOLOCK)" & vbCrLf
            sql = sql & "LEFT OUTER JOIN TB_CLIENTE C (NOLOCK) ON" & vbCrLf
            sql = sql & "C.COD_CLIENTE = T.COD_RELACIONADO" & vbCrLf
            sql = sql & "LEFT OUTER JOIN TB_FABRICANTE F (NOLOCK) ON" & vbCrLf
            sql = sql & "F.COD_FABRICANTE = T.COD_RELACIONADO'" & vbCrLf
            sql = sql & "END" & vbCrLf
            sql = sql & "ELSE" & vbCrLf
            sql = sql & "BEGIN" & vbCrLf
            sql = sql & "EXEC sp_executesql N'ALTER VIEW FINANCEIRO AS" & vbCrLf
            sql = sql & "SELECT" & vbCrLf
            sql = sql & "T.COD_LOJA AS CodigoLoja," & vbCrLf
            sql = sql & "T.NRO_TITULO_FINANCEIRO AS CodigoLancamento," & vbCrLf
            sql = sql & "T.NRO_TITULO_FINANCEIRO AS NroDocumento," & vbCrLf
            sql = sql & "CASE WHEN T.FLG_TITULO_FINANCEIRO = ''C'' THEN ''RECEITA'' ELSE ''DESPESA'' END AS Tipo," & vbCrLf
            sql = sql & "T.STS_TITULO_FINANCEIRO AS Status," & vbCrLf
            sql = sql & "T.DTA_EMISSAO AS DataEmissao," & vbCrLf
            sql = sql & "T.DTA_VENCIMENTO AS DataVencimento," & vbCrLf
            sql = sql & "T.DTA_PAGAMENTO AS DataBaixa," & vbCrLf
            sql = sql & "'''' As Grupo,	" & vbCrLf
            sql = sql & "'''' AS Categoria," & vbCrLf
            sql = sql & "T.DSC_OBSERVACAO AS Historico," & vbCrLf
            sql = sql & "T.VLR_JUROS AS VlrMulta," & vbCrLf
            sql = sql & "T.VLR_TITULO AS VlrFinal," & vbCrLf
            sql = sql & "CONVERT(VARCHAR,ISNULL(T.NRO_PARCELA_ATUAL,1)) + ''/'' + CONVERT(VARCHAR,ISNULL(T.NRO_PARCELA,1)) AS Parcela," & vbCrLf
            sql = sql & "CASE WHEN T.FLG_TITULO_FINANCEIRO = ''C'' THEN C.NOME_FANTASIA ELSE F.DSC_FANTASIA END AS NomeFantasiaFornecedor," & vbCrLf
            sql = sql & "CASE WHEN T.FLG_TITULO_FINANCEIRO = ''C'' THEN C.RAZAO_SOCIAL ELSE F.DSC_RAZAO END AS RazaoSocialFornecedor," & vbCrLf
            sql = sql & "CASE WHEN T.FLG_TITULO_FINANCEIRO = ''C'' THEN C.CNPJ_CPF ELSE F.CNPJCPF END AS CnpjFornecedor," & vbCrLf
            sql = sql & "'''' AS CodigoGrupo," & vbCrLf
            sql = sql & "'''' AS CodigoCategoria," & vbCrLf
            sql = sql & "T.VLR_TITULO AS VlrDocumento," & vbCrLf
            sql = sql & "T.VLR_DESCONTO AS VlrDesconto" & vbCrLf
            sql = sql & "FROM TB_TITULO_FINANCEIRO T (NOLOCK)" & vbCrLf
            sql = sql & "LEFT OUTER JOIN TB_CLIENTE C (NOLOCK) ON" & vbCrLf
            sql = sql & "C.COD_CLIENTE = T.COD_RELACIONADO" & vbCrLf
            sql = sql & "LEFT OUTER JOIN TB_FABRICANTE F (NOLOCK) ON" & vbCrLf
            sql = sql & "F.COD_FABRICANTE = T.COD_RELACIONADO'" & vbCrLf
            sql = sql & "END" & vbCrLf

            sql = sql & "--FORNECEDORES" & vbCrLf
            sql = sql & "IF NOT EXISTS (SELECT NAME FROM SYS.VIEWS WHERE NAME = 'FORNECEDORES')" & vbCrLf
            sql = sql & "BEGIN" & vbCrLf
            ' Lists TB_FABRICANTE rows whose type is A, D or F; NULL types fail IN and are
            ' excluded. Unlike the other views, this query carries no NOLOCK hint, so it reads
            ' under the session's normal isolation level.
            sql = sql & "EXEC sp_executesql N'CREATE VIEW FORNECEDORES AS" & vbCrLf
            sql = sql & "SELECT" & vbCrLf
            sql = sql & "ISNULL(DSC_RAZAO,'''') AS RazaoSocial," & vbCrLf
            sql = sql & "ISNULL(DSC_FANTASIA,'''') AS NomeFantasia," & vbCrLf
            sql = sql & "ISNULL(CNPJCPF,'''') AS Cnpj," & vbCrLf
            sql = sql & "ISNULL(COD_FABRICANTE,'''') AS CodigoFornecedor" & vbCrLf
            sql = sql & "FROM TB_FABRICANTE" & vbCrLf
            sql = sql & "WHERE" & vbCrLf
            sql = sql & "COD_TIPO_FABRICANTE IN (''A'',''D'',''F'')'" & vbCrLf
            sql = sql & "END" & vbCrLf
            sql = sql & "ELSE" & vbCrLf
            sql = sql & "BEGIN" & vbCrLf
            sql = sql & "EXEC sp_executesql N'ALTER VIEW FORNECEDORES AS" & vbCrLf
            sql = sql & "SELECT" & vbCrLf
            sql = sql & "ISNULL(DSC_RAZAO,'''') AS RazaoSocial," & vbCrLf
            sql = sql & "ISNULL(DSC_FANTASIA,'''') AS NomeFantasia," & vbCrLf
            sql = sql & "ISNULL(CNPJCPF,'''') AS Cnpj," & vbCrLf
            sql = sql & "ISNULL(COD_FABRICANTE,'''') AS CodigoFornecedor" & vbCrLf
            sql = sql & "FROM TB_FABRICANTE" & vbCrLf
            sql = sql & "WHERE" & vbCrLf
            sql = sql & "COD_TIPO_FABRICANTE IN (''A'',''D'',''F'')'" & vbCrLf
            sql = sql & "END" & vbCrLf

            sql = sql & "--FUNCIONARIOS" & vbCrLf
            sql = sql & "IF NOT EXISTS (SELECT NAME FROM SYS.VIEWS WHERE NAME = 'FUNCIONARIOS')" & vbCrLf
            sql = sql & "BEGIN" & vbCrLf
            ' Gives one row per active system user per store found in TB_ACESSOS, with the
            ' commission group's description shown as cargo.
            sql = sql & "EXEC sp_executesql N'CREATE VIEW FUNCIONARIOS AS" & vbCrLf
            sql = sql & "SELECT" & vbCrLf
            sql = sql & "U.COD_USUARIO_SISTEMA As codigofuncionario," & vbCrLf
            sql = sql & "U.DSC_USUARIO_SISTEMA AS nomefuncionario," & vbCrLf
            sql = sql & "A.COD_LOJA AS codigoloja, " & vbCrLf
            ' Both parts are wrapped in ISNULL. A user with code 'X' and no description gives 'X -
            ' '.
            sql = sql & "ISNULL(U.COD_USUARIO_SISTEMA,'''') + '' - '' + ISNULL(U.DSC_USUARIO_SISTEMA,'''') AS CodigoNomeFuncionario, " & vbCrLf
            sql = sql & "G.DSC_GRUPO_COMISSAO AS cargo," & vbCrLf
            ' The WHERE clause below keeps only users with ST_REG 'A', so Ativo is 'A' on every
            ' row this view returns.
            sql = sql & "CASE WHEN ISNULL(U.ST_REG,''A'') = ''A'' THEN ''A'' ELSE ''I'' END AS Ativo," & vbCrLf
            ' Telefone is an empty-string constant.
            sql = sql & "'''' AS Telefone" & vbCrLf
            sql = sql & "FROM TB_USUARIO_SISTEMA U (NOLOCK)" & vbCrLf
            sql = sql & "LEFT OUTER JOIN TB_GRUPO_COMISSAO G (NOLOCK) ON" & vbCrLf
            sql = sql & "G.COD_GRUPO_COMISSAO = U.COD_GRUPO_COMISSAO" & vbCrLf
            sql = sql & "LEFT OUTER JOIN TB_ACESSOS A (NOLOCK) ON" & vbCrLf
            sql = sql & "A.COD_USUARIO_SISTEMA = U.COD_USUARIO_SISTEMA" & vbCrLf
            sql = sql & "WHERE" & vbCrLf
            sql = sql & "U.ST_REG = ''A''" & vbCrLf
            ' There is no aggregate, so this GROUP BY acts as DISTINCT. A user with several
            ' TB_ACESSOS rows for the same store appears once for that store, and a user with no
            ' access rows appears once with a NULL codigoloja.
            sql = sql & "GROUP BY U.COD_USUARIO_SISTEMA," & vbCrLf
            sql = sql & "      U.DSC_USUARIO_SISTEMA," & vbCrLf
            sql = sql & "		G.DSC_GRUPO_COMISSAO, " & vbCrLf
            sql = sql & "		CASE WHEN ISNULL(U.ST_REG,''A'') = ''A'' THEN ''A'' ELSE ''I'' END," & vbCrLf
            sql = sql & "      A.COD_LOJA'" & vbCrLf
            sql = sql & "END" & vbCrLf
            sql = sql & "ELSE" & vbCrLf
            sql = sql & "BEGIN" & vbCrLf
            sql = sql & "EXEC sp_executesql N'ALTER VIEW FUNCIONARIOS AS" & vbCrLf
            sql = sql & "SELECT" & vbCrLf
            sql = sql & "U.COD_USUARIO_SISTEMA As codigofuncionario," & vbCrLf
            sql = sql & "U.DSC_USUARIO_SISTEMA AS nomefuncionario," & vbCrLf
            sql = sql & "A.COD_LOJA AS codigoloja, " & vbCrLf
            sql = sql & "ISNULL(U.COD_USUARIO_SISTEMA,'''') + '' - '' + ISNULL(U.DSC_USUARIO_SISTEMA,'''') AS CodigoNomeFuncionario, " & vbCrLf
            sql = sql & "G.DSC_GRUPO_COMISSAO AS cargo," & vbCrLf
            sql = sql & "CASE WHEN ISNULL(U.ST_REG,''A'') = ''A'' THEN ''A'' ELSE ''I'' END AS Ativo," & vbCrLf
            sql = sql & "'''' AS Telefone" & vbCrLf
            sql = sql & "FROM TB_USUARIO_SISTEMA U (NOLOCK)" & vbCrLf
            sql = sql & "LEFT OUTER JOIN TB_GRUPO_COMISSAO G (NOLOCK) ON" & vbCrLf
            sql = sql & "G.COD_GRUPO_COMISSAO = U.COD_GRUPO_COMISSAO" & vbCrLf
            sql = sql & "LEFT OUTER JOIN TB_ACESSOS A (NOLOCK) ON" & vbCrLf
            sql = sql & "A.COD_USUARIO_SISTEMA = U.COD_USUARIO_SISTEMA" & vbCrLf
            sql = sql & "WHERE" & vbCrLf
            sql = sql & "U.ST_REG = ''A''" & vbCrLf
            sql = sql & "GROUP BY U.COD_USUARIO_SISTEMA," & vbCrLf
            sql = sql & "      U.DSC_USUARIO_SISTEMA," & vbCrLf
            sql = sql & "		G.DSC_GRUPO_COMISSAO, " & vbCrLf
            sql = sql & "		CASE WHEN ISNULL(U.ST_REG,''A'') = ''A'' THEN ''A'' ELSE ''I'' END," & vbCrLf
            sql = sql & "      A.COD_LOJA'" & vbCrLf
            sql = sql & "END" & vbCrLf

            sql = sql & "--MOVIMENTACAOESTOQUE" & vbCrLf
            sql = sql & "IF NOT EXISTS (SELECT NAME FROM SYS.VIEWS WHERE NAME = 'MOVIMENTACAOESTOQUE')" & vbCrLf
            sql = sql & "BEGIN" & vbCrLf
            ' Gives one row per movement item of every type except 'N' and 'I', with the raw flag
            ' kept next to its text label.
            sql = sql & "EXEC sp_executesql N'CREATE VIEW MOVIMENTACAOESTOQUE AS" & vbCrLf
            sql = sql & "SELECT" & vbCrLf
            sql = sql & "I.COD_LOJA AS CodigoLoja," & vbCrLf
            sql = sql & "I.COD_PRODUTO AS CodigoProduto," & vbCrLf
            sql = sql & "I.DTA_MOVIMENTACAO AS DataMovimentacao," & vbCrLf
            sql = sql & "I.FLG_MOVIMENTACAO," & vbCrLf
            ' Flags V, R, T and M get named labels, and any other surviving flag gives OUTROS.
            ' Because the WHERE clause removes 'I', the INVENTÁRIO branch produces no rows.
            sql = sql & "CASE WHEN I.FLG_MOVIMENTACAO = ''V'' THEN ''VENDA''" & vbCrLf
            sql = sql & "     WHEN I.FLG_MOVIMENTACAO = ''R'' THEN ''COMPRA''" & vbCrLf
            sql = sql & "	 WHEN I.FLG_MOVIMENTACAO = ''T'' THEN ''TRANSFERÊNCIA''" & vbCrLf
            sql = sql & "	 WHEN I.FLG_MOVIMENTACAO = ''M'' THEN ''MOVIMENTAÇÃO''" & vbCrLf
            sql = sql & "	 WHEN I.FLG_MOVIMENTACAO = ''I'' THEN ''INVENTÁRIO''" & vbCrLf
            sql = sql & "	 ELSE ''OUTROS'' END AS TipoMovimentacao ," & vbCrLf
            ' CONVERT to INT truncates toward zero, so a quantity of 2.7 shows as 2 and -2.7 as
            ' -2. Fractional stock is lost in all three columns.
            sql = sql & "CONVERT(INT,I.QTD_ESTOQUE_ANTERIOR) AS EstoqueAnterior," & vbCrLf
            sql = sql & "CONVERT(INT,I.QTD_PEDIDO) AS Quantidade," & vbCrLf
            sql = sql & "CONVERT(INT,I.QTD_ESTOQUE) AS Estoque," & vbCrLf
            sql = sql & "VLR_COMPRA AS VlrPrecoCompra," & vbCrLf
            sql = sql & "VLR_ITEM AS VlrPrecoVenda," & vbCrLf
            sql = sql & "I.COD_VENDEDOR AS Usuario" & vbCrLf
            sql = sql & "FROM TB_ITENS_MOVIMENTACAO I (NOLOCK)" & vbCrLf
            sql = sql & "WHERE" & vbCrLf
            ' Rows with a NULL flag are dropped too, because NOT IN with a NULL operand is never
            ' true.
            sql = sql & "I.FLG_MOVIMENTACAO NOT IN (''N'',''I'')'" & vbCrLf
            sql = sql & "END" & vbCrLf
            sql = sql & "ELSE" & vbCrLf
            sql = sql & "BEGIN" & vbCrLf
            sql = sql & "EXEC sp_executesql N'ALTER VIEW MOVIMENTACAOESTOQUE AS" & vbCrLf
            sql = sql & "SELECT" & vbCrLf
            sql = sql & "I.COD_LOJA AS CodigoLoja," & vbCrLf
            sql = sql & "I.COD_PRODUTO AS CodigoProduto," & vbCrLf
            sql = sql & "I.DTA_MOVIMENTACAO AS DataMovimentacao," & vbCrLf
            sql = sql & "I.FLG_MOVIMENTACAO," & vbCrLf
            sql = sql & "CASE WHEN I.FLG_MOVIMENTACAO = ''V'' THEN ''VENDA''" & vbCrLf
            sql = sql & "     WHEN I.FLG_MOVIMENTACAO = ''R'' THEN ''COMPRA''" & vbCrLf
            sql = sql & "	 WHEN I.FLG_MOVIMENTACAO = ''T'' THEN ''TRANSFERÊNCIA''" & vbCrLf
            sql = sql & "	 WHEN I.FLG_MOVIMENTACAO = ''M'' THEN ''MOVIMENTAÇÃO''" & vbCrLf
            sql = sql & "	 WHEN I.FLG_MOVIMENTACAO = ''I'' THEN ''INVENTÁRIO''" & vbCrLf
            sql = sql & "	 ELSE ''OUTROS'' END AS TipoMovimentacao ," & vbCrLf
            sql = sql & "CONVERT(INT,I.QTD_ESTOQUE_ANTERIOR) AS EstoqueAnterior," & vbCrLf
            sql = sql & "CONVERT(INT,I.QTD_PEDIDO) AS Quantidade," & vbCrLf
            sql = sql & "CONVERT(INT,I.QTD_ESTOQUE) AS Estoque," & vbCrLf
            sql = sql & "VLR_COMPRA AS VlrPrecoCompra," & vbCrLf
            sql = sql & "VLR_ITEM AS VlrPrecoVenda," & vbCrLf
            sql = sql & "I.COD_VENDEDOR AS Usuario" & vbCrLf
            sql = sql & "FROM TB_ITENS_MOVIMENTACAO I (NOLOCK)" & vbCrLf
            sql = sql & "WHERE" & vbCrLf
            sql = sql & "I.FLG_MOVIMENTACAO NOT IN (''N'',''I'')'" & vbCrLf
            sql = sql & "END" & vbCrLf

            sql = sql & "--PRODUTOS" & vbCrLf
            sql = sql & "IF NOT EXISTS (SELECT NAME FROM SYS.VIEWS WHERE NAME = 'PRODUTOS')" & vbCrLf
            sql = sql & "BEGIN" & vbCrLf
            ' There is no status filter, so inactive products appear with Ativo '0'. Rows multiply
            ' across the left joins: a product with 2 stock rows and 3 TB_PRODUTO_RELACIONA rows
            ' yields 6 rows that differ in codigoloja and PrincipioAtivo.
            sql = sql & "EXEC sp_executesql N'CREATE VIEW PRODUTOS as" & vbCrLf
            sql = sql & "SELECT" & vbCrLf
            sql = sql & "PE.COD_LOJA AS codigoloja," & vbCrLf
            sql = sql & "PB.COD_PRODUTO AS codigoproduto," & vbCrLf
            sql = sql & "PB.DSC_PRODUTO AS nomeproduto," & vbCrLf
            sql = sql & "PB.COD_PRODUTO + '' - '' + DSC_PRODUTO AS codigonomeproduto," & vbCrLf
            ' codigobarras repeats the product code, matching the CODIGOBARRAS view.
            sql = sql & "PB.COD_PRODUTO AS codigobarras," & vbCrLf
            sql = sql & "LP.DSC_LINHA_PRODUTO AS nomegrupo," & vbCrLf
            sql = sql & "PB.COD_ATRIBUTO_1 AS codigocategoria," & vbCrLf
            sql = sql & "LP.COD_LINHA_PRODUTO AS codigogrupo," & vbCrLf
            sql = sql & "AT1.DSC_ATRIBUTO_1 AS nomecategoria," & vbCrLf
            sql = sql & "FA.DSC_FANTASIA AS nomelaboratorio," & vbCrLf
            ' The inclusion date is rendered as day/month/year text in style 103, not as a date
            ' value.
            sql = sql & "CONVERT(VARCHAR,PB.DTA_INCLUSAO,103) AS datacadastro," & vbCrLf
            ' A NULL status counts as active, so only a status that is non-NULL and not 'A' yields
            ' '0'.
            sql = sql & "CASE WHEN ISNULL(STATUS_PRODUTO,''A'') = ''A'' THEN ''1'' ELSE ''0'' END AS Ativo," & vbCrLf
            ' Each part is wrapped in ISNULL, so a product with no line, category or manufacturer
            ' gets ' - ' rather than NULL in these three columns.
            sql = sql & "ISNULL(LP.COD_LINHA_PRODUTO,'''') + '' - '' + ISNULL(LP.DSC_LINHA_PRODUTO,'''') AS codigoNomegrupo," & vbCrLf
            sql = sql & "ISNULL(PB.COD_ATRIBUTO_1,'''') + '' - '' + ISNULL(AT1.DSC_ATRIBUTO_1,'''') AS codigoNomecategoria," & vbCrLf
            sql = sql & "ISNULL(FA.COD_FABRICANTE,'''') + '' - '' + ISNULL(FA.DSC_FANTASIA,'''') AS Codigonomelaboratorio," & vbCrLf
            sql = sql & "FA.COD_FABRICANTE AS Codigolaboratorio," & vbCrLf
            sql = sql & "PD.DSC_DETALHE AS PrincipioAtivo, " & vbCrLf
            sql = sql & "PB.COD_ATRIBUTO_2 AS codigosubgrupo," & vbCrLf
            sql = sql & "AT2.DSC_ATRIBUTO_2 AS nomesubgrupo" & vbCrLf
            sql = sql & "FROM TB_PRODUTO_BASICO PB (NOLOCK)" & vbCrLf
            sql = sql & "LEFT OUTER JOIN TB_PRODUTO_ESTOQUE PE (NOLOCK) ON" & vbCrLf
            sql = sql & "PE.COD_PRODUTO = PB.COD_PRODUTO" & vbCrLf
            sql = sql & "LEFT OUTER JOIN TB_ATRIBUTO_1 AT1 (NOLOCK) ON" & vbCrLf
            sql = sql & "AT1.COD_ATRIBUTO_1 = PB.COD_ATRIBUTO_1" & vbCrLf
            sql = sql & "LEFT OUTER JOIN TB_ATRIBUTO_2 AT2 (NOLOCK) ON" & vbCrLf
            sql = sql & "AT2.COD_ATRIBUTO_2 = PB.COD_ATRIBUTO_2" & vbCrLf
            sql = sql & "LEFT OUTER JOIN TB_LINHA_PRODUTO LP (NOLOCK) ON" & vbCrLf
            sql = sql & "LP.COD_LINHA_PRODUTO = PB.COD_LINHA_PRODUTO" & vbCrLf
            sql = sql & "LEFT OUTER JOIN TB_FABRICANTE FA (NOLOCK) ON" & vbCrLf
            sql = sql & "FA.COD_FABRICANTE = PB.COD_FABRICANTE" & vbCrLf
            ' Active ingredients come through the relation table. Each related detail produces a
            ' separate row, so the PrincipioAtivo values for a product are never combined into
            ' one.
            sql = sql & "LEFT OUTER JOIN TB_PRODUTO_RELACIONA PR (NOLOCK) ON" & vbCrLf
            sql = sql & "PR.COD_PRODUTO = PB.COD_PRODUTO" & vbCrLf
            sql = sql & "LEFT OUTER JOIN TB_PRODUTO_DETALHE PD (NOLOCK) ON" & vbCrLf
            sql = sql & "PD.COD_DETALHE = PR.COD_DETALHE" & vbCrLf
            sql = sql & "WHERE" & vbCrLf
            ' Excludes products whose code is the empty string. The last quote, after a space,
            ' closes the dynamic-SQL literal.
            sql = sql & "PB.COD_PRODUTO <> '''' '" & vbCrLf
            sql = sql & "END" & vbCrLf
            sql = sql & "ELSE" & vbCrLf
            sql = sql & "BEGIN" & vbCrLf
            sql = sql & "EXEC sp_executesql N'ALTER VIEW  PRODUTOS as" & vbCrLf
            sql = sql & "SELECT" & vbCrLf
            sql = sql & "PE.COD_LOJA AS codigoloja," & vbCrLf
            sql = sql & "PB.COD_PRODUTO AS codigoproduto," & vbCrLf
            sql = sql & "PB.DSC_PRODUTO AS nomeproduto," & vbCrLf
            sql = sql & "PB.COD_PRODUTO + '' - '' + DSC_PRODUTO AS codigonomeproduto," & vbCrLf
            sql = sql & "PB.COD_PRODUTO AS codigobarras," & vbCrLf
            sql = sql & "LP.DSC_LINHA_PRODUTO AS nomegrupo," & vbCrLf
            sql = sql & "PB.COD_ATRIBUTO_1 AS codigocategoria," & vbCrLf
            sql = sql & "LP.COD_LINHA_PRODUTO AS codigogrupo," & vbCrLf
            sql = sql & "AT1.DSC_ATRIBUTO_1 AS nomecategoria," & vbCrLf
            sql = sql & "FA.DSC_FANTASIA AS nomelaboratorio," & vbCrLf
            sql = sql & "CONVERT(VARCHAR,PB.DTA_INCLUSAO,103) AS datacadastro," & vbCrLf
            sql = sql & "CASE WHEN ISNULL(STATUS_PRODUTO,''A'') = ''A'' THEN ''1'' ELSE ''0'' END AS Ativo," & vbCrLf
            sql = sql & "ISNULL(LP.COD_LINHA_PRODUTO,'''') + '' - '' + ISNULL(LP.DSC_LINHA_PRODUTO,'''') AS codigoNomegrupo," & vbCrLf
            sql = sql & "ISNULL(PB.COD_ATRIBUTO_1,'''') + '' - '' + ISNULL(AT1.DSC_ATRIBUTO_1,'''') AS codigoNomecategoria," & vbCrLf
            sql = sql & "ISNULL(FA.COD_FABRICANTE,'''') + '' - '' + ISNULL(FA.DSC_FANTASIA,'''') AS Codigonomelaboratorio," & vbCrLf
            sql = sql & "FA.COD_FABRICANTE AS Codigolaboratorio," & vbCrLf
            sql = sql & "PD.DSC_DETALHE AS PrincipioAtivo, " & vbCrLf
            sql = sql & "PB.COD_ATRIBUTO_2 AS codigosubgrupo," & vbCrLf
            sql = sql & "AT2.DSC_ATRIBUTO_2 AS nomesubgrupo" & vbCrLf
            sql = sql & "FROM TB_PRODUTO_BASICO PB (NOLOCK)" & vbCrLf
            sql = sql & "LEFT OUTER JOIN TB_PRODUTO_ESTOQUE PE (NOLOCK) ON" & vbCrLf
            sql = sql & "PE.COD_PRODUTO = PB.COD_PRODUTO" & vbCrLf
            sql = sql & "LEFT OUTER JOIN TB_ATRIBUTO_1 AT1 (NOLOCK) ON" & vbCrLf
            sql = sql & "AT1.COD_ATRIBUTO_1 = PB.COD_ATRIBUTO_1" & vbCrLf
            sql = sql & "LEFT OUTER JOIN TB_ATRIBUTO_2 AT2 (NOLOCK) ON" & vbCrLf
            sql = sql & "AT2.COD_ATRIBUTO_2 = PB.COD_ATRIBUTO_2" & vbCrLf
            sql = sql & "LEFT OUTER JOIN TB_LINHA_PRODUTO LP (NOLOCK) ON" & vbCrLf
            sql = sql & "LP.COD_LINHA_PRODUTO = PB.COD_LINHA_PRODUTO" & vbCrLf
            sql = sql & "LEFT OUTER JOIN TB_FABRICANTE FA (NOLOCK) ON" & vbCrLf
            sql = sql & "FA.COD_FABRICANTE = PB.COD_FABRICANTE" & vbCrLf
            sql = sql & "LEFT OUTER JOIN TB_PRODUTO_RELACIONA PR (NOLOCK) ON" & vbCrLf
            sql = sql & "PR.COD_PRODUTO = PB.COD_PRODUTO" & vbCrLf
            sql = sql & "LEFT OUTER JOIN TB_PRODUTO_DETALHE PD (NOLOCK) ON" & vbCrLf
            sql = sql & "PD.COD_DETALHE = PR.COD_DETALHE" & vbCrLf
            sql = sql & "WHERE" & vbCrLf
            sql = sql & "PB.COD_PRODUTO <> '''' '" & vbCrLf
            sql = sql & "END" & vbCrLf

            sql = sql & "--PRODUTOSFALTANTES" & vbCrLf
            sql = sql & "IF NOT EXISTS (SELECT NAME FROM SYS.VIEWS WHERE NAME = 'PRODUTOSFALTANTES')" & vbCrLf
            sql = sql & "BEGIN" & vbCrLf
            ' Gives one row per TB_ENCOMENDAS row with no filter. NomeProduto is '' when the
            ' ordered code has no TB_PRODUTO_BASICO row.
            sql = sql & "EXEC sp_executesql N'CREATE VIEW PRODUTOSFALTANTES AS" & vbCrLf
            sql = sql & "SELECT" & vbCrLf
            sql = sql & "E.COD_LOJA AS codigoloja," & vbCrLf
            sql = sql & "E.COD_CLIENTE AS codigocliente," & vbCrLf
            sql = sql & "E.COD_PRODUTO AS codigoproduto," & vbCrLf
            sql = sql & "ISNULL(PB.DSC_PRODUTO,'''') AS NomeProduto," & vbCrLf
            sql = sql & "E.STS_ENCOMENDA AS Status," & vbCrLf
            sql = sql & "E.DTA_ENCOMENDA AS dataemissao," & vbCrLf
            sql = sql & "E.DTA_PREVISTO AS dataprevisao," & vbCrLf
            sql = sql & "E.DTA_ENTREGA AS databaixa," & vbCrLf
            sql = sql & "E.VLR_VENDA AS precovenda," & vbCrLf
            sql = sql & "E.QTD_ENCOMENDA AS quantidade," & vbCrLf
            sql = sql & "E.DSC_OBSERVACAO AS observacao," & vbCrLf
            sql = sql & "E.COD_USUARIO AS codigovendedor" & vbCrLf
            sql = sql & "FROM TB_ENCOMENDAS E (NOLOCK) " & vbCrLf
            sql = sql & "LEFT OUTER JOIN TB_PRODUTO_BASICO PB (NOLOCK) ON " & vbCrLf
            sql = sql & "PB.COD_PRODUTO = E.COD_PRODUTO '" & vbCrLf
            sql = sql & "END" & vbCrLf
            sql = sql & "ELSE" & vbCrLf
            sql = sql & "BEGIN" & vbCrLf
            sql = sql & "EXEC sp_executesql N'ALTER VIEW PRODUTOSFALTANTES AS" & vbCrLf
            sql = sql & "SELECT" & vbCrLf
            sql = sql & "E.COD_LOJA AS codigoloja," & vbCrLf
            sql = sql & "E.COD_CLIENTE AS codigocliente," & vbCrLf
            sql = sql & "E.COD_PRODUTO AS codigoproduto," & vbCrLf
            sql = sql & "ISNULL(PB.DSC_PRODUTO,'''') AS NomeProduto," & vbCrLf
            sql = sql & "E.STS_ENCOMENDA AS Status," & vbCrLf
            sql = sql & "E.DTA_ENCOMENDA AS dataemissao," & vbCrLf
            sql = sql & "E.DTA_PREVISTO AS dataprevisao," & vbCrLf
            sql = sql & "E.DTA_ENTREGA AS databaixa," & vbCrLf
            sql = sql & "E.VLR_VENDA AS precovenda," & vbCrLf
            sql = sql & "E.QTD_ENCOMENDA AS quantidade," & vbCrLf
            sql = sql & "E.DSC_OBSERVACAO AS observacao," & vbCrLf
            sql = sql & "E.COD_USUARIO AS codigovendedor" & vbCrLf
            sql = sql & "FROM TB_ENCOMENDAS E (NOLOCK) " & vbCrLf
            sql = sql & "LEFT OUTER JOIN TB_PRODUTO_BASICO PB (NOLOCK) ON " & vbCrLf
            sql = sql & "PB.COD_PRODUTO = E.COD_PRODUTO '" & vbCrLf
            sql = sql & "END" & vbCrLf

            sql = sql & "--ULTIMACOMPRA" & vbCrLf
            sql = sql & "IF NOT EXISTS (SELECT NAME FROM SYS.VIEWS WHERE NAME = 'ULTIMACOMPRA')" & vbCrLf
            sql = sql & "BEGIN" & vbCrLf
            ' Gives one row per active TB_PRODUTO_ESTOQUE row, with the last purchase reduced to a
            ' date. A NULL DTA_ULTIMA_COMPRA stays NULL.
            sql = sql & "EXEC sp_executesql N'CREATE VIEW ULTIMACOMPRA AS" & vbCrLf
            sql = sql & "SELECT" & vbCrLf
            sql = sql & "COD_LOJA AS codigolojacompra," & vbCrLf
            sql = sql & "COD_PRODUTO AS codigoprodutocompra, " & vbCrLf
            sql = sql & "CONVERT(DATE,DTA_ULTIMA_COMPRA) AS ultimacompra" & vbCrLf
            sql = sql & "FROM TB_PRODUTO_ESTOQUE (NOLOCK)" & vbCrLf
            sql = sql & "WHERE" & vbCrLf
            sql = sql & "STATUS_PRODUTO = ''A'' '" & vbCrLf
            sql = sql & "END" & vbCrLf
            sql = sql & "ELSE" & vbCrLf
            sql = sql & "BEGIN" & vbCrLf
            sql = sql & "EXEC sp_executesql N'ALTER VIEW ULTIMACOMPRA AS" & vbCrLf
            sql = sql & "SELECT" & vbCrLf
            sql = sql & "COD_LOJA AS codigolojacompra," & vbCrLf
            sql = sql & "COD_PRODUTO AS codigoprodutocompra, " & vbCrLf
            sql = sql & "CONVERT(DATE,DTA_ULTIMA_COMPRA) AS ultimacompra" & vbCrLf
            sql = sql & "FROM TB_PRODUTO_ESTOQUE (NOLOCK)" & vbCrLf
            sql = sql & "WHERE" & vbCrLf
            sql = sql & "STATUS_PRODUTO = ''A'' '" & vbCrLf
            sql = sql & "END" & vbCrLf

            sql = sql & "--ULTIMAVENDA" & vbCrLf
            sql = sql & "IF NOT EXISTS (SELECT NAME FROM SYS.VIEWS WHERE NAME = 'ULTIMAVENDA')" & vbCrLf
            sql = sql & "BEGIN" & vbCrLf
            ' Same shape as ULTIMACOMPRA, but over DTA_ULTIMA_VENDA. Here the closing quote
            ' follows ''A'' directly, with no space.
            sql = sql & "EXEC sp_executesql N'CREATE VIEW ULTIMAVENDA AS" & vbCrLf
            sql = sql & "SELECT" & vbCrLf
            sql = sql & "COD_LOJA AS codigolojavenda," & vbCrLf
            sql = sql & "COD_PRODUTO AS codigoprodutovenda, " & vbCrLf
            sql = sql & "CONVERT(DATE,DTA_ULTIMA_VENDA) AS ultimavenda" & vbCrLf
            sql = sql & "FROM TB_PRODUTO_ESTOQUE (NOLOCK)" & vbCrLf
            sql = sql & "WHERE" & vbCrLf
            sql = sql & "STATUS_PRODUTO = ''A'''" & vbCrLf
            sql = sql & "END" & vbCrLf
            sql = sql & "ELSE" & vbCrLf
            sql = sql & "BEGIN" & vbCrLf
            sql = sql & "EXEC sp_executesql N'ALTER VIEW ULTIMAVENDA AS" & vbCrLf
            sql = sql & "SELECT" & vbCrLf
            sql = sql & "COD_LOJA AS codigolojavenda," & vbCrLf
            sql = sql & "COD_PRODUTO AS codigoprodutovenda, " & vbCrLf
            sql = sql & "CONVERT(DATE,DTA_ULTIMA_VENDA) AS ultimavenda" & vbCrLf
            sql = sql & "FROM TB_PRODUTO_ESTOQUE (NOLOCK)" & vbCrLf
            sql = sql & "WHERE" & vbCrLf
            sql = sql & "STATUS_PRODUTO = ''A'''" & vbCrLf
            sql = sql & "END" & vbCrLf

            sql = sql & "--VENDAS" & vbCrLf
            sql = sql & "IF NOT EXISTS (SELECT NAME FROM SYS.VIEWS WHERE NAME = 'VENDAS')" & vbCrLf
            sql = sql & "BEGIN" & vbCrLf
            ' Gives one row per sale item, with note, customer, payment, deliverer, PBM and
            ' delivery data attached. A sale is signed as a return when V.STS_DEVOLUCAO or
            ' V.STS_VENDA is 'D'.
            sql = sql & "EXEC sp_executesql N'CREATE VIEW VENDAS AS" & vbCrLf
            sql = sql & "SELECT" & vbCrLf
            sql = sql & "V.COD_LOJA AS codigoloja," & vbCrLf
            sql = sql & "V.NRO_VENDA AS codigovenda," & vbCrLf
            sql = sql & "ISNULL(N.NRO_NOTA,'''') AS nronota," & vbCrLf
            sql = sql & "I.COD_PRODUTO AS codigoproduto," & vbCrLf
            ' A sale that matches a TB_ENTREGAS row is labelled Televendas. All other sales are
            ' labelled Balcão.
            sql = sql & "CASE WHEN EN.NRO_ORCAMENTO IS NULL THEN ''Balcão'' ELSE ''Televendas'' END as localvenda," & vbCrLf
            sql = sql & "V.DTA_HRA_VENDA AS datahoravenda," & vbCrLf
            sql = sql & "CONVERT(DATE,V.DTA_HRA_VENDA) AS datavenda," & vbCrLf
            ' Style 108 gives the time of day as hh:mi:ss text, while datavenda keeps only the
            ' date.
            sql = sql & "CONVERT(VARCHAR,V.DTA_HRA_VENDA,108) AS horavenda," & vbCrLf
            ' A missing package quantity shows as 0 here, whereas COMPRAS defaults it to 1.
            sql = sql & "ISNULL(I.QTD_EMBALAGEM,0) AS fracao," & vbCrLf
            ' The return multiplier is -1 for returns and 1 otherwise. A returned item with
            ' quantity 2 shows -2. A NULL STS_VENDA makes its comparison unknown, so only
            ' STS_DEVOLUCAO can flag the return.
            sql = sql & "ISNULL(I.QTD_PEDIDO,0) * CASE WHEN ISNULL(V.STS_DEVOLUCAO,'''') = ''D'' OR V.STS_VENDA = ''D'' THEN -1 ELSE 1 END AS quantidade," & vbCrLf
            ' Divides net value by quantity, treating a NULL or zero quantity as 1, then applies
            ' the return sign. Net 18 over quantity 2 gives 9 for a sale and -9 for a return.
            ' QTD_PEDIDO is unqualified here and resolves to whichever joined table holds it.
            sql = sql & "(ISNULL(I.VLR_LIQUIDO,0) / CASE WHEN ISNULL(QTD_PEDIDO,1) = 0 THEN 1 ELSE ISNULL(QTD_PEDIDO,1) END) * CASE WHEN ISNULL(V.STS_DEVOLUCAO,'''') = ''D'' OR V.STS_VENDA = ''D'' THEN -1 ELSE 1 END AS vlrunitario," & vbCrLf
            ' The discount is zeroed rather than negated on returns, so returned items contribute
            ' nothing to vlrdesconto.
            sql = sql & "CONVERT(DECIMAL(19,4),I.VLR_DESC_TOTAL * CASE WHEN ISNULL(V.STS_DEVOLUCAO,'''') = ''D'' OR V.STS_VENDA = ''D'' THEN 0 ELSE 1 END) AS vlrdesconto," & vbCrLf
            sql = sql & "ISNULL(I.COD_UNIDADE,''UN'') AS unidadefracao," & vbCrLf
            sql = sql & "ISNULL(I.VLR_LIQUIDO,0) * CASE WHEN ISNULL(V.STS_DEVOLUCAO,'''') = ''D'' OR V.STS_VENDA = ''D'' THEN -1 ELSE 1 END AS vlrliquido," & vbCrLf
            ' Unlike the other signed columns, vlrbruto and vlrbruto2 test the item's
            ' STS_ITEM_MOVIMENTACAO instead of V.STS_VENDA. A normal item at value 10 with
            ' quantity 2 gives 20; a returned one gives minus its net value, for example -18.
            sql = sql & "CASE WHEN ISNULL(V.STS_DEVOLUCAO,'''') = ''D'' OR I.STS_ITEM_MOVIMENTACAO = ''D'' THEN -1 * ISNULL(I.VLR_LIQUIDO,0) ELSE 1 * (ISNULL(I.VLR_ITEM,0) * ISNULL(QTD_PEDIDO,0)) END AS vlrbruto," & vbCrLf
            ' Uses the same test as vlrbruto, but returns give 0 instead of a negative net value.
            sql = sql & "CASE WHEN ISNULL(V.STS_DEVOLUCAO,'''') = ''D'' OR I.STS_ITEM_MOVIMENTACAO = ''D'' THEN 0 ELSE 1 * (ISNULL(I.VLR_ITEM,0) * ISNULL(QTD_PEDIDO,0)) END AS vlrbruto2," & vbCrLf
            sql = sql & "CASE WHEN ISNULL(V.STS_DEVOLUCAO,'''') = ''D'' OR V.STS_VENDA = ''D'' THEN ''Devolução'' ELSE ''Venda'' END AS tipovenda," & vbCrLf
            ' Cost of goods is the average unit cost times quantity, zeroed for returns. Cost 6
            ' with quantity 2 gives 12.
            sql = sql & "(ISNULL(I.VLR_PMU,0) * ISNULL(I.QTD_PEDIDO,0)) * CASE WHEN ISNULL(V.STS_DEVOLUCAO,'''') = ''D'' OR V.STS_VENDA = ''D'' THEN 0 ELSE 1 END AS vlrcmv," & vbCrLf
            sql = sql & "MP.DSC_MEIO_PAGTO AS formapagamento," & vbCrLf
            sql = sql & "P.COD_MEIO_PAGAMENTO AS codigopagamento," & vbCrLf
            ' CONVERT lets the payment code be concatenated with text. With no payment row, the
            ' NULL code makes the whole value NULL despite the ISNULL on the description.
            sql = sql & "CONVERT(VARCHAR,P.COD_MEIO_PAGAMENTO) + '' - '' + ISNULL(MP.DSC_MEIO_PAGTO,'''') AS CodigoNomeFormaPagamento, " & vbCrLf
            sql = sql & "ISNULL(U.DSC_USUARIO_SISTEMA,'''') AS nomeentregador," & vbCrLf
            sql = sql & "ISNULL(U.COD_USUARIO_SISTEMA,'''') AS Codigoentregador," & vbCrLf
            sql = sql & "ISNULL(U.COD_USUARIO_SISTEMA,'''') + '' - '' + ISNULL(U.DSC_USUARIO_SISTEMA,'''') AS CodigoNomeEntregador," & vbCrLf
            sql = sql & "ISNULL(I.COD_ADMINISTRADOR,'''') AS CodigoPBM," & vbCrLf
            sql = sql & "ISNULL(PBM.DSC_PBM,'''') AS NomePBM, " & vbCrLf
            ' With no administrator code, CodigoPBM and NomePBM are '' and this column is ' - '.
            sql = sql & "ISNULL(I.COD_ADMINISTRADOR,'''') + '' - '' + ISNULL(PBM.DSC_PBM,'''') AS CodigoNomePBM," & vbCrLf
            sql = sql & "ISNULL(DV.COD_CLIENTE,'''') AS codigocliente," & vbCrLf
            sql = sql & "V.NRO_VENDA AS CodigoVendaUnico," & vbCrLf
            sql = sql & "V.COD_CAIXA AS CodigoCaixa, " & vbCrLf
            sql = sql & "ISNULL(I.COD_VENDEDOR,'''') AS codigovendedor," & vbCrLf
            ' Carries the net value only for items with no administrator code (NULL or ''),
            ' otherwise 0.00. It is not return-signed, so a returned item keeps its positive net
            ' value here, and a NULL net value stays NULL.
            sql = sql & "CASE WHEN ISNULL(I.COD_ADMINISTRADOR,'''') = '''' THEN I.VLR_LIQUIDO ELSE 0.00 END AS TotalSemPbm" & vbCrLf
            sql = sql & "FROM TB_VENDAS V (NOLOCK)" & vbCrLf
            sql = sql & "LEFT OUTER JOIN TB_DADOS_VENDAS DV (NOLOCK) ON" & vbCrLf
            sql = sql & "DV.NRO_VENDA = V.NRO_VENDA AND" & vbCrLf
            sql = sql & "DV.DTA_HRA_VENDA = V.DTA_HRA_VENDA AND" & vbCrLf
            sql = sql & "DV.COD_LOJA = V.COD_LOJA AND" & vbCrLf
            ' Customer data is taken only from TB_DADOS_VENDAS rows flagged 'I'. codigocliente is
            ' '' when none exists.
            sql = sql & "DV.FLG_DADOS_VENDAS = ''I'' " & vbCrLf
            sql = sql & "LEFT OUTER JOIN TB_NOTA N (NOLOCK) ON" & vbCrLf
            sql = sql & "N.IDE_NOTA = V.IDE_NOTA" & vbCrLf
            ' Items must match the sale's number, exact datetime and store. A sale with no
            ' matching item keeps one row with NULL item columns, which the final WHERE then
            ' removes.
            sql = sql & "LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO I (NOLOCK) ON" & vbCrLf
            sql = sql & "I.NRO_MOVIMENTACAO = V.NRO_VENDA AND" & vbCrLf
            sql = sql & "I.DTA_MOVIMENTACAO = V.DTA_HRA_VENDA AND" & vbCrLf
            sql = sql & "I.COD_LOJA = V.COD_LOJA" & vbCrLf
            sql = sql & "LEFT OUTER JOIN TB_PAGAMENTOS P (NOLOCK) ON" & vbCrLf
            sql = sql & "P.COD_LOJA = V.COD_LOJA AND" & vbCrLf
            sql = sql & "P.NRO_PAGAMENTO = V.NRO_VENDA AND" & vbCrLf
            sql = sql & "P.DTA_HRA_MOVIMENTACAO = V.DTA_HRA_VENDA AND " & vbCrLf
            ' Only the payment row with IDE_SEQFIS 1 is joined, so other payment sequences of the
            ' sale do not appear in formapagamento.
            sql = sql & "P.IDE_SEQFIS = 1 " & vbCrLf
            sql = sql & "LEFT OUTER JOIN TB_MEIOS_PAGTO MP (NOLOCK) ON" & vbCrLf
            sql = sql & "MP.COD_MEIO_PAGTO = P.COD_MEIO_PAGAMENTO" & vbCrLf
            sql = sql & "LEFT OUTER JOIN TB_USUARIO_SISTEMA U (NOLOCK) ON" & vbCrLf
            sql = sql & "U.COD_USUARIO_SISTEMA = V.COD_ENTREGADOR" & vbCrLf
            sql = sql & "LEFT OUTER JOIN TB_PBM PBM (NOLOCK) ON" & vbCrLf
            sql = sql & "PBM.COD_PBM = I.COD_ADMINISTRADOR " & vbCrLf
            sql = sql & "LEFT OUTER JOIN TB_ENTREGAS EN (NOLOCK) ON " & vbCrLf
            sql = sql & "EN.NRO_ORCAMENTO = V.NRO_ORCAMENTO And " & vbCrLf
            sql = sql & "EN.DTA_ORCAMENTO = V.DTA_ORCAMENTO AND " & vbCrLf
            sql = sql & "EN.COD_LOJA = V.COD_LOJA" & vbCrLf
            sql = sql & "WHERE " & vbCrLf
            sql = sql & "I.STS_ITEM_MOVIMENTACAO <> ''C''' " & vbCrLf
            sql = sql & "END" & vbCrLf
            sql = sql & "ELSE" & vbCrLf
            sql = sql & "BEGIN" & vbCrLf
            ' Same body as the CREATE branch above; the two copies must stay identical.
            sql = sql & "EXEC sp_executesql N'ALTER VIEW VENDAS AS" & vbCrLf
            sql = sql & "SELECT" & vbCrLf
            sql = sql & "V.COD_LOJA AS codigoloja," & vbCrLf
            sql = sql & "V.NRO_VENDA AS codigovenda," & vbCrLf
            sql = sql & "ISNULL(N.NRO_NOTA,'''') AS nronota," & vbCrLf
            sql = sql & "I.COD_PRODUTO AS codigoproduto," & vbCrLf
            sql = sql & "CASE WHEN EN.NRO_ORCAMENTO IS NULL THEN ''Balcão'' ELSE ''Televendas'' END as localvenda," & vbCrLf
            sql = sql & "V.DTA_HRA_VENDA AS datahoravenda," & vbCrLf
            sql = sql & "CONVERT(DATE,V.DTA_HRA_VENDA) AS datavenda," & vbCrLf
            sql = sql & "CONVERT(VARCHAR,V.DTA_HRA_VENDA,108) AS horavenda," & vbCrLf
            sql = sql & "ISNULL(I.QTD_EMBALAGEM,0) AS fracao," & vbCrLf
            sql = sql & "ISNULL(I.QTD_PEDIDO,0) * CASE WHEN ISNULL(V.STS_DEVOLUCAO,'''') = ''D'' OR V.STS_VENDA = ''D'' THEN -1 ELSE 1 END AS quantidade," & vbCrLf
            sql = sql & "(ISNULL(I.VLR_LIQUIDO,0) / CASE WHEN ISNULL(QTD_PEDIDO,1) = 0 THEN 1 ELSE ISNULL(QTD_PEDIDO,1) END) * CASE WHEN ISNULL(V.STS_DEVOLUCAO,'''') = ''D'' OR V.STS_VENDA = ''D'' THEN -1 ELSE 1 END AS vlrunitario," & vbCrLf
            sql = sql & "CONVERT(DECIMAL(19,4),I.VLR_DESC_TOTAL * CASE WHEN ISNULL(V.STS_DEVOLUCAO,'''') = ''D'' OR V.STS_VENDA = ''D'' THEN 0 ELSE 1 END) AS vlrdesconto," & vbCrLf
            sql = sql & "ISNULL(I.COD_UNIDADE,''UN'') AS unidadefracao," & vbCrLf
            sql = sql & "ISNULL(I.VLR_LIQUIDO,0) * CASE WHEN ISNULL(V.STS_DEVOLUCAO,'''') = ''D'' OR V.STS_VENDA = ''D'' THEN -1 ELSE 1 END AS vlrliquido," & vbCrLf
            sql = sql & "CASE WHEN ISNULL(V.STS_DEVOLUCAO,'''') = ''D'' OR I.STS_ITEM_MOVIMENTACAO = ''D'' THEN -1 * ISNULL(I.VLR_LIQUIDO,0) ELSE 1 * (ISNULL(I.VLR_ITEM,0) * ISNULL(QTD_PEDIDO,0)) END AS vlrbruto," & vbCrLf
            sql = sql & "CASE WHEN ISNULL(V.STS_DEVOLUCAO,'''') = ''D'' OR I.STS_ITEM_MOVIMENTACAO = ''D'' THEN 0 ELSE 1 * (ISNULL(I.VLR_ITEM,0) * ISNULL(QTD_PEDIDO,0)) END AS vlrbruto2," & vbCrLf
            sql = sql & "CASE WHEN ISNULL(V.STS_DEVOLUCAO,'''') = ''D'' OR V.STS_VENDA = ''D'' THEN ''Devolução'' ELSE ''Venda'' END AS tipovenda," & vbCrLf
            sql = sql & "(ISNULL(I.VLR_PMU,0) * ISNULL(I.QTD_PEDIDO,0)) * CASE WHEN ISNULL(V.STS_DEVOLUCAO,'''') = ''D'' OR V.STS_VENDA = ''D'' THEN 0 ELSE 1 END AS vlrcmv," & vbCrLf
            sql = sql & "MP.DSC_MEIO_PAGTO AS formapagamento," & vbCrLf
            sql = sql & "P.COD_MEIO_PAGAMENTO AS codigopagamento," & vbCrLf
            sql = sql & "CONVERT(VARCHAR,P.COD_MEIO_PAGAMENTO) + '' - '' + ISNULL(MP.DSC_MEIO_PAGTO,'''') AS CodigoNomeFormaPagamento, " & vbCrLf
            sql = sql & "ISNULL(U.DSC_USUARIO_SISTEMA,'''') AS nomeentregador," & vbCrLf
            sql = sql & "ISNULL(U.COD_USUARIO_SISTEMA,'''') AS Codigoentregador," & vbCrLf
            sql = sql & "ISNULL(U.COD_USUARIO_SISTEMA,'''') + '' - '' + ISNULL(U.DSC_USUARIO_SISTEMA,'''') AS CodigoNomeEntregador," & vbCrLf
            sql = sql & "ISNULL(I.COD_ADMINISTRADOR,'''') AS CodigoPBM," & vbCrLf
            sql = sql & "ISNULL(PBM.DSC_PBM,'''') AS NomePBM, " & vbCrLf
            sql = sql & "ISNULL(I.COD_ADMINISTRADOR,'''') + '' - '' + ISNULL(PBM.DSC_PBM,'''') AS CodigoNomePBM," & vbCrLf
            sql = sql & "ISNULL(DV.COD_CLIENTE,'''') AS codigocliente," & vbCrLf
            sql = sql & "V.NRO_VENDA AS CodigoVendaUnico," & vbCrLf
            sql = sql & "V.COD_CAIXA AS CodigoCaixa, " & vbCrLf
            sql = sql & "ISNULL(I.COD_VENDEDOR,'''') AS codigovendedor," & vbCrLf
            sql = sql & "CASE WHEN ISNULL(I.COD_ADMINISTRADOR,'''') = '''' THEN I.VLR_LIQUIDO ELSE 0.00 END AS TotalSemPbm" & vbCrLf
            sql = sql & "FROM TB_VENDAS V (NOLOCK)" & vbCrLf
            sql = sql & "LEFT OUTER JOIN TB_DADOS_VENDAS DV (NOLOCK) ON" & vbCrLf
            sql = sql & "DV.NRO_VENDA = V.NRO_VENDA AND" & vbCrLf
            sql = sql & "DV.DTA_HRA_VENDA = V.DTA_HRA_VENDA AND" & vbCrLf
            sql = sql & "DV.COD_LOJA = V.COD_LOJA AND" & vbCrLf
            sql = sql & "DV.FLG_DADOS_VENDAS = ''I'' " & vbCrLf
            sql = sql & "LEFT OUTER JOIN TB_NOTA N (NOLOCK) ON" & vbCrLf
            sql = sql & "N.IDE_NOTA = V.IDE_NOTA" & vbCrLf
            sql = sql & "LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO I (NOLOCK) ON" & vbCrLf
            sql = sql & "I.NRO_MOVIMENTACAO = V.NRO_VENDA AND" & vbCrLf
            sql = sql & "I.DTA_MOVIMENTACAO = V.DTA_HRA_VENDA AND" & vbCrLf
            sql = sql & "I.COD_LOJA = V.COD_LOJA" & vbCrLf
            sql = sql & "LEFT OUTER JOIN TB_PAGAMENTOS P (NOLOCK) ON" & vbCrLf
            sql = sql & "P.COD_LOJA = V.COD_LOJA AND" & vbCrLf
            sql = sql & "P.NRO_PAGAMENTO = V.NRO_VENDA AND" & vbCrLf
            sql = sql & "P.DTA_HRA_MOVIMENTACAO = V.DTA_HRA_VENDA AND " & vbCrLf
            sql = sql & "P.IDE_SEQFIS = 1 " & vbCrLf
            sql = sql & "LEFT OUTER JOIN TB_MEIOS_PAGTO MP (NOLOCK) ON" & vbCrLf
            sql = sql & "MP.COD_MEIO_PAGTO = P.COD_MEIO_PAGAMENTO" & vbCrLf
            sql = sql & "LEFT OUTER JOIN TB_USUARIO_SISTEMA U (NOLOCK) ON" & vbCrLf
            sql = sql & "U.COD_USUARIO_SISTEMA = V.COD_ENTREGADOR" & vbCrLf
            sql = sql & "LEFT OUTER JOIN TB_PBM PBM (NOLOCK) ON" & vbCrLf
            sql = sql & "PBM.COD_PBM = I.COD_ADMINISTRADOR " & vbCrLf
            sql = sql & "LEFT OUTER JOIN TB_ENTREGAS EN (NOLOCK) ON " & vbCrLf
            sql = sql & "EN.NRO_ORCAMENTO = V.NRO_ORCAMENTO And " & vbCrLf
            sql = sql & "EN.DTA_ORCAMENTO = V.DTA_ORCAMENTO AND " & vbCrLf
            sql = sql & "EN.COD_LOJA = V.COD_LOJA " & vbCrLf
            sql = sql & "WHERE " & vbCrLf
            sql = sql & "I.STS_ITEM_MOVIMENTACAO <> ''C''' " & vbCrLf
            sql = sql & "END" & vbCrLf

        Else

            ' The copy used inside string literals has each single quote doubled, so ab'c becomes
            ' ab''c and cannot end the literal early.
            Dim sUsuarioTexto As String = Replace(sUsuario, "'", "''")
            ' The copy used as an identifier is wrapped in brackets with each ] doubled, so a]b
            ' becomes [a]]b].
            Dim sUsuarioId As String = "[" & Replace(sUsuario, "]", "]]") & "]"
            ' The password is embedded in a string literal, so its quotes are doubled the same way
            ' as the user name.
            Dim sSenhaTexto As String = Replace(sSenha, "'", "''")
            ' Closing brackets are doubled here, but the surrounding brackets are added where the
            ' name is used.
            Dim sBancoId As String = Replace(sBanco, "]", "]]")

            ' Any SQL login of this name, enabled or disabled, satisfies this existence test.
            sql = sql & " IF Not EXISTS(SELECT NAME FROM SYS.sql_logins WHERE NAME = '" & sUsuarioTexto & "')" & vbCrLf
            sql = sql & " BEGIN" & vbCrLf
            ' CREATE LOGIN is server-wide, whatever the current database. CHECK_POLICY = OFF means
            ' the login is not held to the server's password complexity and expiration rules, so
            ' any password text is accepted. DEFAULT_DATABASE only sets where new sessions of this
            ' login start.
            sql = sql & "    create login " & sUsuarioId & " with password ='" & sSenhaTexto & "', DEFAULT_DATABASE = [" & sBancoId & "], DEFAULT_LANGUAGE = PORTUGUESE, CHECK_POLICY = OFF" & vbCrLf
            sql = sql & " END" & vbCrLf

            ' sysusers is scoped to the current database, and CREATE USER also acts there. The
            ' user is therefore created in the database the script runs in, which need not be
            ' sBanco. A user of this name mapped to another login counts as existing and is left
            ' untouched.
            sql = sql & "IF NOT EXISTS(SELECT * FROM SYS.sysusers WHERE NAME = '" & sUsuarioTexto & "')" & vbCrLf
            sql = sql & "BEGIN" & vbCrLf
            sql = sql & "	  CREATE USER " & sUsuarioId & " FOR LOGIN " & sUsuarioId & vbCrLf
            ' db_datareader lets the user SELECT from every table and view of the database. The
            ' role is added only when the user is created in this same block, so re-running never
            ' re-adds it, and an existing user without the role does not receive it.
            sql = sql & "	  EXEC sp_addrolemember N'db_datareader', N'" & sUsuarioTexto & "'" & vbCrLf
            sql = sql & "END" & vbCrLf

        End If

        ' Returns the script in both cases. With bUser True it holds only the login and user
        ' statements, and no views.
        Return sql

    End Function

End Class
