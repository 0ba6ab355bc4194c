' Builds, as one T-SQL text, one of two setup scripts and returns it without opening a connection
' or running anything. With the flag off, it produces a script for three reporting views: one row
' per sale from TB_VENDAS, one row per sold item from TB_ITENS_MOVIMENTACAO, and one row per
' product and stock entry. With the flag on, it produces a script for a SQL login plus a database
' user with read access. Each piece first checks the catalog and then creates or alters, so
' running the script again brings objects to the current definition instead of failing. Pieces are
' appended to one string in a fixed order.
Partial Public Class Script

#Region "PERSONALIZADO - NAPP"

    ''' <summary>
    ''' Returns script text only; the caller must execute it. bUser chooses exactly one script per
    ''' call, never both. sBanco, sUsuario and sSenha are read only when bUser is True, so they are
    ''' ignored while building the views. The text has no GO separators and is meant to run as a
    ''' single batch. That works because every CREATE or ALTER VIEW sits inside an sp_executesql
    ''' string. CREATE VIEW must be alone in its batch, so a direct CREATE VIEW under an IF would be
    ''' rejected.
    ''' </summary>
    Public Shared Function NAPP(sBanco As String, sUsuario As String, sSenha As String, bUser As Boolean) As String

        ' Starts empty so that the login branch, which appends with &, yields only its own
        ' statements. If this were initialised with anything else, that text would prefix the
        ' login script.
        Dim sSql As String = ""

        ' False builds the view script. Inside each N'...' literal, every single quote of the view
        ' body is doubled. In VB, '''' becomes '' in the view and ''D'' becomes 'D'. Only the
        ' final single ' closes the literal, as in ''1''' at the end of a body. An undoubled quote
        ' added while editing ends the literal early and breaks the whole batch.
        If bUser = False Then

            ' Creates DADOSDAVENDA when no view of that name exists. ID DA VENDA is store code +
            ' sale number + date in style 112 + time in style 108 with the colons stripped, so
            ' 14:07:09 contributes 140709. DATA E HORÁRIO DA VENDA rebuilds style 110 (MM-DD-YYYY)
            ' as YYYY-MM-DD by taking substrings 7-4, 1-2 and 4-2, then appends hh:mi:ss. The
            ' net-value subquery sums the sale's 'V' items, negating returned ones, then adds
            ' freight. Items of 100 and 50 with the 50 returned plus freight 10 give 60. A sale
            ' with no items gives 0, because SUM is NULL and ISNULL wins.
            sSql = "IF NOT EXISTS (SELECT NAME FROM SYS.VIEWS WHERE NAME = 'DADOSDAVENDA')" & vbNewLine &
"BEGIN" & vbNewLine & vbNewLine &
"EXEC sp_executesql N'CREATE VIEW DADOSDAVENDA AS" & vbNewLine &
"				SELECT" & vbNewLine &
"				V.COD_LOJA," & vbNewLine &
"				V.COD_LOJA + V.NRO_VENDA + CONVERT(VARCHAR,V.DTA_HRA_VENDA,112)  + REPLACE(CONVERT(VARCHAR,V.DTA_HRA_VENDA,108),'':'','''') AS ''ID DA VENDA'',			" & vbNewLine &
"				ISNULL(N.NRO_NOTA,'''') AS ''NÚMERO DA NOTA'',                " & vbNewLine &
"				ISNULL(N.NRO_CFOP,'''') AS CFOP,			" & vbNewLine &
"				CONVERT(VARCHAR,V.DTA_HRA_VENDA,112) + '' '' + CONVERT(VARCHAR,V.DTA_HRA_VENDA,108)  AS ''DATA DA VENDA''," & vbNewLine &
"              SUBSTRING(CONVERT(VARCHAR,V.DTA_HRA_VENDA,110),7,4) + ''-'' + SUBSTRING(CONVERT(VARCHAR,V.DTA_HRA_VENDA,110),1,2) + ''-'' + SUBSTRING(CONVERT(VARCHAR,V.DTA_HRA_VENDA,110),4,2) + '' '' + CONVERT(VARCHAR,V.DTA_HRA_VENDA,108) AS ''DATA E HORÁRIO DA VENDA'', " & vbNewLine &
"              ISNULL(((SELECT SUM(CASE WHEN STS_ITEM_MOVIMENTACAO = ''D'' OR ISNULL(TB_VENDAS.STS_DEVOLUCAO,'''') = ''D'' THEN -1 ELSE 1 END * ISNULL(VLR_LIQUIDO,0)) + ISNULL(V.VLR_FRETE,0) FROM TB_ITENS_MOVIMENTACAO (NOLOCK) LEFT OUTER JOIN TB_VENDAS (NOLOCK) ON TB_VENDAS.NRO_VENDA = TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO AND TB_VENDAS.DTA_HRA_VENDA = TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO AND TB_VENDAS.COD_LOJA = TB_ITENS_MOVIMENTACAO.COD_LOJA WHERE NRO_MOVIMENTACAO = V.NRO_VENDA AND DTA_MOVIMENTACAO = V.DTA_HRA_VENDA AND TB_ITENS_MOVIMENTACAO.COD_LOJA = V.COD_LOJA AND FLG_MOVIMENTACAO = ''V'')),0) AS ''VALOR LIQUIDO DA VENDA'',			" & vbNewLine &
"				CASE WHEN V.STS_VENDA = ''D'' OR ISNULL(V.STS_DEVOLUCAO,'''') = ''D'' THEN -1 ELSE 1 END * ISNULL(V.VLR_VENDA,0) AS ''VALOR TOTAL'',				" & vbNewLine &
"				CASE WHEN V.STS_VENDA = ''D'' OR ISNULL(V.STS_DEVOLUCAO,'''') = ''D'' THEN -1 ELSE 1 END * ISNULL(V.VLR_VENDA,0) AS ''SUBTOTAL DA VENDA'',						" & vbNewLine &
"				ISNULL(V.VLR_FRETE,0) AS ''VALOR DE FRETE'',				" & vbNewLine &
"				ISNULL(((SELECT SUM(CASE WHEN STS_ITEM_MOVIMENTACAO = ''D'' OR ISNULL(TB_VENDAS.STS_DEVOLUCAO,'''') = ''D'' THEN -1 ELSE 1 END * ISNULL(VLR_DESC_TOTAL,0)) FROM TB_ITENS_MOVIMENTACAO (NOLOCK) LEFT OUTER JOIN TB_VENDAS (NOLOCK) ON TB_VENDAS.NRO_VENDA = TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO AND TB_VENDAS.DTA_HRA_VENDA = TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO AND TB_VENDAS.COD_LOJA = TB_ITENS_MOVIMENTACAO.COD_LOJA WHERE NRO_MOVIMENTACAO = V.NRO_VENDA AND DTA_MOVIMENTACAO = V.DTA_HRA_VENDA AND TB_ITENS_MOVIMENTACAO.COD_LOJA = V.COD_LOJA AND FLG_MOVIMENTACAO = ''V'')),0) AS ''VALOR DO DESCONTO'',			" & vbNewLine &
"				CASE WHEN V.STS_VENDA = ''C'' THEN ''CANCELADO'' WHEN V.STS_VENDA = ''D'' OR ISNULL(V.sts_devolucao,'''') = ''D'' THEN ''DEVOLVIDO'' ELSE ''FATURADO'' END AS ''STATUS'',		" & vbNewLine &
"				CASE WHEN LEN(ISNULL(C.CNPJ_CPF,'''')) > 11 THEN ISNULL(DV.COD_CLIENTE,'''')  ELSE '''' END AS ''ID DO CLIENTE'',						" & vbNewLine &
"				CASE WHEN LEN(ISNULL(C.CNPJ_CPF,'''')) > 11 THEN ISNULL(C.NOME_FANTASIA,'''') ELSE '''' END AS ''NOME DO CLIENTE'',				" & vbNewLine &
"				CASE WHEN LEN(ISNULL(C.CNPJ_CPF,'''')) > 11 THEN ISNULL(CO.NOME_CONTATO,'''') ELSE '''' END AS ''EMAIL DO CLIENTE'',						" & vbNewLine &
"				CASE WHEN LEN(ISNULL(C.CNPJ_CPF,'''')) > 11 THEN ISNULL(C.CNPJ_CPF,'''') ELSE '''' END AS ''DOCUMENTO DO CLIENTE'',				" & vbNewLine &
"				CASE WHEN LEN(ISNULL(C.CNPJ_CPF,'''')) > 11 THEN ISNULL(C.INSC_ESTADUAL,'''') ELSE '''' END ''INSCRIÇÃO ESTADUAL'',						" & vbNewLine &
"				CASE WHEN LEN(ISNULL(C.CNPJ_CPF,'''')) > 11 THEN ISNULL(C.NRO_DDD,'''') + '' '' + ISNULL(C.NRO_FONE,'''') ELSE '''' END AS ''TELEFONE 1 DO CLIENTE'',	" & vbNewLine &
"				CASE WHEN LEN(ISNULL(C.CNPJ_CPF,'''')) > 11 THEN ISNULL(C.NRO_CELULAR,'''') ELSE '''' END AS ''TELEFONE 2 DO CLIENTE'',						" & vbNewLine &
"				ISNULL(U.COD_USUARIO_SISTEMA,'''') AS ''ID DO VENDEDOR'',						" & vbNewLine &
"				ISNULL(U.COD_USUARIO_SISTEMA,'''') AS ''CÓD. DO VENDEDOR'',						    			" & vbNewLine &
"				ISNULL(U.DSC_USUARIO_SISTEMA,'''') AS ''NOME DO VENDEDOR'',						" & vbNewLine &
"              ISNULL(U.NRO_CGCPF,'''') AS ''DOCUMENTO DO VENDEDOR'', " & vbNewLine &
"				ISNULL(U.EMAIL,'''') AS ''E-MAIL DO VENDEDOR'',						" & vbNewLine &
"				CASE WHEN ISNULL(E.NRO_ORCAMENTO,'''') <> '''' THEN ''ENTREGA'' ELSE '''' END AS ''TIPO DE ENVIO'',						" & vbNewLine &
"				'''' AS ''ID DO ENDEREÇO DE ENVIO'',						" & vbNewLine &
"				'''' AS ''NOME DO ENDEREÇO'',						" & vbNewLine &
"				CASE WHEN ISNULL(E.NRO_ORCAMENTO,'''') <> '''' THEN ISNULL(E.NRO_CEP,'''') ELSE '''' END AS ''CEP'',						" & vbNewLine &
"				CASE WHEN ISNULL(E.NRO_ORCAMENTO,'''') <> '''' THEN ISNULL(E.DSC_ENDERECO,'''') ELSE '''' END AS ''ENDEREÇO'',						" & vbNewLine &
"				CASE WHEN ISNULL(E.NRO_ORCAMENTO,'''') <> '''' THEN ISNULL(E.NRO_IMOVEL,'''') ELSE '''' END AS ''NÚMERO'',						" & vbNewLine &
"				CASE WHEN ISNULL(E.NRO_ORCAMENTO,'''') <> '''' THEN ISNULL(E.DSC_COMPLEMENTO,'''') ELSE '''' END AS ''COMPLEMENTO'',						" & vbNewLine &
"				CASE WHEN ISNULL(E.NRO_ORCAMENTO,'''') <> '''' THEN ISNULL(E.DSC_REFERENCIA,'''') ELSE '''' END AS ''REFERÊNCIA'',						" & vbNewLine &
"				CASE WHEN ISNULL(E.NRO_ORCAMENTO,'''') <> '''' THEN ISNULL(E.DSC_BAIRRO,'''') ELSE '''' END AS ''BAIRRO'',						" & vbNewLine &
"				CASE WHEN ISNULL(E.NRO_ORCAMENTO,'''') <> '''' THEN ISNULL(E.DSC_MUNICIPIO,'''') ELSE '''' END AS ''CIDADE'',						" & vbNewLine &
"				CASE WHEN ISNULL(E.NRO_ORCAMENTO,'''') <> '''' THEN ISNULL(E.UF,'''') ELSE '''' END AS ''ESTADO'',						" & vbNewLine &
"				''BRASIL'' AS PAIS,						" & vbNewLine &
"				P.IDE_SEQFIS AS ''ID DO PAGAMENTO'',						" & vbNewLine &
"				CASE WHEN MP.COD_MEIO_PAGTO = ''3'' THEN B.DSC_BANCO WHEN MP.COD_MEIO_PAGTO IN (''4'',''8'',''9'',''10'',''11'') THEN ''PRAZO'' ELSE MP.DSC_MEIO_PAGTO END AS ''TIPO DE PAGAMENTO'',						" & vbNewLine &
"              '''' AS ''ID TRANSAÇÃO'',						" & vbNewLine &
"				ISNULL(TF.NRO_PARCELA,1) AS ''NÚMEROS DE PARCELAS''						" & vbNewLine &
"				FROM TB_VENDAS V (NOLOCK)						" & vbNewLine &
"				LEFT OUTER JOIN TB_DADOS_VENDAS DV (NOLOCK) ON						" & vbNewLine &
"				DV.NRO_VENDA = V.NRO_VENDA AND						" & vbNewLine &
"				DV.DTA_HRA_VENDA = V.DTA_HRA_VENDA AND						" & vbNewLine &
"				DV.COD_LOJA = V.COD_LOJA AND						" & vbNewLine &
"				DV.FLG_DADOS_VENDAS = ''I''						" & vbNewLine &
"				LEFT OUTER JOIN TB_NOTA N (NOLOCK) ON						" & vbNewLine &
"				N.IDE_NOTA = V.IDE_NOTA						" & vbNewLine &
"				LEFT OUTER JOIN TB_CLIENTE C (NOLOCK) ON						" & vbNewLine &
"				C.COD_CLIENTE = DV.COD_CLIENTE						" & vbNewLine &
"				LEFT OUTER JOIN TB_CONTATO CO (NOLOCK) ON						" & vbNewLine &
"				CO.COD_CLIENTE = C.COD_CLIENTE AND						" & vbNewLine &
"				CO.NOME_CONTATO LIKE ''%@%''						" & vbNewLine &
"				LEFT OUTER JOIN TB_USUARIO_SISTEMA U (NOLOCK) ON						" & vbNewLine &
"				U.COD_USUARIO_SISTEMA = (SELECT TOP 1 COD_VENDEDOR FROM TB_ITENS_MOVIMENTACAO WHERE NRO_MOVIMENTACAO = V.NRO_VENDA AND DTA_MOVIMENTACAO = V.DTA_HRA_VENDA AND COD_LOJA = V.COD_LOJA AND FLG_MOVIMENTACAO = ''V'' order by IDE_SEQFIS)						" & vbNewLine &
"				LEFT OUTER JOIN TB_ENTREGAS E (NOLOCK) ON						" & vbNewLine &
"				E.NRO_ORCAMENTO = V.NRO_ORCAMENTO AND						" & vbNewLine &
"				E.DTA_ORCAMENTO = V.DTA_HRA_VENDA AND						" & vbNewLine &
"				E.COD_LOJA = V.COD_LOJA						" & vbNewLine &
"				LEFT OUTER JOIN TB_USUARIO_SISTEMA UE (NOLOCK) ON						" & vbNewLine &
"				UE.COD_USUARIO_SISTEMA = V.COD_ENTREGADOR						" & vbNewLine &
"				LEFT OUTER JOIN TB_PAGAMENTOS P (NOLOCK) ON						" & vbNewLine &
"				P.NRO_PAGAMENTO = V.NRO_VENDA AND						" & vbNewLine &
"				P.DTA_HRA_MOVIMENTACAO = V.DTA_HRA_VENDA AND						" & vbNewLine &
"				P.COD_LOJA = V.COD_LOJA AND						" & vbNewLine &
"				P.IDE_SEQFIS = 1						" & vbNewLine &
"				LEFT OUTER JOIN TB_MEIOS_PAGTO MP (NOLOCK) ON						" & vbNewLine &
"				MP.COD_MEIO_PAGTO = P.COD_MEIO_PAGAMENTO						" & vbNewLine &
"				LEFT OUTER JOIN TB_TITULO_FINANCEIRO TF (NOLOCK) ON						" & vbNewLine &
"				TF.NRO_PAGAMENTO = P.NRO_PAGAMENTO AND						" & vbNewLine &
"				TF.COD_LOJA = P.COD_LOJA AND						" & vbNewLine &
"				TF.DTA_HRA_MOVIMENTACAO = P.DTA_HRA_MOVIMENTACAO AND " & vbNewLine &
"              TF.IDE_SEQFIS = P.IDE_SEQFIS AND " & vbNewLine &
"              TF.STS_TITULO_FINANCEIRO <> ''X'' " & vbNewLine &
"				LEFT OUTER JOIN TB_BANCO B (NOLOCK) ON						" & vbNewLine &
"				B.COD_BANCO = TF.COD_BANCO AND						" & vbNewLine &
"				B.FLG_TIPO = ''1'''" & vbNewLine

            ' Rebuilds the same body as ALTER VIEW for databases where the view exists. This body
            ' must stay identical to the CREATE body, or new and existing databases end up with
            ' different columns. Customer columns are filled only when CNPJ_CPF is longer than 11
            ' characters; NULL, empty or shorter values give blanks. The seller is the
            ' COD_VENDEDOR of the sale's first item by IDE_SEQFIS. Delivery columns are filled
            ' only when a TB_ENTREGAS row matched. Only the payment with IDE_SEQFIS = 1 is joined.
            ' Each extra contact containing '@' or each extra non-'X' title for that payment adds
            ' another row for the sale.
            sSql += "END" & vbNewLine &
"ELSE" & vbNewLine &
"BEGIN" & vbNewLine &
"EXEC sp_executesql N'ALTER VIEW DADOSDAVENDA AS" & vbNewLine &
"				SELECT" & vbNewLine &
"				V.COD_LOJA," & vbNewLine &
"				V.COD_LOJA + V.NRO_VENDA + CONVERT(VARCHAR,V.DTA_HRA_VENDA,112)  + REPLACE(CONVERT(VARCHAR,V.DTA_HRA_VENDA,108),'':'','''') AS ''ID DA VENDA'',			" & vbNewLine &
"				ISNULL(N.NRO_NOTA,'''') AS ''NÚMERO DA NOTA'',                " & vbNewLine &
"				ISNULL(N.NRO_CFOP,'''') AS CFOP,			" & vbNewLine &
"				CONVERT(VARCHAR,V.DTA_HRA_VENDA,112) + '' '' + CONVERT(VARCHAR,V.DTA_HRA_VENDA,108)  AS ''DATA DA VENDA''," & vbNewLine &
"              SUBSTRING(CONVERT(VARCHAR,V.DTA_HRA_VENDA,110),7,4) + ''-'' + SUBSTRING(CONVERT(VARCHAR,V.DTA_HRA_VENDA,110),1,2) + ''-'' + SUBSTRING(CONVERT(VARCHAR,V.DTA_HRA_VENDA,110),4,2) + '' '' + CONVERT(VARCHAR,V.DTA_HRA_VENDA,108) AS ''DATA E HORÁRIO DA VENDA'', " & vbNewLine &
"              ISNULL(((SELECT SUM(CASE WHEN STS_ITEM_MOVIMENTACAO = ''D'' OR ISNULL(TB_VENDAS.STS_DEVOLUCAO,'''') = ''D'' THEN -1 ELSE 1 END * ISNULL(VLR_LIQUIDO,0)) + ISNULL(V.VLR_FRETE,0) FROM TB_ITENS_MOVIMENTACAO (NOLOCK) LEFT OUTER JOIN TB_VENDAS (NOLOCK) ON TB_VENDAS.NRO_VENDA = TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO AND TB_VENDAS.DTA_HRA_VENDA = TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO AND TB_VENDAS.COD_LOJA = TB_ITENS_MOVIMENTACAO.COD_LOJA WHERE NRO_MOVIMENTACAO = V.NRO_VENDA AND DTA_MOVIMENTACAO = V.DTA_HRA_VENDA AND TB_ITENS_MOVIMENTACAO.COD_LOJA = V.COD_LOJA AND FLG_MOVIMENTACAO = ''V'')),0) AS ''VALOR LIQUIDO DA VENDA'',			" & vbNewLine &
"				CASE WHEN V.STS_VENDA = ''D'' OR ISNULL(V.STS_DEVOLUCAO,'''') = ''D'' THEN -1 ELSE 1 END * ISNULL(V.VLR_VENDA,0) AS ''VALOR TOTAL'',				" & vbNewLine &
"				CASE WHEN V.STS_VENDA = ''D'' OR ISNULL(V.STS_DEVOLUCAO,'''') = ''D'' THEN -1 ELSE 1 END * ISNULL(V.VLR_VENDA,0) AS ''SUBTOTAL DA VENDA'',						" & vbNewLine &
"				ISNULL(V.VLR_FRETE,0) AS ''VALOR DE FRETE'',				" & vbNewLine &
"				ISNULL(((SELECT SUM(CASE WHEN STS_ITEM_MOVIMENTACAO = ''D'' OR ISNULL(TB_VENDAS.STS_DEVOLUCAO,'''') = ''D'' THEN -1 ELSE 1 END * ISNULL(VLR_DESC_TOTAL,0)) FROM TB_ITENS_MOVIMENTACAO (NOLOCK) LEFT OUTER JOIN TB_VENDAS (NOLOCK) ON TB_VENDAS.NRO_VENDA = TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO AND TB_VENDAS.DTA_HRA_VENDA = TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO AND TB_VENDAS.COD_LOJA = TB_ITENS_MOVIMENTACAO.COD_LOJA WHERE NRO_MOVIMENTACAO = V.NRO_VENDA AND DTA_MOVIMENTACAO = V.DTA_HRA_VENDA AND TB_ITENS_MOVIMENTACAO.COD_LOJA = V.COD_LOJA AND FLG_MOVIMENTACAO = ''V'')),0) AS ''VALOR DO DESCONTO'',			" & vbNewLine &
"				CASE WHEN V.STS_VENDA = ''C'' THEN ''CANCELADO'' WHEN V.STS_VENDA = ''D'' OR ISNULL(V.sts_devolucao,'''') = ''D'' THEN ''DEVOLVIDO'' ELSE ''FATURADO'' END AS ''STATUS'',		" & vbNewLine &
"				CASE WHEN LEN(ISNULL(C.CNPJ_CPF,'''')) > 11 THEN ISNULL(DV.COD_CLIENTE,'''')  ELSE '''' END AS ''ID DO CLIENTE'',						" & vbNewLine &
"				CASE WHEN LEN(ISNULL(C.CNPJ_CPF,'''')) > 11 THEN ISNULL(C.NOME_FANTASIA,'''') ELSE '''' END AS ''NOME DO CLIENTE'',				" & vbNewLine &
"				CASE WHEN LEN(ISNULL(C.CNPJ_CPF,'''')) > 11 THEN ISNULL(CO.NOME_CONTATO,'''') ELSE '''' END AS ''EMAIL DO CLIENTE'',						" & vbNewLine &
"				CASE WHEN LEN(ISNULL(C.CNPJ_CPF,'''')) > 11 THEN ISNULL(C.CNPJ_CPF,'''') ELSE '''' END AS ''DOCUMENTO DO CLIENTE'',				" & vbNewLine &
"				CASE WHEN LEN(ISNULL(C.CNPJ_CPF,'''')) > 11 THEN ISNULL(C.INSC_ESTADUAL,'''') ELSE '''' END ''INSCRIÇÃO ESTADUAL'',						" & vbNewLine &
"				CASE WHEN LEN(ISNULL(C.CNPJ_CPF,'''')) > 11 THEN ISNULL(C.NRO_DDD,'''') + '' '' + ISNULL(C.NRO_FONE,'''') ELSE '''' END AS ''TELEFONE 1 DO CLIENTE'',	" & vbNewLine &
"				CASE WHEN LEN(ISNULL(C.CNPJ_CPF,'''')) > 11 THEN ISNULL(C.NRO_CELULAR,'''') ELSE '''' END AS ''TELEFONE 2 DO CLIENTE'',						" & vbNewLine &
"				ISNULL(U.COD_USUARIO_SISTEMA,'''') AS ''ID DO VENDEDOR'',						" & vbNewLine &
"				ISNULL(U.COD_USUARIO_SISTEMA,'''') AS ''CÓD. DO VENDEDOR'',						    			" & vbNewLine &
"				ISNULL(U.DSC_USUARIO_SISTEMA,'''') AS ''NOME DO VENDEDOR'',						" & vbNewLine &
"              ISNULL(U.NRO_CGCPF,'''') AS ''DOCUMENTO DO VENDEDOR'', " & vbNewLine &
"				ISNULL(U.EMAIL,'''') AS ''E-MAIL DO VENDEDOR'',						" & vbNewLine &
"				CASE WHEN ISNULL(E.NRO_ORCAMENTO,'''') <> '''' THEN ''ENTREGA'' ELSE '''' END AS ''TIPO DE ENVIO'',						" & vbNewLine &
"				'''' AS ''ID DO ENDEREÇO DE ENVIO'',						" & vbNewLine &
"				'''' AS ''NOME DO ENDEREÇO'',						" & vbNewLine &
"				CASE WHEN ISNULL(E.NRO_ORCAMENTO,'''') <> '''' THEN ISNULL(E.NRO_CEP,'''') ELSE '''' END AS ''CEP'',						" & vbNewLine &
"				CASE WHEN ISNULL(E.NRO_ORCAMENTO,'''') <> '''' THEN ISNULL(E.DSC_ENDERECO,'''') ELSE '''' END AS ''ENDEREÇO'',						" & vbNewLine &
"				CASE WHEN ISNULL(E.NRO_ORCAMENTO,'''') <> '''' THEN ISNULL(E.NRO_IMOVEL,'''') ELSE '''' END AS ''NÚMERO'',						" & vbNewLine &
"				CASE WHEN ISNULL(E.NRO_ORCAMENTO,'''') <> '''' THEN ISNULL(E.DSC_COMPLEMENTO,'''') ELSE '''' END AS ''COMPLEMENTO'',						" & vbNewLine &
"				CASE WHEN ISNULL(E.NRO_ORCAMENTO,'''') <> '''' THEN ISNULL(E.DSC_REFERENCIA,'''') ELSE '''' END AS ''REFERÊNCIA'',						" & vbNewLine &
"				CASE WHEN ISNULL(E.NRO_ORCAMENTO,'''') <> '''' THEN ISNULL(E.DSC_BAIRRO,'''') ELSE '''' END AS ''BAIRRO'',						" & vbNewLine &
"				CASE WHEN ISNULL(E.NRO_ORCAMENTO,'''') <> '''' THEN ISNULL(E.DSC_MUNICIPIO,'''') ELSE '''' END AS ''CIDADE'',						" & vbNewLine &
"				CASE WHEN ISNULL(E.NRO_ORCAMENTO,'''') <> '''' THEN ISNULL(E.UF,'''') ELSE '''' END AS ''ESTADO'',						" & vbNewLine &
"				''BRASIL'' AS PAIS,						" & vbNewLine &
"				P.IDE_SEQFIS AS ''ID DO PAGAMENTO'',						" & vbNewLine &
"				CASE WHEN MP.COD_MEIO_PAGTO = ''3'' THEN B.DSC_BANCO WHEN MP.COD_MEIO_PAGTO IN (''4'',''8'',''9'',''10'',''11'') THEN ''PRAZO'' ELSE MP.DSC_MEIO_PAGTO END AS ''TIPO DE PAGAMENTO'',						" & vbNewLine &
"              '''' AS ''ID TRANSAÇÃO'',						" & vbNewLine &
"				ISNULL(TF.NRO_PARCELA,1) AS ''NÚMEROS DE PARCELAS''						" & vbNewLine &
"				FROM TB_VENDAS V (NOLOCK)						" & vbNewLine &
"				LEFT OUTER JOIN TB_DADOS_VENDAS DV (NOLOCK) ON						" & vbNewLine &
"				DV.NRO_VENDA = V.NRO_VENDA AND						" & vbNewLine &
"				DV.DTA_HRA_VENDA = V.DTA_HRA_VENDA AND						" & vbNewLine &
"				DV.COD_LOJA = V.COD_LOJA AND						" & vbNewLine &
"				DV.FLG_DADOS_VENDAS = ''I''						" & vbNewLine &
"				LEFT OUTER JOIN TB_NOTA N (NOLOCK) ON						" & vbNewLine &
"				N.IDE_NOTA = V.IDE_NOTA						" & vbNewLine &
"				LEFT OUTER JOIN TB_CLIENTE C (NOLOCK) ON						" & vbNewLine &
"				C.COD_CLIENTE = DV.COD_CLIENTE						" & vbNewLine &
"				LEFT OUTER JOIN TB_CONTATO CO (NOLOCK) ON						" & vbNewLine &
"				CO.COD_CLIENTE = C.COD_CLIENTE AND						" & vbNewLine &
"				CO.NOME_CONTATO LIKE ''%@%''						" & vbNewLine &
"				LEFT OUTER JOIN TB_USUARIO_SISTEMA U (NOLOCK) ON						" & vbNewLine &
"				U.COD_USUARIO_SISTEMA = (SELECT TOP 1 COD_VENDEDOR FROM TB_ITENS_MOVIMENTACAO WHERE NRO_MOVIMENTACAO = V.NRO_VENDA AND DTA_MOVIMENTACAO = V.DTA_HRA_VENDA AND COD_LOJA = V.COD_LOJA AND FLG_MOVIMENTACAO = ''V'' order by IDE_SEQFIS)						" & vbNewLine &
"				LEFT OUTER JOIN TB_ENTREGAS E (NOLOCK) ON						" & vbNewLine &
"				E.NRO_ORCAMENTO = V.NRO_ORCAMENTO AND						" & vbNewLine &
"				E.DTA_ORCAMENTO = V.DTA_HRA_VENDA AND						" & vbNewLine &
"				E.COD_LOJA = V.COD_LOJA						" & vbNewLine &
"				LEFT OUTER JOIN TB_USUARIO_SISTEMA UE (NOLOCK) ON						" & vbNewLine &
"				UE.COD_USUARIO_SISTEMA = V.COD_ENTREGADOR						" & vbNewLine &
"				LEFT OUTER JOIN TB_PAGAMENTOS P (NOLOCK) ON						" & vbNewLine &
"				P.NRO_PAGAMENTO = V.NRO_VENDA AND						" & vbNewLine &
"				P.DTA_HRA_MOVIMENTACAO = V.DTA_HRA_VENDA AND						" & vbNewLine &
"				P.COD_LOJA = V.COD_LOJA AND						" & vbNewLine &
"				P.IDE_SEQFIS = 1						" & vbNewLine &
"				LEFT OUTER JOIN TB_MEIOS_PAGTO MP (NOLOCK) ON						" & vbNewLine &
"				MP.COD_MEIO_PAGTO = P.COD_MEIO_PAGAMENTO						" & vbNewLine &
"				LEFT OUTER JOIN TB_TITULO_FINANCEIRO TF (NOLOCK) ON						" & vbNewLine &
"				TF.NRO_PAGAMENTO = P.NRO_PAGAMENTO AND						" & vbNewLine &
"				TF.COD_LOJA = P.COD_LOJA AND						" & vbNewLine &
"				TF.DTA_HRA_MOVIMENTACAO = P.DTA_HRA_MOVIMENTACAO AND " & vbNewLine &
"              TF.IDE_SEQFIS = P.IDE_SEQFIS AND " & vbNewLine &
"              TF.STS_TITULO_FINANCEIRO <> ''X'' " & vbNewLine &
"				LEFT OUTER JOIN TB_BANCO B (NOLOCK) ON						" & vbNewLine &
"				B.COD_BANCO = TF.COD_BANCO AND						" & vbNewLine &
"				B.FLG_TIPO = ''1'''" & vbNewLine &
"END" & vbNewLine

            ' Creates or alters ITENSDAVENDA, one row per movement item with FLG_MOVIMENTACAO 'V'.
            ' Its ID DA VENDA uses the same formula as DADOSDAVENDA on the item's date, so items
            ' can be matched to their sale; both formulas must change together. Unit prices divide
            ' the net or discount total by QTD_PEDIDO and round to DECIMAL(12,4): 30 over 4 gives
            ' 7.5000. A quantity of 0 gives 0 instead of a divide error. A NULL quantity passes
            ' the = 0 test as false, leaving the net price NULL and the discount 0 through its
            ' ISNULL. Status maps 'C' and 'D' and treats anything else as FATURADO.
            sSql += "IF NOT EXISTS (SELECT NAME FROM SYS.VIEWS WHERE NAME = 'ITENSDAVENDA')" & vbNewLine &
"BEGIN" & vbNewLine &
"	EXEC sp_executesql N'CREATE VIEW ITENSDAVENDA AS" & vbNewLine &
"						SELECT" & vbNewLine &
"						I.COD_LOJA," & vbNewLine &
"                 (I.COD_LOJA + I.NRO_MOVIMENTACAO + I.COD_PRODUTO + CONVERT(VARCHAR,I.IDE_SEQFIS) + CONVERT(VARCHAR,I.DTA_MOVIMENTACAO,112)) AS ''ID_REGISTRO'', " & vbNewLine &
"						I.IDE_SEQFIS AS ''ID DO REGISTRO DO ITEM'',						" & vbNewLine &
"						I.COD_LOJA + I.NRO_MOVIMENTACAO + CONVERT(VARCHAR,I.DTA_MOVIMENTACAO,112) + REPLACE(CONVERT(VARCHAR,I.DTA_MOVIMENTACAO,108),'':'','''') AS ''ID DA VENDA''," & vbNewLine &
"                 I.COD_PRODUTO AS ''ID DO PRODUTO'', " & vbNewLine &
"                 SUBSTRING(CONVERT(VARCHAR,I.DTA_MOVIMENTACAO,110),7,4) + ''-'' + SUBSTRING(CONVERT(VARCHAR,I.DTA_MOVIMENTACAO,110),1,2) + ''-'' + SUBSTRING(CONVERT(VARCHAR,I.DTA_MOVIMENTACAO,110),4,2) + '' '' + CONVERT(VARCHAR,I.DTA_MOVIMENTACAO,108) AS ''DATA E HORÁRIO DA VENDA'',						" & vbNewLine &
"						I.COD_PRODUTO AS ''ID DO SKU'',						" & vbNewLine &
"						I.COD_PRODUTO AS ''SKU'',						" & vbNewLine &
"						I.COD_PRODUTO AS ''EAN'',						" & vbNewLine &
"						I.DSC_PRODUTO AS ''NOME DO PRODUTO'',						" & vbNewLine &
"						I.DSC_PRODUTO AS ''NOME'',						" & vbNewLine &
"                 ISNULL(I.NRO_CFOP,'''') AS CFOP,						" & vbNewLine &
"						CONVERT(DECIMAL(12,3),ISNULL(I.QTD_PEDIDO,0)) AS ''QUANTIDADE'',						" & vbNewLine &
"						0 AS ''PESO'',						" & vbNewLine &
"						I.VLR_ITEM AS ''PREÇO BRUTO'',						" & vbNewLine &
"                 I.VLR_ITEM AS ''PREÇO BRUTO UNITÁRIO'', " & vbNewLine &
"						CASE WHEN I.QTD_PEDIDO = 0 THEN 0 ELSE CONVERT(DECIMAL(12,4),(I.VLR_LIQUIDO / I.QTD_PEDIDO)) END AS ''PREÇO LÍQUIDO'',						" & vbNewLine &
"						CASE WHEN I.QTD_PEDIDO = 0 THEN 0 ELSE CONVERT(DECIMAL(12,4),(I.VLR_LIQUIDO / I.QTD_PEDIDO)) END AS ''PREÇO LÍQUIDO UNITÁRIO'',						" & vbNewLine &
"						CASE WHEN I.QTD_PEDIDO = 0 THEN 0 ELSE CONVERT(DECIMAL(12,4),(ISNULL(I.VLR_DESC_TOTAL / I.QTD_PEDIDO,0))) END AS ''DESCONTO DO ITEM'',						" & vbNewLine &
"                 CASE WHEN I.QTD_PEDIDO = 0 THEN 0 ELSE CONVERT(DECIMAL(12,4),(ISNULL(I.VLR_DESC_TOTAL / I.QTD_PEDIDO,0))) END AS ''DESCONTO UNITÁRIO DO ITEM'', " & vbNewLine &
"                 CASE WHEN ISNULL(I.STS_ITEM_MOVIMENTACAO,'''') = ''C'' THEN ''CANCELADO'' WHEN ISNULL(I.STS_ITEM_MOVIMENTACAO,'''') = ''D'' THEN ''DEVOLVIDO'' ELSE ''FATURADO'' END  AS STATUS " & vbNewLine &
"						FROM TB_ITENS_MOVIMENTACAO I (NOLOCK)						" & vbNewLine &
"						LEFT OUTER JOIN TB_PRODUTO_BASICO PB (NOLOCK) ON						" & vbNewLine &
"						PB.COD_PRODUTO = I.COD_PRODUTO						" & vbNewLine &
"						WHERE						" & vbNewLine &
"						FLG_MOVIMENTACAO = ''V'''" & vbNewLine &
"END" & vbNewLine &
"ELSE" & vbNewLine &
"BEGIN" & vbNewLine &
"	EXEC sp_executesql N'ALTER VIEW ITENSDAVENDA AS" & vbNewLine &
"						SELECT" & vbNewLine &
"						I.COD_LOJA," & vbNewLine &
"                 (I.COD_LOJA + I.NRO_MOVIMENTACAO + I.COD_PRODUTO + CONVERT(VARCHAR,I.IDE_SEQFIS) + CONVERT(VARCHAR,I.DTA_MOVIMENTACAO,112)) AS ''ID_REGISTRO'', " & vbNewLine &
"						I.IDE_SEQFIS AS ''ID DO REGISTRO DO ITEM'',						" & vbNewLine &
"						I.COD_LOJA + I.NRO_MOVIMENTACAO + CONVERT(VARCHAR,I.DTA_MOVIMENTACAO,112) + REPLACE(CONVERT(VARCHAR,I.DTA_MOVIMENTACAO,108),'':'','''') AS ''ID DA VENDA''," & vbNewLine &
"                 I.COD_PRODUTO AS ''ID DO PRODUTO'', " & vbNewLine &
"                 SUBSTRING(CONVERT(VARCHAR,I.DTA_MOVIMENTACAO,110),7,4) + ''-'' + SUBSTRING(CONVERT(VARCHAR,I.DTA_MOVIMENTACAO,110),1,2) + ''-'' + SUBSTRING(CONVERT(VARCHAR,I.DTA_MOVIMENTACAO,110),4,2) + '' '' + CONVERT(VARCHAR,I.DTA_MOVIMENTACAO,108) AS ''DATA E HORÁRIO DA VENDA'',						" & vbNewLine &
"						I.COD_PRODUTO AS ''ID DO SKU'',						" & vbNewLine &
"						I.COD_PRODUTO AS ''SKU'',						" & vbNewLine &
"						I.COD_PRODUTO AS ''EAN'',						" & vbNewLine &
"						I.DSC_PRODUTO AS ''NOME DO PRODUTO'',						" & vbNewLine &
"						I.DSC_PRODUTO AS ''NOME'',						" & vbNewLine &
"                 ISNULL(I.NRO_CFOP,'''') AS CFOP,						" & vbNewLine &
"						CONVERT(DECIMAL(12,3),ISNULL(I.QTD_PEDIDO,0)) AS ''QUANTIDADE'',						" & vbNewLine &
"						0 AS ''PESO'',						" & vbNewLine &
"						I.VLR_ITEM AS ''PREÇO BRUTO'',						" & vbNewLine &
"                 I.VLR_ITEM AS ''PREÇO BRUTO UNITÁRIO'', " & vbNewLine &
"						CASE WHEN I.QTD_PEDIDO = 0 THEN 0 ELSE CONVERT(DECIMAL(12,4),(I.VLR_LIQUIDO / I.QTD_PEDIDO)) END AS ''PREÇO LÍQUIDO'',						" & vbNewLine &
"						CASE WHEN I.QTD_PEDIDO = 0 THEN 0 ELSE CONVERT(DECIMAL(12,4),(I.VLR_LIQUIDO / I.QTD_PEDIDO)) END AS ''PREÇO LÍQUIDO UNITÁRIO'',						" & vbNewLine &
"						CASE WHEN I.QTD_PEDIDO = 0 THEN 0 ELSE CONVERT(DECIMAL(12,4),(ISNULL(I.VLR_DESC_TOTAL / I.QTD_PEDIDO,0))) END AS ''DESCONTO DO ITEM'',						" & vbNewLine &
"                 CASE WHEN I.QTD_PEDIDO = 0 THEN 0 ELSE CONVERT(DECIMAL(12,4),(ISNULL(I.VLR_DESC_TOTAL / I.QTD_PEDIDO,0))) END AS ''DESCONTO UNITÁRIO DO ITEM'', " & vbNewLine &
"                 CASE WHEN ISNULL(I.STS_ITEM_MOVIMENTACAO,'''') = ''C'' THEN ''CANCELADO'' WHEN ISNULL(I.STS_ITEM_MOVIMENTACAO,'''') = ''D'' THEN ''DEVOLVIDO'' ELSE ''FATURADO'' END  AS STATUS " & vbNewLine &
"						FROM TB_ITENS_MOVIMENTACAO I (NOLOCK)						" & vbNewLine &
"						LEFT OUTER JOIN TB_PRODUTO_BASICO PB (NOLOCK) ON						" & vbNewLine &
"						PB.COD_PRODUTO = I.COD_PRODUTO						" & vbNewLine &
"						WHERE						" & vbNewLine &
"						FLG_MOVIMENTACAO = ''V'''" & vbNewLine &
"END" & vbNewLine

            ' Creates CATALOGO with one row per product per TB_PRODUTO_ESTOQUE row, taking
            ' COD_LOJA from the stock row. A product with no stock row still appears, with NULL
            ' COD_LOJA and zero stock and price. Many columns are fixed '' or 0 literals, so the
            ' view always exposes the same column set even where no source column feeds it. Origin
            ' comes from the main ('S') sales ('V') fiscal operation of the product's
            ' classification in the same store. Every matching TB_PRODUTO_RELACIONA row repeats
            ' the product with another COMPOSIÇÃO value.
            sSql += "IF NOT EXISTS (SELECT NAME FROM SYS.VIEWS WHERE NAME = 'CATALOGO')" & vbNewLine &
"BEGIN" & vbNewLine &
"	EXEC sp_executesql N'CREATE VIEW CATALOGO AS " & vbNewLine &
"						SELECT" & vbNewLine &
"						PE.COD_LOJA,						" & vbNewLine &
"						PB.COD_PRODUTO AS ''ID DO PRODUTO'',						" & vbNewLine &
"						ISNULL(PB.DSC_PRODUTO,'''') AS ''NOME DO PRODUTO'',						" & vbNewLine &
"						PB.COD_PRODUTO AS ''ID DO SKU'',						" & vbNewLine &
"						PB.COD_PRODUTO AS ''SKU'',						" & vbNewLine &
"						PB.COD_PRODUTO AS ''EAN'',						" & vbNewLine &
"						ISNULL(PB.DSC_PRODUTO,'''') AS ''NOME DO SKU'',						" & vbNewLine &
"						ISNULL(PB.DSC_TECNICO,'''') AS ''DESCRIÇÃO'',						" & vbNewLine &
"						ISNULL(C.DSC_CLASSIFICACAO,'''') AS ''NCM'',						" & vbNewLine &
"						'''' AS ''MARCA'',						" & vbNewLine &
"						0 AS ''PESO LÍQUIDO'',						" & vbNewLine &
"						0 AS ''PESO METRO CÚBICO'',						" & vbNewLine &
"						ISNULL(PB.NRO_COMPRIMENTO,0) AS ''COMPRIMENTO'',						" & vbNewLine &
"						ISNULL(PB.NRO_LARGURA,0) AS ''LARGURA'',						" & vbNewLine &
"						ISNULL(PB.NRO_ALTURA,0) AS ''ALTURA'',						" & vbNewLine &
"						ISNULL(PB.NRO_COMPRIMENTO,0) AS ''COMPRIMENTO (PACOTE)'',						" & vbNewLine &
"						ISNULL(PB.NRO_LARGURA,0) AS ''LARGURA (PACOTE)'',						" & vbNewLine &
"						ISNULL(PB.NRO_ALTURA,0) AS ''ALTURA (PACOTE)'',						" & vbNewLine &
"						ISNULL(A1.DSC_ATRIBUTO_1,'''') AS ''CATEGORIA'',						" & vbNewLine &
"						'''' AS ''COR'',						" & vbNewLine &
"						'''' AS ''TAMANHO'',						" & vbNewLine &
"						'''' AS ''COLEÇÃO'',						" & vbNewLine &
"						ISNULL(G.DSC_ORIGEM,'''') AS ''ORIGEM'',						" & vbNewLine &
"						'''' AS ''MATERIAL'',						" & vbNewLine &
"						'''' AS ''MODELO'',						" & vbNewLine &
"						'''' AS ''GENERO'',						" & vbNewLine &
"						ISNULL(F.DSC_FANTASIA,'''') AS ''FABRICANTE'',						" & vbNewLine &
"						ISNULL(PD.DSC_DETALHE,'''') AS ''COMPOSIÇÃO'',						" & vbNewLine &
"						'''' AS ''GARANTIA'',						" & vbNewLine &
"						'''' AS ''ISBN'',						" & vbNewLine &
"						ISNULL(LP.DSC_LINHA_PRODUTO,'''') AS ''LINHA'',						" & vbNewLine &
"						'''' AS ''TIP DE CABELO'',						" & vbNewLine &
"						0 AS ''POLEGADAS'',						" & vbNewLine &
"						0 AS ''VOLTAGEM'',						" & vbNewLine &
"						0 AS ''BTU'',						" & vbNewLine &
"						'''' AS ''EDITORA'',						" & vbNewLine &
"                 '''' AS ''EDIÇÃO'', " & vbNewLine &
"						'''' AS ''IDIOMA'',						" & vbNewLine &
"						'''' AS ''AUTOR'',						" & vbNewLine &
"						'''' AS ''FAIXA ETÁRIA'',						" & vbNewLine &
"						0 AS ''QUANTIDADE DE PEÇAS'',						" & vbNewLine &
"						'''' AS ''PORTE DA RAÇA'',						" & vbNewLine &
"						0 AS ''ANO DE LANÇAMENTO'',						" & vbNewLine &
"						PB.COD_PRODUTO AS ''ID DO ESTOQUE'',						" & vbNewLine &
"						CONVERT(DECIMAL(12,3),ISNULL(PE.QTA_ESTOQUE,0)) AS ''QUANTIDADE DO ESTOQUE'',						" & vbNewLine &
"						PB.COD_PRODUTO AS ''ID DO PREÇO'',						" & vbNewLine &
"						ISNULL(PE.VALOR_VENDA,0) AS ''PREÇO BRUTO'',						" & vbNewLine &
"						ISNULL(PE.VALOR_VENDA,0) AS ''PREÇO LÍQUIDO'', " & vbNewLine &
"                 CASE WHEN ISNULL(PE.STATUS_PRODUTO,''A'') = ''A'' THEN ''ATIVO'' ELSE ''INATIVO'' END AS ''STATUS'' " & vbNewLine &
"						FROM TB_PRODUTO_BASICO PB (NOLOCK)						" & vbNewLine &
"						LEFT OUTER JOIN TB_PRODUTO_ESTOQUE PE (NOLOCK) ON						" & vbNewLine &
"						PE.COD_PRODUTO = PB.COD_PRODUTO						" & vbNewLine &
"						LEFT OUTER JOIN TB_LINHA_PRODUTO LP (NOLOCK) ON						" & vbNewLine &
"						LP.COD_LINHA_PRODUTO = PB.COD_LINHA_PRODUTO						" & vbNewLine &
"						LEFT OUTER JOIN TB_CLASSIFICACAO C (NOLOCK) ON						" & vbNewLine &
"						C.COD_CLASSIFICACAO = PB.COD_CLASSIFICACAO						" & vbNewLine &
"						LEFT OUTER JOIN TB_ATRIBUTO_1 A1 (NOLOCK) ON						" & vbNewLine &
"						A1.COD_ATRIBUTO_1 = PB.COD_ATRIBUTO_1						" & vbNewLine &
"						LEFT OUTER JOIN TB_ATRIBUTO_2 A2 (NOLOCK) ON						" & vbNewLine &
"						A2.COD_ATRIBUTO_2 = PB.COD_ATRIBUTO_2						" & vbNewLine &
"						LEFT OUTER JOIN TB_PRODUTO_RELACIONA PR (NOLOCK) ON 						" & vbNewLine &
"						PR.COD_PRODUTO = PB.COD_PRODUTO						" & vbNewLine &
"						LEFT OUTER JOIN TB_PRODUTO_DETALHE PD (NOLOCK) ON						" & vbNewLine &
"						PD.COD_DETALHE = PR.COD_DETALHE						" & vbNewLine &
"						LEFT OUTER JOIN TB_OPERACAO_FISCAL O (NOLOCK) ON						" & vbNewLine &
"						O.COD_CLASSIFICACAO = PB.COD_CLASSIFICACAO AND						" & vbNewLine &
"						O.FLG_PRINCIPAL = ''S'' AND						" & vbNewLine &
"						O.FLG_TIPO_OPERACAO = ''V'' AND						" & vbNewLine &
"						O.COD_LOJA = PE.COD_LOJA						" & vbNewLine &
"						LEFT OUTER JOIN TB_ORIGEM G (NOLOCK) ON						" & vbNewLine &
"						G.COD_ORIGEM = O.COD_ORIGEM						" & vbNewLine &
"						LEFT OUTER JOIN TB_FABRICANTE F (NOLOCK) ON						" & vbNewLine &
"						F.COD_FABRICANTE = PB.COD_FABRICANTE '" & vbNewLine
            ' The leading END closes the CREATE branch opened above, and ELSE starts the ALTER
            ' branch. That is why the CREATE text ends at the closing quote with no END of its
            ' own. The ALTER body repeats the CREATE body column for column and must be kept in
            ' step with it. STATUS reads ATIVO when STATUS_PRODUTO is 'A' or NULL, and INATIVO for
            ' any other value.
            sSql += "END" & vbNewLine &
"ELSE" & vbNewLine &
"BEGIN" & vbNewLine &
"	EXEC sp_executesql N'ALTER VIEW CATALOGO AS " & vbNewLine &
"						SELECT" & vbNewLine &
"						PE.COD_LOJA,						" & vbNewLine &
"						PB.COD_PRODUTO AS ''ID DO PRODUTO'',						" & vbNewLine &
"						ISNULL(PB.DSC_PRODUTO,'''') AS ''NOME DO PRODUTO'',						" & vbNewLine &
"						PB.COD_PRODUTO AS ''ID DO SKU'',						" & vbNewLine &
"						PB.COD_PRODUTO AS ''SKU'',						" & vbNewLine &
"						PB.COD_PRODUTO AS ''EAN'',						" & vbNewLine &
"						ISNULL(PB.DSC_PRODUTO,'''') AS ''NOME DO SKU'',						" & vbNewLine &
"						ISNULL(PB.DSC_TECNICO,'''') AS ''DESCRIÇÃO'',						" & vbNewLine &
"						ISNULL(C.DSC_CLASSIFICACAO,'''') AS ''NCM'',						" & vbNewLine &
"						'''' AS ''MARCA'',						" & vbNewLine &
"						0 AS ''PESO LÍQUIDO'',						" & vbNewLine &
"						0 AS ''PESO METRO CÚBICO'',						" & vbNewLine &
"						ISNULL(PB.NRO_COMPRIMENTO,0) AS ''COMPRIMENTO'',						" & vbNewLine &
"						ISNULL(PB.NRO_LARGURA,0) AS ''LARGURA'',						" & vbNewLine &
"						ISNULL(PB.NRO_ALTURA,0) AS ''ALTURA'',						" & vbNewLine &
"						ISNULL(PB.NRO_COMPRIMENTO,0) AS ''COMPRIMENTO (PACOTE)'',						" & vbNewLine &
"						ISNULL(PB.NRO_LARGURA,0) AS ''LARGURA (PACOTE)'',						" & vbNewLine &
"						ISNULL(PB.NRO_ALTURA,0) AS ''ALTURA (PACOTE)'',						" & vbNewLine &
"						ISNULL(A1.DSC_ATRIBUTO_1,'''') AS ''CATEGORIA'',						" & vbNewLine &
"						'''' AS ''COR'',						" & vbNewLine &
"						'''' AS ''TAMANHO'',						" & vbNewLine &
"						'''' AS ''COLEÇÃO'',						" & vbNewLine &
"						ISNULL(G.DSC_ORIGEM,'''') AS ''ORIGEM'',						" & vbNewLine &
"						'''' AS ''MATERIAL'',						" & vbNewLine &
"						'''' AS ''MODELO'',						" & vbNewLine &
"						'''' AS ''GENERO'',						" & vbNewLine &
"						ISNULL(F.DSC_FANTASIA,'''') AS ''FABRICANTE'',						" & vbNewLine &
"						ISNULL(PD.DSC_DETALHE,'''') AS ''COMPOSIÇÃO'',						" & vbNewLine &
"						'''' AS ''GARANTIA'',						" & vbNewLine &
"						'''' AS ''ISBN'',						" & vbNewLine &
"						ISNULL(LP.DSC_LINHA_PRODUTO,'''') AS ''LINHA'',						" & vbNewLine &
"						'''' AS ''TIP DE CABELO'',						" & vbNewLine &
"						0 AS ''POLEGADAS'',						" & vbNewLine &
"						0 AS ''VOLTAGEM'',						" & vbNewLine &
"						0 AS ''BTU'',						" & vbNewLine &
"						'''' AS ''EDITORA'',						" & vbNewLine &
"                 '''' AS ''EDIÇÃO'', " & vbNewLine &
"						'''' AS ''IDIOMA'',						" & vbNewLine &
"						'''' AS ''AUTOR'',						" & vbNewLine &
"						'''' AS ''FAIXA ETÁRIA'',						" & vbNewLine &
"						0 AS ''QUANTIDADE DE PEÇAS'',						" & vbNewLine &
"						'''' AS ''PORTE DA RAÇA'',						" & vbNewLine &
"						0 AS ''ANO DE LANÇAMENTO'',						" & vbNewLine &
"						PB.COD_PRODUTO AS ''ID DO ESTOQUE'',						" & vbNewLine &
"						CONVERT(DECIMAL(12,3),ISNULL(PE.QTA_ESTOQUE,0)) AS ''QUANTIDADE DO ESTOQUE'',						" & vbNewLine &
"						PB.COD_PRODUTO AS ''ID DO PREÇO'',						" & vbNewLine &
"						ISNULL(PE.VALOR_VENDA,0) AS ''PREÇO BRUTO'',						" & vbNewLine &
"						ISNULL(PE.VALOR_VENDA,0) AS ''PREÇO LÍQUIDO'', " & vbNewLine &
"                 CASE WHEN ISNULL(PE.STATUS_PRODUTO,''A'') = ''A'' THEN ''ATIVO'' ELSE ''INATIVO'' END AS ''STATUS'' " & vbNewLine &
"						FROM TB_PRODUTO_BASICO PB (NOLOCK)						" & vbNewLine &
"						LEFT OUTER JOIN TB_PRODUTO_ESTOQUE PE (NOLOCK) ON						" & vbNewLine &
"						PE.COD_PRODUTO = PB.COD_PRODUTO						" & vbNewLine &
"						LEFT OUTER JOIN TB_LINHA_PRODUTO LP (NOLOCK) ON						" & vbNewLine &
"						LP.COD_LINHA_PRODUTO = PB.COD_LINHA_PRODUTO						" & vbNewLine &
"						LEFT OUTER JOIN TB_CLASSIFICACAO C (NOLOCK) ON						" & vbNewLine &
"						C.COD_CLASSIFICACAO = PB.COD_CLASSIFICACAO						" & vbNewLine &
"						LEFT OUTER JOIN TB_ATRIBUTO_1 A1 (NOLOCK) ON						" & vbNewLine &
"						A1.COD_ATRIBUTO_1 = PB.COD_ATRIBUTO_1						" & vbNewLine &
"						LEFT OUTER JOIN TB_ATRIBUTO_2 A2 (NOLOCK) ON						" & vbNewLine &
"						A2.COD_ATRIBUTO_2 = PB.COD_ATRIBUTO_2						" & vbNewLine &
"						LEFT OUTER JOIN TB_PRODUTO_RELACIONA PR (NOLOCK) ON 						" & vbNewLine &
"						PR.COD_PRODUTO = PB.COD_PRODUTO						" & vbNewLine &
"						LEFT OUTER JOIN TB_PRODUTO_DETALHE PD (NOLOCK) ON						" & vbNewLine &
"						PD.COD_DETALHE = PR.COD_DETALHE						" & vbNewLine &
"						LEFT OUTER JOIN TB_OPERACAO_FISCAL O (NOLOCK) ON						" & vbNewLine &
"						O.COD_CLASSIFICACAO = PB.COD_CLASSIFICACAO AND						" & vbNewLine &
"						O.FLG_PRINCIPAL = ''S'' AND						" & vbNewLine &
"						O.FLG_TIPO_OPERACAO = ''V'' AND						" & vbNewLine &
"						O.COD_LOJA = PE.COD_LOJA						" & vbNewLine &
"						LEFT OUTER JOIN TB_ORIGEM G (NOLOCK) ON						" & vbNewLine &
"						G.COD_ORIGEM = O.COD_ORIGEM						" & vbNewLine &
"						LEFT OUTER JOIN TB_FABRICANTE F (NOLOCK) ON						" & vbNewLine &
"						F.COD_FABRICANTE = PB.COD_FABRICANTE '" & vbNewLine

            ' Closes the ELSE block of CATALOGO; without it the batch ends inside BEGIN and fails
            ' to parse. This is the last piece of the view script.
            sSql += "END" & vbNewLine

        Else

            ' Each value is escaped for the place it lands. Quotes are doubled inside string
            ' literals and ] is doubled inside bracketed names, so sUsuario is escaped differently
            ' in the test and in CREATE LOGIN. Any SQL login of this name, enabled or disabled,
            ' satisfies the test. CHECK_POLICY = OFF skips the Windows password policy for sSenha.
            ' DEFAULT_LANGUAGE sets the login's message and date-format language. sBanco only
            ' becomes the default database: the script has no USE, so the user below is created in
            ' whatever database the connection is on when the script runs.
            sSql = sSql & " IF NOT EXISTS(SELECT NAME FROM SYS.sql_logins WHERE NAME = '" & Replace(sUsuario, "'", "''") & "')" & vbNewLine &
            " BEGIN" & vbNewLine & "    create login [" & Replace(sUsuario, "]", "]]") & "] with password ='" & Replace(sSenha, "'", "''") & "', DEFAULT_DATABASE = [" & Replace(sBanco, "]", "]]") & "], DEFAULT_LANGUAGE = PORTUGUESE, CHECK_POLICY = OFF" & vbNewLine &
            " END" & vbNewLine

            ' Runs whether or not the login already existed, so calling the script in another
            ' database adds a user there for the same login. The check reads sysusers of the
            ' current database only. CREATE USER maps a user of the same name to the login, and
            ' sp_addrolemember puts it in db_datareader, giving read access to the tables and
            ' views of that database. When the user already exists, the whole block is skipped,
            ' including the role membership.
            sSql = sSql & "IF NOT EXISTS(SELECT * FROM SYS.sysusers WHERE NAME = '" & Replace(sUsuario, "'", "''") & "')" & vbNewLine &
            "BEGIN" & vbNewLine &
            "	  CREATE USER [" & Replace(sUsuario, "]", "]]") & "] FOR LOGIN [" & Replace(sUsuario, "]", "]]") & "]" & vbNewLine &
            "	  EXEC sp_addrolemember N'db_datareader', N'" & Replace(sUsuario, "'", "''") & "'" & vbNewLine &
            "END" & vbNewLine

        End If

        ' Returns the text built by whichever branch ran: the three view blocks in the order
        ' DADOSDAVENDA, ITENSDAVENDA, CATALOGO, or the login block followed by the user block.
        Return sSql

    End Function

#End Region


End Class
