' Builds SQL Server query text for product tax data, sold-item lookups, financial titles and
' sales, and returns each query as a String for a caller to run. Every function is Shared and
' keeps no state. Each one builds its text by concatenating onto the function-name variable, with
' vbCrLf between lines, and returns String.Empty if an exception is raised while building. Most
' values travel as named placeholders such as @CODLOJA or @CODCLIENTE, which the caller must bind
' before executing. A few arguments are written straight into quoted literals after their single
' quotes are doubled. Produtos_QuitaDO and Produtos_Quitad return a WHERE clause that ends in an
' open parenthesis, so the caller must append further conditions and close it.
Partial Public Class ComandoTxt

    '------------------------------------------------------------------------------------------------------------------------------------------
    Public Shared Function Produto(ByVal bCodigo As Boolean, ByVal sUFDest As String) As String
        ' Any exception raised while the text is assembled is turned into an empty return value,
        ' so callers can test for String.Empty instead of catching.
        Try

            ' Assigning to the function name sets the return value, and the later branches append
            ' to it. The query reads one product's fiscal setup for a store and a destination
            ' state. The caller must bind @UF, @CODLOJA, @FLGTIPOOPERACAO, @FLGCGCPF and
            ' @FLGESTADO, plus the product key chosen by bCodigo. The WHERE clause tests
            ' TB_PRODUTO_ESTOQUE and TB_OPERACAO_FISCAL columns, so a product with no stock row or
            ' no matching fiscal operation for that store returns no row, even though those tables
            ' are left-joined. The ISNULL wrappers turn missing optional data into 0 or an empty
            ' string.
            Produto = " SELECT   " & vbCrLf &
                      " ISNULL(TB_OPERACAO_FISCAL.VLR_IPI,0) AS VALOR_IPI,  " & vbCrLf &
                      " TB_PRODUTO_BASICO.COD_CLASSIFICACAO,  " & vbCrLf &
                      " TB_OPERACAO_FISCAL.COD_SITUACAO,  " & vbCrLf &
                      " TB_PRODUTO_BASICO.COD_TIPO_PRODUTO,  " & vbCrLf &
                      " ISNULL(TB_OPERACAO_FISCAL.PER_TRIBUTACAO,0) AS PER_TRIBUTACAO,  " & vbCrLf &
                      " ISNULL(TB_OPERACAO_FISCAL.PER_SITUACAO,0) AS PER_SITUACAO,  " & vbCrLf &
                      " TB_OPERACAO_FISCAL.COD_TRIBUTACAO,  " & vbCrLf &
                      " TB_PRODUTO_BASICO.COD_PRODUTO,  " & vbCrLf &
                      " TB_PRODUTO_BASICO.COD_UNIDADE,  " & vbCrLf &
                      " TB_OPERACAO_FISCAL.COD_ORIGEM,  " & vbCrLf &
                      " TB_CLASSIFICACAO.DSC_CLASSIFICACAO,  " & vbCrLf &
                      " TB_CFOP.COD_CFOP, " & vbCrLf &
                      " TB_CFOP.DSC_CFOP, " & vbCrLf &
                      " TB_OPERACAO_FISCAL.FLG_OPERACAO, " & vbCrLf &
                      " ISNULL(TB_INTER_ESTADUAL.PER_ALIQUOTA,0) AS PER_INTER, " & vbCrLf &
                      " ISNULL(TB_PRODUTO_BASICO.DSC_CEST,'') AS DSC_CEST, " & vbCrLf &
                      " ISNULL(TB_PIS.COD_PIS,'') AS COD_PIS, " & vbCrLf &
                      " ISNULL(TB_PIS.PER_PIS,0) As PER_PIS, " & vbCrLf &
                      " ISNULL(TB_COFINS.COD_COFINS,'') AS COD_COFINS, " & vbCrLf &
                      " ISNULL(TB_COFINS.PER_COFINS, 0) As PER_COFINS, " & vbCrLf &
                      " ISNULL(TB_ICMS_RELACIONADO.PER_ORIGEM,0) AS PER_ORIGEM, " & vbCrLf &
                      " ISNULL(TB_ICMS_RELACIONADO.PER_DESTINO,0) AS PER_DESTINO, " & vbCrLf &
                      " CASE WHEN GETDATE() >= '20200101' THEN 100 ELSE   " &
                                      "ISNULL((SELECT PER_DESTINO FROM TB_ICMS  WHERE  NRO_ANO = SUBSTRING(CONVERT(VARCHAR,GETDATE(),112),1,4)),0) END AS PER_IDESTINO,  " & vbCrLf &
                      " CASE WHEN GETDATE() >= '20200101' THEN 0 ELSE  " &
                                      "ISNULL((SELECT PER_ORIGEM FROM TB_ICMS  WHERE  NRO_ANO = SUBSTRING(CONVERT(VARCHAR,GETDATE(),112),1,4)),0) END AS PER_IORIGEM, " & vbCrLf &
                      " ISNULL(FO.PER_FCP,0) AS FCP_ORIGEM, " & vbCrLf &
                      " ISNULL(FD.PER_FCP,0) AS FCP_DESTINO, " & vbCrLf &
                      " ISNULL(R.PER_REDUCAO,0) AS PER_REDUCAO " & vbCrLf &
                      " FROM TB_PRODUTO_BASICO (NOLOCK) " & vbCrLf &
                      " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE (NOLOCK) ON   " & vbCrLf &
                      " TB_PRODUTO_ESTOQUE.COD_PRODUTO = TB_PRODUTO_BASICO.COD_PRODUTO  " & vbCrLf &
                      " LEFT OUTER JOIN TB_OPERACAO_FISCAL (NOLOCK) ON  " & vbCrLf &
                      " TB_OPERACAO_FISCAL.COD_CLASSIFICACAO = TB_PRODUTO_BASICO.COD_CLASSIFICACAO AND  " & vbCrLf &
                      " TB_OPERACAO_FISCAL.COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA  " & vbCrLf &
                      " LEFT OUTER JOIN TB_CLASSIFICACAO (NOLOCK) ON   " & vbCrLf &
                      " TB_CLASSIFICACAO.COD_CLASSIFICACAO = TB_PRODUTO_BASICO.COD_CLASSIFICACAO  " & vbCrLf &
                      " LEFT OUTER JOIN TB_CFOP ON  " & vbCrLf &
                      " TB_CFOP.IDE_CFOP = TB_OPERACAO_FISCAL.IDE_CFOP  " & vbCrLf &
                      " LEFT OUTER JOIN TB_PIS ON " & vbCrLf &
                      " TB_PIS.COD_PIS = TB_OPERACAO_FISCAL.COD_PIS AND " & vbCrLf &
                      " TB_PIS.FLAG_PIS = TB_OPERACAO_FISCAL.FLG_OPERACAO " & vbCrLf &
                      " LEFT OUTER JOIN TB_COFINS ON " & vbCrLf &
                      " TB_COFINS.COD_COFINS = TB_OPERACAO_FISCAL.COD_COFINS AND " & vbCrLf &
                      " TB_COFINS.FLAG_COFINS = TB_OPERACAO_FISCAL.FLG_OPERACAO " & vbCrLf &
                      " LEFT OUTER JOIN TB_INTER_ESTADUAL (NOLOCK) On  " & vbCrLf &
                      " TB_INTER_ESTADUAL.FLAG_INTER_ESTADUAL = TB_OPERACAO_FISCAL.FLG_OPERACAO And " & vbCrLf &
                      " TB_INTER_ESTADUAL.COD_INTER_ESTADUAL = @UF And " & vbCrLf &
                      " TB_INTER_ESTADUAL.COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA " & vbCrLf &
                      " LEFT OUTER JOIN TB_ICMS_RELACIONADO (NOLOCK) On " & vbCrLf &
                      " TB_ICMS_RELACIONADO.COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA And " & vbCrLf &
                      " TB_ICMS_RELACIONADO.UF = @UF " & vbCrLf &
                      " LEFT OUTER JOIN TB_EMPRESAS E (NOLOCK) On " & vbCrLf &
                      " E.COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA " & vbCrLf &
                      " LEFT OUTER JOIN TB_FCP_UF (NOLOCK) FO On " & vbCrLf &
                      " FO.COD_PRODUTO = TB_PRODUTO_ESTOQUE.COD_PRODUTO And " & vbCrLf &
                      " FO.UF = E.UF " & vbCrLf &
                      " LEFT OUTER JOIN TB_FCP_UF (NOLOCK) FD On " & vbCrLf &
                      " FD.COD_PRODUTO = TB_PRODUTO_ESTOQUE.COD_PRODUTO And " & vbCrLf &
                      " FD.UF = @UF " & vbCrLf &
                      " LEFT OUTER JOIN TB_REDUCAO (NOLOCK) R ON " & vbCrLf &
                      " R.COD_PRODUTO = TB_PRODUTO_ESTOQUE.COD_PRODUTO AND " & vbCrLf &
                      " R.COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA AND " & vbCrLf &
                      " R.UF = '" & Replace(sUFDest, "'", "''") & "' " & vbCrLf &
                      " WHERE  " & vbCrLf &
                      " TB_PRODUTO_ESTOQUE.COD_LOJA = @CODLOJA And  " & vbCrLf &
                      " TB_OPERACAO_FISCAL.FLG_TIPO_OPERACAO = @FLGTIPOOPERACAO And  " & vbCrLf &
                      " TB_OPERACAO_FISCAL.FLG_CGCPF = @FLGCGCPF And  " & vbCrLf &
                      " TB_OPERACAO_FISCAL.FLG_ESTADO = @FLGESTADO " & vbCrLf

            ' bCodigo chooses the key that the extra filter tests. True filters on COD_PRODUTO
            ' through @CODPRODUTO. False filters on DSC_PRODUTO through @DSCPRODUTO. Only that one
            ' parameter needs binding, because the other name never appears in the text.
            If bCodigo Then
                ' The text before this line ends with a vbCrLf after the last WHERE condition, so
                ' this appended AND continues that condition list.
                Produto = Produto & "And TB_PRODUTO_BASICO.COD_PRODUTO = @CODPRODUTO " & vbCrLf
            Else
                ' The description is matched with equality, not LIKE, so the caller must pass the
                ' exact stored description. If several products share that description, each of
                ' them can return its own row.
                Produto = Produto & "And TB_PRODUTO_BASICO.DSC_PRODUTO = @DSCPRODUTO " & vbCrLf
            End If

        Catch ex As Exception
            ' An empty string is the failure signal here. A caller that runs it without checking
            ' would send an empty command to the database.
            Produto = String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Builds the start of a query for sold items (FLG_MOVIMENTACAO 'V') with their sale, NCM,
    ''' CEST, controlled-product and electronic-receipt data. The text stops after "AND (", so the
    ''' caller must append at least one condition and a closing parenthesis before running it.
    ''' bCliente adds a filter on the customer recorded in TB_DADOS_VENDAS.
    ''' </summary>
    Public Shared Function Produtos_QuitaDO(ByVal bCliente As Boolean) As String
        ' String concatenation is the only work done here, so the Catch only matters for an
        ' exception raised inside it. In that case the caller gets an empty string.
        Try

            ' The COO column takes TB_VENDAS.COO when it is present and non-zero, and otherwise
            ' uses TB_CFEC.NRO_CONTROLE. For example, a sale with COO NULL and a receipt row with
            ' NRO_CONTROLE 57 yields 57, and with neither present it yields 0.
            ' STS_ITEM_MOVIMENTACAO is selected twice, the second time aliased STS_ITEM, so
            ' readers can use either column name. NRO_CFOP and COD_UNIDADE fall back to the fixed
            ' literals shown when the item has none stored.
            Produtos_QuitaDO = " Select " & vbCrLf &
                              " TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO, " & vbCrLf &
                              " TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO, " & vbCrLf &
                              " TB_ITENS_MOVIMENTACAO.COD_LOJA, " & vbCrLf &
                              " TB_ITENS_MOVIMENTACAO.COD_VENDEDOR, " & vbCrLf &
                              " TB_ITENS_MOVIMENTACAO.COD_PRODUTO, " & vbCrLf &
                              " TB_ITENS_MOVIMENTACAO.DSC_PRODUTO, " & vbCrLf &
                              " TB_ITENS_MOVIMENTACAO.FLG_OPERACAO, " & vbCrLf &
                              " TB_ITENS_MOVIMENTACAO.NRO_CRM, " & vbCrLf &
                              " TB_ITENS_MOVIMENTACAO.FLG_CONTROLE, " & vbCrLf &
                              " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_DESC_CAIXA,0) As VLR_DESC_CAIXA, " & vbCrLf &
                              " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_DESC_1,0) As VLR_DESC_1, " & vbCrLf &
                              " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_DESC_2,0) As VLR_DESC_2, " & vbCrLf &
                              " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_DESC_3,0) As VLR_DESC_3, " & vbCrLf &
                              " ISNULL(TB_ITENS_MOVIMENTACAO.QTD_PEDIDO,0) As QTD_PEDIDO, " & vbCrLf &
                              " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_ITEM,0) As VLR_ITEM, " & vbCrLf &
                              " ISNULL(TB_ITENS_MOVIMENTACAO.QTD_EMBALAGEM,0) As QTD_EMBALAGEM, " & vbCrLf &
                              " TB_ITENS_MOVIMENTACAO.IDE_MAQUINA, " & vbCrLf &
                              " TB_ITENS_MOVIMENTACAO.IDE_SEQFIS, " & vbCrLf &
                              " TB_ITENS_MOVIMENTACAO.STS_ITEM_MOVIMENTACAO, " & vbCrLf &
                              " TB_ITENS_MOVIMENTACAO.STS_ITEM_MOVIMENTACAO AS STS_ITEM, " & vbCrLf &
                              " TB_ITENS_MOVIMENTACAO.DIA_DURACAO, " & vbCrLf &
                              " TB_ITENS_MOVIMENTACAO.DTA_DURACAO, " & vbCrLf &
                              " CASE WHEN ISNULL(TB_VENDAS.COO, 0 ) <> 0 THEN ISNULL(TB_VENDAS.COO, 0 ) ELSE ISNULL(TB_CFEC.NRO_CONTROLE,0) END As COO, " & vbCrLf &
                              " ISNULL(TB_ITENS_MOVIMENTACAO.DSC_CLASSIFICACAO,'') AS DSC_CLASSIFICACAO, " & vbCrLf &
                              " ISNULL(TB_ITENS_MOVIMENTACAO.COD_SITUACAO,'') AS COD_SITUACAO, " & vbCrLf &
                              " ISNULL(TB_ITENS_MOVIMENTACAO.PER_TRIBUTACAO,0) AS PER_TRIBUTACAO, " & vbCrLf &
                              " ISNULL(TB_ITENS_MOVIMENTACAO.COD_TRIBUTACAO,'') AS COD_TRIBUTACAO, " & vbCrLf &
                              " ISNULL(TB_ITENS_MOVIMENTACAO.COD_UNIDADE,'UN') AS COD_UNIDADE, " & vbCrLf &
                              " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_IPI,0) AS VLR_IPI, " & vbCrLf &
                              " ISNULL(TB_ITENS_MOVIMENTACAO.NRO_CFOP,'5929') AS NRO_CFOP, " & vbCrLf &
                              " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_OUTROS,0) AS VLR_OUTROS, " & vbCrLf &
                              " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_DESPESAS,0) AS VLR_DESPESAS, " & vbCrLf &
                              " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_FRETE,0) AS VLR_FRETE, " & vbCrLf &
                              " TB_CLASSIFICACAO.COD_CLASSIFICACAO CAD_CODNCM, " & vbCrLf &
                              " TB_CLASSIFICACAO.DSC_CLASSIFICACAO AS CAD_DSCNCM, " & vbCrLf &
                              " ISNULL(TB_PRODUTO_BASICO.DSC_CEST,'') AS DSC_CEST, " & vbCrLf &
                              " ISNULL(TB_CONTROLADO.COD_MS,'') AS COD_MS, " & vbCrLf &
                              " ISNULL(TB_CFEC.KEY_ACESSO, '') AS KEY_ACESSO " & vbCrLf &
                              " FROM TB_ITENS_MOVIMENTACAO " & vbCrLf &
                              " LEFT OUTER JOIN TB_VENDAS ON " & vbCrLf &
                              " TB_VENDAS.DTA_HRA_VENDA = TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO AND " & vbCrLf &
                              " TB_VENDAS.NRO_VENDA = TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO AND " & vbCrLf &
                              " TB_VENDAS.COD_LOJA = TB_ITENS_MOVIMENTACAO.COD_LOJA " & vbCrLf &
                              " LEFT OUTER JOIN TB_DADOS_VENDAS ON " & vbCrLf &
                              " TB_DADOS_VENDAS.NRO_VENDA = TB_VENDAS.NRO_VENDA AND " & vbCrLf &
                              " TB_DADOS_VENDAS.DTA_HRA_VENDA = TB_VENDAS.DTA_HRA_VENDA AND " & vbCrLf &
                              " TB_DADOS_VENDAS.COD_LOJA = TB_VENDAS.COD_LOJA AND " & vbCrLf &
                              " TB_DADOS_VENDAS.FLG_DADOS_VENDAS = 'I' " & vbCrLf &
                              " LEFT OUTER JOIN TB_PRODUTO_BASICO ON " & vbCrLf &
                              " TB_PRODUTO_BASICO.COD_PRODUTO = TB_ITENS_MOVIMENTACAO.COD_PRODUTO " & vbCrLf &
                              " LEFT OUTER JOIN TB_CONTROLADO (NOLOCK) ON " & vbCrLf &
                              " TB_CONTROLADO.COD_PRODUTO=TB_PRODUTO_BASICO.COD_PRODUTO AND" & vbCrLf &
                              " TB_CONTROLADO.COD_LOJA=TB_ITENS_MOVIMENTACAO.COD_LOJA" & vbCrLf &
                              " LEFT OUTER JOIN TB_CLASSIFICACAO ON " & vbCrLf &
                              " TB_CLASSIFICACAO.COD_CLASSIFICACAO = TB_PRODUTO_BASICO.COD_CLASSIFICACAO " & vbCrLf &
                              " LEFT OUTER JOIN TB_CFEC (NOLOCK) ON " & vbCrLf &
                              " TB_CFEC.NRO_VENDA = TB_VENDAS.NRO_VENDA AND " & vbCrLf &
                              " TB_CFEC.DTA_HRA_VENDA = TB_VENDAS.DTA_HRA_VENDA AND " & vbCrLf &
                              " TB_CFEC.COD_LOJA = TB_VENDAS.COD_LOJA " & vbCrLf &
                              " WHERE " & vbCrLf

            ' The customer filter is optional. TB_DADOS_VENDAS is left-joined with
            ' FLG_DADOS_VENDAS 'I', and when this filter is added, items from sales with no such
            ' row for the customer drop out. When bCliente is False, @CODCLIENTE is absent and
            ' must not be bound.
            If bCliente Then
                ' This line ends with "And", so the fixed conditions appended next keep the clause
                ' well formed whether or not this filter is present.
                Produtos_QuitaDO = Produtos_QuitaDO & " TB_DADOS_VENDAS.COD_CLIENTE = @CODCLIENTE And " & vbCrLf
            End If

            ' Always appended, right after WHERE or after the customer filter. It keeps only sale
            ' movements ('V') with a positive ordered quantity, applies a test on IDE_SEQFIS, and
            ' ends by opening a parenthesised group that the caller must fill and close.
            Produtos_QuitaDO = Produtos_QuitaDO & " TB_ITENS_MOVIMENTACAO.FLG_MOVIMENTACAO = 'V' AND " & vbCrLf &
                              " ISNULL(TB_ITENS_MOVIMENTACAO.QTD_PEDIDO,0) > 0 AND " & vbCrLf &
                              " ISNULL(TB_ITENS_MOVIMENTACAO.IDE_SEQFIS,'') > 0 AND ( " & vbCrLf

        Catch ex As Exception
            ' An empty string is returned on failure, and the caller's appended conditions would
            ' then follow nothing.
            Produtos_QuitaDO = String.Empty
        End Try
    End Function

    Public Shared Function Produtos_Quitad(ByVal sCodForAlt As String) As String
        Try
            ' The select list ends without a trailing comma, so the optional alternative-code
            ' column below has to start with its own leading comma.
            Produtos_Quitad = " SELECT " & vbCrLf &
                          " TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO, " & vbCrLf &
                          " TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO, " & vbCrLf &
                          " TB_ITENS_MOVIMENTACAO.COD_LOJA, " & vbCrLf &
                          " TB_ITENS_MOVIMENTACAO.COD_VENDEDOR, " & vbCrLf &
                          " TB_ITENS_MOVIMENTACAO.COD_PRODUTO, " & vbCrLf &
                          " TB_ITENS_MOVIMENTACAO.DSC_PRODUTO, " & vbCrLf &
                          " TB_ITENS_MOVIMENTACAO.NRO_CRM, " & vbCrLf &
                          " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_DESC_CAIXA,0) AS VLR_DESC_CAIXA, " & vbCrLf &
                          " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_DESC_1,0) AS VLR_DESC_1, " & vbCrLf &
                          " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_DESC_2,0) AS VLR_DESC_2, " & vbCrLf &
                          " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_DESC_3,0) AS VLR_DESC_3, " & vbCrLf &
                          " ISNULL(TB_ITENS_MOVIMENTACAO.QTD_PEDIDO,0) AS QTD_PEDIDO, " & vbCrLf &
                          " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_ITEM,0) AS VLR_ITEM, " & vbCrLf &
                          " TB_ITENS_MOVIMENTACAO.IDE_MAQUINA, " & vbCrLf &
                          " TB_ITENS_MOVIMENTACAO.IDE_SEQFIS, " & vbCrLf &
                          " TB_ITENS_MOVIMENTACAO.STS_ITEM_MOVIMENTACAO, " & vbCrLf &
                          " TB_ITENS_MOVIMENTACAO.DIA_DURACAO, " & vbCrLf &
                          " TB_ITENS_MOVIMENTACAO.DTA_DURACAO, " & vbCrLf &
                          " ISNULL(TB_VENDAS.COO, 0 ) AS COO, " & vbCrLf &
                          " ISNULL(TB_EMPRESAS.UF,'') AS UF_LOJA " & vbCrLf

            ' In Visual Basic, a Nothing string compares equal to String.Empty, so Nothing and ""
            ' both skip the alternative-code column and its join. This check and the one for the
            ' join below must stay in step, because selecting CA.COD_ALTERNATIVO without the CA
            ' join makes the query fail.
            If sCodForAlt <> String.Empty Then
                ' The column is added only together with the TB_CODIGO_ALTERNATIVO join appended
                ' further down, which defines the CA alias.
                Produtos_Quitad = Produtos_Quitad & ", CA.COD_ALTERNATIVO " & vbCrLf
            End If

            ' The FROM clause is appended after the optional column so that the column lands
            ' inside the select list. TB_EMPRESAS is joined by store to supply UF_LOJA, which is
            ' '' when the store has no row there.
            Produtos_Quitad = Produtos_Quitad & " FROM TB_ITENS_MOVIMENTACAO " & vbCrLf &
                              " LEFT OUTER JOIN TB_VENDAS ON " & vbCrLf &
                              " TB_VENDAS.DTA_HRA_VENDA = TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO AND " & vbCrLf &
                              " TB_VENDAS.NRO_VENDA = TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO AND " & vbCrLf &
                              " TB_VENDAS.COD_LOJA = TB_ITENS_MOVIMENTACAO.COD_LOJA " & vbCrLf &
                              " LEFT OUTER JOIN TB_DADOS_VENDAS ON " & vbCrLf &
                              " TB_DADOS_VENDAS.NRO_VENDA = TB_VENDAS.NRO_VENDA AND " & vbCrLf &
                              " TB_DADOS_VENDAS.DTA_HRA_VENDA = TB_VENDAS.DTA_HRA_VENDA AND " & vbCrLf &
                              " TB_DADOS_VENDAS.COD_LOJA = TB_VENDAS.COD_LOJA AND " & vbCrLf &
                              " TB_DADOS_VENDAS.FLG_DADOS_VENDAS = 'I' " & vbCrLf &
                              " LEFT OUTER JOIN TB_EMPRESAS ON " & vbCrLf &
                              " TB_EMPRESAS.COD_LOJA = TB_ITENS_MOVIMENTACAO.COD_LOJA " & vbCrLf

            ' The join is added only when a manufacturer code is given. It is a left join, so
            ' items with no alternative code for that manufacturer still appear, with
            ' COD_ALTERNATIVO NULL.
            If sCodForAlt <> String.Empty Then
                ' sCodForAlt is written into a quoted literal rather than passed as a parameter.
                ' Each single quote is doubled so the value stays inside the literal, for example
                ' A'B becomes 'A''B'.
                Produtos_Quitad = Produtos_Quitad & " LEFT OUTER JOIN TB_CODIGO_ALTERNATIVO CA ON " & vbCrLf &
                              " CA.COD_PRODUTO = TB_ITENS_MOVIMENTACAO.COD_PRODUTO AND " & vbCrLf &
                              " CA.COD_LOJA = TB_ITENS_MOVIMENTACAO.COD_LOJA AND " & vbCrLf &
                              " CA.COD_FABRICANTE = '" & Replace(sCodForAlt, "'", "''") & "' " & vbCrLf
            End If

            ' The customer test uses TB_DADOS_VENDAS columns, so only items from sales that have a
            ' row with FLG_DADOS_VENDAS 'I' for @CODCLIENTE are returned. The final "AND ( " has
            ' no vbCrLf after it, and the caller's conditions continue on the same line.
            Produtos_Quitad = Produtos_Quitad & " WHERE " & vbCrLf &
                              " TB_DADOS_VENDAS.COD_CLIENTE = @CODCLIENTE AND " & vbCrLf &
                              " TB_ITENS_MOVIMENTACAO.FLG_MOVIMENTACAO = 'V' AND " & vbCrLf &
                              "(TB_ITENS_MOVIMENTACAO.FLG_KIT='N' OR TB_ITENS_MOVIMENTACAO.FLG_KIT IS NULL) AND ( "

        Catch ex As Exception
            ' On failure the caller receives an empty string, not a partial query.
            Produtos_Quitad = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' sTipo selects one of three fixed queries on financial titles. "A" returns the keys of titles
    ''' generated from a given title number. "B" returns the full title row for a customer and a
    ''' generated number. "C" returns a title's sale with its payments.
    ''' </summary>
    Public Shared Function Titulo(ByVal sTipo As String) As String

        ' If sTipo is Nothing, ToUpper throws and the Catch turns it into String.Empty, the same
        ' result as an unknown code.
        Try
            ' Upper-casing first makes the codes case-insensitive, so "b" selects the same query
            ' as "B".
            Select Case sTipo.ToUpper()

                ' Only @NROTITULOGERADO must be bound. Every title whose NRO_TITULO_GERADO matches
                ' is returned, whatever its customer or store.
                Case "A"
                    ' Only three columns are read, which is enough to identify each matching title
                    ' and its related party.
                    Titulo = " SELECT " & vbCrLf &
                               " NRO_TITULO_FINANCEIRO, " & vbCrLf &
                               " DTA_TITULO_FINANCEIRO, " & vbCrLf &
                               " COD_RELACIONADO " & vbCrLf &
                               " FROM TB_TITULO_FINANCEIRO " & vbCrLf &
                               " WHERE " & vbCrLf &
                               " NRO_TITULO_GERADO=@NROTITULOGERADO "

                ' Needs both @CODRELACIONADO and @NROTITULOGERADO. The two filters are combined
                ' with AND, so a title must match both to be returned.
                Case "B"
                    ' The explicit column list fixes the names and set of columns the caller
                    ' reads. A new TB_TITULO_FINANCEIRO column will not appear unless it is added
                    ' here.
                    Titulo = " SELECT " & vbCrLf &
                               " NRO_TITULO_FINANCEIRO, " & vbCrLf &
                               " COD_RELACIONADO, " & vbCrLf &
                               " COD_LOJA, " & vbCrLf &
                               " DTA_TITULO_FINANCEIRO, " & vbCrLf &
                               " DTA_VENCIMENTO, " & vbCrLf &
                               " DTA_PAGAMENTO, " & vbCrLf &
                               " STS_TITULO_FINANCEIRO, " & vbCrLf &
                               " COD_CAIXA, " & vbCrLf &
                               " DSC_OBSERVACAO, " & vbCrLf &
                               " VLR_PAGAMENTO, " & vbCrLf &
                               " VLR_DESCONTO, " & vbCrLf &
                               " NRO_TITULO_GERADO, " & vbCrLf &
                               " VLR_TITULO, " & vbCrLf &
                               " VLR_JUROS, " & vbCrLf &
                               " VLR_ACRESCIMO, " & vbCrLf &
                               " VLR_ENCARGOS, " & vbCrLf &
                               " COD_ESTADO_TITULO, " & vbCrLf &
                               " NRO_TITULO_BANCARIO, " & vbCrLf &
                               " NRO_PEDIDO, " & vbCrLf &
                               " VLR_PEDIDO, " & vbCrLf &
                               " FLG_DATA_FIXA, " & vbCrLf &
                               " DTA_PAGAMENTO_ANTERIOR, " & vbCrLf &
                               " DTA_EMISSAO, " & vbCrLf &
                               " NRO_CGCPF, " & vbCrLf &
                               " COD_BANCO, " & vbCrLf &
                               " NRO_DOCUMENTO_PAGO, " & vbCrLf &
                               " NRO_PARCELA, " & vbCrLf &
                               " NRO_PARCELA_ATUAL, " & vbCrLf &
                               " NRO_PERIODO, " & vbCrLf &
                               " FLG_CTA, " & vbCrLf &
                               " FLG_PAGAMENTO, " & vbCrLf &
                               " FLG_SERVICO, " & vbCrLf &
                               " COD_SALDO, " & vbCrLf &
                               " COD_BAIXA " & vbCrLf &
                               " FROM TB_TITULO_FINANCEIRO " & vbCrLf &
                               " WHERE " & vbCrLf &
                               " COD_RELACIONADO=@CODRELACIONADO AND " & vbCrLf &
                               " NRO_TITULO_GERADO=@NROTITULOGERADO"

                ' Needs @CODLOJA, @CODCLIENTE, @NROTITULO, @dtaGeracaoTitulo and @flagFaturavel.
                ' The @dtaGeracaoTitulo value is compared with DTA_VENCIMENTO, not with the
                ' title's own date.
                Case "C"
                    ' DESCONTO sums VLR_DESC_TOTAL over the sale's 'V' items, and it is 0 when
                    ' there are none. TB_PAGAMENTOS is joined per payment, so a sale paid in two
                    ' ways gives two rows that repeat VLR_VENDA and DESCONTO. The WHERE test on
                    ' TB_MEIOS_PAGTO.FLAG_FATURAVEL also drops titles with no matching payment
                    ' method. The vbTab characters only indent the SQL text. COD_CAIXA falls back
                    ' to the literal shown when it is NULL.
                    Titulo = "SELECT  " & vbCrLf &
                            " TB_VENDAS.NRO_VENDA, " & vbCrLf &
                            " TB_VENDAS.DTA_HRA_VENDA, " & vbCrLf &
                            " ISNULL(TB_VENDAS.VLR_VENDA,0) As VLR_VENDA,  " & vbCrLf &
                            " ISNULL(TB_VENDAS.COD_CAIXA,'99999') AS COD_CAIXA,  " & vbCrLf &
                            " ISNULL((SELECT SUM(VLR_DESC_TOTAL) FROM TB_ITENS_MOVIMENTACAO (NOLOCK) " & vbCrLf &
                                    vbTab & vbTab & vbTab & vbTab & vbTab & " WHERE  " & vbCrLf &
                                    vbTab & vbTab & vbTab & vbTab & vbTab & " COD_LOJA = TB_VENDAS.COD_LOJA And " & vbCrLf &
                                    vbTab & vbTab & vbTab & vbTab & vbTab & " NRO_MOVIMENTACAO = TB_VENDAS.NRO_VENDA AND  " & vbCrLf &
                                    "                DTA_MOVIMENTACAO = TB_VENDAS.DTA_HRA_VENDA And FLG_MOVIMENTACAO = 'V' ),0) AS DESCONTO,  " & vbCrLf &
                            " TB_PAGAMENTOS.COD_MEIO_PAGAMENTO,  " & vbCrLf &
                            " TB_PAGAMENTOS.VLR_PAGAMENTO,  " & vbCrLf &
                            " TB_MEIOS_PAGTO.FLAG_FATURAVEL, " & vbCrLf &
                            " TB_TITULO_FINANCEIRO.DTA_TITULO_FINANCEIRO  " & vbCrLf &
                            " From TB_TITULO_FINANCEIRO (NOLOCK)  " & vbCrLf &
                            " LEFT OUTER JOIN TB_VENDAS (NOLOCK) ON  " & vbCrLf &
                            " TB_VENDAS.NRO_VENDA = TB_TITULO_FINANCEIRO.NRO_PAGAMENTO And " & vbCrLf &
                            " TB_VENDAS.DTA_HRA_VENDA = TB_TITULO_FINANCEIRO.DTA_HRA_MOVIMENTACAO And  " & vbCrLf &
                            " TB_VENDAS.COD_LOJA = TB_TITULO_FINANCEIRO.COD_LOJA  " & vbCrLf &
                            " LEFT OUTER JOIN TB_DADOS_VENDAS (NOLOCK) ON  " & vbCrLf &
                            " TB_DADOS_VENDAS.NRO_VENDA = TB_VENDAS.NRO_VENDA And " & vbCrLf &
                            " TB_DADOS_VENDAS.DTA_HRA_VENDA = TB_VENDAS.DTA_HRA_VENDA And  " & vbCrLf &
                            " TB_DADOS_VENDAS.COD_LOJA = TB_VENDAS.COD_LOJA And " & vbCrLf &
                            " TB_DADOS_VENDAS.COD_CLIENTE = TB_TITULO_FINANCEIRO.COD_RELACIONADO And  " & vbCrLf &
                            " TB_DADOS_VENDAS.FLG_DADOS_VENDAS = 'I'  " & vbCrLf &
                            " Left OUTER JOIN TB_PAGAMENTOS (NOLOCK) On   " & vbCrLf &
                            " TB_PAGAMENTOS.NRO_PAGAMENTO = TB_VENDAS.NRO_VENDA And  " & vbCrLf &
                            " TB_PAGAMENTOS.DTA_HRA_MOVIMENTACAO = TB_VENDAS.DTA_HRA_VENDA And " & vbCrLf &
                            " TB_PAGAMENTOS.COD_LOJA = TB_VENDAS.COD_LOJA And  " & vbCrLf &
                            " TB_PAGAMENTOS.COD_CLIENTE = TB_TITULO_FINANCEIRO.COD_RELACIONADO  " & vbCrLf &
                            " LEFT OUTER JOIN TB_MEIOS_PAGTO (NOLOCK) ON  " & vbCrLf &
                            " TB_MEIOS_PAGTO.COD_MEIO_PAGTO = TB_PAGAMENTOS.COD_MEIO_PAGAMENTO     " & vbCrLf &
                            " WHERE   " & vbCrLf &
                            " TB_TITULO_FINANCEIRO.COD_LOJA = @CODLOJA AND  " & vbCrLf &
                            " TB_TITULO_FINANCEIRO.COD_RELACIONADO = @CODCLIENTE AND " & vbCrLf &
                            " TB_TITULO_FINANCEIRO.NRO_TITULO_FINANCEIRO = @NROTITULO AND " & vbCrLf &
                            " TB_TITULO_FINANCEIRO.DTA_VENCIMENTO = @dtaGeracaoTitulo AND " & vbCrLf &
                            " TB_MEIOS_PAGTO.FLAG_FATURAVEL = @flagFaturavel " & vbCrLf

                ' Any code other than A, B or C ends up here.
                Case Else

                    ' An empty string tells the caller that no query exists for this code.
                    Titulo = String.Empty

            End Select
        Catch ex As Exception
            ' Reached when sTipo is Nothing or when building the text throws. Callers cannot tell
            ' this case apart from an unknown code.
            Titulo = String.Empty
        End Try

    End Function

    Public Shared Function Vendas() As String
        Try
            ' The WHERE clause tests TB_DADOS_VENDAS.COD_CLIENTE, so sales with no 'I' data row
            ' are excluded despite the left join.
            Vendas = " SELECT " & vbCrLf &
                        " TB_VENDAS.NRO_VENDA, " & vbCrLf &
                        " TB_VENDAS.STS_VENDA " & vbCrLf &
                        " FROM TB_VENDAS  " & vbCrLf &
                        " LEFT OUTER JOIN TB_DADOS_VENDAS ON " & vbCrLf &
                        " TB_DADOS_VENDAS.NRO_VENDA = TB_VENDAS.NRO_VENDA AND " & vbCrLf &
                        " TB_DADOS_VENDAS.DTA_HRA_VENDA = TB_VENDAS.DTA_HRA_VENDA AND " & vbCrLf &
                        " TB_DADOS_VENDAS.COD_LOJA = TB_VENDAS.COD_LOJA AND " & vbCrLf &
                        " TB_DADOS_VENDAS.FLG_DADOS_VENDAS = 'I' " & vbCrLf &
                        " WHERE  " & vbCrLf &
                        " TB_DADOS_VENDAS.COD_CLIENTE=@CODCLIENTE AND " & vbCrLf &
                        " TB_VENDAS.STS_VENDA=@STSVENDA "

        Catch ex As Exception
            ' String.Empty is this function's only failure result, matching the other functions
            ' here.
            Vendas = String.Empty
        End Try
    End Function

End Class
