' Builds SQL Server query text for client reports, choosing one of seven shapes by a one-letter
' type and folding in optional date bounds, a product code, a store list and the group, sector and
' type filters read from Formrelcli. Tipo_Relatorio assembles the text in sGeraSQL, building WHERE
' conditions first in sCondicao and splicing them in afterwards; ListaCodigosSql turns a
' comma-separated store list into an IN list. Most types return text starting with a comma, so it
' must follow an existing select list; type G returns a whole SELECT. Any exception or unknown
' type yields an empty string.
Partial Public Class ComandoTxt

#Region "Agrupar Por Produto,Forma Pagamento, Finan. ((GERA UM PEDAÇO DO COMANDO UNION"

    '/******************************************************************************/
    '/* Agrupar Por Produto,Forma Pagamento, Finan.      */
    '/******************************************************************************/
    Public Shared Function Tipo_Relatorio(ByVal sTipo As String, ByVal sDtInicio As String, ByVal sDtfinal As String, ByVal sCodProd As String, ByVal sCodLoja As String) As String

        ' sGeraSQL holds the text the chosen branch builds and is returned as is; sCondicao is
        ' scratch space shared by several branches for WHERE fragments, so the branches that build
        ' conditions clear it before starting.
        Dim sGeraSQL, sCondicao As String
        ' Starting empty means a branch that reads sCondicao without assigning it adds no extra
        ' condition.
        sCondicao = String.Empty

        ' Any exception raised while building, for example the NullReferenceException from calling
        ' ToUpper on an sTipo of Nothing, is caught below and becomes an empty result instead of
        ' propagating.
        Try
            ' Upper-casing makes the type letter case-insensitive, so "b" selects the same branch
            ' as "B"; letters outside A to G fall to Case Else.
            Select Case sTipo.ToUpper
                ' Type A gives one row per client with a net value. VLR_VENDA is the sum of
                ' payments in means 4, 9, 10 and 11 on sales with status A, minus the sum of
                ' payments in billable means (FLAG_FATURAVEL = 'S') on sales with status D, both
                ' limited to the same date window. Example: 500 paid on A sales and 120 billable
                ' on D sales gives VLR_VENDA 380.
                Case "A"

                    sCondicao = String.Empty
                    ' The leading comma means this text can only follow a select list that already
                    ' names at least one column; the end of this branch supplies FROM and WHERE
                    ' itself.
                    sGeraSQL = ", TB_TIPO_CLIENTE.DSC_TIPO_CLIENTE "

                    ' Each date bound starts with AND because it is appended after the fixed
                    ' conditions of both subqueries. Replace doubles any apostrophe so the value
                    ' stays within one SQL string literal, and the start bound gets 00:00:00 to
                    ' cover the whole first day. Example: a start value D becomes " AND
                    ' TB_VENDAS.DTA_HRA_VENDA >= 'D 00:00:00' ".
                    If sDtInicio <> String.Empty Then
                        sCondicao &= " AND TB_VENDAS.DTA_HRA_VENDA >= '" & Replace(sDtInicio, "'", "''") & " 00:00:00' " & vbNewLine

                    End If

                    ' The end bound gets 23:59:59 and an inclusive comparison, so sales throughout
                    ' the final day count. With both bounds empty, sCondicao stays empty and the
                    ' subqueries cover every date.
                    If sDtfinal <> String.Empty Then
                        sCondicao &= " AND TB_VENDAS.DTA_HRA_VENDA <= '" & Replace(sDtfinal, "'", "''") & " 23:59:59 ' " & vbNewLine

                    End If

                    sGeraSQL &= " , ( ISNULL((SELECT SUM (TB_PAGAMENTOS.VLR_PAGAMENTO) " & vbNewLine &
                                          " FROM TB_VENDAS " & vbNewLine &
                                          " LEFT OUTER JOIN TB_DADOS_VENDAS ON " & vbNewLine &
                                          " TB_DADOS_VENDAS.NRO_VENDA = TB_VENDAS.NRO_VENDA AND " & vbNewLine &
                                          " TB_DADOS_VENDAS.DTA_HRA_VENDA = TB_VENDAS.DTA_HRA_VENDA AND " & vbNewLine &
                                          " TB_DADOS_VENDAS.COD_LOJA = TB_VENDAS.COD_LOJA AND " & vbNewLine &
                                          " TB_DADOS_VENDAS.FLG_DADOS_VENDAS = 'I' " & vbNewLine &
                                          " LEFT OUTER JOIN TB_PAGAMENTOS ON " & vbNewLine &
                                          " TB_PAGAMENTOS.COD_CLIENTE = TB_DADOS_VENDAS.COD_CLIENTE AND " & vbNewLine &
                                          " TB_PAGAMENTOS.COD_CONSUMIDOR = TB_DADOS_VENDAS.COD_CONSUMIDOR AND " & vbNewLine &
                                          " TB_PAGAMENTOS.NRO_PAGAMENTO = TB_VENDAS.NRO_VENDA AND " & vbNewLine &
                                          " TB_PAGAMENTOS.DTA_HRA_MOVIMENTACAO = TB_VENDAS.DTA_HRA_VENDA AND " & vbNewLine &
                                          " TB_PAGAMENTOS.COD_LOJA = TB_VENDAS.COD_LOJA " & vbNewLine &
                                          " WHERE " & vbNewLine &
                                          " TB_DADOS_VENDAS.COD_CLIENTE = TB_CLIENTE.COD_CLIENTE AND " & vbNewLine &
                                          " TB_VENDAS.STS_VENDA = 'A' AND " & vbNewLine &
                                          " TB_PAGAMENTOS.COD_MEIO_PAGAMENTO IN( '4','9','10','11')  " & vbNewLine &
                                          sCondicao & vbNewLine &
                                       " ),0) - " &
                                   "ISNULL((SELECT SUM (TB_PAGAMENTOS.VLR_PAGAMENTO) " & vbNewLine &
                                          " FROM TB_VENDAS " & vbNewLine &
                                          " LEFT OUTER JOIN TB_DADOS_VENDAS ON " & vbNewLine &
                                          " TB_DADOS_VENDAS.NRO_VENDA = TB_VENDAS.NRO_VENDA AND " & vbNewLine &
                                          " TB_DADOS_VENDAS.DTA_HRA_VENDA = TB_VENDAS.DTA_HRA_VENDA AND " & vbNewLine &
                                          " TB_DADOS_VENDAS.COD_LOJA = TB_VENDAS.COD_LOJA AND " & vbNewLine &
                                          " TB_DADOS_VENDAS.FLG_DADOS_VENDAS = 'I' " & vbNewLine &
                                          " LEFT OUTER JOIN TB_PAGAMENTOS ON " & vbNewLine &
                                          " TB_PAGAMENTOS.COD_CLIENTE = TB_DADOS_VENDAS.COD_CLIENTE AND " & vbNewLine &
                                          " TB_PAGAMENTOS.COD_CONSUMIDOR = TB_DADOS_VENDAS.COD_CONSUMIDOR AND " & vbNewLine &
                                          " TB_PAGAMENTOS.NRO_PAGAMENTO = TB_VENDAS.NRO_VENDA AND " & vbNewLine &
                                          " TB_PAGAMENTOS.DTA_HRA_MOVIMENTACAO = TB_VENDAS.DTA_HRA_VENDA AND " & vbNewLine &
                                          " TB_PAGAMENTOS.COD_LOJA = TB_VENDAS.COD_LOJA " & vbNewLine &
                                          " LEFT OUTER JOIN TB_MEIOS_PAGTO ON " & vbNewLine &
                                          " TB_MEIOS_PAGTO.COD_MEIO_PAGTO = TB_PAGAMENTOS.COD_MEIO_PAGAMENTO " & vbNewLine &
                                          " WHERE " & vbNewLine &
                                          " TB_DADOS_VENDAS.COD_CLIENTE = TB_CLIENTE.COD_CLIENTE AND " & vbNewLine &
                                          " TB_VENDAS.STS_VENDA = 'D' AND " & vbNewLine &
                                          " TB_MEIOS_PAGTO.FLAG_FATURAVEL= 'S' " & vbNewLine &
                                          sCondicao & vbNewLine &
                               " ),0) )AS VLR_VENDA " & vbNewLine &
                               " FROM TB_CLIENTE " & vbNewLine &
                               " LEFT OUTER JOIN TB_TIPO_CLIENTE ON " & vbNewLine &
                               " TB_CLIENTE.COD_TIPO_CLIENTE = TB_TIPO_CLIENTE.COD_TIPO_CLIENTE " & vbNewLine &
                               " WHERE " & vbNewLine &
                               " (TB_CLIENTE.STATUS_CLIENTE = 'A' OR " & vbNewLine &
                               " TB_CLIENTE.STATUS_CLIENTE = 'B') AND" & vbNewLine &
                               " NOME_FANTASIA IS NOT NULL "

                ' Type B lists, in a first SELECT, one row per client sale and payment, then after
                ' UNION ALL one row per open financial title of the client, so sales and titles
                ' appear in one result with matching columns. Both halves use the same client
                ' due-date window; sales are then limited by payment date and titles by their own
                ' due date.
                Case "B"

                    sCondicao = String.Empty

                    ' These sale and payment columns join the select list next to an aggregate, so
                    ' each must also appear in the GROUP BY built further down.
                    sGeraSQL = ", TB_TIPO_CLIENTE.DSC_TIPO_CLIENTE, " & vbNewLine &
                               " TB_DADOS_VENDAS.COD_CONSUMIDOR, " & vbNewLine &
                               " TB_DADOS_VENDAS.COD_CLIENTE, " & vbNewLine &
                               " TB_VENDAS.NRO_VENDA, " & vbNewLine &
                               " TB_VENDAS.DTA_HRA_VENDA, " & vbNewLine &
                               " TB_VENDAS.COD_LOJA, " & vbNewLine &
                               " TB_VENDAS.VLR_VENDA, " & vbNewLine &
                               " TB_VENDAS.FLG_COMISSAO, " & vbNewLine &
                               " TB_VENDAS.COO, " & vbNewLine &
                               " TB_VENDAS.CCF, " & vbNewLine &
                               " TB_PAGAMENTOS.VLR_PAGAMENTO, " & vbNewLine
                    ' Summing VLR_DESC_3 collapses the item rows produced by the
                    ' TB_ITENS_MOVIMENTACAO join back to one row per group; ISNULL inside the SUM
                    ' counts items without that value as 0.
                    sGeraSQL = sGeraSQL + " SUM(ISNULL(VLR_DESC_3,0)) AS PROMOCAO " & vbNewLine

                    ' All joins are LEFT OUTER, but the WHERE then requires FLAG_FATURAVEL S, sale
                    ' status A and a payment means in 4, 9, 10, 11 or 12, so only clients with
                    ' such a payment give rows here. Items are matched to the sale on number, date
                    ' and store with movement flag V. NOLOCK lets reads proceed without waiting on
                    ' other transactions' locks, at the cost of possibly reading uncommitted rows.
                    ' The WHERE ends without a trailing operator, so every later piece must begin
                    ' with AND.
                    sGeraSQL = sGeraSQL + " FROM TB_CLIENTE  (NOLOCK) " & vbNewLine &
                                          " LEFT OUTER JOIN TB_TIPO_CLIENTE  (NOLOCK) ON " & vbNewLine &
                                          " TB_CLIENTE.COD_TIPO_CLIENTE = TB_TIPO_CLIENTE.COD_TIPO_CLIENTE " & vbNewLine &
                                          " LEFT OUTER JOIN TB_DADOS_VENDAS  (NOLOCK) ON " & vbNewLine &
                                          " TB_CLIENTE.COD_CLIENTE = TB_DADOS_VENDAS.Cod_CLIENTE AND " & vbNewLine &
                                          " TB_DADOS_VENDAS.FLG_DADOS_VENDAS = 'I' " & vbNewLine &
                                          " LEFT OUTER JOIN TB_VENDAS  (NOLOCK) ON " & vbNewLine &
                                          " TB_VENDAS.NRO_VENDA = TB_DADOS_VENDAS.NRO_VENDA AND " & vbNewLine &
                                          " TB_VENDAS.DTA_HRA_VENDA = TB_DADOS_VENDAS.DTA_HRA_VENDA AND " & vbNewLine &
                                          " TB_VENDAS.COD_LOJA = TB_DADOS_VENDAS.COD_LOJA " & vbNewLine &
                                          " LEFT OUTER JOIN TB_PAGAMENTOS  (NOLOCK) ON " & vbNewLine &
                                          " TB_PAGAMENTOS.COD_CLIENTE = TB_DADOS_VENDAS.COD_CLIENTE AND " & vbNewLine &
                                          " TB_PAGAMENTOS.COD_CONSUMIDOR = TB_DADOS_VENDAS.COD_CONSUMIDOR AND " & vbNewLine &
                                          " TB_PAGAMENTOS.NRO_PAGAMENTO = TB_VENDAS.NRO_VENDA AND " & vbNewLine &
                                          " TB_PAGAMENTOS.DTA_HRA_MOVIMENTACAO = TB_VENDAS.DTA_HRA_VENDA AND " & vbNewLine &
                                          " TB_PAGAMENTOS.COD_LOJA = TB_VENDAS.COD_LOJA " & vbNewLine &
                                          " LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO ON" & vbNewLine &
                                          " TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO =  TB_DADOS_VENDAS.NRO_VENDA AND " & vbNewLine &
                                          " TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO = TB_DADOS_VENDAS.DTA_HRA_VENDA AND " & vbNewLine &
                                          " TB_ITENS_MOVIMENTACAO.COD_LOJA = TB_DADOS_VENDAS.COD_LOJA AND " & vbNewLine &
                                          " TB_ITENS_MOVIMENTACAO.FLG_MOVIMENTACAO = 'V' " & vbNewLine &
                                          " LEFT OUTER JOIN TB_MEIOS_PAGTO  (NOLOCK) ON " & vbNewLine &
                                          " TB_MEIOS_PAGTO.COD_MEIO_PAGTO = TB_PAGAMENTOS.COD_MEIO_PAGAMENTO " & vbNewLine &
                                          "  WHERE " & vbNewLine &
                                          " (TB_CLIENTE.STATUS_CLIENTE ='A' OR " & vbNewLine &
                                          " TB_CLIENTE.STATUS_CLIENTE ='B') AND " & vbNewLine &
                                          " FLAG_FATURAVEL = 'S' AND " & vbNewLine &
                                          " TB_VENDAS.STS_VENDA = 'A' AND " & vbNewLine &
                                          " TB_PAGAMENTOS.COD_MEIO_PAGAMENTO IN ('4','9','10','11','12') " & vbNewLine

                    ' The first date bound given opens a parenthesis; the IndexOf check then sees
                    ' it and makes the next bound join with AND instead of opening another.
                    ' Example: both dates give "(  TB_CLIENTE.DTA_VENCIMENTO >= 'D1 00:00:00'  AND
                    ' TB_CLIENTE.DTA_VENCIMENTO <= 'D2 23:59:59' ".
                    If sDtInicio <> String.Empty Then

                        If sCondicao.IndexOf("(") < 0 Then
                            sCondicao &= "( "
                        Else
                            sCondicao &= " AND "
                        End If

                        sCondicao &= " TB_CLIENTE.DTA_VENCIMENTO >= '" & Replace(sDtInicio, "'", "''") & " 00:00:00' "
                    End If

                    ' When only the end date is given, this block is the one that opens the
                    ' parenthesis.
                    If sDtfinal <> String.Empty Then

                        If sCondicao.IndexOf("(") < 0 Then
                            sCondicao &= "( "
                        Else
                            sCondicao &= " AND "
                        End If

                        sCondicao &= " TB_CLIENTE.DTA_VENCIMENTO <= '" & Replace(sDtfinal, "'", "''") & " 23:59:59' "
                    End If

                    ' Wraps the due-date range so a client matches when its due date lies in range
                    ' or is NULL. With both bounds the text reads "AND ( ( range ) Or
                    ' TB_CLIENTE.DTA_VENCIMENTO IS NULL)", whose closing parentheses balance the
                    ' two opened. With neither bound nothing is added and no due-date filter
                    ' applies.
                    If sCondicao <> String.Empty Then
                        sCondicao = "AND ( " & sCondicao & " ) " & " Or " & vbNewLine &
                                    " TB_CLIENTE.DTA_VENCIMENTO IS NULL) " & vbNewLine
                    End If

                    ' Payment date bounds are appended after the due-date clause with plain AND,
                    ' so they restrict every row, including clients whose due date is NULL.
                    If sDtInicio <> String.Empty Then
                        sCondicao &= " AND TB_PAGAMENTOS.DTA_HRA_MOVIMENTACAO >= '" & Replace(sDtInicio, "'", "''") & " 00:00:00' " & vbNewLine
                    End If

                    If sDtfinal <> String.Empty Then
                        sCondicao &= " AND TB_PAGAMENTOS.DTA_HRA_MOVIMENTACAO <= '" & Replace(sDtfinal, "'", "''") & " 23:59:59' " & vbNewLine
                    End If

                    ' The store filter applies to the payment's store; ListaCodigosSql passes
                    ' digits through and quotes the rest, so "1, 2" becomes IN (1,2).
                    If sCodLoja <> String.Empty Then
                        sCondicao &= " AND TB_PAGAMENTOS.COD_LOJA IN (" & ListaCodigosSql(sCodLoja) & ") " & vbNewLine
                    End If

                    ' Emptying sCondicao after use matters: the UNION part below rebuilds it from
                    ' scratch, and leftover payment conditions would reference TB_PAGAMENTOS,
                    ' which that SELECT does not join.
                    If sCondicao <> String.Empty Then
                        sGeraSQL &= sCondicao
                        sCondicao = String.Empty
                    End If


                    ' Group, sector and type filters share one rule: empty means no filter, the
                    ' word NULL in any letter case selects clients whose code is NULL or empty,
                    ' and any other value is compared for equality after doubling apostrophes. A
                    ' field holding Nothing compares equal to String.Empty in Visual Basic and so
                    ' adds no filter. In this branch they restrict only the first SELECT.
                    If Formrelcli.sGrupo <> String.Empty Then
                        If Formrelcli.sGrupo.ToUpper = "NULL" Then
                            sGeraSQL += " AND (TB_CLIENTE.COD_GRUPO IS NULL OR TB_CLIENTE.COD_GRUPO = '' )" & vbNewLine
                        Else
                            sGeraSQL += " AND TB_CLIENTE.COD_GRUPO = '" & Replace(Formrelcli.sGrupo, "'", "''") & "'" & vbNewLine
                        End If
                    End If

                    ' Sector filter, same rule as the group filter above.
                    If Formrelcli.sSetor <> String.Empty Then
                        If Formrelcli.sSetor.ToUpper = "NULL" Then
                            sGeraSQL += " AND (TB_CLIENTE.COD_SETOR IS NULL OR TB_CLIENTE.COD_SETOR = '')" & vbNewLine
                        Else
                            sGeraSQL += " AND TB_CLIENTE.COD_SETOR = '" & Replace(Formrelcli.sSetor, "'", "''") & "'" & vbNewLine
                        End If
                    End If


                    ' Client type filter, same rule; it is the last condition before GROUP BY, so
                    ' anything appended after the grouping belongs to the UNION part.
                    If Formrelcli.sTipo <> String.Empty Then
                        If Formrelcli.sTipo.ToUpper = "NULL" Then
                            sGeraSQL += " AND (TB_CLIENTE.COD_TIPO_CLIENTE IS NULL OR TB_CLIENTE.COD_TIPO_CLIENTE = '')" & vbNewLine
                        Else
                            sGeraSQL += " AND TB_CLIENTE.COD_TIPO_CLIENTE = '" & Replace(Formrelcli.sTipo, "'", "''") & "'" & vbNewLine
                        End If
                    End If

                    ' GROUP BY must name every non-aggregated select column in the same form,
                    ' which is why the ISNULL wrappers reappear here; adding a column to the
                    ' select list for this type means adding it here too. It closes the first
                    ' SELECT: one row per distinct combination of client, sale and payment value,
                    ' with PROMOCAO summed across that sale's items.
                    sGeraSQL = sGeraSQL & " group by TB_CLIENTE.COD_CLIENTE, " & vbNewLine &
                                          " TB_CLIENTE.RAZAO_SOCIAL, " & vbNewLine &
                                          " TB_CLIENTE.CNPJ_CPF, " & vbNewLine &
                                          " TB_CLIENTE.NOME_FANTASIA, " & vbNewLine &
                                          " TB_CLIENTE.NRO_CEP, " & vbNewLine &
                                          " TB_CLIENTE.NOME_LOGRADOURO, " & vbNewLine &
                                          " TB_CLIENTE.NRO_IMOVEL, " & vbNewLine &
                                          " TB_CLIENTE.COMPLEMENTO, " & vbNewLine &
                                          " TB_CLIENTE.BAIRRO, " & vbNewLine &
                                          " TB_CLIENTE.MUNICIPIO, " & vbNewLine &
                                          " TB_CLIENTE.UF, " & vbNewLine &
                                          " TB_CLIENTE.PAIS, " & vbNewLine &
                                          " TB_CLIENTE.DTA_INCLUSAO, " & vbNewLine &
                                          " TB_CLIENTE.INSC_ESTADUAL, " & vbNewLine &
                                          " TB_CLIENTE.COD_TIPO_DOCUMENTO, " & vbNewLine &
                                          " TB_CLIENTE.NRO_DOCUMENTO, " & vbNewLine &
                                          " TB_CLIENTE.COD_GRUPO, " & vbNewLine &
                                          " TB_CLIENTE.COD_SETOR, " & vbNewLine &
                                          " TB_CLIENTE.COD_TIPO_CLIENTE, " & vbNewLine &
                                          " TB_CLIENTE.STATUS_CLIENTE, " & vbNewLine &
                                          " TB_CLIENTE.DTA_VENCIMENTO, " & vbNewLine &
                                          " ISNULL(TB_CLIENTE.DIAS_CARENCIA,0), " & vbNewLine &
                                          " ISNULL(TB_CLIENTE.PERCT_FATURA,0), " & vbNewLine &
                                          " TB_CLIENTE.DESCONTO, " & vbNewLine &
                                          " TB_CLIENTE.COD_TIPO_DESCONTO, " & vbNewLine &
                                          " TB_CLIENTE.COD_LIMITADOR_DESCONTO, " & vbNewLine &
                                          " TB_CLIENTE.COD_PROMOCAO, " & vbNewLine &
                                          " TB_CLIENTE.COD_SOBREPOSICAO_DESCONTO, " & vbNewLine &
                                          " ISNULL(TB_CLIENTE.JUROS_DIA,0) , " & vbNewLine &
                                          " TB_CLIENTE.ENCARGOS, " & vbNewLine &
                                          " TB_CLIENTE.FLAG_LIMITE_CREDITO, " & vbNewLine &
                                          " ISNULL(TB_CLIENTE.VLR_LIMITE_CREDITO,0), " & vbNewLine &
                                          " ISNULL(TB_CLIENTE.FLAG_VALOR_CORRIGIDO,0), " & vbNewLine &
                                          " TB_CLIENTE.FLAG_DEBITO_CUPOM, " & vbNewLine &
                                          " ISNULL(TB_CLIENTE.DIAS_BACKUP, 0), " & vbNewLine &
                                          " TB_CLIENTE.COD_RESPONSAVEL, " & vbNewLine &
                                          " TB_CLIENTE.COMISSAO_VENDA, " & vbNewLine &
                                          " TB_CLIENTE.COMISSAO_ENTREGA, " & vbNewLine &
                                          " TB_CLIENTE.FLAG_TICKET_SIMPLIFICADO, " & vbNewLine &
                                          " TB_CLIENTE.SENHA, " & vbNewLine &
                                          " TB_CLIENTE.NRO_FONE, " & vbNewLine &
                                          " TB_CLIENTE.NRO_FAX, " & vbNewLine &
                                          " TB_CLIENTE.NRO_CELULAR, " & vbNewLine &
                                          " TB_CLIENTE.NRO_DDD, " & vbNewLine &
                                          " TB_CLIENTE.DTA_NASCIMENTO, " & vbNewLine &
                                          " TB_CLIENTE.COD_FABRICANTE," & vbNewLine &
                                          " TB_TIPO_CLIENTE.DSC_TIPO_CLIENTE," & vbNewLine &
                                          " TB_DADOS_VENDAS.COD_CONSUMIDOR, " & vbNewLine &
                                          " TB_DADOS_VENDAS.COD_CLIENTE, " & vbNewLine &
                                          " TB_VENDAS.NRO_VENDA, " & vbNewLine &
                                          " TB_VENDAS.DTA_HRA_VENDA, " & vbNewLine &
                                          " TB_VENDAS.COD_LOJA, " & vbNewLine &
                                          " TB_VENDAS.VLR_VENDA, " & vbNewLine &
                                          " TB_VENDAS.FLG_COMISSAO, " & vbNewLine &
                                          " TB_VENDAS.COO, " & vbNewLine &
                                          " TB_VENDAS.CCF, " & vbNewLine &
                                          " TB_PAGAMENTOS.VLR_PAGAMENTO" & vbNewLine

                    ' Second SELECT of the UNION ALL; its columns must match the first in number
                    ' and order. Title fields fill the sale slots: '' for consumer, COO, CCF and
                    ' commission flag, SALDO as the sale number when the title's state code is S,
                    ' title date as sale date, and VLR_TITULO twice, in the sale value and payment
                    ' value positions. UNION ALL keeps every row from both halves. Only titles
                    ' with flag C and status A qualify.
                    sGeraSQL = sGeraSQL + " UNION ALL " & vbNewLine &
                                          " SELECT  " & vbNewLine &
                                          " TB_CLIENTE.COD_CLIENTE,  " & vbNewLine &
                                          "  TB_CLIENTE.RAZAO_SOCIAL,  " & vbNewLine &
                                          "  TB_CLIENTE.CNPJ_CPF,  " & vbNewLine &
                                          "  TB_CLIENTE.NOME_FANTASIA,  " & vbNewLine &
                                          "  TB_CLIENTE.NRO_CEP,  " & vbNewLine &
                                          "  TB_CLIENTE.NOME_LOGRADOURO,  " & vbNewLine &
                                          "  TB_CLIENTE.NRO_IMOVEL,  " & vbNewLine &
                                          "  TB_CLIENTE.COMPLEMENTO,  " & vbNewLine &
                                          "  TB_CLIENTE.BAIRRO,  " & vbNewLine &
                                          "  TB_CLIENTE.MUNICIPIO,  " & vbNewLine &
                                          "  TB_CLIENTE.UF,  " & vbNewLine &
                                          "  TB_CLIENTE.PAIS,  " & vbNewLine &
                                          "  TB_CLIENTE.DTA_INCLUSAO,  " & vbNewLine &
                                          "  TB_CLIENTE.INSC_ESTADUAL,  " & vbNewLine &
                                          "  TB_CLIENTE.COD_TIPO_DOCUMENTO,  " & vbNewLine &
                                          "  TB_CLIENTE.NRO_DOCUMENTO,  " & vbNewLine &
                                          "  TB_CLIENTE.COD_GRUPO,  " & vbNewLine &
                                          "  TB_CLIENTE.COD_SETOR,  " & vbNewLine &
                                          "  TB_CLIENTE.COD_TIPO_CLIENTE,  " & vbNewLine &
                                          "  TB_CLIENTE.STATUS_CLIENTE,  " & vbNewLine &
                                          "  TB_CLIENTE.DTA_VENCIMENTO,  " & vbNewLine &
                                          "  ISNULL(TB_CLIENTE.DIAS_CARENCIA,0) AS DIAS_CARENCIA,  " & vbNewLine &
                                          "  ISNULL(TB_CLIENTE.PERCT_FATURA,0) AS PERCT_FATURA,  " & vbNewLine &
                                          "  TB_CLIENTE.DESCONTO,  " & vbNewLine &
                                          "  TB_CLIENTE.COD_TIPO_DESCONTO,  " & vbNewLine &
                                          "  TB_CLIENTE.COD_LIMITADOR_DESCONTO,  " & vbNewLine &
                                          "  TB_CLIENTE.COD_PROMOCAO,  " & vbNewLine &
                                          "  TB_CLIENTE.COD_SOBREPOSICAO_DESCONTO,  " & vbNewLine &
                                          "  ISNULL(TB_CLIENTE.JUROS_DIA,0) AS JUROS_DIA ,  " & vbNewLine &
                                          "  TB_CLIENTE.ENCARGOS,  " & vbNewLine &
                                          "  TB_CLIENTE.FLAG_LIMITE_CREDITO,  " & vbNewLine &
                                          "  ISNULL(TB_CLIENTE.VLR_LIMITE_CREDITO,0) AS VLR_LIMITE_CREDITO,  " & vbNewLine &
                                          "  ISNULL(TB_CLIENTE.FLAG_VALOR_CORRIGIDO,0) AS VALOR_CORRIGIDO,  " & vbNewLine &
                                          "  TB_CLIENTE.FLAG_DEBITO_CUPOM,  " & vbNewLine &
                                          "  ISNULL(TB_CLIENTE.DIAS_BACKUP, 0) AS DIAS_BACKUP,  " & vbNewLine &
                                          "  TB_CLIENTE.COD_RESPONSAVEL,  " & vbNewLine &
                                          "  TB_CLIENTE.COMISSAO_VENDA,  " & vbNewLine &
                                          "  TB_CLIENTE.COMISSAO_ENTREGA,  " & vbNewLine &
                                          "  TB_CLIENTE.FLAG_TICKET_SIMPLIFICADO,  " & vbNewLine &
                                          "  TB_CLIENTE.SENHA,  " & vbNewLine &
                                          "  TB_CLIENTE.NRO_FONE,  " & vbNewLine &
                                          "  TB_CLIENTE.NRO_FAX,  " & vbNewLine &
                                          "  TB_CLIENTE.NRO_CELULAR,  " & vbNewLine &
                                          "  TB_CLIENTE.NRO_DDD,  " & vbNewLine &
                                          "  TB_CLIENTE.DTA_NASCIMENTO,  " & vbNewLine &
                                          "  TB_CLIENTE.COD_FABRICANTE, " & vbNewLine &
                                          "  TB_TIPO_CLIENTE.DSC_TIPO_CLIENTE,  " & vbNewLine &
                                          "  '' AS COD_CONSUMIDOR,   " & vbNewLine &
                                          "  TF.COD_RELACIONADO AS COD_CLIENTE, " & vbNewLine &
                                          "  CASE WHEN TF.COD_ESTADO_TITULO = 'S' THEN 'SALDO' ELSE TF.NRO_TITULO_FINANCEIRO END AS NRO_VENDA,  " & vbNewLine &
                                          "  TF.DTA_TITULO_FINANCEIRO AS DTA_HRA_VENDA,  " & vbNewLine &
                                          "  TF.COD_LOJA,  " & vbNewLine &
                                          "  TF.VLR_TITULO,  " & vbNewLine &
                                          "  '' AS FLG_COMISSAO,  " & vbNewLine &
                                          "  '' AS COO,  " & vbNewLine &
                                          "  '' AS CCF,  " & vbNewLine &
                                          "  TF.VLR_TITULO,  " & vbNewLine &
                                          "  0 AS PROMOCAO " & vbNewLine &
                                          "  FROM TB_CLIENTE  (NOLOCK)" & vbNewLine &
                                          "  LEFT OUTER JOIN TB_TIPO_CLIENTE  (NOLOCK) ON " & vbNewLine &
                                          "  TB_CLIENTE.COD_TIPO_CLIENTE = TB_TIPO_CLIENTE.COD_TIPO_CLIENTE " & vbNewLine &
                                          "  LEFT OUTER JOIN TB_TITULO_FINANCEIRO TF  (NOLOCK) ON " & vbNewLine &
                                          "  TF.COD_RELACIONADO = TB_CLIENTE.COD_CLIENTE " & vbNewLine &
                                          "  WHERE " & vbNewLine &
                                          "  TF.FLG_TITULO_FINANCEIRO = 'C' AND " & vbNewLine &
                                          "  TF.STS_TITULO_FINANCEIRO = 'A' " & vbNewLine
                    ' Same due-date window as the first half, rebuilt because sCondicao was
                    ' emptied; the IndexOf logic again opens one parenthesis for the first bound
                    ' given.
                    If sDtInicio <> String.Empty Then

                        If sCondicao.IndexOf("(") < 0 Then
                            sCondicao &= "( "
                        Else
                            sCondicao &= " AND "
                        End If

                        sCondicao &= " TB_CLIENTE.DTA_VENCIMENTO >= '" & Replace(sDtInicio, "'", "''") & " 00:00:00' "
                    End If

                    If sDtfinal <> String.Empty Then

                        If sCondicao.IndexOf("(") < 0 Then
                            sCondicao &= "( "
                        Else
                            sCondicao &= " AND "
                        End If

                        sCondicao &= " TB_CLIENTE.DTA_VENCIMENTO <= '" & Replace(sDtfinal, "'", "''") & " 23:59:59' "
                    End If

                    ' Same wrapping as before: due date in range or NULL.
                    If sCondicao <> String.Empty Then
                        sCondicao = "AND ( " & sCondicao & " ) " & " Or " & vbNewLine &
                                    " TB_CLIENTE.DTA_VENCIMENTO IS NULL) " & vbNewLine
                    End If

                    ' Titles are limited by their own due date, whereas the sales half uses the
                    ' payment date.
                    If sDtInicio <> String.Empty Then
                        sCondicao &= " AND TF.DTA_VENCIMENTO >= '" & Replace(sDtInicio, "'", "''") & " 00:00:00' " & vbNewLine
                    End If

                    If sDtfinal <> String.Empty Then
                        sCondicao &= " AND TF.DTA_VENCIMENTO <= '" & Replace(sDtfinal, "'", "''") & " 23:59:59' " & vbNewLine
                    End If

                    ' Here the store filter applies to the title's store.
                    If sCodLoja <> String.Empty Then
                        sCondicao &= " AND TF.COD_LOJA IN (" & ListaCodigosSql(sCodLoja) & ") " & vbNewLine
                    End If

                    ' These conditions close the text for type B, so they restrict only the titles
                    ' half; no ORDER BY is added and the group, sector and type filters do not
                    ' reach this half.
                    If sCondicao <> String.Empty Then
                        sGeraSQL &= sCondicao
                        sCondicao = String.Empty
                    End If


                ' Type C pairs a sales half and a titles half with UNION ALL, like type B, but
                ' without GROUP BY; per-sale values come from correlated subqueries instead.
                ' VLR_VENDA sums billable payments matched to the sale, PROMOCAO sums VLR_DESC_3
                ' over the sale's items, and VLR_SALDO is always 0.
                Case "C"

                    ' Unqualified names inside the subqueries, such as COD_CLIENTE and
                    ' NRO_PAGAMENTO, resolve to the subquery's own tables before outer ones; the
                    ' outer row is reached only through the TB_CLIENTE, TB_VENDAS and
                    ' TB_DADOS_VENDAS qualifiers. ISNULL gives 0 when a sale has no billable
                    ' payment or no discounted item.
                    sGeraSQL = ", TB_TIPO_CLIENTE.DSC_TIPO_CLIENTE, " & vbNewLine &
                               " TB_DADOS_VENDAS.COD_CONSUMIDOR, " & vbNewLine &
                               " TB_DADOS_VENDAS.COD_CLIENTE, " & vbNewLine &
                               " TB_VENDAS.NRO_VENDA, " & vbNewLine &
                               " TB_VENDAS.DTA_HRA_VENDA, " & vbNewLine &
                               " TB_VENDAS.COD_LOJA, " & vbNewLine &
                               " TB_VENDAS.STS_VENDA, " & vbNewLine &
                               " ISNULL(TB_VENDAS.STS_DEVOLUCAO,'') AS STS_DEVOLUCAO, " & vbNewLine &
                               " ISNULL((SELECT SUM(VLR_PAGAMENTO) " & vbNewLine &
                               " FROM TB_PAGAMENTOS " & vbNewLine &
                               " LEFT OUTER JOIN TB_MEIOS_PAGTO ON " & vbNewLine &
                               " TB_MEIOS_PAGTO.COD_MEIO_PAGTO = TB_PAGAMENTOS.COD_MEIO_PAGAMENTO " & vbNewLine &
                               " WHERE " & vbNewLine &
                               " COD_CLIENTE = TB_CLIENTE.COD_CLIENTE AND " & vbNewLine &
                               " NRO_PAGAMENTO = TB_VENDAS.NRO_VENDA AND " & vbNewLine &
                               " COD_CONSUMIDOR = TB_DADOS_VENDAS.COD_CONSUMIDOR AND " & vbNewLine &
                               " TB_MEIOS_PAGTO.FLAG_FATURAVEL= 'S' AND " & vbNewLine &
                               " DTA_HRA_MOVIMENTACAO = TB_VENDAS.DTA_HRA_VENDA),0) AS VLR_VENDA, " & vbNewLine &
                               " TB_VENDAS.FLG_COMISSAO, " & vbNewLine &
                               " TB_VENDAS.COO, " & vbNewLine &
                               " TB_VENDAS.CCF, " & vbNewLine &
                               " ISNULL((SELECT SUM(VLR_DESC_3) " & vbNewLine &
                               " FROM TB_ITENS_MOVIMENTACAO " & vbNewLine &
                               " LEFT OUTER JOIN TB_DADOS_VENDAS ON " & vbNewLine &
                               " TB_DADOS_VENDAS.NRO_VENDA = TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO AND " & vbNewLine &
                               " TB_DADOS_VENDAS.DTA_HRA_VENDA = TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO AND " & vbNewLine &
                               " TB_DADOS_VENDAS.COD_LOJA = TB_ITENS_MOVIMENTACAO.COD_LOJA " & vbNewLine &
                               " WHERE " & vbNewLine &
                               " TB_DADOS_VENDAS.COD_CLIENTE = TB_CLIENTE.COD_CLIENTE AND " & vbNewLine &
                               " TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO = TB_VENDAS.NRO_VENDA AND " & vbNewLine &
                               " DTA_MOVIMENTACAO = TB_VENDAS.DTA_HRA_VENDA),0) AS PROMOCAO, " & vbNewLine &
                               " 0 AS VLR_SALDO " & vbNewLine
                    sGeraSQL = sGeraSQL & " FROM TB_CLIENTE " & vbNewLine &
                                          " LEFT OUTER JOIN TB_TIPO_CLIENTE ON " & vbNewLine &
                                          " TB_CLIENTE.COD_TIPO_CLIENTE = TB_TIPO_CLIENTE.COD_TIPO_CLIENTE " & vbNewLine &
                                          " LEFT OUTER JOIN TB_DADOS_VENDAS ON " & vbNewLine &
                                          " TB_CLIENTE.COD_CLIENTE = TB_DADOS_VENDAS.COD_CLIENTE AND " & vbNewLine &
                                          " TB_DADOS_VENDAS.FLG_DADOS_VENDAS = 'I' AND " & vbNewLine &
                                          " TB_DADOS_VENDAS.STS_VENDA = 'A' " & vbNewLine &
                                          " LEFT OUTER JOIN TB_VENDAS ON " & vbNewLine &
                                          " TB_VENDAS.NRO_VENDA = TB_DADOS_VENDAS.NRO_VENDA AND " & vbNewLine &
                                          " TB_VENDAS.DTA_HRA_VENDA = TB_DADOS_VENDAS.DTA_HRA_VENDA AND " & vbNewLine &
                                          " TB_VENDAS.COD_LOJA = TB_DADOS_VENDAS.COD_LOJA AND " & vbNewLine &
                                          " TB_VENDAS.STS_VENDA = TB_DADOS_VENDAS.STS_VENDA " & vbNewLine

                    ' Because this WHERE tests TB_VENDAS.STS_VENDA, clients without a joined sale
                    ' have NULL there and are dropped, so the outer joins act as inner joins for
                    ' this half.
                    sGeraSQL = sGeraSQL & " WHERE " & vbNewLine &
                                          " (TB_CLIENTE.STATUS_CLIENTE ='A' OR " & vbNewLine &
                                          " TB_CLIENTE.STATUS_CLIENTE ='B') AND " & vbNewLine &
                                          " TB_VENDAS.STS_VENDA " &
                                          "IN ('A') " & vbNewLine

                    ' Same filter rule as type B: empty skips, NULL selects null or empty codes,
                    ' any other value must match exactly.
                    If Formrelcli.sGrupo <> String.Empty Then
                        If Formrelcli.sGrupo.ToUpper = "NULL" Then
                            sGeraSQL += " AND (TB_CLIENTE.COD_GRUPO IS NULL OR TB_CLIENTE.COD_GRUPO = '' )" & vbNewLine
                        Else
                            sGeraSQL += " AND TB_CLIENTE.COD_GRUPO = '" & Replace(Formrelcli.sGrupo, "'", "''") & "'" & vbNewLine
                        End If
                    End If

                    If Formrelcli.sSetor <> String.Empty Then
                        If Formrelcli.sSetor.ToUpper = "NULL" Then
                            sGeraSQL += " AND (TB_CLIENTE.COD_SETOR IS NULL OR TB_CLIENTE.COD_SETOR = '')" & vbNewLine
                        Else
                            sGeraSQL += " AND TB_CLIENTE.COD_SETOR = '" & Replace(Formrelcli.sSetor, "'", "''") & "'" & vbNewLine
                        End If
                    End If


                    If Formrelcli.sTipo <> String.Empty Then
                        If Formrelcli.sTipo.ToUpper = "NULL" Then
                            sGeraSQL += " AND (TB_CLIENTE.COD_TIPO_CLIENTE IS NULL OR TB_CLIENTE.COD_TIPO_CLIENTE = '')" & vbNewLine
                        Else
                            sGeraSQL += " AND TB_CLIENTE.COD_TIPO_CLIENTE = '" & Replace(Formrelcli.sTipo, "'", "''") & "'" & vbNewLine
                        End If
                    End If

                    If sCondicao <> String.Empty Then
                        sGeraSQL += " AND " & sCondicao
                    End If


                    ' Titles half. Its columns line up with the first SELECT: title number in the
                    ' sale number slot, title due date in the sale date slot, VLR_TITULO (0 when
                    ' NULL) as the sale value, and 0 for COO, CCF, PROMOCAO and VLR_SALDO. Only
                    ' titles with flag C and status A appear, whatever their date.
                    sGeraSQL += " UNION ALL" & vbNewLine &
                                " SELECT " & vbNewLine &
                                " TB_CLIENTE.COD_CLIENTE, " & vbNewLine &
                                " TB_CLIENTE.RAZAO_SOCIAL, " & vbNewLine &
                                " TB_CLIENTE.CNPJ_CPF, " & vbNewLine &
                                " TB_CLIENTE.NOME_FANTASIA, " & vbNewLine &
                                " TB_CLIENTE.NRO_CEP, " & vbNewLine &
                                " TB_CLIENTE.NOME_LOGRADOURO, " & vbNewLine &
                                " TB_CLIENTE.NRO_IMOVEL, " & vbNewLine &
                                " TB_CLIENTE.COMPLEMENTO, " & vbNewLine &
                                " TB_CLIENTE.BAIRRO, " & vbNewLine &
                                " TB_CLIENTE.MUNICIPIO, " & vbNewLine &
                                " TB_CLIENTE.UF, " & vbNewLine &
                                " TB_CLIENTE.PAIS, " & vbNewLine &
                                " TB_CLIENTE.DTA_INCLUSAO, " & vbNewLine &
                                " TB_CLIENTE.INSC_ESTADUAL, " & vbNewLine &
                                " TB_CLIENTE.COD_TIPO_DOCUMENTO, " & vbNewLine &
                                " TB_CLIENTE.NRO_DOCUMENTO, " & vbNewLine &
                                " TB_CLIENTE.COD_GRUPO, " & vbNewLine &
                                " TB_CLIENTE.COD_SETOR, " & vbNewLine &
                                " TB_CLIENTE.COD_TIPO_CLIENTE, " & vbNewLine &
                                " TB_CLIENTE.STATUS_CLIENTE, " & vbNewLine &
                                " TB_CLIENTE.DTA_VENCIMENTO, " & vbNewLine &
                                " ISNULL(TB_CLIENTE.DIAS_CARENCIA,0) AS DIAS_CARENCIA, " & vbNewLine &
                                " ISNULL(TB_CLIENTE.PERCT_FATURA,0) AS PERCT_FATURA, " & vbNewLine &
                                " TB_CLIENTE.DESCONTO, " & vbNewLine &
                                " TB_CLIENTE.COD_TIPO_DESCONTO, " & vbNewLine &
                                " TB_CLIENTE.COD_LIMITADOR_DESCONTO, " & vbNewLine &
                                " TB_CLIENTE.COD_PROMOCAO, " & vbNewLine &
                                " TB_CLIENTE.COD_SOBREPOSICAO_DESCONTO, " & vbNewLine &
                                " ISNULL(TB_CLIENTE.JUROS_DIA,0) AS JUROS_DIA , " & vbNewLine &
                                " TB_CLIENTE.ENCARGOS, " & vbNewLine &
                                " TB_CLIENTE.FLAG_LIMITE_CREDITO, " & vbNewLine &
                                " ISNULL(TB_CLIENTE.VLR_LIMITE_CREDITO,0) AS VLR_LIMITE_CREDITO, " & vbNewLine &
                                " ISNULL(TB_CLIENTE.FLAG_VALOR_CORRIGIDO,0) AS VALOR_CORRIGIDO, " & vbNewLine &
                                " TB_CLIENTE.FLAG_DEBITO_CUPOM, " & vbNewLine &
                                " ISNULL(TB_CLIENTE.DIAS_BACKUP, 0) AS DIAS_BACKUP, " & vbNewLine &
                                " TB_CLIENTE.COD_RESPONSAVEL, " & vbNewLine &
                                " TB_CLIENTE.COMISSAO_VENDA, " & vbNewLine &
                                " TB_CLIENTE.COMISSAO_ENTREGA, " & vbNewLine &
                                " TB_CLIENTE.FLAG_TICKET_SIMPLIFICADO, " & vbNewLine &
                                " TB_CLIENTE.SENHA, " & vbNewLine &
                                " TB_CLIENTE.NRO_FONE, " & vbNewLine &
                                " TB_CLIENTE.NRO_FAX, " & vbNewLine &
                                " TB_CLIENTE.NRO_CELULAR, " & vbNewLine &
                                " TB_CLIENTE.NRO_DDD, " & vbNewLine &
                                " TB_CLIENTE.DTA_NASCIMENTO, " & vbNewLine &
                                " TB_CLIENTE.COD_FABRICANTE," & vbNewLine &
                                " TB_TIPO_CLIENTE.DSC_TIPO_CLIENTE, " & vbNewLine &
                                " '' AS COD_CONSUMIDOR, " & vbNewLine &
                                " F.COD_RELACIONADO AS COD_CLIENTE," & vbNewLine &
                                " F.NRO_TITULO_FINANCEIRO AS NRO_VENDA, " & vbNewLine &
                                " F.DTA_VENCIMENTO AS DTA_HRA_VENDA, " & vbNewLine &
                                " F.COD_LOJA, " & vbNewLine &
                                " '' AS STS_VENDA, " & vbNewLine &
                                " '' AS STS_DEVOLUCAO, " & vbNewLine &
                                " ISNULL(VLR_TITULO,0) AS VLR_VENDA, " & vbNewLine &
                                " '' AS FLG_COMISSAO, " & vbNewLine &
                                " 0 AS COO, " & vbNewLine &
                                " 0 AS CCF, " & vbNewLine &
                                " 0 AS PROMOCAO, " & vbNewLine &
                                " 0 AS VLR_SALDO " & vbNewLine &
                                " FROM TB_CLIENTE" & vbNewLine &
                                " LEFT OUTER JOIN TB_TIPO_CLIENTE ON " & vbNewLine &
                                " TB_CLIENTE.COD_TIPO_CLIENTE = TB_TIPO_CLIENTE.COD_TIPO_CLIENTE" & vbNewLine &
                                " LEFT OUTER JOIN TB_TITULO_FINANCEIRO F ON" & vbNewLine &
                                " F.COD_RELACIONADO = TB_CLIENTE.COD_CLIENTE" & vbNewLine &
                                " WHERE" & vbNewLine &
                                " F.FLG_TITULO_FINANCEIRO = 'C' AND" & vbNewLine &
                                " F.STS_TITULO_FINANCEIRO = 'A' " & vbNewLine

                    ' The group, sector and type filters are repeated because each SELECT of a
                    ' UNION has its own WHERE; without them this half would list titles of clients
                    ' the first half excludes.
                    If Formrelcli.sGrupo <> String.Empty Then
                        If Formrelcli.sGrupo.ToUpper = "NULL" Then
                            sGeraSQL += " AND (TB_CLIENTE.COD_GRUPO IS NULL OR TB_CLIENTE.COD_GRUPO = '' )" & vbNewLine
                        Else
                            sGeraSQL += " AND TB_CLIENTE.COD_GRUPO = '" & Replace(Formrelcli.sGrupo, "'", "''") & "'" & vbNewLine
                        End If
                    End If

                    If Formrelcli.sSetor <> String.Empty Then
                        If Formrelcli.sSetor.ToUpper = "NULL" Then
                            sGeraSQL += " AND (TB_CLIENTE.COD_SETOR IS NULL OR TB_CLIENTE.COD_SETOR = '')" & vbNewLine
                        Else
                            sGeraSQL += " AND TB_CLIENTE.COD_SETOR = '" & Replace(Formrelcli.sSetor, "'", "''") & "'" & vbNewLine
                        End If
                    End If

                    If Formrelcli.sTipo <> String.Empty Then
                        If Formrelcli.sTipo.ToUpper = "NULL" Then
                            sGeraSQL += " AND (TB_CLIENTE.COD_TIPO_CLIENTE IS NULL OR TB_CLIENTE.COD_TIPO_CLIENTE = '')" & vbNewLine
                        Else
                            sGeraSQL += " AND TB_CLIENTE.COD_TIPO_CLIENTE = '" & Replace(Formrelcli.sTipo, "'", "''") & "'" & vbNewLine
                        End If
                    End If

                ' Type D gives, per client, the quantity ordered and the sale total within the
                ' date window, and lists only clients whose quantity is above 0.
                Case "D"

                    sCondicao = String.Empty

                    ' Each bound ends with AND so the fragment can sit between WHERE and the
                    ' COD_CLIENTE condition; with no bounds it is empty and the text reads WHERE
                    ' followed directly by COD_CLIENTE. The end comparison here is strict, so a
                    ' row stamped exactly 23:59:59 on the last day is left out, unlike types A and
                    ' B.
                    If sDtInicio <> String.Empty Then
                        sCondicao &= " TB_DADOS_VENDAS.DTA_HRA_VENDA >= '" & Replace(sDtInicio, "'", "''") & " 00:00:00' AND "
                    End If

                    If sDtfinal <> String.Empty Then
                        sCondicao &= " TB_DADOS_VENDAS.DTA_HRA_VENDA < '" & Replace(sDtfinal, "'", "''") & " 23:59:59' AND "
                    End If

                    ' The QTD subquery appears twice, as a column and again in WHERE, because a
                    ' column alias cannot be referenced in the WHERE of the same SELECT; both
                    ' copies must change together. TOTAL sums VLR_VENDA of every sale in the
                    ' window with no sale status test. Example: items of 3 and 2 units on sales of
                    ' 40 and 25 give QTD 5 and TOTAL 65.
                    sGeraSQL = ",ISNULL((SELECT SUM(QTD_PEDIDO) " & vbNewLine &
                                " FROM TB_ITENS_MOVIMENTACAO " & vbNewLine &
                                " LEFT OUTER JOIN TB_DADOS_VENDAS ON " & vbNewLine &
                                " TB_DADOS_VENDAS.NRO_VENDA = TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO AND " & vbNewLine &
                                " TB_DADOS_VENDAS.DTA_HRA_VENDA = TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO AND " & vbNewLine &
                                " TB_DADOS_VENDAS.COD_LOJA = TB_ITENS_MOVIMENTACAO.COD_LOJA AND " & vbNewLine &
                                " TB_DADOS_VENDAS.FLG_DADOS_VENDAS = 'I' " & vbNewLine &
                                " WHERE " & sCondicao & vbNewLine &
                                " COD_CLIENTE = TB_CLIENTE.COD_CLIENTE ),0)AS QTD, " & vbNewLine &
                                " ISNULL((SELECT SUM(VLR_VENDA) " & vbNewLine &
                                " FROM TB_VENDAS " & vbNewLine &
                                " LEFT OUTER JOIN TB_DADOS_VENDAS ON " & vbNewLine &
                                " TB_DADOS_VENDAS.NRO_VENDA = TB_VENDAS.NRO_VENDA AND " & vbNewLine &
                                " TB_DADOS_VENDAS.DTA_HRA_VENDA = TB_VENDAS.DTA_HRA_VENDA AND " & vbNewLine &
                                " TB_DADOS_VENDAS.COD_LOJA = TB_VENDAS.COD_LOJA AND " & vbNewLine &
                                " TB_DADOS_VENDAS.FLG_DADOS_VENDAS = 'I' " & vbNewLine &
                                " WHERE " & sCondicao & vbNewLine &
                                " COD_CLIENTE = TB_CLIENTE.COD_CLIENTE),0) AS TOTAL " & vbNewLine &
                                " FROM TB_CLIENTE " & vbNewLine &
                                " WHERE " & vbNewLine &
                                " ISNULL((SELECT SUM(QTD_PEDIDO) " & vbNewLine &
                                " FROM TB_ITENS_MOVIMENTACAO " & vbNewLine &
                                " LEFT OUTER JOIN TB_DADOS_VENDAS ON " & vbNewLine &
                                " TB_DADOS_VENDAS.NRO_VENDA = TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO AND " & vbNewLine &
                                " TB_DADOS_VENDAS.DTA_HRA_VENDA = TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO AND " & vbNewLine &
                                " TB_DADOS_VENDAS.COD_LOJA = TB_ITENS_MOVIMENTACAO.COD_LOJA AND " & vbNewLine &
                                " TB_DADOS_VENDAS.FLG_DADOS_VENDAS = 'I' " & vbNewLine &
                                " WHERE " & sCondicao & vbNewLine &
                                " COD_CLIENTE = TB_CLIENTE.COD_CLIENTE),0) > 0 "

                ' Type E lists clients with status A or B and the date of their latest sale, over
                ' all time; MAX over no rows yields NULL, not 0, for clients without sales.
                Case "E"

                    sGeraSQL = ", TB_TIPO_CLIENTE.DSC_TIPO_CLIENTE, " & vbNewLine &
                               " (SELECT MAX(TB_VENDAS.DTA_HRA_VENDA) " & vbNewLine &
                               " FROM TB_VENDAS " & vbNewLine &
                               " LEFT OUTER JOIN TB_DADOS_VENDAS ON " & vbNewLine &
                               " TB_DADOS_VENDAS.NRO_VENDA = TB_VENDAS.NRO_VENDA AND " & vbNewLine &
                               " TB_DADOS_VENDAS.DTA_HRA_VENDA = TB_VENDAS.DTA_HRA_VENDA AND " & vbNewLine &
                               " TB_DADOS_VENDAS.COD_LOJA = TB_VENDAS.COD_LOJA AND " & vbNewLine &
                               " TB_DADOS_VENDAS.FLG_DADOS_VENDAS = 'I' " & vbNewLine &
                               " WHERE " & vbNewLine &
                               " COD_CLIENTE = TB_CLIENTE.COD_CLIENTE)AS DATA " & vbNewLine &
                               " FROM TB_CLIENTE " & vbNewLine &
                               " LEFT OUTER JOIN TB_TIPO_CLIENTE ON " & vbNewLine &
                               " TB_CLIENTE.COD_TIPO_CLIENTE = TB_TIPO_CLIENTE.COD_TIPO_CLIENTE " & vbNewLine &
                               " WHERE " & vbNewLine &
                               " TB_CLIENTE.STATUS_CLIENTE IN ('A','B') " & vbNewLine

                ' Type F lists clients with status E and a non-null trade name, each with the
                ' total of its status A sales, or 0 when it has none.
                Case "F"

                    sGeraSQL = ", TB_TIPO_CLIENTE.DSC_TIPO_CLIENTE  , " & vbNewLine &
                               " ISNULL((SELECT SUM (TB_VENDAS.VLR_VENDA) FROM TB_VENDAS " & vbNewLine &
                               " LEFT OUTER JOIN TB_DADOS_VENDAS ON " & vbNewLine &
                               " TB_DADOS_VENDAS.NRO_VENDA = TB_VENDAS.NRO_VENDA AND " & vbNewLine &
                               " TB_DADOS_VENDAS.DTA_HRA_VENDA = TB_VENDAS.DTA_HRA_VENDA AND " & vbNewLine &
                               " TB_DADOS_VENDAS.COD_LOJA = TB_VENDAS.COD_LOJA AND " & vbNewLine &
                               " TB_DADOS_VENDAS.FLG_DADOS_VENDAS = 'I' " & vbNewLine &
                               " WHERE " & vbNewLine &
                               " COD_CLIENTE = TB_CLIENTE.COD_CLIENTE AND " & vbNewLine &
                               " TB_VENDAS.STS_VENDA = 'A'),0) AS VLR_VENDA " & vbNewLine &
                               " FROM TB_CLIENTE " & vbNewLine &
                               " LEFT OUTER JOIN TB_TIPO_CLIENTE ON " & vbNewLine &
                               " TB_CLIENTE.COD_TIPO_CLIENTE = TB_TIPO_CLIENTE.COD_TIPO_CLIENTE " & vbNewLine &
                               " WHERE " & vbNewLine &
                               " TB_CLIENTE.STATUS_CLIENTE = 'E' AND " & vbNewLine &
                               " NOME_FANTASIA IS NOT NULL "

                ' Type G returns a complete SELECT, not a fragment, for the single product in
                ' sCodProd: per client, the quantity ordered of that product and the date of its
                ' latest sale within the window.
                Case "G"

                    sGeraSQL = " SELECT " & vbNewLine &
                               " NOME_FANTASIA, " & vbNewLine &
                               " COD_CLIENTE, " & vbNewLine &
                               " NRO_FONE, " & vbNewLine &
                               " NRO_DDD, " & vbNewLine &
                               " NRO_CELULAR, " & vbNewLine

                    ' Same pattern as type D: each bound ends in AND so it can precede the product
                    ' condition, and the end bound is strict.
                    sCondicao = String.Empty

                    If sDtInicio <> String.Empty Then
                        sCondicao &= " DTA_HRA_VENDA >= '" & Replace(sDtInicio, "'", "''") & " 00:00:00' AND "
                    End If

                    If sDtfinal <> String.Empty Then
                        sCondicao &= " DTA_HRA_VENDA < '" & Replace(sDtfinal, "'", "''") & " 23:59:59' AND "
                    End If

                    ' Both subqueries share the date and product conditions, so a client with no
                    ' matching sale gets QTD 0 and DATA NULL. The literal @FILTRO token stays
                    ' between FROM TB_CLIENTE and ORDER BY; nothing in this method replaces it.
                    ' Rows are ordered by client code.
                    sGeraSQL = sGeraSQL + " ISNULL((SELECT SUM(QTD_PEDIDO) " & vbNewLine &
                                " FROM TB_ITENS_MOVIMENTACAO " & vbNewLine &
                                " LEFT OUTER JOIN TB_DADOS_VENDAS ON " & vbNewLine &
                                " TB_DADOS_VENDAS.NRO_VENDA = TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO AND " & vbNewLine &
                                " TB_DADOS_VENDAS.DTA_HRA_VENDA = TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO AND " & vbNewLine &
                                " TB_DADOS_VENDAS.COD_LOJA = TB_ITENS_MOVIMENTACAO.COD_LOJA AND " & vbNewLine &
                                " TB_DADOS_VENDAS.FLG_DADOS_VENDAS = 'I' " & vbNewLine &
                                " WHERE " & sCondicao & " COD_PRODUTO = '" & Replace(sCodProd, "'", "''") & "' AND " & vbNewLine &
                                " COD_CLIENTE = TB_CLIENTE.COD_CLIENTE ),0) AS 'QTD', " & vbNewLine &
                               " (SELECT MAX(DTA_HRA_VENDA) " & vbNewLine &
                               " FROM TB_ITENS_MOVIMENTACAO " & vbNewLine &
                               " LEFT OUTER JOIN TB_DADOS_VENDAS ON " & vbNewLine &
                               " TB_DADOS_VENDAS.NRO_VENDA = TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO AND " & vbNewLine &
                               " TB_DADOS_VENDAS.DTA_HRA_VENDA = TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO AND " & vbNewLine &
                               " TB_DADOS_VENDAS.COD_LOJA = TB_ITENS_MOVIMENTACAO.COD_LOJA AND " & vbNewLine &
                               " TB_DADOS_VENDAS.FLG_DADOS_VENDAS = 'I' " & vbNewLine &
                               " WHERE " & sCondicao & " COD_PRODUTO = '" & Replace(sCodProd, "'", "''") & "' AND " & vbNewLine &
                               " COD_CLIENTE = TB_CLIENTE.COD_CLIENTE ) AS 'DATA' " & vbNewLine &
                               " FROM TB_CLIENTE " & vbNewLine &
                               " @FILTRO " & vbNewLine &
                               " ORDER BY COD_CLIENTE"

                ' An unknown type letter returns an empty string, the same result as a failure.
                Case Else
                    sGeraSQL = String.Empty

            End Select

        Catch ex As Exception
            ' The exception is discarded here, so an empty return cannot distinguish a failure
            ' from an unknown type.
            sGeraSQL = String.Empty

        End Try

        ' Returns the text built by the chosen branch, or an empty string.
        Return sGeraSQL

    End Function

    ''' <summary>
    ''' Turns a comma-separated list of codes into the body of a SQL IN list. Items made only of
    ''' digits pass through unquoted; items already wrapped in single quotes are unwrapped and
    ''' re-escaped; everything else, including an empty item, is quoted with apostrophes doubled.
    ''' Example: "1, 'A''B', x,, 02" becomes 1,'A''B','x','',02.
    ''' </summary>
    Private Shared Function ListaCodigosSql(ByVal sLista As String) As String
        Dim aItens As New System.Collections.Generic.List(Of String)
        ' Split keeps empty entries, so two adjacent commas produce an empty item, which ends up
        ' as ''.
        For Each sItem As String In sLista.Split(","c)
            Dim sValor As String = sItem.Trim()
            ' The length check keeps a lone apostrophe from counting as both opening and closing
            ' quote. Stripping and unescaping first lets the final quoting step escape every value
            ' the same way, so an already quoted input is not escaped twice.
            If sValor.Length >= 2 AndAlso sValor.StartsWith("'") AndAlso sValor.EndsWith("'") Then
                sValor = sValor.Substring(1, sValor.Length - 2).Replace("''", "'")
            ElseIf sValor <> String.Empty Then
                ' Only the characters 0 through 9 count as numeric, so a sign, decimal point or
                ' inner space sends the item to the quoted path: "-5" becomes '-5'.
                Dim bNumerico As Boolean = True
                For Each ch As Char In sValor
                    If ch < "0"c OrElse ch > "9"c Then
                        bNumerico = False
                        Exit For
                    End If
                Next
                ' Continue For skips the quoting below, so numeric codes reach the IN list as
                ' numeric literals.
                If bNumerico Then
                    aItens.Add(sValor)
                    Continue For
                End If
            End If
            ' Reached by unwrapped quoted inputs, non-numeric items and empty items; doubling
            ' apostrophes keeps each value inside one literal.
            aItens.Add("'" & sValor.Replace("'", "''") & "'")
        Next
        ' Join adds no spaces; a single item yields one value with no comma.
        Return String.Join(",", aItens)
    End Function

#End Region


End Class
