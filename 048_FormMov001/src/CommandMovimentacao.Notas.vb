' Builds the SQL text behind the movement and note screens: interstate ICMS rates, transfer items,
' lot clearing, store and stock-occurrence lookups, note headers and note items, and
' fiscal-operation lookups. Each function returns a command string for the caller to run. Most
' caller values are embedded as quoted literals after passing through TextoSql. InterEstadual and
' NotaMov instead leave @-parameters for the caller to bind. Every function except the
' six-argument Operacao catches exceptions and returns an empty string, so callers must check for
' that before executing. LimpaLote takes its store from ProPublicas.sCodLoja rather than from an
' argument.
Imports Almevik
Imports Auxiliares.Publicas

Partial Public Class CommandMovimentacao
    Public Shared Function InterEstadual() As String
        Try
            ' PER_IDESTINO and PER_IORIGEM depend on the server clock. From the fixed cut-off
            ' onward they are the constants 100 and 0. Before it they are read from TB_ICMS for
            ' the current year. Style 112 formats the date as yyyymmdd, so SUBSTRING(...,1,4)
            ' yields the four-digit year used for NRO_ANO.
            InterEstadual = "SELECT " & vbNewLine &
                            "  ISNULL((SELECT TB_INTER_ESTADUAL.PER_ALIQUOTA " & vbNewLine &
                            "           FROM TB_INTER_ESTADUAL" & vbNewLine &
                            "           WHERE" & vbNewLine &
                            "           TB_INTER_ESTADUAL.FLAG_INTER_ESTADUAL = @FLGOPERACAO AND " & vbNewLine &
                            "           TB_INTER_ESTADUAL.COD_INTER_ESTADUAL = @UF AND " & vbNewLine &
                            "           TB_INTER_ESTADUAL.COD_LOJA = @CODLOJA ),0) AS PER_INTER ," & vbNewLine &
                            "  ISNULL(TB_ICMS_RELACIONADO.PER_ORIGEM,0) AS PER_ORIGEM, " & vbNewLine &
                            "  ISNULL(TB_ICMS_RELACIONADO.PER_DESTINO,0) AS PER_DESTINO, " & vbNewLine &
                            "  CASE WHEN GETDATE() >= '20200101' THEN 100 ELSE  " & vbNewLine &
                            "  ISNULL((SELECT PER_DESTINO FROM TB_ICMS " & vbNewLine &
                            "           WHERE" & vbNewLine &
                            "           NRO_ANO = SUBSTRING(CONVERT(VARCHAR,GETDATE(),112),1,4)),0) END AS PER_IDESTINO,  " & vbNewLine &
                            "  CASE WHEN GETDATE() >= '20200101' THEN 0 ELSE " & vbNewLine &
                            "  ISNULL((SELECT PER_ORIGEM FROM TB_ICMS " & vbNewLine &
                            "           WHERE" & vbNewLine &
                            "           NRO_ANO = SUBSTRING(CONVERT(VARCHAR,GETDATE(),112),1,4)),0) END AS PER_IORIGEM " & vbNewLine
            ' The SELECT list above ends without a trailing comma, so FROM can follow directly. If
            ' the store and UF have no row with the given origin rate, the query returns no rows
            ' at all, and the caller gets no PER_INTER either.
            InterEstadual += "  FROM TB_ICMS_RELACIONADO " & vbNewLine &
                "  WHERE" & vbNewLine &
                "  TB_ICMS_RELACIONADO.COD_LOJA = @CODLOJA AND " & vbNewLine &
                "  TB_ICMS_RELACIONADO.UF = @UF AND" & vbNewLine &
                "  TB_ICMS_RELACIONADO.PER_ORIGEM=@PERORIGEM" & vbNewLine
        Catch ex As Exception
            ' Assigning to the function name sets the return value, so on failure the caller
            ' receives an empty string instead of partial SQL.
            InterEstadual = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Prepares a value for a single-quoted SQL literal. Every embedded argument in this file
    ''' except iCfop goes through it.
    ''' </summary>
    Private Shared Function TextoSql(ByVal sValor As String) As String
        ' A Nothing argument becomes an empty string, so the literal is written as '' instead of
        ' the concatenation failing.
        If sValor Is Nothing Then Return String.Empty
        ' Doubling quotes keeps the value inside its literal: O'Brien is sent as O''Brien.
        Return sValor.Replace("'", "''")
    End Function


#Region "Notas"

    ''' <summary>
    ''' Lists the items of one transfer movement (FLG_MOVIMENTACAO 'T'), grouped per movement,
    ''' fiscal sequence, product and description. QTD_ATENDIDO reads the quantity of the same
    ''' product's 'T' row with FLG_OPERACAO 'S', and QTD_RECEBIDO reads the one with 'E'. Each is 0
    ''' when no such row exists. Each correlated subquery may find only one matching row.
    ''' </summary>
    Public Shared Function Itens(ByVal sNroTrans As String) As String

        Try

            ' The subqueries may use I.NRO_MOVIMENTACAO and I.COD_PRODUTO only because both are in
            ' the GROUP BY. The IN list holds a single literal, because sNroTrans is quoted as a
            ' whole: the text 10,11 is compared as the one value '10,11'.
            Itens = "SELECT " & vbNewLine &
                    " I.NRO_MOVIMENTACAO, " & vbNewLine &
                    " I.COD_PRODUTO, " & vbNewLine &
                    " I.DSC_PRODUTO, " & vbNewLine &
                    " I.IDE_SEQFIS, " & vbNewLine &
                    " ISNULL((SELECT QTD_PEDIDO FROM TB_ITENS_MOVIMENTACAO " &
                        " WHERE  NRO_MOVIMENTACAO = I.NRO_MOVIMENTACAO AND " &
                        " FLG_MOVIMENTACAO = 'T' AND " &
                        " FLG_OPERACAO = 'S' and " &
                        " COD_PRODUTO = I.COD_PRODUTO),0) AS QTD_ATENDIDO," & vbNewLine &
                    " ISNULL((SELECT QTD_PEDIDO FROM TB_ITENS_MOVIMENTACAO " &
                    " WHERE  NRO_MOVIMENTACAO = I.NRO_MOVIMENTACAO AND " &
                        " FLG_MOVIMENTACAO = 'T' AND " &
                        " FLG_OPERACAO = 'E'  and " &
                        " COD_PRODUTO = I.COD_PRODUTO),0) AS QTD_RECEBIDO " & vbNewLine &
                    " FROM TB_ITENS_MOVIMENTACAO I " & vbNewLine &
                    " WHERE " & vbNewLine &
                    " I.FLG_MOVIMENTACAO = 'T' and " & vbNewLine &
                    " I.NRO_MOVIMENTACAO in ('" & TextoSql(sNroTrans) & "')" & vbNewLine &
                    " GROUP BY NRO_MOVIMENTACAO, IDE_SEQFIS,COD_PRODUTO, DSC_PRODUTO " & vbNewLine

        Catch ex As Exception
            ' The caller must check for this empty string before running the query.
            Itens = String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Builds an UPDATE that zeroes QTA_LOTE, sets STATUS_LOTE to 'E' and stamps DTA_ULT_ALTERACAO
    ''' for one product's lots. The store is always the current one in ProPublicas.sCodLoja, so the
    ''' caller cannot aim it at another store.
    ''' </summary>
    Public Shared Function LimpaLote(ByVal sCodProd As String, Optional sLote As String = "") As String

        Try

            LimpaLote = "UPDATE TB_LOTE SET " & vbNewLine &
                " DTA_ULT_ALTERACAO = GETDATE(), " & vbNewLine &
                " STATUS_LOTE = 'E', " & vbNewLine &
                " QTA_LOTE=0" & vbNewLine &
                " WHERE " & vbNewLine &
                " COD_PRODUTO = '" & TextoSql(sCodProd) & "' AND " & vbNewLine &
                " COD_LOJA= '" & TextoSql(ProPublicas.sCodLoja) & "'" & vbNewLine

            ' With the default empty sLote, or Nothing (which VB compares as equal to ""), no lot
            ' filter is added, and every lot of the product in the store is cleared.
            If sLote <> "" Then
                ' A given lot number narrows the update to that single NRO_LOTE.
                LimpaLote = LimpaLote & " AND NRO_LOTE ='" & TextoSql(sLote) & "'" & vbNewLine
            End If

        Catch ex As Exception
            ' An empty string here must not be executed. The caller has to test for it.
            LimpaLote = String.Empty
        End Try

    End Function



    ''' <summary>
    ''' Store lookup that reads its input three ways. Numeric text of up to four characters matches
    ''' COD_LOJA exactly. Longer numeric text matches NRO_CNPJ exactly. Any other text is a prefix
    ''' match on DSC_LOJA. Results are sorted by store name.
    ''' </summary>
    Public Shared Function Loja(sDescricao As String) As String

        Try

            Loja = " SELECT " & vbNewLine &
            " COD_LOJA, " & vbNewLine &
            " DSC_LOJA, " & vbNewLine &
            " DTA_ULT_ALTERACAO, " & vbNewLine &
            " FLAG_EMPRESA, " & vbNewLine &
            " COD_GRUPO, " & vbNewLine &
            " QTD_PARCELAS, " & vbNewLine &
            " DSC_RAZAO_SOCIAL, " & vbNewLine &
            " NRO_CNPJ, " & vbNewLine &
            " NRO_IMOVEL, " & vbNewLine &
            " DSC_BAIRRO, " & vbNewLine &
            " DSC_ENDERECO, " & vbNewLine &
            " NRO_CEP, " & vbNewLine &
            " DSC_MUNICIPIO, " & vbNewLine &
            " NRO_DDD, " & vbNewLine &
            " NRO_TELEFONE, " & vbNewLine &
            " UF, " & vbNewLine &
            " DSC_INSCRICAO_ESTADUAL, " & vbNewLine &
            " DSC_EMAIL, " & vbNewLine &
            " DSC_FANTASIA, " & vbNewLine &
            " DSC_COMPLEMENTO, " & vbNewLine &
            " COD_RAMO, " & vbNewLine &
            " COD_VERSAO, " & vbNewLine &
            " COD_USUARIO, " & vbNewLine &
            " DTA_FATURAMENTO_ANTERIOR, " & vbNewLine &
            " FLG_TROCO, " & vbNewLine &
            " FLG_CODIGO_CLIENTE, " & vbNewLine &
            " FLG_CODIGO_DEPENDENTE, " & vbNewLine &
            " FLG_COMPRA_CLIENTE, " & vbNewLine &
            " FLG_SOMA_QUANTIDADE, " & vbNewLine &
            " COD_DESCONTO_VENDEDOR, " & vbNewLine &
            " FLG_CONFIRMA_ORCAMENTO, " & vbNewLine &
            " FLG_SOBRE_DESCONTO, " & vbNewLine &
            " FLG_CODIGO_PRODUTO, " & vbNewLine &
            " FLG_CODIGO_FORNECEDOR, " & vbNewLine &
            " FLG_CODIGO_ORCAMENTO, " & vbNewLine &
            " FLG_CADASTRO_PRODUTO, " & vbNewLine &
            " IDE_CASAS_QUANTIDADE, " & vbNewLine &
            " IDE_CASAS_VALOR, " & vbNewLine &
            " FLG_MARGEM_FIXO, " & vbNewLine &
            " FLG_SEM_ESTOQUE, " & vbNewLine &
            " FLG_ARREDONDAMENTO, " & vbNewLine &
            " FLG_ACRESCIMO, " & vbNewLine &
            " NRO_DIAS_BACKUP, " & vbNewLine &
            " NRO_DIAS_ORCAMENTO, " & vbNewLine &
            " PER_MAXIMO_PRECO, " & vbNewLine &
            " DTA_FATURAMENTO, " & vbNewLine &
            " COD_DESCONTO_VENDEDOR, " & vbNewLine &
            " COD_TABELA_PADRAO, " & vbNewLine &
            " FLG_COMISSAO, " & vbNewLine &
            " FLG_QUANTIDADE, " & vbNewLine &
            " FLG_ESTOQUE, " & vbNewLine &
            " SMTP_EMAIL, " & vbNewLine &
            " PWD_EMAIL, " & vbNewLine &
            " DSC_PRAZO, " & vbNewLine &
            " DSC_AVISTA, " & vbNewLine &
            " FLG_RECEPCAO, " & vbNewLine &
            " NRO_INICIAL, " & vbNewLine &
            " NRO_PORTA, " & vbNewLine &
            " MTS_LOJA " & vbNewLine &
            " FROM TB_EMPRESAS " & vbNewLine

            ' The numeric test runs on the trimmed text, but the length check below does not trim.
            ' Padding therefore counts: " 123 " is five characters and is matched against
            ' NRO_CNPJ.
            If objAUX.TestNumero(Trim(sDescricao)) Then
                If sDescricao.Length <= 4 Then
                    ' For example, "12" gives COD_LOJA = '12'.
                    Loja = Loja & " WHERE " & vbNewLine &
                        " COD_LOJA = '" & TextoSql(Trim(sDescricao)) & "' " & vbNewLine
                Else
                    ' For example, "123456" has more than four characters, so it is compared with
                    ' NRO_CNPJ.
                    Loja = Loja & " WHERE " & vbNewLine &
                    " NRO_CNPJ = '" & TextoSql(Trim(sDescricao)) & "' " & vbNewLine

                End If
            Else
                ' This branch does not trim, so leading and trailing spaces stay in the prefix:
                ' "abc " becomes LIKE 'abc %'.
                Loja = Loja & " WHERE " & vbNewLine &
                    " DSC_LOJA LIKE '" & TextoSql(sDescricao) & "%' " & vbNewLine
            End If

            ' ORDER BY is appended after whichever WHERE was chosen. Every branch adds exactly one
            ' WHERE, so no AND handling is needed.
            Loja = Loja & " ORDER BY DSC_LOJA " & vbNewLine

        Catch ex As Exception
            Loja = String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Lists one store's movements that have no note number and whose stock occurrence has the
    ''' given type and code and an empty or null FLAG_OPERACAO. Both ends of the date range are
    ''' optional. Rows are sorted by movement date.
    ''' </summary>
    Public Shared Function NotaOutros(ByVal sTipOcorrencia As String, ByVal sCodOcorrencia As String, ByVal sCodLoja As String, ByVal sDtInicio As String, ByVal sDtFinal As String) As String

        Try

            ' The WHERE tests TB_OCORRENCIA_ESTOQUE columns, so movements without an occurrence
            ' are dropped despite the LEFT join. NRO_MOVIMENTACAO is converted to BIGINT, so a
            ' non-numeric value makes the query fail when it runs. When the header VLR_OPERACAO is
            ' 0, it is replaced by the sum of VLR_LIQUIDO over the movement's 'M' items with the
            ' same number, store and date: items of 10.00 and 5.50 give 15.50. With no items, SUM
            ' yields NULL. A NULL header value is not equal to 0, so it is returned as NULL.
            NotaOutros = " SELECT " & vbNewLine &
            " CONVERT(BIGINT,TB_MOVIMENTACAO.NRO_MOVIMENTACAO) AS NRO_MOVIMENTACAO, " & vbNewLine &
            " TB_MOVIMENTACAO.DTA_MOVIMENTACAO, " & vbNewLine &
            " TB_MOVIMENTACAO.COD_LOJA, " & vbNewLine &
            " TB_MOVIMENTACAO.COD_OCORRENCIA_ESTOQUE, " & vbNewLine &
            " TB_MOVIMENTACAO.DSC_MOVIMENTACAO, " & vbNewLine &
            " TB_MOVIMENTACAO.COD_USUARIO, " & vbNewLine &
            " TB_MOVIMENTACAO.NRO_NOTA, " & vbNewLine &
            " TB_MOVIMENTACAO.DTA_HRA_NOTA, " & vbNewLine &
            " TB_MOVIMENTACAO.FLG_OPERACAO, " & vbNewLine &
            " CASE WHEN TB_MOVIMENTACAO.VLR_OPERACAO = 0 " &
                " THEN (SELECT SUM(VLR_LIQUIDO)" &
                    " FROM TB_ITENS_MOVIMENTACAO (NOLOCK) " &
                    " WHERE " &
                    " NRO_MOVIMENTACAO = TB_MOVIMENTACAO.NRO_MOVIMENTACAO AND " &
                    " FLG_MOVIMENTACAO = 'M' AND " &
                    " COD_LOJA = TB_MOVIMENTACAO.COD_LOJA AND " &
                    " DTA_MOVIMENTACAO = TB_MOVIMENTACAO.DTA_MOVIMENTACAO) " &
                " ELSE TB_MOVIMENTACAO.VLR_OPERACAO END AS VLR_OPERACAO, " & vbNewLine &
            " TB_MOVIMENTACAO.NRO_PEDIDO, " & vbNewLine &
            " TB_OCORRENCIA_ESTOQUE.DSC_OCORRENCIA_ESTOQUE, " & vbNewLine &
            " TB_OCORRENCIA_ESTOQUE.TIP_OCORRENCIA_ESTOQUE, " & vbNewLine &
            " TB_OCORRENCIA_ESTOQUE.FLAG_OPERACAO, " & vbNewLine &
            " TB_OCORRENCIA_ESTOQUE.FLAG_PSICO " & vbNewLine &
            " FROM TB_MOVIMENTACAO " & vbNewLine &
            " LEFT OUTER JOIN TB_OCORRENCIA_ESTOQUE ON " & vbNewLine &
            " TB_OCORRENCIA_ESTOQUE.COD_OCORRENCIA_ESTOQUE = TB_MOVIMENTACAO.COD_OCORRENCIA_ESTOQUE " & vbNewLine &
            " WHERE " & vbNewLine &
            " (TB_OCORRENCIA_ESTOQUE.FLAG_OPERACAO IS NULL OR TB_OCORRENCIA_ESTOQUE.FLAG_OPERACAO ='') AND " & vbNewLine &
            " (TB_MOVIMENTACAO.NRO_NOTA = '' OR TB_MOVIMENTACAO.NRO_NOTA IS NULL) AND " & vbNewLine &
            " TB_OCORRENCIA_ESTOQUE.TIP_OCORRENCIA_ESTOQUE = '" & TextoSql(sTipOcorrencia) & "' AND " & vbNewLine &
            " TB_OCORRENCIA_ESTOQUE.COD_OCORRENCIA_ESTOQUE = '" & TextoSql(sCodOcorrencia) & "' AND " & vbNewLine &
            " TB_MOVIMENTACAO.COD_LOJA = '" & TextoSql(sCodLoja) & "' " & vbNewLine

            ' Dates are inserted as given, with no time added. A bare start date therefore means
            ' midnight of that day.
            If sDtInicio <> String.Empty Then
                NotaOutros = NotaOutros & " AND TB_MOVIMENTACAO.DTA_MOVIMENTACAO >= '" & TextoSql(sDtInicio) & "' "
            End If
            ' A bare final date is also read as midnight, so only movements up to that instant
            ' pass. RelMovimentacao instead appends 23:59:59.
            If sDtFinal <> String.Empty Then
                NotaOutros = NotaOutros & " AND TB_MOVIMENTACAO.DTA_MOVIMENTACAO <= '" & TextoSql(sDtFinal) & "' "
            End If

            ' Each date filter opens with AND, which is valid only because the WHERE built above
            ' is always present.
            NotaOutros = NotaOutros & " ORDER BY TB_MOVIMENTACAO.DTA_MOVIMENTACAO " & vbNewLine

        Catch ex As Exception
            ' The caller gets an empty string and must not run it.
            NotaOutros = String.Empty
        End Try

    End Function

    Public Shared Function NotaMov() As String

        Try

            ' COD_RELACIONA is joined against manufacturers, stores and clients at once, and
            ' FLAG_RELACIONA decides which name is shown. 'L' shows the store name and 'C' the
            ' client's trade name. Any other value, including NULL (treated as 'F'), shows the
            ' manufacturer. TIPO is always the constant 'S'.
            NotaMov = " SELECT " & vbNewLine &
            " TB_NOTA.COD_LOJA, " & vbNewLine &
            " TB_NOTA.COD_RELACIONA, " & vbNewLine &
            " TB_NOTA.DTA_HRA_NOTA, " & vbNewLine &
            " TB_NOTA.DTA_VENCIMENTO, " & vbNewLine &
            " TB_NOTA.IDE_PEDIDO, " & vbNewLine &
            " TB_NOTA.IDE_NOTA, " & vbNewLine &
            " TB_NOTA.NRO_MODELO, " & vbNewLine &
            " TB_NOTA.NRO_NOTA, " & vbNewLine &
            " TB_NOTA.NRO_SERIE, " & vbNewLine &
            " TB_NOTA.NRO_SSERIE, " & vbNewLine &
            " TB_NOTA.VLR_BRUTO, " & vbNewLine &
            " TB_NOTA.VLR_LIQUIDO, " & vbNewLine &
            " TB_NOTA.VLR_NOTA, " & vbNewLine &
            " TB_NOTA.NRO_CNPJ, " & vbNewLine &
            " (CASE WHEN ISNULL(TB_NOTA.FLAG_RELACIONA,'F') = 'L' THEN" &
                " TB_EMPRESAS.DSC_LOJA " &
                " WHEN ISNULL(TB_NOTA.FLAG_RELACIONA,'F') = 'C' THEN" &
                " TB_CLIENTE.NOME_FANTASIA " &
                " ELSE " &
                " TB_FABRICANTE.DSC_FANTASIA END) AS DSC_FANTASIA, " & vbNewLine &
            " 'S' AS TIPO " & vbNewLine &
            " FROM TB_NOTA " & vbNewLine &
            " LEFT OUTER JOIN TB_FABRICANTE ON " & vbNewLine &
            " TB_FABRICANTE.COD_FABRICANTE = TB_NOTA.COD_RELACIONA " & vbNewLine &
            " LEFT OUTER JOIN TB_EMPRESAS ON " & vbNewLine &
            " TB_EMPRESAS.COD_LOJA = TB_NOTA.COD_RELACIONA " & vbNewLine &
            " LEFT OUTER JOIN TB_CLIENTE ON " & vbNewLine &
            " TB_CLIENTE.COD_CLIENTE = TB_NOTA.COD_RELACIONA " & vbNewLine &
            " WHERE " & vbNewLine &
            " TB_NOTA.COD_LOJA = @CODLOJA AND " & vbNewLine &
            " TB_NOTA.NRO_NOTA = @NRONOTA AND " & vbNewLine &
            " TB_NOTA.FLAG_SITUACAO <> @FLAGSITUACAO AND " & vbNewLine &
            " (SELECT TOP 1 FLG_MOVIMENTACAO " & vbNewLine &
            vbTab & vbTab & vbTab & "  FROM TB_ITENS_MOVIMENTACAO " & vbNewLine &
            vbTab & vbTab & vbTab & "  WHERE " & vbNewLine &
            vbTab & vbTab & vbTab & "  COD_LOJA = TB_NOTA.COD_LOJA AND " & vbNewLine &
            vbTab & vbTab & vbTab & "  NRO_MOVIMENTACAO = TB_NOTA.NRO_NOTA AND " & vbNewLine &
            vbTab & vbTab & vbTab & "  DTA_MOVIMENTACAO = TB_NOTA.DTA_HRA_NOTA) = @FLGMOVIMENTACAO " & vbNewLine

        Catch ex As Exception
            ' The caller must check for this empty string before running the query.
            NotaMov = String.Empty
        End Try

    End Function


    ''' <summary>
    ''' Reaches a note's items through its sale: TB_NOTA to TB_VENDAS by IDE_NOTA, then to items by
    ''' sale number, date and store. The joins are LEFT from TB_NOTA, so a note without a sale still
    ''' gives one row with null item columns. The ISNULL defaults then apply: quantities 0,
    ''' QTD_EMBALAGEM 1, FLG_CONTROLE and FLG_KIT 'N'.
    ''' </summary>
    Public Shared Function NotaProdMov(ByVal sCodLoja As String, ByVal sNroNota As String, ByVal sFlgMov As String, ByVal sDtNota As String) As String

        Try

            ' VLR_PMU is the stock average cost per unit. A PMU of 12.00 with QTA_EMBALAGEM 6
            ' gives 2.00, and a null or zero pack quantity divides by 1. sDtNota is compared for
            ' equality with DTA_HRA_NOTA, so it must carry the full stored date and time.
            NotaProdMov = " SELECT " & vbNewLine &
                          " I.NRO_MOVIMENTACAO, " & vbNewLine &
                          " I.NRO_CFOP, " & vbNewLine &
                          " I.COD_PRODUTO, " & vbNewLine &
                          " I.FLG_OPERACAO, " & vbNewLine &
                          " ISNULL(I.QTD_PEDIDO,0) AS QTD_PEDIDO, " & vbNewLine &
                          " ISNULL(I.VLR_ITEM,0) AS VLR_ITEM, " & vbNewLine &
                          " ISNULL(I.VLR_DESC_TOTAL,0) AS VLR_DESC_TOTAL, " & vbNewLine &
                          " ISNULL(I.VLR_BASE,0) AS VLR_BASE, " & vbNewLine &
                          " ISNULL(I.VLR_SUBSTITUICAO,0) AS VLR_SUBSTITUICAO, " & vbNewLine &
                          " ISNULL(I.VLR_IPI,0) AS VLR_IPI, " & vbNewLine &
                          " ISNULL(I.PER_TRIBUTACAO,0) AS PER_TRIBUTACAO, " & vbNewLine &
                          " ISNULL(I.QTD_EMBALAGEM,1) AS QTD_EMBALAGEM, " & vbNewLine &
                          " ISNULL(I.VLR_COMPRA,0) AS VLR_COMPRA, " & vbNewLine &
                          " I.DSC_PRODUTO, " & vbNewLine &
                          " I.COD_UNIDADE, " & vbNewLine &
                          " I.COD_SITUACAO, " & vbNewLine &
                          " ISNULL(I.VLR_LIQUIDO,0) AS VLR_LIQUIDO, " & vbNewLine &
                          " ISNULL(I.VLR_ICMS,0) AS VLR_ICMS, " & vbNewLine &
                          " ISNULL(I.VLR_DESPESAS,0) AS VLR_DESPESAS, " & vbNewLine &
                          " I.COD_LOJA, " & vbNewLine &
                          " I.COD_TRIBUTACAO, " & vbNewLine &
                          " I.DTA_MOVIMENTACAO, " & vbNewLine &
                          " ISNULL(I.FLG_CONTROLE,'N') AS FLG_CONTROLE, " & vbNewLine &
                          " ISNULL(I.FLG_KIT,'N') AS FLG_KIT, " & vbNewLine &
                          " ISNULL(PE.QTA_ESTOQUE,0) AS QTA_ESTOQUE, " & vbNewLine &
                          " (ISNULL(PE.VALOR_PMU,0) / ISNULL(NULLIF(PE.QTA_EMBALAGEM,0),1) ) AS VLR_PMU," & vbNewLine &
                          " I.NRO_LOTE " & vbNewLine &
                          " FROM TB_NOTA N " & vbNewLine &
                          " LEFT OUTER JOIN TB_VENDAS V ON" & vbNewLine &
                          " V.IDE_NOTA = N.IDE_NOTA" & vbNewLine &
                          " LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO I ON" & vbNewLine &
                          " I.NRO_MOVIMENTACAO = V.NRO_VENDA AND" & vbNewLine &
                          " I.DTA_MOVIMENTACAO = V.DTA_HRA_VENDA AND" & vbNewLine &
                          " I.COD_LOJA = V.COD_LOJA" & vbNewLine &
                          " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE PE ON" & vbNewLine &
                          " PE.COD_LOJA = I.COD_LOJA AND" & vbNewLine &
                          " PE.COD_PRODUTO = I.COD_PRODUTO" & vbNewLine &
                          " WHERE " & vbNewLine &
                          " N.NRO_NOTA = '" & TextoSql(sNroNota) & "' AND" & vbNewLine &
                          " N.COD_LOJA = '" & TextoSql(sCodLoja) & "' AND " & vbNewLine &
                          " N.DTA_HRA_NOTA = '" & TextoSql(sDtNota) & "'" & vbNewLine

        Catch ex As Exception
            ' The caller must test for this empty string before running the query.
            NotaProdMov = String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Lists a movement's items in one store with the given FLG_MOVIMENTACAO. Each item is paired
    ''' with the fiscal operation for its product's classification in that store, filtered by state,
    ''' CGC/CPF flag, operation, CFOP id and operation type. The WHERE tests TB_OPERACAO_FISCAL
    ''' columns, so items without a matching operation are dropped. Each matching operation row
    ''' yields its own item row.
    ''' </summary>
    Public Shared Function NotaProdMov(sCodloja As String, ByVal sNroNota As String, ByVal sFlgMov As String, sFlgEstado As String, sFlgCgcPf As String, sFlgOper As String, sFlgTipoOper As String, ByVal iCfop As Integer) As String

        Try

            ' iCfop is an Integer, so it is quoted without TextoSql: its text cannot contain a
            ' quote. A null COD_ORIGEM is reported as '0'.
            NotaProdMov = " SELECT " & vbNewLine &
            " TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO, " & vbNewLine &
            " TB_CFOP.COD_CFOP, " & vbNewLine &
            " TB_ITENS_MOVIMENTACAO.COD_PRODUTO, " & vbNewLine &
            " TB_ITENS_MOVIMENTACAO.QTD_PEDIDO, " & vbNewLine &
            " TB_ITENS_MOVIMENTACAO.VLR_ITEM, " & vbNewLine &
            " TB_ITENS_MOVIMENTACAO.VLR_DESC_TOTAL, " & vbNewLine &
            " TB_ITENS_MOVIMENTACAO.VLR_BASE, " & vbNewLine &
            " TB_ITENS_MOVIMENTACAO.VLR_SUBSTITUICAO, " & vbNewLine &
            " TB_OPERACAO_FISCAL.VLR_IPI, " & vbNewLine &
            " TB_OPERACAO_FISCAL.PER_TRIBUTACAO, " & vbNewLine &
            " TB_ITENS_MOVIMENTACAO.DSC_PRODUTO, " & vbNewLine &
            " TB_ITENS_MOVIMENTACAO.COD_UNIDADE, " & vbNewLine &
            " TB_ITENS_MOVIMENTACAO.COD_SITUACAO, " & vbNewLine &
            " TB_ITENS_MOVIMENTACAO.VLR_LIQUIDO, " & vbNewLine &
            " TB_ITENS_MOVIMENTACAO.VLR_ICMS, " & vbNewLine &
            " TB_ITENS_MOVIMENTACAO.COD_LOJA, " & vbNewLine &
            " TB_OPERACAO_FISCAL.COD_TRIBUTACAO, " & vbNewLine &
            " TB_NOTA.COD_RELACIONA, " & vbNewLine &
            " TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO, " & vbNewLine &
            " ISNULL(TB_OPERACAO_FISCAL.COD_ORIGEM,'0') AS COD_ORIGEM " & vbNewLine &
            " FROM TB_ITENS_MOVIMENTACAO " & vbNewLine &
            " LEFT OUTER JOIN TB_PRODUTO_BASICO ON " & vbNewLine &
            " TB_PRODUTO_BASICO.COD_PRODUTO = TB_ITENS_MOVIMENTACAO.COD_PRODUTO " & vbNewLine &
            " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE ON " & vbNewLine &
            " TB_PRODUTO_ESTOQUE.COD_PRODUTO = TB_ITENS_MOVIMENTACAO.COD_PRODUTO AND " & vbNewLine &
            " TB_PRODUTO_ESTOQUE.COD_LOJA = TB_ITENS_MOVIMENTACAO.COD_LOJA " & vbNewLine &
            " LEFT OUTER JOIN TB_NOTA ON " & vbNewLine &
            " TB_NOTA.NRO_NOTA = TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO AND " & vbNewLine &
            " TB_NOTA.DTA_HRA_NOTA = TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO AND " & vbNewLine &
            " TB_NOTA.COD_LOJA = TB_ITENS_MOVIMENTACAO.COD_LOJA " & vbNewLine &
            " LEFT OUTER JOIN TB_OPERACAO_FISCAL ON " & vbNewLine &
            " TB_OPERACAO_FISCAL.COD_LOJA = TB_ITENS_MOVIMENTACAO.COD_LOJA AND " & vbNewLine &
            " TB_OPERACAO_FISCAL.COD_CLASSIFICACAO = TB_PRODUTO_BASICO.COD_CLASSIFICACAO " & vbNewLine &
            " LEFT OUTER JOIN TB_CFOP ON " & vbNewLine &
            " TB_CFOP.IDE_CFOP = TB_OPERACAO_FISCAL.IDE_CFOP " & vbNewLine &
            " WHERE " & vbNewLine &
            " TB_ITENS_MOVIMENTACAO.COD_LOJA = '" & TextoSql(sCodloja) & "' AND " & vbNewLine &
            " TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO = '" & TextoSql(sNroNota) & "' AND " & vbNewLine &
            " TB_ITENS_MOVIMENTACAO.FLG_MOVIMENTACAO= '" & TextoSql(sFlgMov) & "' AND " & vbNewLine &
            " TB_OPERACAO_FISCAL.FLG_ESTADO = '" & TextoSql(sFlgEstado) & "' AND " & vbNewLine &
            " TB_OPERACAO_FISCAL.FLG_CGCPF = '" & TextoSql(sFlgCgcPf) & "' AND " & vbNewLine &
            " TB_OPERACAO_FISCAL.FLG_OPERACAO = '" & TextoSql(sFlgOper) & "' AND " & vbNewLine &
            " TB_OPERACAO_FISCAL.IDE_CFOP = '" & iCfop & "' AND " & vbNewLine &
            " TB_OPERACAO_FISCAL.FLG_TIPO_OPERACAO = '" & TextoSql(sFlgTipoOper) & "' " & vbNewLine

        Catch ex As Exception
            ' The caller must check for this empty string before running the query.
            NotaProdMov = String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Stock-occurrence lookup. Empty text lists every occurrence. Numeric text matches
    ''' COD_OCORRENCIA_ESTOQUE exactly. Other text must equal DSC_OCORRENCIA_ESTOQUE exactly, which
    ''' is stricter than the prefix match in Loja.
    ''' </summary>
    Public Shared Function Ocorrencia(ByVal sOcorrencia As String) As String

        Try

            ' A null FLAG_PSICO is returned as 'N', so callers always see a value.
            Ocorrencia = " SELECT " & vbNewLine &
            " COD_OCORRENCIA_ESTOQUE, " & vbNewLine &
            " DSC_OCORRENCIA_ESTOQUE, " & vbNewLine &
            " TIP_OCORRENCIA_ESTOQUE, " & vbNewLine &
            " FLAG_OPERACAO, " & vbNewLine &
            " ISNULL(FLAG_PSICO, 'N') AS FLAG_PSICO, " & vbNewLine &
            " DTA_ULT_ALTERACAO " & vbNewLine &
            " FROM TB_OCORRENCIA_ESTOQUE "

            ' AndAlso tests for empty text first, so TestNumero is never called with it. Nothing
            ' compares as equal to "" in VB, so it also falls through to no filter.
            If sOcorrencia <> String.Empty AndAlso objAUX.TestNumero(sOcorrencia) Then
                Ocorrencia = Ocorrencia & " WHERE " & vbNewLine &
                    " COD_OCORRENCIA_ESTOQUE = '" & TextoSql(sOcorrencia) & "' "
            ElseIf sOcorrencia <> String.Empty Then
                Ocorrencia = Ocorrencia & " WHERE " & vbNewLine &
                    " DSC_OCORRENCIA_ESTOQUE = '" & TextoSql(sOcorrencia) & "' "
            End If

            ' ORDER BY is appended whether or not a WHERE was added.
            Ocorrencia = Ocorrencia & " ORDER BY DSC_OCORRENCIA_ESTOQUE "

        Catch ex As Exception
            ' The caller must check for this empty string before running the query.
            Ocorrencia = String.Empty
        End Try

    End Function


    ''' <summary>
    ''' Returns at most one entry-side fiscal operation (FLG_OPERACAO 'E', FLG_TIPO_OPERACAO 'B')
    ''' for a store, NCM classification, CGC/CPF flag and state, together with its CFOP code,
    ''' description and flags. TOP 1 has no ORDER BY, so when several rows match, any one of them
    ''' may be returned.
    ''' </summary>
    Public Shared Function Operacao(sCodloja As String, sCnpj As String, sEstado As String, sNcm As String) As String

        Try

            ' The LEFT join to TB_CFOP keeps the operation even without a CFOP row. In that case
            ' the CFOP columns are null.
            Operacao = " SELECT TOP 1 " & vbNewLine &
            " TB_OPERACAO_FISCAL.COD_CLASSIFICACAO, " & vbNewLine &
            " TB_OPERACAO_FISCAL.IDE_CFOP, " & vbNewLine &
            " TB_OPERACAO_FISCAL.COD_TRIBUTACAO, " & vbNewLine &
            " TB_OPERACAO_FISCAL.COD_SITUACAO, " & vbNewLine &
            " TB_OPERACAO_FISCAL.COD_ORIGEM, " & vbNewLine &
            " TB_OPERACAO_FISCAL.COD_MVA, " & vbNewLine &
            " ISNULL(TB_OPERACAO_FISCAL.PER_TRIBUTACAO,0) AS PER_TRIBUTACAO, " & vbNewLine &
            " ISNULL(TB_OPERACAO_FISCAL.PER_SITUACAO,0) AS PER_SITUACAO, " & vbNewLine &
            " ISNULL(TB_OPERACAO_FISCAL.VLR_IPI,0) AS VLR_IPI, " & vbNewLine &
            " TB_OPERACAO_FISCAL.DSC_OPERACAO, " & vbNewLine &
            " TB_OPERACAO_FISCAL.COD_PIS, " & vbNewLine &
            " TB_OPERACAO_FISCAL.COD_COFINS, " & vbNewLine &
            " TB_OPERACAO_FISCAL.COD_LOJA, " & vbNewLine &
            " TB_OPERACAO_FISCAL.DTA_ULT_ALTERACAO, " & vbNewLine &
            " TB_OPERACAO_FISCAL.FLG_TIPO_OPERACAO, " & vbNewLine &
            " TB_OPERACAO_FISCAL.FLG_OPERACAO, " & vbNewLine &
            " TB_OPERACAO_FISCAL.COD_MVA, " & vbNewLine &
            " TB_OPERACAO_FISCAL.FLG_CGCPF, " & vbNewLine &
            " TB_OPERACAO_FISCAL.FLG_PRINCIPAL, " & vbNewLine &
            " TB_OPERACAO_FISCAL.FLG_ESTADO, " & vbNewLine &
            " TB_OPERACAO_FISCAL.FLG_DEFAULT, " & vbNewLine &
            " TB_OPERACAO_FISCAL.FLG_PIS, " & vbNewLine &
            " TB_OPERACAO_FISCAL.FLG_COFINS, " & vbNewLine &
            " TB_CFOP.COD_CFOP, " & vbNewLine &
            " TB_CFOP.DSC_CFOP, " & vbNewLine &
            " TB_CFOP.FLAG_CFOP, " & vbNewLine &
            " TB_CFOP.TIP_CFOP " & vbNewLine &
            " FROM TB_OPERACAO_FISCAL (NOLOCK)" & vbNewLine &
            " LEFT OUTER JOIN TB_CFOP (NOLOCK) ON " & vbNewLine &
            " TB_CFOP.IDE_CFOP = TB_OPERACAO_FISCAL.IDE_CFOP " & vbNewLine &
            " WHERE  " & vbNewLine &
            " TB_OPERACAO_FISCAL.COD_LOJA = '" & TextoSql(sCodloja) & "' AND  " & vbNewLine &
            " TB_OPERACAO_FISCAL.COD_CLASSIFICACAO = '" & TextoSql(sNcm) & "' AND " & vbNewLine &
            " TB_OPERACAO_FISCAL.FLG_OPERACAO = 'E' AND " & vbNewLine &
            " TB_OPERACAO_FISCAL.FLG_TIPO_OPERACAO = 'B' AND " & vbNewLine &
            " TB_OPERACAO_FISCAL.FLG_CGCPF = '" & TextoSql(sCnpj) & "' AND " & vbNewLine &
            " TB_OPERACAO_FISCAL.FLG_ESTADO = '" & TextoSql(sEstado) & "' " & vbNewLine

        Catch ex As Exception
            ' The caller must check for this empty string before running the query.
            Operacao = String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Checks whether a fiscal operation exists by selecting one COD_CLASSIFICACAO, with operation
    ''' and type chosen by the caller. The overloads differ by argument count, four against six, and
    ''' their order differs: here it is store, CGC/CPF flag, operation, type, NCM, state. This
    ''' overload has no Try, so an exception reaches the caller instead of producing an empty
    ''' string.
    ''' </summary>
    Public Shared Function Operacao(sCodloja As String, sCnpj As String, sOper As String, sTipoOper As String, sNcm As String, sEstado As String) As Object

        ' The result is declared As Object but always holds this string.
        Operacao = " SELECT " & vbNewLine &
            " TOP 1 COD_CLASSIFICACAO " & vbNewLine &
            " FROM TB_OPERACAO_FISCAL (NOLOCK) " & vbNewLine &
            " WHERE " & vbNewLine &
            " COD_CLASSIFICACAO = '" & TextoSql(sNcm) & "' AND " & vbNewLine &
            " FLG_TIPO_OPERACAO = '" & TextoSql(sTipoOper) & "' AND " & vbNewLine &
            " FLG_OPERACAO = '" & TextoSql(sOper) & "' AND " & vbNewLine &
            " FLG_CGCPF = '" & TextoSql(sCnpj) & "' AND " & vbNewLine &
            " FLG_ESTADO = '" & TextoSql(sEstado) & "' AND " & vbNewLine &
            " COD_LOJA = '" & TextoSql(sCodloja) & "' " & vbNewLine

        ' Return gives the value already assigned to the function name.
        Return Operacao
    End Function

#End Region

End Class
