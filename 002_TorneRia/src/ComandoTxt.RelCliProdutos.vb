' Builds SQL text for a client report and two financial-title reports as shared functions of the
' partial class ComandoTxt, each returning a string for a caller to run. RelCli010 assembles a
' client-by-product sales query. It turns each row of a selection DataTable into a parenthesised
' condition through RetornaSelecao and joins those with OR. It may add an expiry-lot join, then
' appends sale-date bounds and client group, sector, type and sex filters read from shared members
' of Formrelcli. The two title queries use named parameters the caller must bind, while report
' dates and filter codes are spliced in as literals with single quotes doubled. Later conditions
' look for the text WHERE already in the statement to choose between WHERE and AND, so the order
' of appends matters.
Imports Almevik.StringConexao
Imports Almevik.ProPublicas
Partial Public Class ComandoTxt

    ''' <summary>
    ''' Returns the SQL for the client/product sales report. With bTodos, dtSel is not read;
    ''' otherwise each dtSel row supplies one selection. sDtInicio and sDtfinal are date strings,
    ''' and an empty one means no bound. bFiltro is ByRef: it comes back True once any row produced
    ''' a condition, and a True value passed in keeps the selection clause even when no row adds
    ''' one.
    ''' </summary>
    Shared Function RelCli010(ByVal dtSel As DataTable, ByVal bTodos As Boolean, ByVal sDtInicio As String, ByVal sDtfinal As String, ByRef bFiltro As Boolean) As String

        Dim Sql As String
        ' New String over an empty Char array yields an empty string, so these accumulators start
        ' as empty text rather than Nothing.
        Dim sSelecaoLinha As String = New String(CType(String.Empty, Char()))
        Dim sDiainicial As String = New String(CType(String.Empty, Char()))
        Dim sSelecao As String = New String(CType(String.Empty, Char()))
        Dim sMesinicial As String = New String(CType(String.Empty, Char()))
        ' Holds one selection row's criteria. After the loop it still holds the last row's values,
        ' which the lot subqueries below read.
        Dim selecao As PadraoSelecao
        ' Turns True at the first row with a non-empty expiry month, and that row then fixes
        ' sMesinicial for the lot join.
        Dim bValidade As Boolean


        Try

            ' Clients drive the query and every join is LEFT OUTER, so a client with no matching
            ' sale still yields a row with NULL product columns and QTD 0 from SUM(ISNULL(...,0)).
            ' Sales are taken only with FLG_DADOS_VENDAS 'I', and items only with FLG_MOVIMENTACAO
            ' 'V', matched on number, date-time and store. NOLOCK reads without shared locks.
            ' TB_IMPOSTO rows are limited to those valid today by comparing style-112 yyyymmdd
            ' strings, which ignores time of day.
            Sql = "SELECT " & vbCrLf &
            " TB_CLIENTE.NOME_FANTASIA, " & vbCrLf &
            " TB_CLIENTE.COD_CLIENTE, " & vbCrLf &
            " TB_CLIENTE.NRO_FONE, " & vbCrLf &
            " TB_CLIENTE.NRO_DDD, " & vbCrLf &
            " TB_CLIENTE.NRO_CELULAR," & vbCrLf &
            " TB_ITENS_MOVIMENTACAO.COD_PRODUTO," & vbCrLf &
            " TB_ITENS_MOVIMENTACAO.DSC_PRODUTO," & vbCrLf &
            " SUM(ISNULL(TB_ITENS_MOVIMENTACAO.QTD_PEDIDO,0)) AS QTD," & vbCrLf &
            " 0 AS PER_QTD, " & vbCrLf &
            " MAX(DTA_HRA_VENDA) AS 'DATA'" & vbCrLf &
            " FROM TB_CLIENTE (NOLOCK)" & vbCrLf &
            " LEFT OUTER JOIN TB_DADOS_VENDAS (NOLOCK) ON" & vbCrLf &
            " TB_DADOS_VENDAS.COD_CLIENTE = TB_CLIENTE.COD_CLIENTE AND" & vbCrLf &
            " TB_DADOS_VENDAS.FLG_DADOS_VENDAS = 'I'" & vbCrLf &
            " LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO (NOLOCK) ON" & vbCrLf &
            " TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO = TB_DADOS_VENDAS.NRO_VENDA AND" & vbCrLf &
            " TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO =TB_DADOS_VENDAS.DTA_HRA_VENDA AND" & vbCrLf &
            " TB_ITENS_MOVIMENTACAO.COD_LOJA = TB_DADOS_VENDAS.COD_LOJA AND" & vbCrLf &
            " TB_ITENS_MOVIMENTACAO.FLG_MOVIMENTACAO = 'V'" & vbCrLf &
            " LEFT OUTER JOIN TB_PRODUTO_BASICO (NOLOCK) ON" & vbCrLf &
            " TB_PRODUTO_BASICO.COD_PRODUTO = TB_ITENS_MOVIMENTACAO.COD_PRODUTO" & vbCrLf &
            " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE (NOLOCK) ON " & vbCrLf &
            " TB_PRODUTO_BASICO.COD_PRODUTO=TB_PRODUTO_ESTOQUE.COD_PRODUTO AND" & vbCrLf &
            " TB_PRODUTO_ESTOQUE.COD_LOJA = TB_ITENS_MOVIMENTACAO.COD_LOJA" & vbCrLf &
            " LEFT OUTER JOIN TB_CLASSIFICACAO (NOLOCK) ON " & vbCrLf &
            " TB_CLASSIFICACAO.COD_CLASSIFICACAO = TB_PRODUTO_BASICO.COD_CLASSIFICACAO " & vbCrLf &
            " LEFT OUTER JOIN TB_PRODUTO_RELACIONA (NOLOCK) ON " & vbCrLf &
            " TB_PRODUTO_BASICO.COD_PRODUTO = TB_PRODUTO_RELACIONA.COD_PRODUTO " & vbCrLf &
            " LEFT OUTER JOIN TB_PRODUTO_DETALHE (NOLOCK) ON " & vbCrLf &
            " TB_PRODUTO_RELACIONA.COD_DETALHE = TB_PRODUTO_DETALHE.COD_DETALHE " & vbCrLf &
            " LEFT OUTER JOIN TB_EMPRESAS (NOLOCK) ON " & vbCrLf &
            " TB_PRODUTO_ESTOQUE.COD_LOJA=TB_EMPRESAS.COD_LOJA " & vbCrLf &
            " LEFT OUTER JOIN TB_FABRICANTE (NOLOCK) ON " & vbCrLf &
            " TB_FABRICANTE.COD_FABRICANTE = TB_PRODUTO_BASICO.COD_FABRICANTE " & vbCrLf &
            " LEFT OUTER JOIN TB_LINHA_PRODUTO (NOLOCK) ON " & vbCrLf &
            " TB_LINHA_PRODUTO.COD_LINHA_PRODUTO = TB_PRODUTO_BASICO.COD_LINHA_PRODUTO " & vbCrLf &
            " LEFT OUTER JOIN TB_ATRIBUTO_1 (NOLOCK) ON " & vbCrLf &
            " TB_ATRIBUTO_1.COD_ATRIBUTO_1 = TB_PRODUTO_BASICO.COD_ATRIBUTO_1 " & vbCrLf &
            " LEFT OUTER JOIN TB_ATRIBUTO_2 (NOLOCK) ON " & vbCrLf &
            " TB_ATRIBUTO_2.COD_ATRIBUTO_2= TB_PRODUTO_BASICO.COD_ATRIBUTO_2 " & vbCrLf &
            " LEFT OUTER JOIN TB_ENDERECO_PRODUTO (NOLOCK) ON " & vbCrLf &
            " TB_PRODUTO_ESTOQUE.COD_ENDERECO_PRODUTO = TB_ENDERECO_PRODUTO.COD_ENDERECO_PRODUTO " & vbCrLf &
            " LEFT OUTER JOIN TB_GRUPO_PRODUTO (NOLOCK) ON " & vbCrLf &
            " TB_PRODUTO_BASICO.COD_GRUPO_PRODUTO = TB_GRUPO_PRODUTO.COD_GRUPO_PRODUTO " & vbCrLf &
            " LEFT OUTER JOIN TB_UNIDADE_MEDIDA (NOLOCK) ON " & vbCrLf &
            " TB_UNIDADE_MEDIDA.COD_UNIDADE_MEDIDA = TB_PRODUTO_BASICO.COD_UNIDADE_MEDIDA " & vbCrLf &
            " LEFT OUTER JOIN TB_OPERACAO_FISCAL (NOLOCK) ON  " & vbCrLf &
            " TB_OPERACAO_FISCAL.COD_CLASSIFICACAO = TB_PRODUTO_BASICO.COD_CLASSIFICACAO AND" & vbCrLf &
            " TB_OPERACAO_FISCAL.COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA AND" & vbCrLf &
            " TB_OPERACAO_FISCAL.FLG_PRINCIPAL='S'" & vbCrLf &
            " LEFT OUTER JOIN TB_DADOS_OPERACAO (NOLOCK)  ON " & vbCrLf &
            " TB_DADOS_OPERACAO.COD_CLASSIFICACAO = TB_PRODUTO_BASICO.COD_CLASSIFICACAO AND " & vbCrLf &
            " TB_DADOS_OPERACAO.FLG_TIPO_OPERACAO = TB_OPERACAO_FISCAL.FLG_TIPO_OPERACAO AND " & vbCrLf &
            " TB_DADOS_OPERACAO.FLG_OPERACAO = TB_OPERACAO_FISCAL.FLG_OPERACAO AND " & vbCrLf &
            " TB_DADOS_OPERACAO.FLG_CGCPF = TB_OPERACAO_FISCAL.FLG_CGCPF AND " & vbCrLf &
            " TB_DADOS_OPERACAO.FLG_ESTADO = TB_OPERACAO_FISCAL.FLG_ESTADO AND " & vbCrLf &
            " TB_DADOS_OPERACAO.COD_LOJA = TB_OPERACAO_FISCAL.COD_LOJA AND " & vbCrLf &
            " TB_DADOS_OPERACAO.COD_PRODUTO = TB_PRODUTO_BASICO.COD_PRODUTO " & vbCrLf &
            " LEFT OUTER JOIN TB_CFOP (NOLOCK) ON " & vbCrLf &
            " TB_CFOP.IDE_CFOP=TB_OPERACAO_FISCAL.IDE_CFOP" & vbCrLf &
            " LEFT OUTER JOIN TB_CFOP  AS TB_CFOP1 (NOLOCK) ON" & vbCrLf &
            " TB_CFOP1.IDE_CFOP=TB_DADOS_OPERACAO.IDE_CFOP" & vbCrLf &
            " LEFT OUTER JOIN TB_COFINS (NOLOCK) ON " & vbCrLf &
            " TB_COFINS.COD_COFINS=TB_OPERACAO_FISCAL.COD_COFINS AND" & vbCrLf &
            " TB_COFINS.FLAG_COFINS=TB_OPERACAO_FISCAL.FLG_OPERACAO" & vbCrLf &
            " LEFT OUTER JOIN TB_PIS (NOLOCK) ON " & vbCrLf &
            " TB_PIS.COD_PIS=TB_OPERACAO_FISCAL.COD_PIS AND" & vbCrLf &
            " TB_PIS.FLAG_PIS=TB_OPERACAO_FISCAL.FLG_OPERACAO" & vbCrLf &
            " LEFT OUTER JOIN TB_IMPOSTO (NOLOCK) ON " & vbCrLf &
            " TB_IMPOSTO.DSC_CLASSIFICACAO=TB_CLASSIFICACAO.DSC_CLASSIFICACAO AND" & vbCrLf &
            " TB_IMPOSTO.UF=TB_EMPRESAS.UF AND" & vbCrLf &
            " CONVERT(VARCHAR,TB_IMPOSTO.DTA_INICIO, 112)<= CONVERT(VARCHAR, GETDATE(), 112) AND" & vbCrLf &
            " CONVERT(VARCHAR,TB_IMPOSTO.DTA_FINAL, 112)>= CONVERT(VARCHAR, GETDATE(), 112)" & vbCrLf
            ' Controlled-product and prescription joins go in here, ahead of any condition,
            ' because every join must come before the WHERE clause appended later.
            Sql = Sql +
            " LEFT OUTER JOIN TB_CONTROLADO (NOLOCK) ON " & vbCrLf &
            " TB_CONTROLADO.COD_PRODUTO=TB_PRODUTO_BASICO.COD_PRODUTO AND" & vbCrLf &
            " TB_CONTROLADO.COD_LOJA=TB_PRODUTO_ESTOQUE.COD_LOJA" & vbCrLf &
            " LEFT OUTER JOIN TB_RECEITUARIO (NOLOCK) ON " & vbCrLf &
            " TB_RECEITUARIO.COD_RECEITUARIO=TB_CONTROLADO.COD_RECEITUARIO" & vbCrLf

            If selecao.sCodPromo <> String.Empty Then
                Sql = Sql + " LEFT OUTER JOIN TB_PROMOCAO ON " & vbCrLf &
                    " TB_PROMOCAO.COD_PROMOCAO = " & "'" & selecao.sCodPromo.Replace("'", "''") & "'" & " AND " & vbCrLf &
                    " ISNULL(TB_PROMOCAO.DTA_FIMVAL, GETDATE()) >= ISNULL(TB_EMPRESAS.DTA_FATURAMENTO,GETDATE()) " & vbCrLf &
                    " LEFT OUTER JOIN TB_PROMO_LOJA ON " & vbCrLf &
                    " TB_PROMO_LOJA.COD_PROMOCAO = TB_PROMOCAO.COD_PROMOCAO " & vbCrLf
                If selecao.sTipoPromo Is Nothing = False AndAlso selecao.sTipoPromo = "L" Then
                    Sql = Sql + " LEFT OUTER JOIN TB_PROMO_LINHA ON " & vbCrLf &
                        " TB_PROMO_LINHA.COD_PROMOCAO = TB_PROMOCAO.COD_PROMOCAO AND " & vbCrLf &
                        " TB_PROMO_LINHA.COD_LINHA_PRODUTO = TB_PRODUTO_BASICO.COD_LINHA_PRODUTO " & vbCrLf
                Else
                    Sql = Sql + " LEFT OUTER JOIN TB_PROMO_PRODUTO ON " & vbCrLf &
                        " TB_PROMO_PRODUTO.COD_PRODUTO = TB_PRODUTO_ESTOQUE.COD_PRODUTO AND " & vbCrLf &
                        " TB_PROMO_PRODUTO.COD_PROMOCAO = TB_PROMOCAO.COD_PROMOCAO " & vbCrLf
                End If
            End If

            ' This opening parenthesis is closed at the bFiltro step, so all per-row conditions
            ' sit inside one group.
            sSelecao = " WHERE ("

            ' With bTodos, only products whose stock status is 'A' are selected and no per-row
            ' criteria apply.
            If bTodos Then
                sSelecao = " WHERE " & vbCrLf &
                    " TB_PRODUTO_ESTOQUE.STATUS_PRODUTO = 'A' "
            Else
                ' Each row becomes one alternative. Example: rows giving conditions A and B build
                ' ' WHERE ((A) or (B)' here, and the closing parenthesis added later completes it.
                For Each row As DataRow In dtSel.Rows
                    ' Resetting clears every field, so values from the previous row cannot leak
                    ' into this one.
                    selecao = Nothing
                    With row

                        selecao.dDias = .Item("NRO_DIA")
                        selecao.sEstDe = .Item("ESTOQUE_DE")
                        selecao.sEstAte = .Item("ESTOQUE_ATE")
                        selecao.dPrecode = .Item("PRECO_DE")
                        selecao.dPrecoate = .Item("PRECO_ATE")
                        selecao.dEmb = .Item("QTA_EMBALAGEM")
                        selecao.dMin = .Item("ESTOQUE_MINIMO")
                        selecao.dValoripi = .Item("VALOR_IPI")
                        selecao.cCurva = CChar(.Item("CURVA").ToString)
                        selecao.sDescricaode = .Item("DESCRICAO_DE").ToString
                        selecao.sDescricaoate = .Item("DESCRICAO_ATE").ToString
                        selecao.sSubstancia = .Item("COD_SUBSTANCIA").ToString
                        selecao.sFabricante = .Item("COD_FABRICANTE").ToString
                        selecao.sFornecedor = .Item("COD_FORNECEDOR").ToString
                        selecao.sLinha = .Item("COD_LINHA").ToString
                        selecao.sAtributo1 = .Item("COD_ATRIBUTO_1").ToString
                        selecao.sAtributo2 = .Item("COD_ATRIBUTO_2").ToString
                        selecao.sCurvaqtd = .Item("CURVA_ABCQ").ToString
                        selecao.sCurvavalor = .Item("CURVA_ABCV").ToString
                        selecao.sKit = .Item("FLAG_KIT").ToString
                        selecao.sTipo = .Item("COD_TIPO_PRODUTO").ToString
                        selecao.sEndereco = .Item("COD_ENDERECO_PRODUTO").ToString
                        selecao.sGrupo = .Item("COD_GRUPO_PRODUTO").ToString
                        selecao.sClassificacao = .Item("COD_CLASSIFICACAO").ToString
                        selecao.sTributacao = .Item("COD_TRIBUTACAO").ToString
                        selecao.sTributacaoporcentagen = .Item("PER_TRIBUTACAO").ToString
                        selecao.sSituacao = .Item("COD_SITUACAO").ToString
                        ' An empty FLAG_STATUS defaults to 'A' before the row is turned into a
                        ' condition.
                        If .Item("FLAG_STATUS").ToString = String.Empty Then
                            selecao.sStatus = "A"
                        Else
                            selecao.sStatus = .Item("FLAG_STATUS").ToString
                        End If
                        selecao.sVencimento = .Item("DTA_VENCIMENTO").ToString
                        selecao.iRankingqtdde = .Item("RANKING_QDE").ToString
                        selecao.iRankingqtdate = .Item("RANKING_QATE")
                        selecao.dRankingvalorde = .Item("RANKING_VDE").ToString
                        selecao.dRankingvalorate = .Item("RANKING_VATE").ToString
                        selecao.sMenorque = .Item("MENOR_QUE").ToString
                        selecao.sMaiorque = .Item("MAIOR_QUE").ToString
                        selecao.sPrecode = .Item("DTA_PRECODE").ToString
                        selecao.sPrecoate = .Item("DTA_PRECOATE").ToString
                        selecao.sVendade = .Item("VENDA_DE").ToString
                        selecao.sVendaate = .Item("VENDA_ATE").ToString
                        selecao.sCodPromo = .Item("COD_PROMOCAO").ToString
                        selecao.sPbm = .Item("COD_PBM").ToString
                        ' Only the exact text 'S' counts as True for FLG_VENDAS and
                        ' FLG_ORCAMENTOS; any other value, empty included, gives False.
                        selecao.bVenda = (.Item("FLG_VENDAS").ToString = "S")
                        selecao.bOrcamento = (.Item("FLG_ORCAMENTOS").ToString = "S")
                    End With

                    ' Only the first row with a non-empty DTA_VENCIMENTO sets sMesinicial, and
                    ' later rows' expiry values do not change it.
                    If bValidade = False AndAlso selecao.sVencimento Is Nothing = False AndAlso selecao.sVencimento = String.Empty = False Then
                        bValidade = True
                        sMesinicial = selecao.sVencimento
                    End If

                    ' Cleared before the call, so if sSelecaoLinha is still empty after
                    ' RetornaSelecao, this row adds no condition.
                    sSelecaoLinha = String.Empty
                    RetornaSelecao(sSelecaoLinha, selecao, False)
                    If bFiltro = False Then
                        bFiltro = sSelecaoLinha <> String.Empty
                    End If

                    ' Any WHERE keyword is stripped from the row's text so it can nest inside the
                    ' shared parentheses. The ' or ' separator goes before every row except the
                    ' first one in the table.
                    If sSelecaoLinha <> String.Empty Then
                        If dtSel.Rows.IndexOf(row) > 0 Then sSelecao = sSelecao & " or "
                        sSelecao = sSelecao & "(" & sSelecaoLinha.Replace("WHERE", "") & ")"
                    End If
                Next
            End If

            ' Without any condition, the whole selection text, including its open parenthesis, is
            ' dropped so no bare WHERE is emitted.
            If bFiltro Then
                sSelecao = sSelecao & ")"
            Else
                sSelecao = String.Empty
            End If

            If bValidade = True Then

                ' sMesinicial is read as a year-month. Appending '01' gives the first day, and
                ' DaysInMonth gives the last one. For example, a February in a leap year yields
                ' 29, so the window runs from day 01 to day 29 at 23:59:59. sDiainicial receives
                ' that integer as text.
                Dim dData As Date = oData.SToD(sMesinicial & "01")
                sDiainicial = Date.DaysInMonth(dData.Year, dData.Month)


                ' The lot join is added before sSelecao is appended so it stays ahead of the WHERE
                ' clause. The three TOP 1 subqueries share the same filter and ORDER BY, so
                ' NRO_LOTE, NRO_MOVIMENTACAO and DTA_MOVIMENTACAO come from one row. That row is
                ' the active lot for the product and store that expires earliest in the month
                ' window built from selecao.sVencimento.
                Sql = Sql + " LEFT OUTER JOIN TB_LOTE ON " & _
                      " TB_LOTE.COD_PRODUTO = TB_PRODUTO_ESTOQUE.COD_PRODUTO AND " & _
                      " TB_LOTE.COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA AND " & _
                      " DTA_VENCIMENTO >= '" & sMesinicial.Replace("'", "''") & "01' AND " & _
                      " DTA_VENCIMENTO <= '" & sMesinicial.Substring(0, 6).Replace("'", "''") & sDiainicial & " 23:59:59' AND " & _
                      " TB_LOTE.NRO_LOTE = (SELECT TOP 1 NRO_LOTE FROM TB_LOTE WHERE COD_PRODUTO = TB_PRODUTO_ESTOQUE.COD_PRODUTO AND COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA AND STATUS_LOTE = 'A' AND DTA_VENCIMENTO >= '" & selecao.sVencimento.Replace("'", "''") & "01' AND DTA_VENCIMENTO <= '" & selecao.sVencimento.Substring(0, 6).Replace("'", "''") & sDiainicial & " 23:59:59' ORDER BY DTA_VENCIMENTO, NRO_LOTE, NRO_MOVIMENTACAO, DTA_MOVIMENTACAO) AND " & _
                      " TB_LOTE.NRO_MOVIMENTACAO = (SELECT TOP 1 NRO_MOVIMENTACAO FROM TB_LOTE WHERE COD_PRODUTO = TB_PRODUTO_ESTOQUE.COD_PRODUTO AND COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA AND STATUS_LOTE = 'A' AND DTA_VENCIMENTO >= '" & selecao.sVencimento.Replace("'", "''") & "01' AND DTA_VENCIMENTO <= '" & selecao.sVencimento.Substring(0, 6).Replace("'", "''") & sDiainicial & " 23:59:59' ORDER BY DTA_VENCIMENTO, NRO_LOTE, NRO_MOVIMENTACAO, DTA_MOVIMENTACAO) AND " & _
                      " TB_LOTE.DTA_MOVIMENTACAO = (SELECT TOP 1 DTA_MOVIMENTACAO FROM TB_LOTE WHERE COD_PRODUTO = TB_PRODUTO_ESTOQUE.COD_PRODUTO AND COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA AND STATUS_LOTE = 'A' AND DTA_VENCIMENTO >= '" & selecao.sVencimento.Replace("'", "''") & "01' AND DTA_VENCIMENTO <= '" & selecao.sVencimento.Substring(0, 6).Replace("'", "''") & sDiainicial & " 23:59:59' ORDER BY DTA_VENCIMENTO, NRO_LOTE, NRO_MOVIMENTACAO, DTA_MOVIMENTACAO) "

            End If


            ' From here each filter chooses between WHERE and AND by searching the whole statement
            ' text for 'WHERE'.
            Sql = Sql + sSelecao
            If Sql.IndexOf("WHERE") >= 0 Then
                ' The start bound gets 00:00:00 and the end bound 23:59:59, so both whole days are
                ' included. An empty string skips its bound.
                If sDtInicio <> String.Empty Then
                    Sql = Sql + "AND TB_DADOS_VENDAS.DTA_HRA_VENDA >= '" & sDtInicio.Replace("'", "''") & " 00:00:00' "
                End If
                If sDtfinal <> String.Empty Then
                    Sql = Sql + " AND TB_DADOS_VENDAS.DTA_HRA_VENDA <= '" & sDtfinal.Replace("'", "''") & " 23:59:59' "
                End If
            Else
                ' When no WHERE exists yet, the start bound opens the clause and the end bound
                ' joins it with AND. Without a start bound, the end bound opens the clause itself.
                If sDtInicio <> String.Empty Then
                    Sql = Sql + "WHERE " & vbCrLf &
                            " TB_DADOS_VENDAS.DTA_HRA_VENDA >= '" & sDtInicio.Replace("'", "''") & " 00:00:00' "
                End If
                If Sql.IndexOf("WHERE") >= 0 Then
                    If sDtfinal <> String.Empty Then
                        Sql = Sql + "AND TB_DADOS_VENDAS.DTA_HRA_VENDA <= '" & sDtfinal.Replace("'", "''") & " 23:59:59' "
                    End If
                Else
                    If sDtfinal <> String.Empty Then
                        Sql = Sql + " WHERE TB_DADOS_VENDAS.DTA_HRA_VENDA <= '" & sDtfinal.Replace("'", "''") & " 23:59:59' "
                    End If
                End If
            End If

            ' Group, sector and type filters follow one pattern. An empty value adds nothing, and
            ' the word NULL in any letter case matches codes that are NULL or empty. Any other
            ' value is compared as a quoted literal with single quotes doubled.
            If Formrelcli.sGrupo <> String.Empty Then
                If Sql.IndexOf("WHERE") >= 0 Then
                    If Formrelcli.sGrupo.ToUpper = "NULL" Then
                        Sql = Sql & " AND (TB_CLIENTE.COD_GRUPO IS NULL OR TB_CLIENTE.COD_GRUPO = '' )" & vbCrLf
                    Else
                        Sql = Sql & " AND TB_CLIENTE.COD_GRUPO = '" & Formrelcli.sGrupo.Replace("'", "''") & "'" & vbCrLf
                    End If
                Else
                    If Formrelcli.sGrupo.ToUpper = "NULL" Then
                        Sql = Sql & " WHERE (TB_CLIENTE.COD_GRUPO IS NULL OR TB_CLIENTE.COD_GRUPO = '' )" & vbCrLf
                    Else
                        Sql = Sql & " WHERE TB_CLIENTE.COD_GRUPO = '" & Formrelcli.sGrupo.Replace("'", "''") & "'" & vbCrLf
                    End If
                End If
            End If

            If Formrelcli.sSetor <> String.Empty Then
                If Sql.IndexOf("WHERE") >= 0 Then
                    If Formrelcli.sSetor.ToUpper = "NULL" Then
                        Sql = Sql & " AND (TB_CLIENTE.COD_SETOR IS NULL OR TB_CLIENTE.COD_SETOR = '')" & vbCrLf
                    Else
                        Sql = Sql & " AND TB_CLIENTE.COD_SETOR = '" & Formrelcli.sSetor.Replace("'", "''") & "'" & vbCrLf
                    End If
                Else
                    If Formrelcli.sSetor.ToUpper = "NULL" Then
                        Sql = Sql & " WHERE (TB_CLIENTE.COD_SETOR IS NULL OR TB_CLIENTE.COD_SETOR = '')" & vbCrLf
                    Else
                        Sql = Sql & " WHERE TB_CLIENTE.COD_SETOR = '" & Formrelcli.sSetor.Replace("'", "''") & "'" & vbCrLf
                    End If
                End If
            End If

            If Formrelcli.sTipo <> String.Empty Then
                If Sql.IndexOf("WHERE") >= 0 Then
                    If Formrelcli.sTipo.ToUpper = "NULL" Then
                        Sql = Sql & " AND (TB_CLIENTE.COD_TIPO_CLIENTE IS NULL OR TB_CLIENTE.COD_TIPO_CLIENTE = '')" & vbCrLf
                    Else
                        Sql = Sql & " AND TB_CLIENTE.COD_TIPO_CLIENTE = '" & Formrelcli.sTipo.Replace("'", "''") & "'" & vbCrLf
                    End If
                Else
                    If Formrelcli.sTipo.ToUpper = "NULL" Then
                        Sql = Sql & " WHERE (TB_CLIENTE.COD_TIPO_CLIENTE IS NULL OR TB_CLIENTE.COD_TIPO_CLIENTE = '')" & vbCrLf
                    Else
                        Sql = Sql & " WHERE TB_CLIENTE.COD_TIPO_CLIENTE = '" & Formrelcli.sTipo.Replace("'", "''") & "'" & vbCrLf
                    End If
                End If
            End If

            ' The sex filter is added only when the statement already contains WHERE. 'NULL',
            ' 'MASCULINO' and 'FEMININO', in any case, map to null-or-empty, 'M' and 'F', and any
            ' other value adds nothing.
            If Formrelcli.sSexo <> String.Empty Then
                If Sql.IndexOf("WHERE") >= 0 Then
                    If Formrelcli.sSexo.ToUpper = "NULL" Then
                        Sql = Sql & " AND (TB_CLIENTE.FLAG_SEXO IS NULL OR TB_CLIENTE.FLAG_SEXO = '')" & vbCrLf
                    ElseIf Formrelcli.sSexo.ToUpper = "MASCULINO" Then
                        Sql = Sql & " AND TB_CLIENTE.FLAG_SEXO = 'M'" & vbCrLf
                    ElseIf Formrelcli.sSexo.ToUpper = "FEMININO" Then
                        Sql = Sql & " AND TB_CLIENTE.FLAG_SEXO = 'F'" & vbCrLf
                    End If
                End If
            End If

        Catch ex As Exception
            ' Only the message is carried into the new exception, prefixed by the method name and
            ' a line break.
            Throw New Exception("comandotxt.Relcli010" & vbCrLf & ex.Message)
        End Try

        Return Sql
    End Function

    Shared Function RelGer206(ByVal sDtInicio As String, ByVal sDtFinal As String) As String

        Dim Sql As String
        Try
            Sql = " SELECT " & vbCrLf & _
                " TB_TITULO_FINANCEIRO.DTA_TITULO_FINANCEIRO, " & vbCrLf & _
                " TB_TITULO_FINANCEIRO.COD_RELACIONADO , " & vbCrLf & _
                " COD_CLIENTE, " & vbCrLf & _
                " NOME_FANTASIA, " & vbCrLf & _
                " TB_TITULO_FINANCEIRO.COD_CAIXA," & vbCrLf & _
                " TB_TITULO_FINANCEIRO.DSC_OBSERVACAO," & vbCrLf & _
                " NRO_TITULO_FINANCEIRO, " & vbCrLf & _
                " ISNULL(VLR_DESCONTO,0) AS VALOR_DESCONTO, " & vbCrLf & _
                " ISNULL(VLR_ENCARGOS,0) AS VALOR_ENCARGOS, " & vbCrLf & _
                " ISNULL(VLR_ACRESCIMO,0) AS VALOR_ACRESCIMO, " & vbCrLf & _
                " ISNULL(VLR_JUROS,0) AS VALOR_JUROS, " & vbCrLf & _
                " TB_TITULO_FINANCEIRO.DTA_PAGAMENTO, " & vbCrLf & _
                " ISNULL(VLR_TITULO,0) AS VALOR_TOTAL, " & vbCrLf & _
                " TB_TITULO_FINANCEIRO.COD_LOJA " & vbCrLf & _
                " FROM TB_TITULO_FINANCEIRO " & vbCrLf & _
                " LEFT OUTER JOIN TB_CLIENTE ON " & vbCrLf & _
                " TB_CLIENTE.COD_CLIENTE = TB_TITULO_FINANCEIRO.COD_RELACIONADO " & vbCrLf & _
                " WHERE " & vbCrLf & _
                " STS_TITULO_FINANCEIRO = @STATUS AND " & vbCrLf & _
                " TB_TITULO_FINANCEIRO.DTA_PAGAMENTO IS NOT NULL AND " & vbCrLf & _
                " FLG_TITULO_FINANCEIRO = 'C' "

            ' Reads as (sDtInicio = "") = False, so the bound is added only for non-empty text. VB
            ' string equality treats Nothing as empty, so Nothing also skips it.
            If sDtInicio = "" = False Then
                Sql = Sql + "  AND TB_TITULO_FINANCEIRO.DTA_PAGAMENTO >='" & sDtInicio.Replace("'", "''") & " 00:00:00' "
            End If
            If sDtFinal = "" = False Then
                Sql = Sql + "  AND TB_TITULO_FINANCEIRO.DTA_PAGAMENTO <= '" & sDtFinal.Replace("'", "''") & " 23:59:59 ' "
            End If
            ' CONVERT to VARCHAR(12) with the default style keeps month, day and year and drops
            ' the time, and converting back gives midnight. Rows therefore sort by payment day and
            ' then by store, with no fixed order inside each day-and-store group.
            Sql = Sql + " ORDER BY CONVERT ( DATETIME, CONVERT (VARCHAR(12),DTA_PAGAMENTO)),COD_LOJA "
        Catch ex As Exception
            Sql = String.Empty
        End Try
        Return Sql
    End Function

    Shared Function Saldo_Titulo() As String

        Dim Sql As String

        Try
            Sql = " SELECT " & vbCrLf & _
                " ISNULL(VLR_TITULO,0) AS VALOR_TOTAL, " & vbCrLf & _
                " DTA_TITULO_FINANCEIRO " & vbCrLf & _
                " FROM TB_TITULO_FINANCEIRO " & vbCrLf & _
                " WHERE " & vbCrLf & _
                " FLG_TITULO_FINANCEIRO = 'C' AND " & vbCrLf & _
                " COD_RELACIONADO = @CODRELACIONADO AND " & vbCrLf & _
                " COD_ESTADO_TITULO = @CODESTADOTITULO AND " & vbCrLf & _
                " STS_TITULO_FINANCEIRO = @STSTITULOFINANCEIRO "

        Catch ex As Exception
            Sql = String.Empty
        End Try

        Return Sql
    End Function

End Class
