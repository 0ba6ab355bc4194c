' Builds T-SQL batch text for two reports and returns it as a string; nothing here opens a
' connection or runs the SQL. Demonstrativo joins ten SELECT statements into one batch. The first
' five give per-store, per-day figures for sales, purchases and financial titles, and the rest
' each give a single total for payables, loans, receivables, stock value or commissions. The batch
' leaves @DTINICIAL and @DTFINAL unbound, so whoever runs it must supply both and read the result
' sets in the order they are appended. EstLinha builds one grouped query by store and product line
' with its dates embedded as text. Both pass caller-supplied codes through Literal or
' ListaLiteral, which double single quotes before the values go inside quoted SQL literals.
Imports System.Text.RegularExpressions

Partial Public Class LandeZaOn

    Public Shared Function Demonstrativo(ByVal sCodLoja As String, ByVal bAtual As Boolean) As String
        Dim Comando As String

        ' The first result set has one row per store and calendar day with any
        ' TB_ITENS_MOVIMENTACAO row in range, whatever its FLG_MOVIMENTACAO. Every money column
        ' except RECEBIDO is a 0.000 placeholder. RECEBIDO is a correlated sum over TB_PAGAMENTOS
        ' for payment means '1', excluding status 'C' and 'D', matched to the day by comparing
        ' yyyymmdd strings; ISNULL turns a day with no payments into 0.
        Try
            ' Receitas / Vendas
            Comando = " SELECT                                                    " & vbCrLf & _
                      " I.COD_LOJA,                                               " & vbCrLf & _
                      " E.DSC_LOJA,                                               " & vbCrLf & _
                      " CONVERT(VARCHAR,DTA_MOVIMENTACAO,112) AS DATA,            " & vbCrLf & _
                      " CONVERT(VARCHAR,DTA_MOVIMENTACAO,103) AS DATA2,           " & vbCrLf & _
                      " 0.000 AS BRUTO,                                           " & vbCrLf & _
                      " 0.000 AS TOTAL_LIQUIDO,                                   " & vbCrLf & _
                      " 0.000 AS CUSTO,                                           " & vbCrLf & _
                      " 0.000 AS DEVOLUCAO,                                       " & vbCrLf & _
                      " 0.000 AS DEVOLUCAO_CUSTO,                                 " & vbCrLf & _
                      " 0.000 AS COMPRA,                                          " & vbCrLf & _
                      " 0.000 AS DESCONTO,                                        " & vbCrLf & _
                      " ISNULL((SELECT SUM(VLR_PAGAMENTO) FROM TB_PAGAMENTOS  WHERE " & _
                      " COD_LOJA = I.COD_LOJA AND " & _
                      " COD_MEIO_PAGAMENTO IN ('1') AND " & _
                      " STS_PAGAMENTO NOT IN ('C','D') AND " & _
                      " CONVERT(VARCHAR,DTA_HRA_MOVIMENTACAO,112) = " & _
                      " CONVERT(VARCHAR,I.DTA_MOVIMENTACAO,112)),0) AS RECEBIDO, " & vbCrLf & _
                      " 0.000 AS IMPOSTO,                                         " & vbCrLf & _
                      " 0.000 AS FORNECEDOR,                                      " & vbCrLf & _
                      " 0.000 AS DESPESAS,                                        " & vbCrLf & _
                      " 0.000 AS FIXA,                                            " & vbCrLf & _
                      " 0.000 AS VARIAVEL                                         " & vbCrLf & _
                      " FROM TB_ITENS_MOVIMENTACAO (NOLOCK) I                     " & vbCrLf & _
                      " LEFT OUTER JOIN TB_EMPRESAS E ON E.COD_LOJA = I.COD_LOJA  " & vbCrLf & _
                      " WHERE                                                     " & vbCrLf & _
                      " DTA_MOVIMENTACAO >= @DTINICIAL AND                        " & vbCrLf & _
                      " DTA_MOVIMENTACAO <= @DTFINAL                              " & vbCrLf

            ' VB compares Nothing as equal to String.Empty, so a Nothing store code also skips
            ' this filter and all stores are returned. ListaLiteral keeps a list written as
            ' 01','02 intact, so the clause becomes IN ('01','02').
            If sCodLoja <> String.Empty Then
                Comando = Comando & " AND I.COD_LOJA IN ('" & ListaLiteral(sCodLoja) & "') " & vbCrLf
            End If

            ' Rows are ordered by store description, then by the date rebuilt from the yyyymmdd
            ' string, so each store's days run chronologically; the later per-day sets order by
            ' COD_LOJA instead.
            Comando = Comando & " GROUP BY E.DSC_LOJA, " & vbCrLf & _
                                " I.COD_LOJA, " & vbCrLf & _
                                " CONVERT(VARCHAR,DTA_MOVIMENTACAO,112), " & vbCrLf & _
                                " CONVERT(VARCHAR,DTA_MOVIMENTACAO,103) " & vbCrLf & _
                                " ORDER BY E.DSC_LOJA, " & vbCrLf & _
                                " CONVERT(DATE,CONVERT(VARCHAR,DTA_MOVIMENTACAO,112))" & vbCrLf

            ' Vendas
            Comando = Comando & " SELECT                                                  " & vbCrLf & _
                                " IM.COD_LOJA,                                            " & vbCrLf & _
                                " CONVERT(VARCHAR,IM.DTA_MOVIMENTACAO,112) AS DATA,       " & vbCrLf & _
                                " CONVERT(VARCHAR,IM.DTA_MOVIMENTACAO,103) AS DATA2,      " & vbCrLf & _
                                " SUM(CASE WHEN ISNULL(V.STS_DEVOLUCAO,'') = 'D' OR ISNULL(IM.STS_ITEM_MOVIMENTACAO,'') = 'D' THEN " & vbCrLf & _
                                " 0 ELSE ISNULL(IM.QTD_PEDIDO,0) * ISNULL(IM.VLR_ITEM,0) END) AS BRUTO,                             " & vbCrLf & _
                                " SUM(CASE WHEN ISNULL(V.STS_DEVOLUCAO,'') = 'D' OR ISNULL(IM.STS_ITEM_MOVIMENTACAO,'') = 'D' THEN " & vbCrLf & _
                                " 0 ELSE ISNULL(IM.VLR_DESC_TOTAL,0) END) AS DESCONTO,     " & vbCrLf & _
                                " 0 AS VENDA,                                             " & vbCrLf & _
                                " SUM(CASE WHEN ISNULL(V.STS_DEVOLUCAO,'') = 'D' OR ISNULL(Im.STS_ITEM_MOVIMENTACAO,'') = 'D' THEN " & vbCrLf & _
                                " 0 ELSE Im.VLR_PMU * Im.QTD_PEDIDO END) AS CUSTO,         " & vbCrLf & _
                                " SUM(CASE WHEN ISNULL(V.STS_DEVOLUCAO,'') = 'D' OR ISNULL(IM.STS_ITEM_MOVIMENTACAO,'') = 'D' THEN  " & vbCrLf & _
                                " ISNULL(IM.VLR_LIQUIDO,0) ELSE 0 END) AS DEVOLUCAO        " & vbCrLf & _
                                " FROM TB_ITENS_MOVIMENTACAO (NOLOCK) IM                   " & vbCrLf & _
                                " LEFT OUTER JOIN TB_EMPRESAS (NOLOCK) E ON                " & vbCrLf & _
                                " E.COD_LOJA = IM.COD_LOJA                                 " & vbCrLf & _
                                " LEFT OUTER JOIN TB_VENDAS (NOLOCK) V ON                  " & vbCrLf & _
                                " V.COD_LOJA = IM.COD_LOJA And                             " & vbCrLf & _
                                " V.NRO_VENDA = IM.NRO_MOVIMENTACAO And                    " & vbCrLf & _
                                " V.DTA_HRA_VENDA = IM.DTA_MOVIMENTACAO                    " & vbCrLf & _
                                " WHERE                                                    " & vbCrLf & _
                                " IM.DTA_MOVIMENTACAO >= @DTINICIAL  AND                   " & vbCrLf & _
                                " IM.DTA_MOVIMENTACAO <= @DTFINAL AND                      " & vbCrLf & _
                                " IM.FLG_MOVIMENTACAO = 'V' AND                            " & vbCrLf & _
                                " IM.STS_ITEM_MOVIMENTACAO NOT IN ('C') AND                " & vbCrLf & _
                                " IM.IDE_SEQFIS >=0                                        " & vbCrLf

            ' The second set sums sales items per store and day: FLG_MOVIMENTACAO 'V', status not
            ' 'C', IDE_SEQFIS not negative. An item is treated as 'D' if its own status or the
            ' joined TB_VENDAS STS_DEVOLUCAO is 'D'. Such items add VLR_LIQUIDO to DEVOLUCAO and
            ' nothing to BRUTO, DESCONTO or CUSTO; all other items do the reverse, so 2 units at
            ' 15.00 add 30.00 to BRUTO. The TB_VENDAS join matches only on store, number and the
            ' exact movement datetime; if it finds no row, only the item status decides.
            If sCodLoja <> String.Empty Then
                Comando = Comando & " AND IM.COD_LOJA IN ('" & ListaLiteral(sCodLoja) & "') " & vbCrLf
            End If

            ' CUSTO multiplies VLR_PMU by QTD_PEDIDO without ISNULL, so an item with either value
            ' null adds NULL, which SUM skips. VENDA is a constant 0 column.
            Comando = Comando & " GROUP BY                                                " & vbCrLf & _
                                " IM.COD_LOJA,                                            " & vbCrLf & _
                                " Convert(VARCHAR, IM.DTA_MOVIMENTACAO, 112),             " & vbCrLf & _
                                " CONVERT(VARCHAR,IM.DTA_MOVIMENTACAO,103)                " & vbCrLf & _
                                " ORDER BY                                                " & vbCrLf & _
                                " IM.COD_LOJA,                                            " & vbCrLf & _
                                " Convert(VARCHAR, IM.DTA_MOVIMENTACAO, 112)              " & vbCrLf

            ' Pagamentos / Compras
            Comando = Comando & " SELECT                                                  " & vbCrLf & _
                                " IM.COD_LOJA,                                            " & vbCrLf & _
                                " CONVERT(VARCHAR,IM.DTA_MOVIMENTACAO,112) AS DATA,       " & vbCrLf & _
                                " CONVERT(VARCHAR,IM.DTA_MOVIMENTACAO,103) AS DATA2,      " & vbCrLf & _
                                " SUM(IM.VLR_LIQUIDO) AS COMPRA                           " & vbCrLf & _
                                " FROM TB_ITENS_MOVIMENTACAO (NOLOCK) IM                  " & vbCrLf & _
                                " WHERE                                                   " & vbCrLf & _
                                " IM.FLG_MOVIMENTACAO ='R' AND                            " & vbCrLf & _
                                " IM.DTA_MOVIMENTACAO >= @DTINICIAL AND                   " & vbCrLf & _
                                " IM.DTA_MOVIMENTACAO <= @DTFINAL                         " & vbCrLf

            ' The third set totals VLR_LIQUIDO of movements flagged 'R' as COMPRA per store and
            ' day, with no status condition.
            If sCodLoja <> String.Empty Then
                Comando = Comando & " AND IM.COD_LOJA IN ('" & ListaLiteral(sCodLoja) & "')   " & vbCrLf
            End If

            Comando = Comando & " Group BY                                                " & vbCrLf & _
                                " IM.COD_LOJA,                                            " & vbCrLf & _
                                " Convert(VARCHAR, IM.DTA_MOVIMENTACAO, 112),             " & vbCrLf & _
                                " CONVERT(VARCHAR,IM.DTA_MOVIMENTACAO,103)                " & vbCrLf & _
                                " ORDER BY                                                " & vbCrLf & _
                                " IM.COD_LOJA,                                            " & vbCrLf & _
                                " Convert(VARCHAR, IM.DTA_MOVIMENTACAO, 112)              " & vbCrLf

            'Despesas
            Comando = Comando & " SELECT                                                  " & vbCrLf & _
                                " T.COD_LOJA,                                             " & vbCrLf & _
                                " CONVERT(VARCHAR,T.DTA_VENCIMENTO,112) AS DATA,          " & vbCrLf & _
                                " CONVERT(VARCHAR,T.DTA_VENCIMENTO,103) AS DATA2,         " & vbCrLf & _
                                " SUM(CASE WHEN T.FLG_TITULO_FINANCEIRO = 'C'  AND " & _
                                " T.STS_TITULO_FINANCEIRO <> 'X'  THEN " & vbCrLf & _
                                " T.VLR_PAGAMENTO ELSE 0 END) AS RECEBIDO,                " & vbCrLf & _
                                " ISNULL((SELECT SUM(VLR_TITULO) FROM TB_TITULO_FINANCEIRO T1 (NOLOCK) " & _
                                " LEFT OUTER JOIN TB_BANCO B ON B.COD_BANCO = T1.COD_BANCO AND FLG_TIPO='A' " & _
                                " LEFT OUTER JOIN TB_CARTOES C ON C.COD_CARTAO = B.COD_CARTAO " & _
                                " WHERE " & _
                                " COD_LOJA = T.COD_LOJA AND " & _
                                " CONVERT(VARCHAR, (T1.DTA_TITULO_FINANCEIRO + (ISNULL(B.NRO_DIAS,0) * ISNULL(T1.NRO_PARCELA_ATUAL,1))),112) = " & _
                                " CONVERT(VARCHAR,T.DTA_VENCIMENTO,112) AND " & _
                                " FLG_SERVICO IN ('CA')),0) AS CARTAO, " & vbCrLf & _
                                " ISNULL((SELECT SUM(VLR_TITULO) FROM TB_TITULO_FINANCEIRO T1 (NOLOCK) " & vbCrLf & _
                                " WHERE " & vbCrLf & _
                                " T1.FLG_SERVICO = 'CH' AND " & vbCrLf & _
                                " T1.COD_LOJA = T.COD_LOJA AND " & vbCrLf & _
                                " CONVERT(VARCHAR,T1.DTA_VENCIMENTO,112) = CONVERT(VARCHAR, T.DTA_VENCIMENTO,112)),0) CHEQUE, " & vbCrLf & _
                                " SUM(CASE WHEN T.FLG_TITULO_FINANCEIRO = 'F'  AND " & _
                                " T.STS_TITULO_FINANCEIRO <> 'X' AND " & _
                                " T.FLG_SERVICO = 'PD' THEN " & vbCrLf & _
                                " T.VLR_TITULO ELSE 0 END) AS FORNECEDOR,               " & vbCrLf & _
                                " SUM(CASE WHEN (T.COD_PLANO_CONTAS IS NULL OR T.COD_PLANO_CONTAS <> 'PD') AND " & vbCrLf & _
                                " T.STS_TITULO_FINANCEIRO = 'Q' AND T.FLG_CTA = 'P' AND T.FLG_SERVICO <> 'PD' THEN " & vbCrLf & _
                                " T.VLR_TITULO  ELSE 0 END ) AS DESPESAS, 		         " & vbCrLf & _
                                " SUM(CASE WHEN PC.COD_TIPO_PLANO_CONTAS ='IP' AND T.STS_TITULO_FINANCEIRO <> 'X' THEN" & vbCrLf & _
                                " T.VLR_TITULO ELSE 0 END ) AS IMPOSTO                  " & vbCrLf & _
                                " FROM TB_TITULO_FINANCEIRO (NOLOCK) T                     " & vbCrLf & _
                                " LEFT OUTER JOIN TB_PLANO_CONTAS PC ON                    " & vbCrLf & _
                                " T.COD_PLANO_CONTAS = PC.COD_PLANO_CONTAS                 " & vbCrLf & _
                                " WHERE                                                    " & vbCrLf & _
                                " T.DTA_VENCIMENTO >= @DTINICIAL AND                       " & vbCrLf & _
                                " T.DTA_VENCIMENTO <= @DTFINAL                             " & vbCrLf

            ' The fourth set groups TB_TITULO_FINANCEIRO by store and due day. CARTAO is a
            ' correlated sum of 'CA' titles whose date lands on that due day after adding the
            ' bank's NRO_DIAS times the installment number. The bank join applies only to FLG_TIPO
            ' 'A' banks, and a missing bank or parcel counts as 0 days or installment 1. So a
            ' title dated the 1st with NRO_DIAS 30 and NRO_PARCELA_ATUAL 2 counts 60 days later.
            ' CHEQUE sums 'CH' titles due that day whatever their status.
            If sCodLoja <> String.Empty Then
                Comando = Comando & " AND T.COD_LOJA IN ('" & ListaLiteral(sCodLoja) & "')   " & vbCrLf
            End If

            ' Status 'X' titles are left out of RECEBIDO, FORNECEDOR and IMPOSTO. DESPESAS needs
            ' status 'Q', FLG_CTA 'P' and a service other than 'PD'; because that is a SQL
            ' inequality, a null FLG_SERVICO is excluded too. A day appears only if some title is
            ' due on it, even when CARTAO would be nonzero for that day.
            Comando = Comando & " GROUP BY                                                 " & vbCrLf & _
                                 " T.COD_LOJA,                                             " & vbCrLf & _
                                 " CONVERT(VARCHAR,T.DTA_VENCIMENTO,112),                  " & vbCrLf & _
                                 " CONVERT(VARCHAR,T.DTA_VENCIMENTO,103)                   " & vbCrLf & _
                                 " ORDER BY                                                " & vbCrLf & _
                                 " T.COD_LOJA,                                             " & vbCrLf & _
                                 " CONVERT(VARCHAR,T.DTA_VENCIMENTO,112)                   " & vbCrLf

            'Fixa e Variável
            Comando = Comando & " SELECT                                                  " & vbCrLf & _
                                " T.COD_LOJA,                                             " & vbCrLf & _
                                " CONVERT(VARCHAR,T.DTA_VENCIMENTO,112) AS DATA,          " & vbCrLf & _
                                " CONVERT(VARCHAR,T.DTA_VENCIMENTO,103) AS DATA2,         " & vbCrLf & _
                                " SUM(CASE WHEN PC.COD_TIPO_PLANO_CONTAS = 'IN' AND " & _
                                " T.STS_TITULO_FINANCEIRO <> 'X' THEN " & vbCrLf & _
                                " T.VLR_TITULO ELSE 0 END) AS FIXA,                       " & vbCrLf & _
                                " SUM(CASE WHEN PC.COD_TIPO_PLANO_CONTAS = 'IV' AND " & _
                                " T.STS_TITULO_FINANCEIRO <> 'X' THEN " & vbCrLf & _
                                " T.VLR_TITULO ELSE 0 END) AS VARIAVEL                    " & vbCrLf & _
                                " FROM TB_TITULO_FINANCEIRO (NOLOCK) T                    " & vbCrLf & _
                                " LEFT OUTER JOIN TB_PLANO_CONTAS PC ON                   " & vbCrLf & _
                                " PC.COD_PLANO_CONTAS = T.COD_PLANO_CONTAS                " & vbCrLf & _
                                " WHERE                                                   " & vbCrLf & _
                                " T.DTA_VENCIMENTO >= @DTINICIAL AND                      " & vbCrLf & _
                                " T.DTA_VENCIMENTO <= @DTFINAL                            " & vbCrLf

            ' The fifth set splits non-'X' titles by the plan type of their account: 'IN' into
            ' FIXA and 'IV' into VARIAVEL. A title with no matching TB_PLANO_CONTAS row gets a
            ' null type from the left join and falls into neither.
            If sCodLoja <> String.Empty Then
                Comando = Comando & " AND  T.COD_LOJA IN ('" & ListaLiteral(sCodLoja) & "') " & vbCrLf
            End If

            ' Unlike the other per-day sets this one has no ORDER BY, so its row order is up to
            ' the server.
            Comando = Comando & " GROUP BY                                                 " & vbCrLf & _
                                 " T.COD_LOJA,                                              " & vbCrLf & _
                                 " CONVERT(VARCHAR,T.DTA_VENCIMENTO,112),                   " & vbCrLf & _
                                 " CONVERT(VARCHAR,T.DTA_VENCIMENTO,103)                    " & vbCrLf

            ' From here each set returns one total row. VLR_PAGAR sums open ('A') supplier ('F')
            ' payable ('P') titles due from the day after the store's DTA_FATURAMENTO, with no
            ' upper bound and no use of the date parameters. If the store is not in TB_EMPRESAS,
            ' the subquery yields NULL, no title compares true, and ISNULL reports 0.
            Comando = Comando & " SELECT" & vbCrLf & _
                                " ISNULL(CONVERT(DECIMAL(12,2),SUM(VLR_TITULO)),0) AS VLR_PAGAR" & vbCrLf & _
                                " FROM TB_TITULO_FINANCEIRO" & vbCrLf & _
                                " WHERE" & vbCrLf & _
                                " STS_TITULO_FINANCEIRO = 'A' AND" & vbCrLf & _
                                " COD_LOJA = '" & Literal(sCodLoja) & "' AND" & vbCrLf & _
                                " FLG_TITULO_FINANCEIRO = 'F' AND" & vbCrLf & _
                                " FLG_CTA = 'P' AND" & vbCrLf & _
                                " DTA_VENCIMENTO >= (SELECT DATEADD(DAY,1,DTA_FATURAMENTO) FROM TB_EMPRESAS WHERE COD_LOJA = '" & Literal(sCodLoja) & "')" & vbCrLf

            ' VLR_EMPRESTIMO sums plan 'EM' titles by payment date within the two parameters, with
            ' no status condition; titles with a null DTA_PAGAMENTO fail both comparisons.
            Comando = Comando & " SELECT" & vbCrLf & _
                                " ISNULL(CONVERT(DECIMAL(12,2),SUM(VLR_TITULO)),0) AS VLR_EMPRESTIMO" & vbCrLf & _
                                " FROM TB_TITULO_FINANCEIRO" & vbCrLf & _
                                " WHERE" & vbCrLf & _
                                " COD_PLANO_CONTAS = 'EM' AND " & vbCrLf & _
                                " COD_LOJA = '" & Literal(sCodLoja) & "' AND " & vbCrLf & _
                                " DTA_PAGAMENTO >= @DTINICIAL AND " & vbCrLf & _
                                " DTA_PAGAMENTO <= @DTFINAL " & vbCrLf

            ' VLR_RECEBER applies VLR_PAGAR's open-status and after-DTA_FATURAMENTO rule to
            ' receivable ('R') titles, without restricting FLG_TITULO_FINANCEIRO.
            Comando = Comando & " SELECT" & vbCrLf & _
                                " ISNULL(CONVERT(DECIMAL(12,2),SUM(VLR_TITULO)),0) AS VLR_RECEBER" & vbCrLf & _
                                " FROM TB_TITULO_FINANCEIRO" & vbCrLf & _
                                " WHERE" & vbCrLf & _
                                " STS_TITULO_FINANCEIRO = 'A' AND" & vbCrLf & _
                                " COD_LOJA = '" & Literal(sCodLoja) & "' AND" & vbCrLf & _
                                " FLG_CTA = 'R' AND" & vbCrLf & _
                                " DTA_VENCIMENTO >= (SELECT DATEADD(DAY,1,DTA_FATURAMENTO) FROM TB_EMPRESAS WHERE COD_LOJA = '" & Literal(sCodLoja) & "')" & vbCrLf

            ' The stock-value set is built in pieces because its value expression, extra joins and
            ' row filter all depend on bAtual, and the three bAtual branches must stay consistent
            ' with each other.
            Comando = Comando & " SELECT" & vbCrLf

            ' Current valuation is stock quantity times purchase price per unit, where a null or 0
            ' pack quantity divides as 1. For example, 10 units with VALOR_COMPRA 24.00 and
            ' QTA_EMBALAGEM 12 add 20.00.
            If bAtual = True Then
                Comando = Comando & " CONVERT(DECIMAL(12,2),ISNULL(SUM(PE.QTA_ESTOQUE * (PE.VALOR_COMPRA / Case When ISNULL(PE.QTA_EMBALAGEM,1) = 0 Then 1 Else ISNULL(PE.QTA_EMBALAGEM,1) End )),0)) As VLR_ESTOQUE " & vbCrLf

            Else
                ' Historical valuation takes quantity from the last movement at or before @DTFINAL
                ' (I.QTD_ESTOQUE), else from the first one at or after it
                ' (ID.QTD_ESTOQUE_ANTERIOR), else current stock. The unit cost is rounded to two
                ' decimals before multiplying, so 6 units with VALOR_COMPRA 10.00 per pack of 3
                ' count as 6 × 3.33 = 19.98.
                Comando = Comando & " CONVERT(DECIMAL(12,2),ISNULL(SUM((CASE WHEN I.QTD_ESTOQUE IS NOT NULL THEN I.QTD_ESTOQUE WHEN ID.QTD_ESTOQUE_ANTERIOR IS NOT NULL THEN ID.QTD_ESTOQUE_ANTERIOR ELSE PE.QTA_ESTOQUE END) * CONVERT(DECIMAL(12,2),ISNULL((PE.VALOR_COMPRA / (CASE WHEN ISNULL(PE.QTA_EMBALAGEM,0 ) = 0 THEN 1 ELSE ISNULL( PE.QTA_EMBALAGEM,0) END)),0))),0)) AS VLR_ESTOQUE " & vbCrLf
            End If

            ' These are left joins, and none of PB, LP or E appears in the value or the filter, so
            ' they never drop a PE row.
            Comando = Comando & " FROM TB_PRODUTO_ESTOQUE PE (NOLOCK)" & vbCrLf & _
                                " LEFT OUTER JOIN TB_PRODUTO_BASICO PB (NOLOCK) ON" & vbCrLf & _
                                " PB.COD_PRODUTO = PE.COD_PRODUTO" & vbCrLf & _
                                " LEFT OUTER JOIN TB_LINHA_PRODUTO LP (NOLOCK) ON" & vbCrLf & _
                                " LP.COD_LINHA_PRODUTO = ISNULL(PB.COD_LINHA_PRODUTO,'')" & vbCrLf & _
                                " LEFT OUTER JOIN TB_EMPRESAS E (NOLOCK) ON" & vbCrLf & _
                                " E.COD_LOJA = PE.COD_LOJA" & vbCrLf

            If bAtual <> True Then
                Comando = Comando & " LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO I (NOLOCK) ON" & vbCrLf & _
                               " I.COD_LOJA = PE.COD_LOJA AND" & vbCrLf & _
                               " I.COD_PRODUTO = PE.COD_PRODUTO AND" & vbCrLf & _
                               " I.DTA_MOVIMENTACAO = (SELECT TOP 1 DTA_MOVIMENTACAO FROM TB_ITENS_MOVIMENTACAO WHERE COD_PRODUTO = PE.COD_PRODUTO AND COD_LOJA = PE.COD_LOJA AND DTA_MOVIMENTACAO <= @DTFINAL ORDER BY DTA_MOVIMENTACAO DESC) AND" & vbCrLf & _
                               " I.NRO_MOVIMENTACAO = (SELECT TOP 1 NRO_MOVIMENTACAO FROM TB_ITENS_MOVIMENTACAO WHERE COD_PRODUTO = PE.COD_PRODUTO AND COD_LOJA = PE.COD_LOJA AND DTA_MOVIMENTACAO <= @DTFINAL ORDER BY DTA_MOVIMENTACAO DESC ) AND " & vbCrLf & _
                               " I.IDE_SEQFIS = (SELECT TOP 1 IDE_SEQFIS FROM TB_ITENS_MOVIMENTACAO WHERE COD_PRODUTO = PE.COD_PRODUTO AND COD_LOJA = PE.COD_LOJA AND DTA_MOVIMENTACAO <= @DTFINAL ORDER BY DTA_MOVIMENTACAO DESC, IDE_SEQFIS DESC )" & vbCrLf & _
                                " LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO ID (NOLOCK) ON" & vbCrLf & _
                               " ID.COD_LOJA = PE.COD_LOJA AND" & vbCrLf & _
                               " ID.COD_PRODUTO = PE.COD_PRODUTO AND" & vbCrLf & _
                               " ID.DTA_MOVIMENTACAO = (SELECT TOP 1 DTA_MOVIMENTACAO FROM TB_ITENS_MOVIMENTACAO WHERE COD_PRODUTO = PE.COD_PRODUTO AND COD_LOJA = PE.COD_LOJA AND DTA_MOVIMENTACAO >= @DTFINAL ORDER BY DTA_MOVIMENTACAO ASC) AND" & vbCrLf & _
                               " ID.NRO_MOVIMENTACAO = (SELECT TOP 1 NRO_MOVIMENTACAO FROM TB_ITENS_MOVIMENTACAO WHERE COD_PRODUTO = PE.COD_PRODUTO AND COD_LOJA = PE.COD_LOJA AND DTA_MOVIMENTACAO >= @DTFINAL ORDER BY DTA_MOVIMENTACAO ASC ) AND " & vbCrLf & _
                               " ID.IDE_SEQFIS = (SELECT TOP 1 IDE_SEQFIS FROM TB_ITENS_MOVIMENTACAO WHERE COD_PRODUTO = PE.COD_PRODUTO AND COD_LOJA = PE.COD_LOJA AND DTA_MOVIMENTACAO >= @DTFINAL ORDER BY DTA_MOVIMENTACAO ASC, IDE_SEQFIS ASC )" & vbCrLf

            End If

            ' Only active ('A') stock rows of the single store given by the whole sCodLoja are
            ' valued.
            Comando = Comando & " WHERE " & vbCrLf & _
                                " PE.STATUS_PRODUTO = 'A' AND " & vbCrLf & _
                                " PE.COD_LOJA = '" & Literal(sCodLoja) & "' " & vbCrLf

            ' The positive-quantity filter repeats the quantity choice of the value expression, so
            ' products with zero or negative stock at that moment are skipped; in the current
            ' branch a null quantity counts as 0 and is skipped as well.
            If bAtual <> True Then
                Comando = Comando & " AND (CASE WHEN I.QTD_ESTOQUE IS NOT NULL THEN I.QTD_ESTOQUE WHEN ID.QTD_ESTOQUE_ANTERIOR IS NOT NULL THEN ID.QTD_ESTOQUE_ANTERIOR ELSE PE.QTA_ESTOQUE END) > 0 " & vbCrLf
            Else
                Comando = Comando & " AND ISNULL(PE.QTA_ESTOQUE,0) > 0 " & vbCrLf
            End If


            ' VLR_COMISSAO sums 'U' titles under plan 'CM' by DTA_TITULO_FINANCEIRO in range, and
            ' is the tenth and last result set.
            Comando = Comando & " SELECT" & vbCrLf & _
                                " ISNULL(CONVERT(DECIMAL(12,2),SUM(VLR_TITULO)),0) AS VLR_COMISSAO" & vbCrLf & _
                                " FROM TB_TITULO_FINANCEIRO" & vbCrLf & _
                                " WHERE" & vbCrLf & _
                                " FLG_TITULO_FINANCEIRO = 'U' and" & vbCrLf & _
                                " COD_PLANO_CONTAS = 'CM' AND" & vbCrLf & _
                                " COD_LOJA = '" & Literal(sCodLoja) & "' AND " & vbCrLf & _
                                " DTA_TITULO_FINANCEIRO >= @DTINICIAL and" & vbCrLf & _
                                " DTA_TITULO_FINANCEIRO <= @DTFINAL " & vbCrLf


        Catch ex As Exception
            ' Any exception during concatenation discards the partial batch, so the caller gets
            ' String.Empty instead of an incomplete command.
            Comando = String.Empty
        End Try

        Return Comando
    End Function

    ''' <summary>
    ''' Builds one query of sales and stock coverage per store and product line. Each of sCodLinha,
    ''' sCodLoja, sFabricante and sAtributo1 adds an IN filter only when non-empty, with Nothing
    ''' counting as empty. The dates are inserted as text with 00:00:00 and 23:59:59 appended, so
    ''' they must be in a form the server can parse with a time after it.
    ''' </summary>
    Public Shared Function EstLinha(ByVal sCodLoja As String, ByVal sAtributo1 As String, ByVal sFabricante As String, ByVal sCodLinha As String, ByVal sDtInicial As String, ByVal sDtFinal As String) As String
        Dim Comando As String

        ' The date, 'V' and non-'C' conditions sit in the movement join rather than WHERE, so
        ' products without sales in range still appear with VENDAS 0; the PE.STATUS_PRODUTO
        ' condition does drop lines with no active stock row. VENDAS negates 'D' items, so 100
        ' sold and 30 marked 'D' give 70. DIAS divides stock by QTA_DEMANDA_CALCULADA, using 0.01
        ' for null or zero demand, so 5 units with no demand give 500.
        Comando = " SELECT " & vbCrLf & _
                  " E.DSC_LOJA, " & vbCrLf & _
                  " PE.COD_LOJA, " & vbCrLf & _
                  " ISNULL(LP.DSC_LINHA_PRODUTO, 'INDETERMINADA') AS DSC_LINHA_PRODUTO,  " & vbCrLf & _
                  " ISNULL(PB.COD_LINHA_PRODUTO,'') AS COD_LINHA_PRODUTO, " & vbCrLf & _
                  " SUM(ISNULL(CASE WHEN I.STS_ITEM_MOVIMENTACAO = 'D'  THEN  VLR_LIQUIDO * -1  ELSE  VLR_LIQUIDO END, 0)) AS VENDAS,  " & vbCrLf & _
                  " SUM((ISNULL(PE.QTA_ESTOQUE,0) / (CASE WHEN ISNULL(PE.QTA_DEMANDA_CALCULADA,0) = 0 THEN 0.01 ELSE PE.QTA_DEMANDA_CALCULADA END ))) AS DIAS, " & vbCrLf & _
                  " 0 AS QTD_ITENS, " & vbCrLf & _
                  " 0.00 AS QTA_ESTOQUE, " & vbCrLf & _
                  " 0.00 AS VALOR_COMPRA, " & vbCrLf & _
                  " 0.00 AS VALOR_VENDA, " & vbCrLf & _
                  " 0.00 AS VALOR_PMU, " & vbCrLf & _
                  " 0.00 AS TOTAL " & vbCrLf & _
                  " FROM TB_LINHA_PRODUTO LP (NOLOCK) " & vbCrLf & _
                  " LEFT OUTER JOIN TB_PRODUTO_BASICO PB (NOLOCK) ON " & vbCrLf & _
                  " PB.COD_LINHA_PRODUTO = LP.COD_LINHA_PRODUTO " & vbCrLf & _
                  " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE PE (NOLOCK) ON " & vbCrLf & _
                  " PE.COD_PRODUTO = PB.COD_PRODUTO " & vbCrLf & _
                  " LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO I (NOLOCK) ON " & vbCrLf & _
                  " I.COD_PRODUTO = PE.COD_PRODUTO AND " & vbCrLf & _
                  " I.COD_LOJA = PE.COD_LOJA AND " & vbCrLf & _
                  " I.DTA_MOVIMENTACAO >= '" & Literal(sDtInicial) & " 00:00:00' AND  " & vbCrLf & _
                  " I.DTA_MOVIMENTACAO <= '" & Literal(sDtFinal) & " 23:59:59' AND " & vbCrLf & _
                  " I.FLG_MOVIMENTACAO = 'V' AND " & vbCrLf & _
                  " I.STS_ITEM_MOVIMENTACAO <> 'C' " & vbCrLf & _
                  " LEFT OUTER JOIN TB_EMPRESAS E (NOLOCK) ON  " & vbCrLf & _
                  " E.COD_LOJA = PE.COD_LOJA " & vbCrLf & _
                  " WHERE " & vbCrLf & _
                  " PE.STATUS_PRODUTO = 'A' " & vbCrLf

        ' The base text already contains WHERE, so IndexOf always finds it and each filter is
        ' joined with AND. Filters are appended in the order line, store, manufacturer, attribute,
        ' each as an IN list built by ListaLiteral.
        If sCodLinha <> String.Empty Then
            If Comando.IndexOf("WHERE") >= 0 Then
                Comando += " AND "
            Else
                Comando += " WHERE "
            End If
            Comando += " PB.COD_LINHA_PRODUTO IN ('" & ListaLiteral(sCodLinha) & "') "
        End If

        If sCodLoja <> String.Empty Then
            If Comando.IndexOf("WHERE") >= 0 Then
                Comando += " AND "
            Else
                Comando += " WHERE "
            End If
            Comando += " PE.COD_LOJA IN ('" & ListaLiteral(sCodLoja) & "') "
        End If

        If sFabricante <> String.Empty Then
            If Comando.IndexOf("WHERE") >= 0 Then
                Comando += " AND "
            Else
                Comando += " WHERE "
            End If

            Comando += " PB.COD_FABRICANTE IN ('" & ListaLiteral(sFabricante) & "') "
        End If

        If sAtributo1 <> String.Empty Then
            If Comando.IndexOf("WHERE") >= 0 Then
                Comando += " AND "
            Else
                Comando += " WHERE "
            End If

            Comando += " PB.COD_ATRIBUTO_1 IN ('" & ListaLiteral(sAtributo1) & "') "
        End If

        ' Grouping uses LP.DSC_LINHA_PRODUTO rather than its ISNULL form; rows with a null
        ' description still group together and display as 'INDETERMINADA'.
        Comando += " GROUP BY E.DSC_LOJA, " & _
                   " PE.COD_LOJA, " & _
                   " LP.DSC_LINHA_PRODUTO, " & _
                   " ISNULL(PB.COD_LINHA_PRODUTO,'') " & vbCrLf & _
                   " ORDER BY E.DSC_LOJA, LP.DSC_LINHA_PRODUTO " & vbCrLf

        Return Comando
    End Function

    ''' <summary>
    ''' Doubles each single quote so the value can sit inside a quoted SQL literal, turning A'B into
    ''' A''B. Nothing is returned unchanged, and the &amp; operator then joins it as an empty
    ''' string.
    ''' </summary>
    Private Shared Function Literal(ByVal sValor As String) As String
        If sValor Is Nothing Then Return sValor
        Return sValor.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Escapes a list written as a','b for use inside IN ('...'). It splits only on
    ''' quote-comma-quote, allowing spaces around the comma, escapes each item with Literal, and
    ''' rejoins them with ','. For example, 01' , '0'2 splits into 01 and 0'2 and returns 01','0''2.
    ''' A value with no separator is escaped as a single item.
    ''' </summary>
    Private Shared Function ListaLiteral(ByVal sValores As String) As String
        If sValores Is Nothing Then Return sValores
        Dim partes() As String = Regex.Split(sValores, "'\s*,\s*'")
        For i As Integer = 0 To partes.Length - 1
            partes(i) = Literal(partes(i))
        Next
        Return String.Join("','", partes)
    End Function

End Class
