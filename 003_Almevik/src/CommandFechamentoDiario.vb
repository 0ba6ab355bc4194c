''' <summary>
''' Builds the T-SQL text for a store's daily closing. Each shared function concatenates its
''' arguments into a statement string and returns it, and the caller runs it. The statements cover
''' the store's cash registers (open, top up, read balances, zero out), the billing date and closing
''' flag in TB_EMPRESAS, product demand and ABC curves, sales summaries, the monthly inventory
''' snapshot and the purge of old budgets. No state is kept between calls; the statements depend on
''' each other only through the tables they read and write, e.g. VerificaCaixaLoja checks for the
''' 'LOJA' cash row that UpdateCaixaLoja changes and that InsertCaixa can create. Many builders turn
''' an exception during building into an empty string, Demanda with four arguments rethrows it, and
''' the rest let it propagate, so callers should test for empty text before executing.
''' </summary>
Public Class CommandFechamentoDiario

    ''' <summary>
    ''' Returns the store's active 'LOJA' system user with its access rows. Because of the left
    ''' outer join, a user with no access rows at all still yields one row with a NULL COD_LOJA,
    ''' which the IS NULL branch keeps. A user whose access rows all name other stores yields an
    ''' empty result, since those rows fail both branches of the OR.
    ''' </summary>
    Public Shared Function SelectCaixaLoja(ByVal sCodLoja As String) As String

        Try

            ' DISTINCT folds several access rows for the same store and status into one row, so
            ' callers can test for "any row" instead of counting.
            SelectCaixaLoja = " SELECT  DISTINCT A.COD_LOJA,   US.ST_REG  " & vbCrLf &
                              " FROM TB_USUARIO_SISTEMA US " & vbCrLf &
                              " LEFT OUTER JOIN TB_ACESSOS A ON " & vbCrLf &
                              " A.COD_USUARIO_SISTEMA = US.COD_USUARIO_SISTEMA " & vbCrLf &
                              " WHERE  US.COD_USUARIO_SISTEMA='LOJA' AND  US.ST_REG='A' AND " & vbCrLf &
                              " (COD_LOJA='" & sCodLoja & "' OR COD_LOJA IS NULL)"

        Catch ex As Exception
            SelectCaixaLoja = String.Empty
        End Try

    End Function

    ''' <summary>
    ''' bAll chooses between the whole TB_EMPRESAS row and only DTA_FATURAMENTO. The FROM and WHERE
    ''' tail is appended after the branch, so both forms filter by the same store code.
    ''' </summary>
    Public Shared Function SelectLoja(ByVal sCodLoja As String, ByVal bAll As Boolean) As String

        Dim sSql As String
        Try
            If bAll Then
                sSql = " SELECT TB_EMPRESAS.* " & vbCrLf
            Else
                sSql = " SELECT DTA_FATURAMENTO " & vbCrLf
            End If

            ' The shared tail starts with a space, so it joins the column list of either branch
            ' without running words together.
            sSql = sSql & " FROM TB_EMPRESAS " & vbCrLf &
                          " WHERE  COD_LOJA='" & sCodLoja & "'"

        Catch ex As Exception
            sSql = String.Empty
        End Try
        SelectLoja = sSql

    End Function

    ''' <summary>
    ''' Adds the amounts to the register's current totals rather than overwriting them, so running
    ''' the same statement twice counts the top-up twice. Only the store's 'LOJA' cash row is
    ''' touched, and if VerificaCaixaLoja finds no such row, zero rows change. Each amount must be
    ''' non-empty numeric text without thousands separators, because the text goes straight after
    ''' the plus sign.
    ''' </summary>
    Public Shared Function UpdateCaixaLoja(ByVal sCodLoja As String, ByVal sVlrCheque As String,
                                           ByVal sVlrDinheiro As String, ByVal sSaldo As String) As String

        Try
            ' Each comma becomes a dot so a value typed with a comma decimal separator reads as a
            ' SQL numeric literal: "35,50" becomes 35.50, and with VLR_SALDO at 200 the row ends
            ' at 235.50. "1.234,50" would become "1.234.50", so grouping separators must already
            ' be stripped.
            UpdateCaixaLoja = " UPDATE TB_DADOS_CAIXA SET " & vbCrLf &
                              " VLR_CHEQUE_ENTRADA = VLR_CHEQUE_ENTRADA +" & sVlrCheque.Replace(",", ".") & ", " & vbCrLf &
                              " VLR_DINHEIRO_ENTRADA =VLR_DINHEIRO_ENTRADA+" & sVlrDinheiro.Replace(",", ".") & ", " & vbCrLf &
                              " VLR_SALDO =VLR_SALDO+" & sSaldo.Replace(",", ".") & ", " & vbCrLf &
                              " DTA_ULT_ALTERACAO = GETDATE() " & vbCrLf &
                              " WHERE  COD_LOJA='" & sCodLoja & "' AND  COD_USUARIO_SISTEMA = 'LOJA'"
        Catch ex As Exception
            UpdateCaixaLoja = String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Returns a row only when the store already has the 'LOJA' cash row that UpdateCaixaLoja and
    ''' its WHERE clause target. An empty result means that update would change nothing; InsertCaixa
    ''' called with user code 'LOJA' creates such a row.
    ''' </summary>
    Public Shared Function VerificaCaixaLoja(ByVal sCodLoja As String) As String

        Try
            VerificaCaixaLoja = " SELECT  COD_USUARIO_SISTEMA  FROM TB_DADOS_CAIXA " & vbCrLf &
                                " WHERE  COD_LOJA='" & sCodLoja & "' AND  COD_USUARIO_SISTEMA = 'LOJA'"
        Catch ex As Exception
            VerificaCaixaLoja = String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Lists each cash register of the store with its operator's name and its net cash and cheque
    ''' balances. Each balance is sales plus entries minus exits minus returns. The left outer join
    ''' keeps registers whose user row is gone, with a NULL name.
    ''' </summary>
    Public Shared Function SelectCaixa(ByVal sCodloja As String, ByVal sStsCaixa As String)

        Try
            SelectCaixa = "   SELECT DC.COD_USUARIO_SISTEMA,
     U.DSC_USUARIO_SISTEMA,
     ISNULL(DC.VLR_DINHEIRO_VENDAS + DC.VLR_DINHEIRO_ENTRADA - DC.VLR_DINHEIRO_SAIDA - DC.VLR_DINHEIRO_DEVOLUCAO, 0) AS SALDO_DINHEIRO,
     ISNULL(DC.VLR_CHEQUE_VENDAS + DC.VLR_CHEQUE_ENTRADA - DC.VLR_CHEQUE_SAIDA - DC.VLR_CHEQUE_DEVOLUCAO, 0) AS SALDO_CHEQUE
  FROM TB_DADOS_CAIXA DC
     LEFT OUTER JOIN TB_USUARIO_SISTEMA U
        ON U.COD_USUARIO_SISTEMA=DC.COD_USUARIO_SISTEMA 
  WHERE DC.COD_LOJA='" & sCodloja & "' AND DC.STS_CAIXA IN (" & sStsCaixa & ")
"

        Catch ex As Exception
            SelectCaixa = String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Closes registers: every per-payment counter and VLR_SALDO go to zero, the status goes to
    ''' 'F', and the closing and change dates take the server's GETDATE(). sCaixa sits between one
    ''' pair of quotes inside IN('...'), so a single code such as 07 gives IN('07') and matches that
    ''' register of the store. SelectCaixa sums exactly these columns, so balances needed for the
    ''' closing must be read before this runs; afterwards they show 0.
    ''' </summary>
    Public Shared Function ZeraCaixa(ByVal sCodLoja As String, ByVal sCaixa As String)
        Try
            ZeraCaixa = "  UPDATE TB_DADOS_CAIXA SET " & vbCrLf &
                        " VLR_CARTAO_DEVOLUCAO=0, " & vbCrLf &
                        " VLR_CARTAO_ENTRADA=0," & vbCrLf &
                        " VLR_CARTAO_SAIDA=0," & vbCrLf &
                        " VLR_CARTAO_VENDAS=0," & vbCrLf &
                        " VLR_CARTAOON_DEVOLUCAO=0," & vbCrLf &
                        " VLR_CARTAOON_ENTRADA=0," & vbCrLf &
                        " VLR_CARTAOON_SAIDA=0," & vbCrLf &
                        " VLR_CARTAOON_VENDAS=0," & vbCrLf &
                        " VLR_CHEQUE_DEVOLUCAO=0," & vbCrLf &
                        " VLR_CHEQUE_ENTRADA=0," & vbCrLf &
                        " VLR_CHEQUE_SAIDA=0," & vbCrLf &
                        " VLR_CHEQUE_VENDAS=0," & vbCrLf &
                        " VLR_CHEQUEON_DEVOLUCAO=0," & vbCrLf &
                        " VLR_CHEQUEON_ENTRADA=0," & vbCrLf &
                        " VLR_CHEQUEON_SAIDA=0," & vbCrLf &
                        " VLR_CHEQUEON_VENDAS=0," & vbCrLf &
                        " VLR_CLIENTE_DEVOLUCAO=0," & vbCrLf &
                        " VLR_CLIENTE_ENTRADA=0," & vbCrLf &
                        " VLR_CLIENTE_SAIDA=0," & vbCrLf &
                        " VLR_CLIENTE_VENDAS=0," & vbCrLf &
                        " VLR_CONVENIO_DEVOLUCAO=0," & vbCrLf &
                        " VLR_CONVENIO_ENTRADA=0," & vbCrLf &
                        " VLR_CONVENIO_SAIDA=0," & vbCrLf &
                        " VLR_CONVENIO_VENDAS=0," & vbCrLf &
                        " VLR_CORRENTE_DEVOLUCAO=0," & vbCrLf &
                        " VLR_CORRENTE_ENTRADA=0," & vbCrLf &
                        " VLR_CORRENTE_SAIDA=0," & vbCrLf &
                        " VLR_CORRENTE_VENDAS=0," & vbCrLf &
                        " VLR_DINHEIRO_DEVOLUCAO=0," & vbCrLf &
                        " VLR_DINHEIRO_ENTRADA=0," & vbCrLf &
                        " VLR_DINHEIRO_SAIDA=0," & vbCrLf &
                        " VLR_DINHEIRO_VENDAS=0," & vbCrLf &
                        " VLR_OUTROS_DEVOLUCAO=0," & vbCrLf &
                        " VLR_OUTROS_ENTRADA=0," & vbCrLf &
                        " VLR_OUTROS_SAIDA=0," & vbCrLf &
                        " VLR_OUTROS_VENDAS = 0, " & vbCrLf &
                        " VLR_PIX_DEVOLUCAO=0," & vbCrLf &
                        " VLR_PIX_ENTRADA=0," & vbCrLf &
                        " VLR_PIX_SAIDA=0," & vbCrLf &
                        " VLR_PIX_VENDAS = 0, " & vbCrLf &
                        " VLR_SALDO=0," & vbCrLf &
                        " STS_CAIXA = 'F'," & vbCrLf &
                        " DTA_FECHAMENTO=GETDATE(), " & vbCrLf &
                        " DTA_ULT_ALTERACAO = GETDATE()" & vbCrLf &
                        " WHERE  COD_LOJA ='" & sCodLoja & "' AND  COD_USUARIO_SISTEMA IN('" & sCaixa & "') " & vbCrLf

        Catch ex As Exception
            ZeraCaixa = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' For each active product of the store, returns the stored calculated demand, the last sale
    ''' date, the server time and four quantities from sales items flagged 'V'. QTD_VENDIDA and
    ''' QTD_DEVOLVIDA split the items sold between sData and sFinal (both inclusive) by whether the
    ''' sale status or the return status is 'D'. QTD_ULT_VENDIDA and QTD_ULT_DEVOLVIDA make the same
    ''' split over the 60 days ending at the product's last sale. sFinal also goes through
    ''' convert(date, ...), so it must be text SQL Server can read as a date.
    ''' </summary>
    Public Shared Function Demanda(ByVal sLoja As String, ByVal sData As String, ByVal sFinal As String, ByVal iDiaEsp As Integer) As String

        ' The two QTD_ULT_ columns drop to 0 when the last sale is after sFinal or more than
        ' iDiaEsp days before today. With iDiaEsp = 30, a last sale 45 days ago gives 0 and one 10
        ' days ago gives the 60-day sum. A NULL last sale makes both tests unknown, so ELSE runs
        ' over an empty window and ISNULL yields 0. The WHERE on PE.COD_LOJA and PE.STATUS_PRODUTO
        ' makes the outer join act as an inner one, so products without a stock row for the store
        ' are left out.
        Demanda = " SELECT " & vbCrLf &
                    " PB.COD_PRODUTO, " & vbCrLf &
                    " PB.DSC_PRODUTO, " & vbCrLf &
                    " ISNULL(PE.QTA_DEMANDA_CALCULADA,0) AS QTA_DEMANDA_CALCULADA, " & vbCrLf &
                    " PE.DTA_ULTIMA_VENDA, " & vbCrLf &
                    " GETDATE() AS DTA_ATUAL," & vbCrLf &
                    " ISNULL((SELECT SUM(QTD_PEDIDO) FROM TB_VENDAS V  " & vbCrLf &
                    " 							   LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO I ON  " & vbCrLf &
                    " 							   I.NRO_MOVIMENTACAO = V.NRO_VENDA AND " & vbCrLf &
                    " 							   I.DTA_MOVIMENTACAO = V.DTA_HRA_VENDA AND " & vbCrLf &
                    " 							   I.COD_LOJA = V.COD_LOJA " & vbCrLf &
                    " 							   WHERE " & vbCrLf &
                    " 							   (V.STS_DEVOLUCAO IS NULL OR " & vbCrLf &
                    " 							   V.STS_DEVOLUCAO <> 'D') AND " & vbCrLf &
                    "                         V.STS_VENDA <> 'D' AND " & vbCrLf &
                    " 							   V.DTA_HRA_VENDA >= '" & sData & "' AND " & vbCrLf &
                    "                         V.DTA_HRA_VENDA <= '" & sFinal & "' AND " & vbCrLf &
                    " 							   V.COD_LOJA = PE.COD_LOJA AND " & vbCrLf &
                    " 							   I.COD_PRODUTO = PE.COD_PRODUTO AND " & vbCrLf &
                    "                         I.FLG_MOVIMENTACAO = 'V'),0) AS QTD_VENDIDA, " & vbCrLf &
                    " ISNULL((SELECT SUM(QTD_PEDIDO) FROM TB_VENDAS V  " & vbCrLf &
                    " 							   LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO I ON  " & vbCrLf &
                    " 							   I.NRO_MOVIMENTACAO = V.NRO_VENDA AND " & vbCrLf &
                    " 							   I.DTA_MOVIMENTACAO = V.DTA_HRA_VENDA AND " & vbCrLf &
                    " 							   I.COD_LOJA = V.COD_LOJA " & vbCrLf &
                    " 							   WHERE " & vbCrLf &
                    " 							   ((V.STS_DEVOLUCAO IS NOT NULL AND " & vbCrLf &
                    " 							   V.STS_DEVOLUCAO = 'D') OR V.STS_VENDA = 'D') AND " & vbCrLf &
                    " 							   V.DTA_HRA_VENDA >= '" & sData & "' AND " & vbCrLf &
                    "                         V.DTA_HRA_VENDA <= '" & sFinal & "' AND " & vbCrLf &
                    " 							   V.COD_LOJA = PE.COD_LOJA AND " & vbCrLf &
                    " 							   I.COD_PRODUTO = PE.COD_PRODUTO AND " & vbCrLf &
                    "                         I.FLG_MOVIMENTACAO = 'V'),0) AS QTD_DEVOLVIDA, " & vbCrLf &
                    " CASE WHEN PE.DTA_ULTIMA_VENDA > convert(date,'" & sFinal & "') OR DATEDIFF(DAY,PE.DTA_ULTIMA_VENDA,GETDATE()) > " & iDiaEsp & " THEN 0 ELSE ISNULL((SELECT SUM(QTD_PEDIDO) FROM TB_VENDAS V  " & vbCrLf &
                    " 							   LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO I ON  " & vbCrLf &
                    " 							   I.NRO_MOVIMENTACAO = V.NRO_VENDA AND " & vbCrLf &
                    " 							   I.DTA_MOVIMENTACAO = V.DTA_HRA_VENDA AND " & vbCrLf &
                    " 							   I.COD_LOJA = V.COD_LOJA " & vbCrLf &
                    " 							   WHERE " & vbCrLf &
                    " 							   (V.STS_DEVOLUCAO IS NULL OR " & vbCrLf &
                    " 							   V.STS_DEVOLUCAO <> 'D') AND " & vbCrLf &
                    "                         V.STS_VENDA <> 'D' AND " & vbCrLf &
                    " 							   V.DTA_HRA_VENDA >= DATEADD(DAY,-60,PE.DTA_ULTIMA_VENDA) AND " & vbCrLf &
                    "                         V.DTA_HRA_VENDA <= PE.DTA_ULTIMA_VENDA AND " & vbCrLf &
                    " 							   V.COD_LOJA = PE.COD_LOJA AND " & vbCrLf &
                    " 							   I.COD_PRODUTO = PE.COD_PRODUTO AND " & vbCrLf &
                    "                         I.FLG_MOVIMENTACAO = 'V'),0) END AS QTD_ULT_VENDIDA, " & vbCrLf &
                    " CASE WHEN PE.DTA_ULTIMA_VENDA > convert(date,'" & sFinal & "') OR DATEDIFF(DAY,PE.DTA_ULTIMA_VENDA,GETDATE()) > " & iDiaEsp & " THEN 0 ELSE ISNULL((SELECT SUM(QTD_PEDIDO) FROM TB_VENDAS V  " & vbCrLf &
                    " 							   LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO I ON  " & vbCrLf &
                    " 							   I.NRO_MOVIMENTACAO = V.NRO_VENDA AND " & vbCrLf &
                    " 							   I.DTA_MOVIMENTACAO = V.DTA_HRA_VENDA AND " & vbCrLf &
                    " 							   I.COD_LOJA = V.COD_LOJA " & vbCrLf &
                    " 							   WHERE " & vbCrLf &
                    " 							   ((V.STS_DEVOLUCAO IS NOT NULL AND " & vbCrLf &
                    " 							   V.STS_DEVOLUCAO = 'D') OR V.STS_VENDA = 'D') AND " & vbCrLf &
                    " 							   V.DTA_HRA_VENDA >= DATEADD(DAY,-60,PE.DTA_ULTIMA_VENDA) AND " & vbCrLf &
                    "                         V.DTA_HRA_VENDA <= PE.DTA_ULTIMA_VENDA AND " & vbCrLf &
                    " 							   V.COD_LOJA = PE.COD_LOJA AND " & vbCrLf &
                    " 							   I.COD_PRODUTO = PE.COD_PRODUTO AND " & vbCrLf &
                    "                         I.FLG_MOVIMENTACAO = 'V'),0) END AS QTD_ULT_DEVOLVIDA " & vbCrLf &
                    " FROM TB_PRODUTO_BASICO PB " & vbCrLf &
                    " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE PE ON " & vbCrLf &
                    " PE.COD_PRODUTO = PB.COD_PRODUTO " & vbCrLf &
                    " WHERE " & vbCrLf &
                    " PE.COD_LOJA = '" & sLoja & "' AND " & vbCrLf &
                    " PE.STATUS_PRODUTO = 'A' " & vbCrLf &
                    " ORDER BY PB.DSC_PRODUTO " & vbCrLf

    End Function

    ''' <summary>
    ''' Writes both demand figures to the product's stock row only when that row exists. With no
    ''' row, IF EXISTS skips the UPDATE and nothing is inserted. Unlike most builders here, an
    ''' exception is rethrown with an "Erro Demanda" prefix instead of turning into an empty string.
    ''' </summary>
    Public Shared Function Demanda(ByVal sCodLoja As String, ByVal sCodProduto As String,
                                   ByVal dDemandac As Decimal, ByVal dDemandaf As Decimal) As String

        Try

            ' The decimals are formatted with the current culture and then comma becomes dot, so
            ' 12,5 under a comma culture reaches SQL as 12.5. The same product and store pair
            ' appears in both the EXISTS test and the UPDATE, and both must change together.
            Demanda = " IF EXISTS (SELECT COD_PRODUTO FROM TB_PRODUTO_ESTOQUE " &
                      " WHERE  COD_PRODUTO = '" & sCodProduto & "' AND  COD_LOJA = '" & sCodLoja & "') " & vbCrLf &
                      " BEGIN " & vbCrLf &
                      "       UPDATE TB_PRODUTO_ESTOQUE SET " & vbCrLf &
                      "       QTA_DEMANDA_CALCULADA = " & dDemandac.ToString.Replace(",", ".") & ", " & vbCrLf &
                      "       QTA_DEMANDA_INFORMADA = " & dDemandaf.ToString.Replace(",", ".") & " " & vbCrLf &
                      "       WHERE " & vbCrLf &
                      "       COD_PRODUTO = '" & sCodProduto & "' AND " & vbCrLf &
                      "       COD_LOJA = '" & sCodLoja & "' " & vbCrLf &
                      " END " & vbCrLf

        Catch ex As Exception
            Throw New Exception("Erro Demanda" & vbCrLf & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Sets only QTA_DEMANDA_CALCULADA and has no existence check. A missing stock row just gives
    ''' zero affected rows, which the caller sees only in the row count.
    ''' </summary>
    Public Shared Function UpdateDemanda(ByVal sLoja As String, ByVal sCodProduto As String,
                                         ByVal dDemanda As Decimal) As String

        Try

            ' Same comma-to-dot conversion as the two-figure Demanda, so 7,25 reaches SQL as 7.25.
            ' The vbCrLf after the number keeps it apart from WHERE.
            UpdateDemanda = " UPDATE TB_PRODUTO_ESTOQUE SET " & vbCrLf &
                            " QTA_DEMANDA_CALCULADA=" & dDemanda.ToString.Replace(",", ".") & vbCrLf &
                            " WHERE " & vbCrLf &
                            " COD_PRODUTO ='" & sCodProduto & "' AND " & vbCrLf &
                            " COD_LOJA='" & sLoja & "'" & vbCrLf

        Catch ex As Exception
            UpdateDemanda = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Stores the quantity and value curve class and rank for one product of one store. All four
    ''' values are sent in quotes whatever their content. Unlike UpdateCurvaLinha there is no
    ''' STATUS_PRODUTO filter, so an inactive product is updated too.
    ''' </summary>
    Public Shared Function UpdateCurva(ByVal sCURVA_ABCQ As String, ByVal sCURVA_RANKQ As String,
                                       ByVal sCURVA_ABCV As String, ByVal sCURVA_RANKV As String,
                                       ByVal sProduto As String, ByVal sLoja As String) As String

        Try

            UpdateCurva = " UPDATE TB_PRODUTO_ESTOQUE SET " & vbCrLf &
                          " CURVA_ABCQ='" & sCURVA_ABCQ & "'," & vbCrLf &
                          " CURVA_RANKQ ='" & sCURVA_RANKQ & "'," & vbCrLf &
                          " CURVA_ABCV='" & sCURVA_ABCV & "'," & vbCrLf &
                          " CURVA_RANKV ='" & sCURVA_RANKV & "'" & vbCrLf &
                          " WHERE " & vbCrLf &
                          " COD_LOJA ='" & sLoja & "' AND " & vbCrLf &
                          " COD_PRODUTO='" & sProduto & "'" & vbCrLf

        Catch ex As Exception
            UpdateCurva = String.Empty
        End Try

    End Function

    Public Shared Function Produto(ByVal sLoja As String, ByVal sDtInicio As String, ByVal sDtFinal As String) As String

        ' Totals quantity and net value sold for each stock product of the store in the half-open
        ' period from sDtInicio inclusive to sDtFinal exclusive. Passing the day after the last
        ' wanted day covers that whole day. The movement filters sit in the ON clause of the outer
        ' join, so products with no sales in range stay in the result with 0.00 instead of being
        ' dropped. There is no product status filter and no sale or return status check, only
        ' FLG_MOVIMENTACAO = 'V'. NOLOCK reads without shared locks, so totals can include
        ' uncommitted rows. Rows come ordered by line and, within a line, by quantity sold from
        ' highest down.
        Produto = " SELECT " & vbCrLf &
                    " PE.COD_LOJA, " & vbCrLf &
                    " ISNULL(PB.COD_LINHA_PRODUTO,'') AS COD_LINHA_PRODUTO, " & vbCrLf &
                    " PE.COD_PRODUTO, " & vbCrLf &
                    "ISNULL(SUM(ISNULL(QTD_PEDIDO,0)),0.00) AS QTD_VENDIDO, " & vbCrLf &
                    " ISNULL(SUM(ISNULL(VLR_LIQUIDO,0)),0.00) AS VLR_VENDIDO " & vbCrLf &
                    " FROM TB_PRODUTO_BASICO PB (NOLOCK) " & vbCrLf &
                    " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE PE (NOLOCK) ON " & vbCrLf &
                    " PE.COD_PRODUTO = PB.COD_PRODUTO " & vbCrLf &
                    " LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO I (NOLOCK) ON " & vbCrLf &
                    " I.COD_PRODUTO = PB.COD_PRODUTO And " & vbCrLf &
                    " I.COD_LOJA = PE.COD_LOJA AND " & vbCrLf &
                    " I.FLG_MOVIMENTACAO = 'V' AND  " & vbCrLf &
                    " I.DTA_MOVIMENTACAO >= '" & sDtInicio & "' AND  " & vbCrLf &
                    " I.DTA_MOVIMENTACAO < '" & sDtFinal & "' " & vbCrLf &
                    " WHERE " & vbCrLf &
                    " PE.COD_LOJA = '" & sLoja & "' " & vbCrLf &
                    " GROUP BY PE.COD_LOJA,PB.COD_LINHA_PRODUTO, PE.COD_PRODUTO " & vbCrLf &
                    " ORDER BY PB.COD_LINHA_PRODUTO ASC , QTD_VENDIDO DESC " & vbCrLf

    End Function

    ''' <summary>
    ''' Totals quantity and net value sold for each product line that has at least one active
    ''' product in the store, over the same half-open period as Produto. Products with no line are
    ''' grouped under '' and shown as INDETERMINADA. Sales with status 'C', or with any non-empty
    ''' return status, are left out of both sums.
    ''' </summary>
    Public Shared Function Linha(ByVal sLoja As String, ByVal sDtInicio As String, ByVal sDtFinal As String) As String

        ' Each subquery sums the sales items of every product in TB_PRODUTO_BASICO whose line
        ' matches the row's line, comparing through ISNULL so '' also matches a NULL line. That
        ' product list has no status filter, so sales of inactive products still count toward
        ' their line. The joins to TB_PRODUTO_ESTOQUE and TB_LINHA_PRODUTO only decide which lines
        ' appear and their labels; GROUP BY folds the many products of a line into one row.
        Linha = " SELECT " & vbCrLf &
                " ISNULL(PB.COD_LINHA_PRODUTO,'') AS COD_LINHA_PRODUTO, " & vbCrLf &
                " ISNULL(LP.DSC_LINHA_PRODUTO,'INDETERMINADA') AS DSC_LINHA_PRODUTO, " & vbCrLf &
                " ISNULL((SELECT SUM(QTD_PEDIDO)  " & vbCrLf &
                " 		FROM TB_VENDAS V  " & vbCrLf &
                " 		LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO I ON " & vbCrLf &
                " 		I.DTA_MOVIMENTACAO = V.DTA_HRA_VENDA AND " & vbCrLf &
                " 		I.COD_LOJA = V.COD_LOJA AND " & vbCrLf &
                " 		I.NRO_MOVIMENTACAO = V.NRO_VENDA " & vbCrLf &
                " 		WHERE  " & vbCrLf &
                " 		I.DTA_MOVIMENTACAO >= '" & sDtInicio & "' AND  " & vbCrLf &
                " 		I.DTA_MOVIMENTACAO < '" & sDtFinal & "' AND  " & vbCrLf &
                " 		I.FLG_MOVIMENTACAO = 'V' AND  " & vbCrLf &
                " 		I.COD_LOJA = '" & sLoja & "' AND  " & vbCrLf &
                " 		V.STS_VENDA <> 'C' AND " & vbCrLf &
                " 		(V.STS_DEVOLUCAO IS NULL OR V.STS_DEVOLUCAO = '') AND " & vbCrLf &
                " 		I.COD_PRODUTO IN (SELECT COD_PRODUTO  " & vbCrLf &
                " 					    FROM TB_PRODUTO_BASICO  " & vbCrLf &
                " 						WHERE  " & vbCrLf &
                " 						ISNULL(COD_LINHA_PRODUTO,'') = ISNULL(PB.COD_LINHA_PRODUTO,''))),0) AS QTD_VENDIDO, " & vbCrLf &
                " ISNULL((SELECT SUM(VLR_LIQUIDO)  " & vbCrLf &
                " 		FROM TB_VENDAS V  " & vbCrLf &
                " 		LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO I ON " & vbCrLf &
                " 		I.DTA_MOVIMENTACAO = V.DTA_HRA_VENDA AND " & vbCrLf &
                " 		I.COD_LOJA = V.COD_LOJA AND " & vbCrLf &
                " 		I.NRO_MOVIMENTACAO = V.NRO_VENDA " & vbCrLf &
                " 		WHERE  " & vbCrLf &
                " 		I.DTA_MOVIMENTACAO >= '" & sDtInicio & "' AND  " & vbCrLf &
                " 		I.DTA_MOVIMENTACAO < '" & sDtFinal & "' AND  " & vbCrLf &
                " 		I.FLG_MOVIMENTACAO = 'V' AND  " & vbCrLf &
                " 		I.COD_LOJA = '" & sLoja & "' AND  " & vbCrLf &
                " 		(V.STS_DEVOLUCAO IS NULL OR V.STS_DEVOLUCAO = '') AND " & vbCrLf &
                " 		V.STS_VENDA <> 'C' AND " & vbCrLf &
                " 		I.COD_PRODUTO IN (SELECT COD_PRODUTO  " & vbCrLf &
                " 					      FROM TB_PRODUTO_BASICO  " & vbCrLf &
                " 						  WHERE  " & vbCrLf &
                " 						  ISNULL(COD_LINHA_PRODUTO,'') = ISNULL(PB.COD_LINHA_PRODUTO,''))),0) AS VLR_VENDIDO " & vbCrLf &
                " FROM TB_PRODUTO_BASICO PB " & vbCrLf &
                " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE PE ON " & vbCrLf &
                " PE.COD_PRODUTO = PB.COD_PRODUTO " & vbCrLf &
                " LEFT OUTER JOIN TB_LINHA_PRODUTO LP ON " & vbCrLf &
                " LP.COD_LINHA_PRODUTO = PB.COD_LINHA_PRODUTO " & vbCrLf &
                " WHERE " & vbCrLf &
                " PE.STATUS_PRODUTO = 'A' AND " & vbCrLf &
                " PE.COD_LOJA = '" & sLoja & "' " & vbCrLf &
                " GROUP BY ISNULL(PB.COD_LINHA_PRODUTO,''), ISNULL(LP.DSC_LINHA_PRODUTO,'INDETERMINADA') " & vbCrLf &
                " ORDER BY ISNULL(LP.DSC_LINHA_PRODUTO,'INDETERMINADA') " & vbCrLf

    End Function

    ''' <summary>
    ''' Returns sales per store and product across every store, since there is no store filter,
    ''' between sDtaInicial and sDtaFinal, both inclusive. VLR_BRUTO is quantity times unit price
    ''' before discount, e.g. 3 × 10.00 = 30.00, and it is listed next to the net value and the
    ''' total discount.
    ''' </summary>
    Public Shared Function ProdutosVda(ByVal sDtaInicial As String, ByVal sDtaFinal As String,
                                       ByVal bKit As Boolean) As String

        ' Items with status 'C' or 'D' are excluded. ISNULL(V.STS_DEVOLUCAO,'') = '' drops sales
        ' with any return status but keeps items whose sale row the outer join did not find,
        ' because their NULL becomes ''.
        ProdutosVda = " SELECT " & vbCrLf &
                      " I.COD_LOJA, " & vbCrLf &
                      " I.COD_PRODUTO, " & vbCrLf &
                      " I.DSC_PRODUTO, " & vbCrLf &
                      " SUM(I.QTD_PEDIDO * I.VLR_ITEM) AS VLR_BRUTO, " & vbCrLf &
                      " SUM(I.VLR_LIQUIDO) AS VLR_LIQUIDO, " & vbCrLf &
                      " SUM(I.VLR_DESC_TOTAL) AS VLR_DESC_TOTAL, " & vbCrLf &
                      " SUM(I.QTD_PEDIDO) AS QTD_PEDIDO " & vbCrLf &
                      " FROM TB_ITENS_MOVIMENTACAO I " & vbCrLf &
                      " LEFT OUTER JOIN TB_VENDAS V ON " & vbCrLf &
                      " V.NRO_VENDA = I.NRO_MOVIMENTACAO AND " & vbCrLf &
                      " V.DTA_HRA_VENDA = I.DTA_MOVIMENTACAO AND " & vbCrLf &
                      " V.COD_LOJA = I.COD_LOJA " & vbCrLf &
                      " WHERE " & vbCrLf &
                      " I.FLG_MOVIMENTACAO = 'V' AND " & vbCrLf &
                      " I.DTA_MOVIMENTACAO >= '" & sDtaInicial & "' AND " & vbCrLf &
                      " I.DTA_MOVIMENTACAO <= '" & sDtaFinal & "' AND " & vbCrLf &
                      " I.STS_ITEM_MOVIMENTACAO NOT IN ('C','D') AND " & vbCrLf &
                      " ISNULL(V.STS_DEVOLUCAO,'') = '' " & vbCrLf

        ' When bKit is False, only items with a positive IDE_SEQFIS remain, and NULL counts as 0.
        ' This test must be appended before the GROUP BY and ORDER BY that follow.
        If Not bKit Then
            ProdutosVda += " AND ISNULL(I.IDE_SEQFIS,0) > 0 " & vbCrLf
        End If

        ' GROUP BY includes DSC_PRODUTO, so the same product code stored with two descriptions
        ' gives two rows.
        ProdutosVda += " GROUP BY I.COD_LOJA, I.COD_PRODUTO, I.DSC_PRODUTO " & vbCrLf &
                       " ORDER BY I.DSC_PRODUTO " & vbCrLf

    End Function

    ''' <summary>
    ''' Builds one batch of six SELECTs for a store's cash and sales summary, so running it returns
    ''' six result sets in a fixed order. They are cash movements by description, net sales per
    ''' product line, count of normal sales per line, count of returned sales per line, items sold
    ''' per line and items returned per line. A reader of the batch gets them by position, so
    ''' inserting or reordering a statement shifts every later set. Each statement gets the same
    ''' date filter, and each statement except the first gets the same bKit filter.
    ''' </summary>
    Public Shared Function DadosCaixa(ByVal sCodLoja As String, ByVal sDataDe As String,
                                      ByVal sDataAte As String, ByVal bKit As Boolean) As String

        ' TIPO_MOVCAIXA 'S' marks an exit: its amount is negated and labelled SAÍDA, and every
        ' other type counts as an entry. A non-numeric register code is shown as 99999, but
        ' grouping still uses the raw code. An empty description falls back to the payment method
        ' name. A 'SANGRIA AUTOMATICA' row gets its movement number appended, so each such
        ' movement forms its own group.
        DadosCaixa = " SELECT " & vbCrLf &
                     " C.COD_LOJA, " & vbCrLf &
                     " E.DSC_LOJA, " & vbCrLf &
                     " C.TIPO_MOVCAIXA,  " & vbCrLf &
                     " (CASE WHEN C.TIPO_MOVCAIXA = 'S' THEN 'SAÍDA' ELSE 'ENTRADA' END) AS DSC_OPERACAO, " & vbCrLf &
                     " (CASE WHEN ISNUMERIC(C.COD_CAIXA) = 1 THEN C.COD_CAIXA ELSE 99999 END) AS COD_CAIXA,  " & vbCrLf &
                     " CASE " &
                     "WHEN ISNULL(C.DSC_MOVCAIXA, '') = '' " &
                     "THEN M.DSC_MEIO_PAGTO " &
                     "WHEN ISNULL(C.DSC_MOVCAIXA, '')= 'SANGRIA AUTOMATICA'  " &
                     "THEN C.DSC_MOVCAIXA + ' - ' + C.NRO_MOVCAIXA " &
                     "ELSE C.DSC_MOVCAIXA END  AS DSC_MOVCAIXA, " & vbCrLf &
                     " C.COD_MEIO_PAGAMENTO, " & vbCrLf &
                     " SUM(CASE WHEN C.TIPO_MOVCAIXA = 'S' THEN VLR_MOVCAIXA * -1 ELSE VLR_MOVCAIXA END) AS VLR_CAIXA " & vbCrLf &
                     " FROM TB_CAIXA C " & vbCrLf &
                     " LEFT OUTER JOIN TB_MEIOS_PAGTO M ON " & vbCrLf &
                     " M.COD_MEIO_PAGTO = C.COD_MEIO_PAGAMENTO " & vbCrLf &
                     " LEFT OUTER JOIN TB_EMPRESAS E ON " & vbCrLf &
                     " E.COD_LOJA = C.COD_LOJA " & vbCrLf &
                     " WHERE " & vbCrLf &
                     " C.COD_LOJA = '" & sCodLoja & "' " & vbCrLf
        ' Date rule: with only sDataDe set, it is compared with the timestamp's yyyymmdd text
        ' (style 112), so it must be eight digits in that form and selects that whole day. With
        ' sDataAte also set, sDataDe becomes an inclusive lower bound on the timestamp. sDataAte
        ' alone gives only an upper bound, and both empty means no date filter. The same three-way
        ' pattern is repeated for all six statements.
        If sDataDe <> String.Empty And sDataAte = String.Empty Then
            DadosCaixa += " AND CONVERT(VARCHAR,C.DTA_HRA_VENDA,112) = '" & sDataDe & "' " & vbCrLf
        Else
            If sDataDe <> String.Empty Then
                DadosCaixa += " AND C.DTA_HRA_VENDA >= '" & sDataDe & "' " & vbCrLf
            End If
        End If

        ' A date-only sDataAte is read as midnight, so movements later that day fall outside
        ' unless the caller includes a time.
        If sDataAte <> String.Empty Then
            DadosCaixa += " AND C.DTA_HRA_VENDA <= '" & sDataAte & "' " & vbCrLf
        End If

        ' GROUP BY repeats the description CASE because a SELECT alias cannot be used there.
        ' HAVING drops groups whose signed total is zero, such as a group whose amounts are all
        ' 0.00. No separator is needed before the next SELECT, since that keyword starts a new
        ' statement of the batch.
        DadosCaixa += " GROUP BY C.COD_LOJA, " & _
                                " E.DSC_LOJA, " & _
                                " C.TIPO_MOVCAIXA, " & _
                                " C.COD_CAIXA, " & _
                                " C.COD_MEIO_PAGAMENTO, " & _
        " CASE WHEN ISNULL(C.DSC_MOVCAIXA, '') = '' " & _
            "THEN M.DSC_MEIO_PAGTO " & _
            "WHEN ISNULL(C.DSC_MOVCAIXA, '')= 'SANGRIA AUTOMATICA'  " & _
            "THEN C.DSC_MOVCAIXA + ' - ' + C.NRO_MOVCAIXA " & _
            "ELSE C.DSC_MOVCAIXA END " & vbCrLf & _
        " HAVING  SUM(CASE WHEN C.TIPO_MOVCAIXA = 'S' THEN VLR_MOVCAIXA * -1 ELSE VLR_MOVCAIXA END) <> 0 " & vbCrLf & _
        " ORDER  BY  CASE WHEN ISNULL(C.DSC_MOVCAIXA, '') = '' " & _
                "THEN M.DSC_MEIO_PAGTO " & _
                "WHEN ISNULL(C.DSC_MOVCAIXA, '')= 'SANGRIA AUTOMATICA'  " & _
                "THEN C.DSC_MOVCAIXA + ' - ' + C.NRO_MOVCAIXA " & _
                "ELSE C.DSC_MOVCAIXA " & _
                "END " & vbCrLf

        ' Net value and quantity per line: items of sales with status 'D' or return status 'D'
        ' count as negative. Selling 5 units for 50.00 and taking 2 back for 20.00 gives 3 and
        ' 30.00. Canceled items and canceled sales are excluded; V.STS_VENDA <> 'C' also drops
        ' items with no sale row, because NULL <> 'C' is not true. The last four columns are
        ' constant zeros in this query.
        DadosCaixa = DadosCaixa & " SELECT " & vbCrLf &
                                " IM.COD_LOJA, " & vbCrLf &
                                " E.DSC_LOJA, " & vbCrLf &
                                " ISNULL(PB.COD_LINHA_PRODUTO,'') AS COD_LINHA_PRODUTO , " & vbCrLf &
                                " ISNULL(L.DSC_LINHA_PRODUTO,'INDETERMINADA') AS DSC_LINHA_PRODUTO, " & vbCrLf &
                                " SUM(CASE WHEN V.STS_VENDA = 'D' OR ISNULL(V.STS_DEVOLUCAO,'') = 'D' THEN  (IM.VLR_LIQUIDO * -1) ELSE IM.VLR_LIQUIDO END ) AS VLR_LIQUIDO, " & vbCrLf &
                                " SUM(CASE WHEN V.STS_VENDA = 'D' OR ISNULL(V.STS_DEVOLUCAO,'') = 'D' THEN (IM.QTD_PEDIDO * -1) ELSE IM.QTD_PEDIDO END ) AS QTD_PEDIDO, " & vbCrLf &
                                " 0 AS QTD_VENDA, " & vbCrLf &
                                " 0.000 AS QTD_MEDIA_VENDA, " & vbCrLf &
                                " 0.000 AS QTD_MEDIA_ITENS, " & vbCrLf &
                                " 0.000 AS QTD_ITENS_VENDA " & vbCrLf &
                                " FROM TB_ITENS_MOVIMENTACAO IM  " & vbCrLf &
                                " LEFT OUTER JOIN TB_PRODUTO_BASICO PB ON " & vbCrLf &
                                " PB.COD_PRODUTO = IM.COD_PRODUTO " & vbCrLf &
                                " LEFT OUTER JOIN TB_LINHA_PRODUTO L ON " & vbCrLf &
                                " L.COD_LINHA_PRODUTO = PB.COD_LINHA_PRODUTO " & vbCrLf &
                                " LEFT OUTER JOIN TB_EMPRESAS E ON " & vbCrLf &
                                " E.COD_LOJA = IM.COD_LOJA " & vbCrLf &
                                " LEFT OUTER JOIN TB_VENDAS V ON " & vbCrLf &
                                " V.COD_LOJA = IM.COD_LOJA AND " & vbCrLf &
                                " V.DTA_HRA_VENDA = IM.DTA_MOVIMENTACAO And " & vbCrLf &
                                " V.NRO_VENDA = IM.NRO_MOVIMENTACAO " & vbCrLf &
                                " WHERE " & vbCrLf &
                                " IM.FLG_MOVIMENTACAO = 'V'AND " & vbCrLf &
                                " IM.COD_LOJA = '" & sCodLoja & "' AND " & vbCrLf &
                                " IM.STS_ITEM_MOVIMENTACAO <> 'C' AND " & vbCrLf &
                                " V.STS_VENDA <> 'C' " & vbCrLf

        If sDataDe <> String.Empty And sDataAte = String.Empty Then
            DadosCaixa = DadosCaixa & " AND CONVERT(VARCHAR,IM.DTA_MOVIMENTACAO,112) = '" & sDataDe & "' " & vbCrLf
        Else
            If sDataDe <> String.Empty Then
                DadosCaixa = DadosCaixa & " AND IM.DTA_MOVIMENTACAO >= '" & sDataDe & "' " & vbCrLf
            End If
        End If

        If sDataAte <> String.Empty Then
            DadosCaixa = DadosCaixa & " AND IM.DTA_MOVIMENTACAO <= '" & sDataAte & "' " & vbCrLf
        End If

        ' The bKit test applies here and in each of the four statements below, always appended
        ' after the date filter and before GROUP BY.
        If Not bKit Then
            DadosCaixa = DadosCaixa & " AND ISNULL(IM.IDE_SEQFIS,0) > 0 " & vbCrLf
        End If

        DadosCaixa = DadosCaixa & " GROUP BY IM.COD_LOJA, " & _
            " E.DSC_LOJA, " & _
            " ISNULL(PB.COD_LINHA_PRODUTO,'') , " & _
            " ISNULL(L.DSC_LINHA_PRODUTO,'INDETERMINADA') " & vbCrLf & _
                                " ORDER BY ISNULL(L.DSC_LINHA_PRODUTO,'INDETERMINADA') " & vbCrLf

        ' Counts distinct sales per line. Each sale is keyed by its number, '|' and its timestamp
        ' in style 121, so number 15 at two timestamps counts as two sales while several items of
        ' one sale count once. A sale with items in two lines counts once in each line. Sales with
        ' status 'C' or 'D', or return status 'D', are excluded.
        DadosCaixa = DadosCaixa & " SELECT " & vbCrLf &
                                  " ISNULL(P.COD_LINHA_PRODUTO,'') AS COD_LINHA_PRODUTO, " & vbCrLf &
                                  " COUNT(DISTINCT CAST(V.NRO_VENDA AS VARCHAR(50)) + '|' + CONVERT(VARCHAR(30), V.DTA_HRA_VENDA, 121)) AS QTD_VENDA " & vbCrLf &
                                  " FROM TB_VENDAS V " & vbCrLf &
                                  " LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO I ON " & vbCrLf &
                                  " I.NRO_MOVIMENTACAO = V.NRO_VENDA AND " & vbCrLf &
                                  " I.DTA_MOVIMENTACAO = V.DTA_HRA_VENDA AND " & vbCrLf &
                                  " I.COD_LOJA = V.COD_LOJA " & vbCrLf &
                                  " LEFT OUTER JOIN TB_PRODUTO_BASICO P ON " & vbCrLf &
                                  " I.COD_PRODUTO = P.COD_PRODUTO  " & vbCrLf &
                                  " WHERE " & vbCrLf &
                                  " V.COD_LOJA = '" & sCodLoja & "' AND " & vbCrLf &
                                  " V.STS_VENDA NOT IN ('C','D') AND " & vbCrLf &
                                  " ISNULL(V.STS_DEVOLUCAO,'') <> 'D' " & vbCrLf

        If sDataDe <> String.Empty And sDataAte = String.Empty Then
            DadosCaixa = DadosCaixa & " AND CONVERT(VARCHAR,V.DTA_HRA_VENDA,112) = '" & sDataDe & "' " & vbCrLf
        Else
            If sDataDe <> String.Empty Then
                DadosCaixa = DadosCaixa & " AND V.DTA_HRA_VENDA >= '" & sDataDe & "' " & vbCrLf
            End If
        End If

        If sDataAte <> String.Empty Then
            DadosCaixa = DadosCaixa & " AND V.DTA_HRA_VENDA <= '" & sDataAte & "' " & vbCrLf
        End If

        If Not bKit Then
            DadosCaixa = DadosCaixa & " AND ISNULL(I.IDE_SEQFIS,0) > 0 " & vbCrLf
        End If

        DadosCaixa = DadosCaixa & " GROUP BY I.COD_LOJA, " & _
                                 " ISNULL(P.COD_LINHA_PRODUTO,'') " & vbCrLf & _
                                  " ORDER BY ISNULL(P.COD_LINHA_PRODUTO,'') " & vbCrLf

        ' Counterpart of the previous count, limited to returned sales: status 'D' or return
        ' status 'D'. The same key, grouping and filters apply, so the two counts split the same
        ' sales.
        DadosCaixa = DadosCaixa & " SELECT " & vbCrLf &
                                  " ISNULL(P.COD_LINHA_PRODUTO,'') AS COD_LINHA_PRODUTO, " & vbCrLf &
                                  " COUNT(DISTINCT CAST(V.NRO_VENDA AS VARCHAR(50)) + '|' + CONVERT(VARCHAR(30), V.DTA_HRA_VENDA, 121)) AS QTD_VENDA " & vbCrLf &
                                  " FROM TB_VENDAS V " & vbCrLf &
                                  " LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO I ON " & vbCrLf &
                                  " I.NRO_MOVIMENTACAO = V.NRO_VENDA AND " & vbCrLf &
                                  " I.DTA_MOVIMENTACAO = V.DTA_HRA_VENDA AND " & vbCrLf &
                                  " I.COD_LOJA = V.COD_LOJA " & vbCrLf &
                                  " LEFT OUTER JOIN TB_PRODUTO_BASICO P ON " & vbCrLf &
                                  " I.COD_PRODUTO = P.COD_PRODUTO  " & vbCrLf &
                                  " WHERE " & vbCrLf &
                                  " V.COD_LOJA = '" & sCodLoja & "' AND " & vbCrLf &
                                  " (V.STS_VENDA = 'D' OR ISNULL(V.STS_DEVOLUCAO,'') = 'D') " & vbCrLf

        If sDataDe <> String.Empty And sDataAte = String.Empty Then
            DadosCaixa = DadosCaixa & " AND CONVERT(VARCHAR,V.DTA_HRA_VENDA,112) = '" & sDataDe & "' " & vbCrLf
        Else
            If sDataDe <> String.Empty Then
                DadosCaixa = DadosCaixa & " AND V.DTA_HRA_VENDA >= '" & sDataDe & "' " & vbCrLf
            End If
        End If

        If sDataAte <> String.Empty Then
            DadosCaixa = DadosCaixa & " AND V.DTA_HRA_VENDA <= '" & sDataAte & "' " & vbCrLf
        End If

        If Not bKit Then
            DadosCaixa = DadosCaixa & " AND ISNULL(I.IDE_SEQFIS,0) > 0 " & vbCrLf
        End If

        DadosCaixa = DadosCaixa & " GROUP BY I.COD_LOJA, " & _
                                 " ISNULL(P.COD_LINHA_PRODUTO,'') " & vbCrLf & _
                                  " ORDER BY ISNULL(P.COD_LINHA_PRODUTO,'') " & vbCrLf

        ' Sums item quantities per line for sales that are neither canceled nor returned. NOT IN
        ' against a NULL status is unknown, so items without a sale row are dropped. Unlike the
        ' second statement, there is no item status test, so items marked 'C' within valid sales
        ' still count.
        DadosCaixa = DadosCaixa & " SELECT " & vbCrLf &
                                  " ISNULL(P.COD_LINHA_PRODUTO,'') AS COD_LINHA_PRODUTO, " & vbCrLf &
                                  " SUM(QTD_PEDIDO) AS QTD_ITENS " & vbCrLf &
                                  " FROM TB_ITENS_MOVIMENTACAO I " & vbCrLf &
                                  " LEFT OUTER JOIN TB_PRODUTO_BASICO P ON " & vbCrLf &
                                  " I.COD_PRODUTO = P.COD_PRODUTO  " & vbCrLf &
                                  " LEFT OUTER JOIN TB_VENDAS V ON " & vbCrLf &
                                  " V.COD_LOJA = I.COD_LOJA AND " & vbCrLf &
                                  " V.DTA_HRA_VENDA = I.DTA_MOVIMENTACAO And " & vbCrLf &
                                  " V.NRO_VENDA = I.NRO_MOVIMENTACAO " & vbCrLf &
                                  " WHERE " & vbCrLf &
                                  " I.COD_LOJA = '" & sCodLoja & "' AND " & vbCrLf &
                                  " I.FLG_MOVIMENTACAO = 'V' AND " & vbCrLf &
                                  " V.STS_VENDA NOT IN ('C','D') AND " & vbCrLf &
                                  " ISNULL(V.STS_DEVOLUCAO,'') <> 'D' " & vbCrLf

        If sDataDe <> String.Empty And sDataAte = String.Empty Then
            DadosCaixa = DadosCaixa & " AND CONVERT(VARCHAR,I.DTA_MOVIMENTACAO,112) = '" & sDataDe & "' " & vbCrLf
        Else
            If sDataDe <> String.Empty Then
                DadosCaixa = DadosCaixa & " AND I.DTA_MOVIMENTACAO >= '" & sDataDe & "' " & vbCrLf
            End If
        End If

        If sDataAte <> String.Empty Then
            DadosCaixa = DadosCaixa & " AND I.DTA_MOVIMENTACAO <= '" & sDataAte & "' " & vbCrLf
        End If

        If Not bKit Then
            DadosCaixa = DadosCaixa & " AND ISNULL(I.IDE_SEQFIS,0) > 0 " & vbCrLf
        End If

        DadosCaixa = DadosCaixa & " GROUP BY I.COD_LOJA, " & _
                                 " ISNULL(P.COD_LINHA_PRODUTO,'') " & vbCrLf & _
                                  " ORDER BY ISNULL(P.COD_LINHA_PRODUTO,'') " & vbCrLf

        ' Returned counterpart of the previous sum: quantities of items whose sale has status 'D'
        ' or return status 'D'. They appear as positive figures here, while the second statement
        ' subtracts them.
        DadosCaixa = DadosCaixa & " SELECT " & vbCrLf &
                                  " ISNULL(P.COD_LINHA_PRODUTO,'') AS COD_LINHA_PRODUTO, " & vbCrLf &
                                  " SUM(QTD_PEDIDO) AS QTD_ITENS " & vbCrLf &
                                  " FROM TB_ITENS_MOVIMENTACAO I " & vbCrLf &
                                  " LEFT OUTER JOIN TB_PRODUTO_BASICO P ON " & vbCrLf &
                                  " I.COD_PRODUTO = P.COD_PRODUTO  " & vbCrLf &
                                  " LEFT OUTER JOIN TB_VENDAS V ON " & vbCrLf &
                                  " V.COD_LOJA = I.COD_LOJA AND " & vbCrLf &
                                  " V.DTA_HRA_VENDA = I.DTA_MOVIMENTACAO And " & vbCrLf &
                                  " V.NRO_VENDA = I.NRO_MOVIMENTACAO " & vbCrLf &
                                  " WHERE " & vbCrLf &
                                  " I.COD_LOJA = '" & sCodLoja & "' AND " & vbCrLf &
                                  " I.FLG_MOVIMENTACAO = 'V' AND " & vbCrLf &
                                  " ( V.STS_VENDA = 'D' OR ISNULL(V.STS_DEVOLUCAO,'') = 'D') " & vbCrLf

        If sDataDe <> String.Empty And sDataAte = String.Empty Then
            DadosCaixa = DadosCaixa & " AND CONVERT(VARCHAR,I.DTA_MOVIMENTACAO,112) = '" & sDataDe & "' " & vbCrLf
        Else
            If sDataDe <> String.Empty Then
                DadosCaixa = DadosCaixa & " AND I.DTA_MOVIMENTACAO >= '" & sDataDe & "' " & vbCrLf
            End If
        End If

        If sDataAte <> String.Empty Then
            DadosCaixa = DadosCaixa & " AND I.DTA_MOVIMENTACAO <= '" & sDataAte & "' " & vbCrLf
        End If

        If Not bKit Then
            DadosCaixa = DadosCaixa & " AND ISNULL(I.IDE_SEQFIS,0) > 0 " & vbCrLf
        End If

        DadosCaixa = DadosCaixa & " GROUP BY I.COD_LOJA, " & _
                                 " ISNULL(P.COD_LINHA_PRODUTO,'') " & vbCrLf & _
                                 " ORDER BY ISNULL(P.COD_LINHA_PRODUTO,'') " & vbCrLf

    End Function

    ''' <summary>
    ''' For every sequence row of the store, copies the current NRO_SEQUENCIAL into
    ''' NRO_SEQUENCIAL_BACKUP and stamps the change date.
    ''' </summary>
    Public Shared Function UpdateBkpNroOrcamento(ByVal sCodLoja As String)

        Try
            ' The correlated subquery looks up the row with the same store, terminal and sequence
            ' type, so each row gets its own current value as long as those three identify one
            ' row. If two rows share them, the subquery returns more than one value and SQL Server
            ' raises an error for the whole UPDATE.
            UpdateBkpNroOrcamento = " UPDATE TB_NUMERO_SEQ  SET " & vbCrLf &
                                    " NRO_SEQUENCIAL_BACKUP=(SELECT S.NRO_SEQUENCIAL " & vbCrLf &
                                    "                            FROM TB_NUMERO_SEQ S" & vbCrLf &
                                    "                             WHERE S.COD_LOJA = TB_NUMERO_SEQ.COD_LOJA " & vbCrLf &
                                    "                             AND S.COD_TERMINAL=TB_NUMERO_SEQ.COD_TERMINAL " & vbCrLf &
                                    "                             AND S.COD_TIPO_SEQUENCIAL =TB_NUMERO_SEQ.COD_TIPO_SEQUENCIAL), " & vbCrLf &
                                    " DTA_ULT_ALTERACAO = GETDATE()" & vbCrLf &
                                    " WHERE " & vbCrLf &
                                    " TB_NUMERO_SEQ.COD_LOJA='" & sCodLoja & "'" & vbCrLf
        Catch ex As Exception
            UpdateBkpNroOrcamento = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Opens a new register row for the given user with status 'I', no closing date, every amount 0
    ''' and fixed payment and permission flags. Called with user 'LOJA', it creates the row that
    ''' VerificaCaixaLoja and UpdateCaixaLoja look for. The PIX counters that ZeraCaixa resets are
    ''' not listed, so they take whatever default the table defines.
    ''' </summary>
    Public Shared Function InsertCaixa(ByVal sCodLoja As String, ByVal sCodUsuario As String) As String

        Try
            ' The terminal is whatever TOP 1 returns for the store; without ORDER BY the server
            ' picks which one, and with no terminals @CODTERMINAL stays NULL. Columns and values
            ' are laid out two per line, and each value line matches the column line in the same
            ' position. For example, DTA_FECHAMENTO gets NULL, FLG_DINHEIRO and FLG_CHEQUE get
            ' 'S', and after PER_DESCONTO_MAXIMO 0 and STS_CAIXA 'I' come 38 zeros for VLR_SALDO
            ' through VLR_OUTROS_DEVOLUCAO. A new column needs its value at the same position.
            InsertCaixa = " DECLARE @CODTERMINAL VARCHAR(2) " & vbCrLf &
                          " SELECT @CODTERMINAL = (SELECT TOP 1 COD_TERMINAL FROM TB_TERMINAL WHERE COD_LOJA='" & sCodLoja & "') " & vbCrLf &
                          " INSERT INTO TB_DADOS_CAIXA (" & vbCrLf &
                          " COD_LOJA, " & " COD_USUARIO_SISTEMA, " & vbCrLf &
                          " COD_TERMINAL, " & " DTA_ABERTURA, " & vbCrLf &
                          " DTA_FECHAMENTO, " & " FLG_DESCONTO, " & vbCrLf &
                          " FLG_DINHEIRO, " & " FLG_CHEQUE, " & vbCrLf &
                          " FLG_CHEQUE_ON, " & " FLG_CARTAO, " & vbCrLf &
                          " FLG_CARTAO_ON, " & " FLG_CONTA_CORRENTE, " & vbCrLf &
                          " FLG_OUTROS, " & " FLG_ALTERA_VENDEDOR, " & vbCrLf &
                          " PER_DESCONTO_MAXIMO, " & " STS_CAIXA, " & vbCrLf &
                          " VLR_SALDO, " & " VLR_LIMITE_SANGRIA, " & vbCrLf &
                          " VLR_DINHEIRO_VENDAS, " & " VLR_DINHEIRO_ENTRADA, " & vbCrLf &
                          " VLR_DINHEIRO_SAIDA, " & " VLR_DINHEIRO_DEVOLUCAO, " & vbCrLf &
                          " VLR_CHEQUE_VENDAS, VLR_CHEQUE_ENTRADA, " & vbCrLf &
                          " VLR_CHEQUE_SAIDA, " & " VLR_CHEQUE_DEVOLUCAO, " & vbCrLf &
                          " VLR_CHEQUEON_VENDAS, " & " VLR_CHEQUEON_ENTRADA, " & vbCrLf &
                          " VLR_CHEQUEON_SAIDA, " & " VLR_CHEQUEON_DEVOLUCAO, " & vbCrLf &
                          " VLR_CARTAO_VENDAS, " & " VLR_CARTAO_ENTRADA, " & vbCrLf &
                          " VLR_CARTAO_SAIDA, " & " VLR_CARTAO_DEVOLUCAO, " & vbCrLf &
                          " VLR_CARTAOON_VENDAS, " & " VLR_CARTAOON_ENTRADA, " & vbCrLf &
                          " VLR_CARTAOON_SAIDA, " & " VLR_CARTAOON_DEVOLUCAO, " & vbCrLf &
                          " VLR_CONVENIO_VENDAS, " & " VLR_CONVENIO_ENTRADA, " & vbCrLf &
                          " VLR_CONVENIO_SAIDA, " & " VLR_CONVENIO_DEVOLUCAO, " & vbCrLf &
                          " VLR_CORRENTE_VENDAS, " & " VLR_CORRENTE_ENTRADA, " & vbCrLf &
                          " VLR_CORRENTE_SAIDA, " & " VLR_CORRENTE_DEVOLUCAO, " & vbCrLf &
                          " VLR_CLIENTE_VENDAS, " & " VLR_CLIENTE_ENTRADA, " & vbCrLf &
                          " VLR_CLIENTE_SAIDA, " & " VLR_CLIENTE_DEVOLUCAO, " & vbCrLf &
                          " VLR_OUTROS_VENDAS, " & " VLR_OUTROS_ENTRADA, " & vbCrLf &
                          " VLR_OUTROS_SAIDA, " & " VLR_OUTROS_DEVOLUCAO, " & vbCrLf &
                          " DTA_ULT_ALTERACAO, " & " FLG_DIGITA_QUANTIDADE " & vbCrLf &
                          " ) VALUES ( " & vbCrLf &
                          " '" & sCodLoja & "', " & " '" & sCodUsuario & "', " & vbCrLf &
                          " @CODTERMINAL, " & " GETDATE(), " & vbCrLf &
                          " NULL, " & " 'N', " & vbCrLf &
                          " 'S', " & " 'S', " & vbCrLf &
                          " 'N', " & " 'S', " & vbCrLf &
                          " 'N', " & " 'S', " & vbCrLf &
                          " 'S', " & " 'N', " & vbCrLf &
                          " 0, " & " 'I', " & vbCrLf &
                          " 0, " & " 0, " & vbCrLf &
                          " 0, " & " 0, " & vbCrLf &
                          " 0, " & " 0, " & vbCrLf &
                          " 0, " & " 0, " & vbCrLf &
                          " 0, " & " 0, " & vbCrLf &
                          " 0, " & " 0, " & vbCrLf &
                          " 0, " & " 0, " & vbCrLf &
                          " 0, " & " 0, " & vbCrLf &
                          " 0, " & " 0, " & vbCrLf &
                          " 0, " & " 0, " & vbCrLf &
                          " 0, " & " 0, " & vbCrLf &
                          " 0, " & " 0, " & vbCrLf &
                          " 0, " & " 0, " & vbCrLf &
                          " 0, " & " 0, " & vbCrLf &
                          " 0, " & " 0, " & vbCrLf &
                          " 0, " & " 0, " & vbCrLf &
                          " 0, " & " 0, " & vbCrLf &
                          " 0, " & " 0, " & vbCrLf &
                          " 0, " & " 0, " & vbCrLf &
                          " GETDATE(), " & " 'N') " & vbCrLf
        Catch ex As Exception
            InsertCaixa = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Returns one row per calendar day, as yyyymmdd text, on which the store had at least one sale
    ''' between the bounds, so the row count is the number of days with sales. No status is checked,
    ''' so a day with only canceled or returned sales still counts.
    ''' </summary>
    Public Shared Function DiasTrabalhados(ByVal sLoja As String, ByVal sDtInicial As String, ByVal sDtFinal As String) As String

        Try
            ' Grouping by the style-112 text turns many sales of one day into one row. A date-only
            ' sDtFinal is read as midnight, so sales later that day fall outside unless the caller
            ' includes a time.
            DiasTrabalhados = " SELECT " & vbCrLf &
                              " CONVERT(VARCHAR, DTA_HRA_VENDA,112) AS DATA   " & vbCrLf &
                              " FROM TB_VENDAS  " & vbCrLf &
                              " WHERE  DTA_HRA_VENDA >= '" & sDtInicial & "' AND " & vbCrLf &
                              " DTA_HRA_VENDA <= '" & sDtFinal & "' AND " & vbCrLf &
                              " COD_LOJA='" & sLoja & "'" & vbCrLf &
                              " GROUP BY COD_LOJA, CONVERT(VARCHAR, DTA_HRA_VENDA,112)" & vbCrLf

        Catch ex As Exception
            DiasTrabalhados = String.Empty
        End Try
    End Function

    Public Shared Function SelectFechamentoDiarioAutorizado() As String

        ' XLOCK with ROWLOCK takes an exclusive lock on the store's row at the check, and the lock
        ' is held until commit. Two concurrent claims therefore cannot both see the flag empty.
        ' The UPDATE repeats the empty test as well.
        SelectFechamentoDiarioAutorizado = " begin transaction " & vbCrLf &
                                            " " & vbCrLf &
                                            " if exists(" & vbCrLf &
                                            "       select top 1 " & vbCrLf &
                                            "             flg_fechamento " & vbCrLf &
                                            "          from " & vbCrLf &
                                            "             tb_empresas with (XLOCK, ROWLOCK) " & vbCrLf &
                                            "          where " & vbCrLf &
                                            "             cod_loja = @codloja " & vbCrLf &
                                            "             and isnull(flg_fechamento, '') = '') " & vbCrLf &
                                            " begin " & vbCrLf &
                                            "    update " & vbCrLf &
                                            "          tb_empresas " & vbCrLf &
                                            "       set " & vbCrLf &
                                            "          flg_fechamento = @flgfechamento " & vbCrLf &
                                            "       where " & vbCrLf &
                                            "          cod_loja = @codloja " & vbCrLf &
                                            "          and isnull(flg_fechamento, '') = '' " & vbCrLf &
                                            "    select @flgfechamento as flg_fechamento " & vbCrLf &
                                            " " & vbCrLf &
                                            " end " & vbCrLf &
                                            " else " & vbCrLf &
                                            " begin " & vbCrLf &
                                            "    select isnull(flg_fechamento, '') as flg_fechamento " & vbCrLf &
                                            "       from " & vbCrLf &
                                            "          tb_empresas " & vbCrLf &
                                            "       where " & vbCrLf &
                                            "          cod_loja = @codloja " & vbCrLf &
                                            " " & vbCrLf &
                                            " end " & vbCrLf &
                                            " " & vbCrLf &
                                            " commit transaction " & vbCrLf &
                                            "  " & vbCrLf

    End Function

    Public Shared Function UpdateFechamentoDiarioLiberado() As String

        UpdateFechamentoDiarioLiberado = " update " & vbCrLf &
                                         "       tb_empresas " & vbCrLf &
                                         "    set " & vbCrLf &
                                         "       flg_fechamento = @flgfechamento " & vbCrLf &
                                         "    where " & vbCrLf &
                                         "       cod_loja = @codloja " & vbCrLf &
                                         " " & vbCrLf

    End Function

    Public Shared Function UpdateFaturamento(ByVal sCodLoja As String, ByVal sFatat As String)

        Try
            ' Moves the current billing date into DTA_FATURAMENTO_ANTERIOR and writes sFatat as
            ' the new one. SQL Server evaluates every right-hand side with the pre-update values,
            ' so the old date is what gets saved whatever the order of assignments. Running it
            ' twice with the same sFatat leaves both columns equal to sFatat.
            UpdateFaturamento = " UPDATE TB_EMPRESAS SET" & vbCrLf &
                                " DTA_FATURAMENTO_ANTERIOR = DTA_FATURAMENTO," & vbCrLf &
                                " DTA_FATURAMENTO ='" & sFatat & "'," & vbCrLf &
                                " DTA_ULT_ALTERACAO = GETDATE()" & vbCrLf &
                                " WHERE  COD_LOJA='" & sCodLoja & "'" & vbCrLf
        Catch ex As Exception
            UpdateFaturamento = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Counts the store's sales whose day, as yyyymmdd text, equals sDtFatat. sDtFatat must be
    ''' eight digits in that form; any other format matches nothing and returns 0. Every status
    ''' counts, canceled and returned sales included.
    ''' </summary>
    Public Shared Function SelectVda(ByVal sCodLoja As String, ByVal sDtFatat As String) As String

        SelectVda = " SELECT " & vbCrLf &
                    " count(*) AS QTD_VENDA " & vbCrLf &
                    " FROM TB_VENDAS " & vbCrLf &
                    " WHERE " & vbCrLf &
                    " COD_LOJA = '" & sCodLoja & "' AND " & vbCrLf &
                    " CONVERT(VARCHAR,DTA_HRA_VENDA,112) = '" & sDtFatat & "' " & vbCrLf

    End Function

    ''' <summary>
    ''' Builds three INSERTs for a closed inventory numbered sNroInv, dated sDtaInv. They write a
    ''' header with status and type 'F' and zero values, one TB_INVENTARIO_PRODUTO row per product
    ''' that has a stock row in the store, and one movement flagged 'I' per such product.
    ''' NroInventario returns the store's largest number plus one, which suits sNroInv. The later
    ''' inserts read TB_PRODUTO_ESTOQUE at run time, so stock changes made between building and
    ''' running this text are included.
    ''' </summary>
    Public Shared Function InvMensal(ByVal sNroInv As String, ByVal sDtaInv As String, ByVal sCodLoja As String) As String

        Try
            InvMensal = " INSERT INTO TB_INVENTARIO( " & vbCrLf &
                        "  NRO_INVENTARIO, " & vbCrLf &
                        "  STATUS_INVENTARIO, " & vbCrLf &
                        "  TIP_INVENTARIO, " & vbCrLf &
                        "  DTA_MOVIMENTACAO, " & vbCrLf &
                        "  COD_USUARIO, " & vbCrLf &
                        "  VLR_ESTOQUE, " & vbCrLf &
                        "  VLR_INFORMADO, " & vbCrLf &
                        "  COD_LOJA, " & vbCrLf &
                        "  DTA_ULT_ALTERACAO) " & vbCrLf &
                        "  VALUES ( " & vbCrLf &
                        "  '" & sNroInv & "' , " & vbCrLf &
                        "  'F', " & vbCrLf &
                        "  'F', " & vbCrLf &
                        "  '" & sDtaInv & "', " & vbCrLf &
                        "  'VALNEVIK', " & vbCrLf &
                        "  0, " & vbCrLf &
                        "  0, " & vbCrLf &
                        "  '" & sCodLoja & "', " & vbCrLf &
                        "  GETDATE()) " & vbCrLf

            ' The WHERE on E.COD_LOJA makes the outer join act as an inner one, so only products
            ' with a stock row for the store are recorded. Each row holds current stock and
            ' minimum stock, informed quantity 0, NRO_SEQ 0, status 'A' and page 1.
            InvMensal = InvMensal & " INSERT INTO TB_INVENTARIO_PRODUTO( " & vbCrLf &
                                    "  NRO_INVENTARIO, " & vbCrLf &
                                    "  COD_LOJA, " & vbCrLf &
                                    "  COD_PRODUTO, " & vbCrLf &
                                    "  DSC_PRODUTO, " & vbCrLf &
                                    "  QTD_ESTOQUE, " & vbCrLf &
                                    "  QTD_INFORMADO, " & vbCrLf &
                                    "  NRO_SEQ, " & vbCrLf &
                                    "  STATUS_INVENTARIO_PRODUTO, " & vbCrLf &
                                    "  QTA_ESTOQUE_MINIMO, " & vbCrLf &
                                    "  NRO_PAGINA, " & vbCrLf &
                                    "  DTA_ULT_ALTERACAO) " & vbCrLf &
                                    "  ((SELECT  " & vbCrLf &
                                    "  '" & sNroInv & "', " & vbCrLf &
                                    "  E.COD_LOJA, " & vbCrLf &
                                    "  B.COD_PRODUTO, " & vbCrLf &
                                    "  B.DSC_PRODUTO, " & vbCrLf &
                                    "  E.QTA_ESTOQUE, " & vbCrLf &
                                    "  0, " & vbCrLf &
                                    "  0, " & vbCrLf &
                                    "  'A', " & vbCrLf &
                                    "  E.QTA_ESTOQUE_MINIMO, " & vbCrLf &
                                    "  1, " & vbCrLf &
                                    "  GETDATE() " & vbCrLf &
                                    "  FROM TB_PRODUTO_BASICO B  " & vbCrLf &
                                    "  LEFT OUTER JOIN TB_PRODUTO_ESTOQUE E ON " & vbCrLf &
                                    "  E.COD_PRODUTO = B.COD_PRODUTO " & vbCrLf &
                                    "  WHERE  " & vbCrLf &
                                    "  E.COD_LOJA = '" & sCodLoja & "' " & vbCrLf &
                                    "  )) " & vbCrLf

            ' The movement rows copy stock into both QTD_ESTOQUE and QTD_ESTOQUE_ANTERIOR, and
            ' NULL stock, prices and costs become 0. QTD_PEDIDO is 0 and the flag is 'I', so sales
            ' sums here that filter on 'V' skip these rows. FLG_PRIMEIRO is 'S' for every row only
            ' when the store had no movements dated sDtaInv before this statement ran. sDtaInv
            ' gets " 00:00:00" and " 23:59:59" appended, so it must be a date without a time part.
            InvMensal = InvMensal & " INSERT INTO TB_ITENS_MOVIMENTACAO (  " & vbCrLf &
                                    "  NRO_MOVIMENTACAO,  " & vbCrLf &
                                    "  COD_LOJA, " & vbCrLf &
                                    "  COD_PRODUTO, " & vbCrLf &
                                    "  FLG_MOVIMENTACAO, " & vbCrLf &
                                    "  DTA_MOVIMENTACAO, " & vbCrLf &
                                    "  IDE_SEQFIS, " & vbCrLf &
                                    "  DSC_PRODUTO, " & vbCrLf &
                                    "  PER_DESC_1, " & vbCrLf &
                                    "  PER_DESC_2, " & vbCrLf &
                                    "  PER_DESC_3, " & vbCrLf &
                                    "  VLR_DESC_1, " & vbCrLf &
                                    "  VLR_DESC_2, " & vbCrLf &
                                    "  VLR_DESC_3, " & vbCrLf &
                                    "  VLR_DESC_CAIXA, " & vbCrLf &
                                    "  VLR_DESC_TOTAL, " & vbCrLf &
                                    "  COD_VENDEDOR, " & vbCrLf &
                                    "  VLR_ITEM, " & vbCrLf &
                                    "  VLR_LIQUIDO, " & vbCrLf &
                                    "  QTD_ESTOQUE, " & vbCrLf &
                                    "  QTD_ESTOQUE_ANTERIOR, " & vbCrLf &
                                    "  STS_ITEM_MOVIMENTACAO, " & vbCrLf &
                                    "  DIA_DURACAO, " & vbCrLf &
                                    "  VLR_PMU, " & vbCrLf &
                                    "  VLR_COMPRA,  " & vbCrLf &
                                    "  QTD_EMBALAGEM,  " & vbCrLf &
                                    "  DSC_CLASSIFICACAO,  " & vbCrLf &
                                    "  NRO_CFOP,  " & vbCrLf &
                                    "  VLR_IPI,  " & vbCrLf &
                                    "  COD_TRIBUTACAO, " & vbCrLf &
                                    "  COD_UNIDADE, " & vbCrLf &
                                    "  COD_SITUACAO, " & vbCrLf &
                                    "  PER_TRIBUTACAO, " & vbCrLf &
                                    "  PER_SITUACAO, " & vbCrLf &
                                    "  COD_MVA, " & vbCrLf &
                                    "  QTD_PEDIDO, " & vbCrLf &
                                    "  COD_ORIGEM, " & vbCrLf &
                                    "  DSC_OPERACAO, " & vbCrLf &
                                    "  COD_PIS, " & vbCrLf &
                                    "  COD_COFINS, " & vbCrLf &
                                    "  FLG_PIS, " & vbCrLf &
                                    "  FLG_COFINS, " & vbCrLf &
                                    "  FLG_OPERACAO, " & vbCrLf &
                                    "  VLR_BASE,  " & vbCrLf &
                                    "  FLG_CONTROLE,  " & vbCrLf &
                                    "  FLG_PRIMEIRO,  " & vbCrLf &
                                    "  DTA_ULT_ALTERACAO, " & vbCrLf &
                                    "  CURVA_ABCQ, " & vbCrLf &
                                    "  CURVA_ABCV, " & vbCrLf &
                                    "  CURVA_RANKQ, " & vbCrLf &
                                    "  CURVA_RANKV) " & vbCrLf &
                                    "  (( SELECT " & vbCrLf &
                                    "  '" & sNroInv & "',  " & vbCrLf &
                                    "  E.COD_LOJA, " & vbCrLf &
                                    "  B.COD_PRODUTO, " & vbCrLf &
                                    "  'I', " & vbCrLf &
                                    "  '" & sDtaInv & "', " & vbCrLf &
                                    "  0, " & vbCrLf &
                                    "  B.DSC_PRODUTO, " & vbCrLf &
                                    "  0, " & vbCrLf &
                                    "  0, " & vbCrLf &
                                    "  0, " & vbCrLf &
                                    "  0, " & vbCrLf &
                                    "  0, " & vbCrLf &
                                    "  0, " & vbCrLf &
                                    "  0, " & vbCrLf &
                                    "  0, " & vbCrLf &
                                    "  'XXXX', " & vbCrLf &
                                    "  ISNULL(E.VALOR_VENDA,0), " & vbCrLf &
                                    "  0, " & vbCrLf &
                                    "  ISNULL(E.QTA_ESTOQUE,0), " & vbCrLf &
                                    "  ISNULL(E.QTA_ESTOQUE,0), " & vbCrLf &
                                    "  'Q', " & vbCrLf &
                                    "  0, " & vbCrLf &
                                    "  ISNULL(E.VALOR_PMU,0), " & vbCrLf &
                                    "  ISNULL(E.VALOR_COMPRA,0), " & vbCrLf &
                                    "  NULL, " & vbCrLf &
                                    "  NULL, " & vbCrLf &
                                    "  NULL, " & vbCrLf &
                                    "  NULL, " & vbCrLf &
                                    "  NULL, " & vbCrLf &
                                    "  NULL, " & vbCrLf &
                                    "  NULL, " & vbCrLf &
                                    "  NULL, " & vbCrLf &
                                    "  NULL, " & vbCrLf &
                                    "  NULL, " & vbCrLf &
                                    "  0, " & vbCrLf &
                                    "  NULL, " & vbCrLf &
                                    "  'INVENTARIO MENSAL', " & vbCrLf &
                                    "  NULL, " & vbCrLf &
                                    "  NULL, " & vbCrLf &
                                    "  NULL, " & vbCrLf &
                                    "  NULL, " & vbCrLf &
                                    "  'E', " & vbCrLf &
                                    "  0, " & vbCrLf &
                                    "  NULL, " & vbCrLf &
                                    "  (CASE WHEN (SELECT COUNT(*) FROM TB_ITENS_MOVIMENTACAO " &
                                    " WHERE  COD_LOJA = '" & sCodLoja & "' AND  DTA_MOVIMENTACAO >= '" & sDtaInv & " 00:00:00' AND  DTA_MOVIMENTACAO <= '" & sDtaInv & " 23:59:59') = 0 THEN 'S' ELSE 'N' END), " & vbCrLf &
                                    "  GETDATE(), " & vbCrLf &
                                    "  E.CURVA_ABCQ, " & vbCrLf &
                                    "  E.CURVA_ABCV, " & vbCrLf &
                                    "  E.CURVA_RANKQ, " & vbCrLf &
                                    "  E.CURVA_RANKV " & vbCrLf &
                                    "  FROM TB_PRODUTO_BASICO B  " & vbCrLf &
                                    "  LEFT OUTER JOIN TB_PRODUTO_ESTOQUE E ON " & vbCrLf &
                                    "  E.COD_PRODUTO = B.COD_PRODUTO " & vbCrLf &
                                    "  WHERE  " & vbCrLf &
                                    "  E.COD_LOJA = '" & sCodLoja & "' )) " & vbCrLf
        Catch ex As Exception
            InvMensal = String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Applies one set of curve classes and ranks to every active product of the store in line
    ''' sLinha. Comparing through ISNULL lets sLinha '' reach products with no line, matching the ''
    ''' that Linha and Produto return for them. Inactive products are left unchanged, unlike with
    ''' UpdateCurva.
    ''' </summary>
    Public Shared Function UpdateCurvaLinha(ByVal sABCQ As String, ByVal sRANKQ As String, ByVal sABCV As String,
                                            ByVal sRANKV As String, ByVal sLinha As String, ByVal sLoja As String) As String

        ' The SET order differs from UpdateCurva, but each value is tied to its named column, so
        ' the order has no effect.
        UpdateCurvaLinha = " UPDATE TB_PRODUTO_ESTOQUE SET " & vbCrLf &
                           " CURVA_ABCQ = '" & sABCQ & "', " & vbCrLf &
                           " CURVA_ABCV = '" & sABCV & "', " & vbCrLf &
                           " CURVA_RANKQ = '" & sRANKQ & "', " & vbCrLf &
                           " CURVA_RANKV = '" & sRANKV & "' " & vbCrLf &
                           " WHERE " & vbCrLf &
                           " COD_LOJA = '" & sLoja & "' AND " & vbCrLf &
                           " STATUS_PRODUTO = 'A' AND " & vbCrLf &
                           " COD_PRODUTO IN (SELECT  " & vbCrLf &
                           " COD_PRODUTO  " & vbCrLf &
                           " FROM TB_PRODUTO_BASICO " & vbCrLf &
                           " WHERE " & vbCrLf &
                           " ISNULL(COD_LINHA_PRODUTO,'') = '" & sLinha & "') " & vbCrLf

    End Function

    ''' <summary>
    ''' Reads the store's curve settings ordered by IDE_ABC, so rows come back in that sequence. A
    ''' store with no settings returns an empty set.
    ''' </summary>
    Public Shared Function Curva(ByVal sLoja As String) As String

        Curva = " SELECT " & vbCrLf &
                " COD_LOJA, " & vbCrLf &
                " IDE_ABC, " & vbCrLf &
                " FLG_ABC, " & vbCrLf &
                " PER_ABC " & vbCrLf &
                " FROM TB_CURVAS " & vbCrLf &
                " WHERE " & vbCrLf &
                " COD_LOJA = '" & sLoja & "' " & vbCrLf &
                " ORDER BY IDE_ABC " & vbCrLf

    End Function

    ''' <summary>
    ''' Returns the store's next inventory number, the largest existing one plus one, together with
    ''' the server time. With no inventories the result is 0 + 1 = 1, and a maximum of 41 gives 42.
    ''' </summary>
    Public Shared Function NroInventario(ByVal sCodLoja As String) As String

        Try
            ' Numbers are cast to INT before MAX, so '9' and '10' compare as numbers and 10 wins;
            ' as text, '9' would sort higher. A stored number that is not an integer makes the
            ' cast, and the whole query, fail.
            NroInventario = " SELECT
 (ISNULL(MAX(CAST(NRO_INVENTARIO AS INT)),0)+1) AS NRO_INVENTARIO, " & vbCrLf &
                            " GETDATE() AS DATA " & vbCrLf &
                            " FROM TB_INVENTARIO
 WHERE
 COD_LOJA = '" & sCodLoja & "' "


        Catch ex As Exception
            NroInventario = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Counts the store's budgets in status 'U' or 'X', the statuses removed by the first phase of
    ''' DeletaOrcamentoUso. There is no date cutoff, so the count can include budgets newer than the
    ''' cutoff that the purge leaves in place.
    ''' </summary>
    Public Shared Function SelectOrcamentoUso(ByVal sCodLoja As String) As String

        Try
            SelectOrcamentoUso = " SELECT  COUNT(*) AS USO FROM TB_ORCAMENTOS " & vbCrLf &
                                 " WHERE   COD_LOJA='" & sCodLoja & "'" & vbCrLf &
                                 "  AND STS_ORCAMENTO IN ('U','X')" & vbCrLf
        Catch ex As Exception
            SelectOrcamentoUso = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Purges the store's budgets dated on or before sDtaOrcamento in two phases, sent as one
    ''' batch. Phase one handles status 'U' or 'X': it clears card links in TB_CARTAO_ORCAMENTO,
    ''' deletes child rows from eight tables, then deletes the headers. Phase two repeats this for
    ''' status 'O' or 'V'. In each phase the children go first because every child statement finds
    ''' its budgets in TB_ORCAMENTOS, and deleting headers earlier would leave those children
    ''' unmatched. The batch opens no transaction of its own, so a caller that needs all-or-nothing
    ''' must open one.
    ''' </summary>
    Public Shared Function DeletaOrcamentoUso(ByVal sCodloja As String, ByVal sDtaOrcamento As String)

        ' Phase one matches children by budget number and date together, and requires the budget
        ' to belong to the store. The card row is kept and only its link is set to NULL. The store
        ' filter applies to the budget inside EXISTS, not to the card row.
        DeletaOrcamentoUso = " UPDATE TB_CARTAO_ORCAMENTO SET " & vbCrLf &
                                " NRO_ORCAMENTO=NULL, " & vbCrLf &
                                " DTA_ORCAMENTO=NULL, " & vbCrLf &
                                " DTA_ULT_ALTERACAO=GETDATE() " & vbCrLf &
                                " WHERE  " & vbCrLf &
                                " EXISTS (SELECT 1 FROM TB_ORCAMENTOS O " & vbCrLf &
                                " WHERE " & vbCrLf &
                                " O.NRO_ORCAMENTO = TB_CARTAO_ORCAMENTO.NRO_ORCAMENTO AND " & vbCrLf &
                                " O.DTA_ORCAMENTO = TB_CARTAO_ORCAMENTO.DTA_ORCAMENTO AND " & vbCrLf &
                                " O.STS_ORCAMENTO IN('U','X') AND " & vbCrLf &
                                " O.COD_LOJA='" & sCodloja & "' AND  " & vbCrLf &
                                " O.DTA_ORCAMENTO <= '" & sDtaOrcamento & "') " & vbCrLf

        ' The child deletes of phase one also filter the child's own COD_LOJA, so only rows of
        ' this store are removed even when a budget number and date pair appears in another store.
        DeletaOrcamentoUso = DeletaOrcamentoUso & " DELETE TB_ENTREGAS " & vbCrLf &
                            " WHERE " & vbCrLf &
                            " EXISTS (SELECT 1 FROM TB_ORCAMENTOS O " & vbCrLf &
                            " WHERE " & vbCrLf &
                            " O.NRO_ORCAMENTO = TB_ENTREGAS.NRO_ORCAMENTO AND " & vbCrLf &
                            " O.DTA_ORCAMENTO = TB_ENTREGAS.DTA_ORCAMENTO AND " & vbCrLf &
                            " O.STS_ORCAMENTO IN('U','X') AND " & vbCrLf &
                            " O.COD_LOJA= '" & sCodloja & "' AND  " & vbCrLf &
                            " O.DTA_ORCAMENTO <= '" & sDtaOrcamento & "') AND " & vbCrLf &
                            " COD_LOJA ='" & sCodloja & "' " & vbCrLf

        DeletaOrcamentoUso = DeletaOrcamentoUso & " DELETE TB_ITENS_AUXILIAR " & vbCrLf &
                            " WHERE " & vbCrLf &
                            " EXISTS (SELECT 1 FROM TB_ORCAMENTOS O " & vbCrLf &
                            " WHERE " & vbCrLf &
                            " O.NRO_ORCAMENTO = TB_ITENS_AUXILIAR.NRO_ORCAMENTO AND " & vbCrLf &
                            " O.DTA_ORCAMENTO = TB_ITENS_AUXILIAR.DTA_ORCAMENTO AND " & vbCrLf &
                            " O.STS_ORCAMENTO IN('U','X') AND " & vbCrLf &
                            " O.COD_LOJA='" & sCodloja & "' AND  " & vbCrLf &
                            " O.DTA_ORCAMENTO <= '" & sDtaOrcamento & "') AND " & vbCrLf &
                            " COD_LOJA= '" & sCodloja & "' " & vbCrLf

        DeletaOrcamentoUso = DeletaOrcamentoUso & " DELETE TB_ITENS_ORCAMENTO " & vbCrLf &
                            " WHERE " & vbCrLf &
                            " EXISTS (SELECT 1 FROM TB_ORCAMENTOS O " & vbCrLf &
                            " WHERE " & vbCrLf &
                            " O.NRO_ORCAMENTO = TB_ITENS_ORCAMENTO.NRO_ORCAMENTO AND " & vbCrLf &
                            " O.DTA_ORCAMENTO = TB_ITENS_ORCAMENTO.DTA_ORCAMENTO AND " & vbCrLf &
                            " O.STS_ORCAMENTO IN('U','X') AND " & vbCrLf &
                            " O.COD_LOJA='" & sCodloja & "' AND  " & vbCrLf &
                            " O.DTA_ORCAMENTO <= '" & sDtaOrcamento & "') AND " & vbCrLf &
                            " COD_LOJA= '" & sCodloja & "' " & vbCrLf

        DeletaOrcamentoUso = DeletaOrcamentoUso & " DELETE TB_ITENS_RECEITA " & vbCrLf &
                            " WHERE " & vbCrLf &
                            " EXISTS (SELECT 1 FROM TB_ORCAMENTOS O " & vbCrLf &
                            " WHERE " & vbCrLf &
                            " O.NRO_ORCAMENTO = TB_ITENS_RECEITA.NRO_ORCAMENTO AND " & vbCrLf &
                            " O.DTA_ORCAMENTO = TB_ITENS_RECEITA.DTA_ORCAMENTO AND " & vbCrLf &
                            " O.STS_ORCAMENTO IN('U','X') AND " & vbCrLf &
                            " O.COD_LOJA='" & sCodloja & "' AND  " & vbCrLf &
                            " O.DTA_ORCAMENTO <= '" & sDtaOrcamento & "') AND " & vbCrLf &
                            " COD_LOJA='" & sCodloja & "' " & vbCrLf

        DeletaOrcamentoUso = DeletaOrcamentoUso & " DELETE TB_ORCAMENTO_PBM " & vbCrLf &
                                " WHERE " & vbCrLf &
                                " EXISTS (SELECT 1 FROM TB_ORCAMENTOS O " & vbCrLf &
                                " WHERE " & vbCrLf &
                                " O.NRO_ORCAMENTO = TB_ORCAMENTO_PBM.NRO_ORCAMENTO AND " & vbCrLf &
                                " O.DTA_ORCAMENTO = TB_ORCAMENTO_PBM.DTA_ORCAMENTO AND " & vbCrLf &
                                " O.STS_ORCAMENTO IN('U','X') AND " & vbCrLf &
                                " O.COD_LOJA='" & sCodloja & "' AND  " & vbCrLf &
                                " O.DTA_ORCAMENTO <= '" & sDtaOrcamento & "') AND " & vbCrLf &
                                " COD_LOJA='" & sCodloja & "' " & vbCrLf

        DeletaOrcamentoUso = DeletaOrcamentoUso & " DELETE TB_PAGTO_ORCAMENTO " & vbCrLf &
                            " WHERE " & vbCrLf &
                            " EXISTS (SELECT 1 FROM TB_ORCAMENTOS O " & vbCrLf &
                            " WHERE " & vbCrLf &
                            " O.NRO_ORCAMENTO = TB_PAGTO_ORCAMENTO.NRO_ORCAMENTO AND " & vbCrLf &
                            " O.DTA_ORCAMENTO = TB_PAGTO_ORCAMENTO.DTA_ORCAMENTO AND " & vbCrLf &
                            " O.STS_ORCAMENTO IN('U','X') AND " & vbCrLf &
                            " O.COD_LOJA='" & sCodloja & "' AND  " & vbCrLf &
                            " O.DTA_ORCAMENTO <= '" & sDtaOrcamento & "') AND " & vbCrLf &
                            " COD_LOJA='" & sCodloja & "' " & vbCrLf

        DeletaOrcamentoUso = DeletaOrcamentoUso & " DELETE TB_CREDIARIO_AUXILIAR " & vbCrLf &
                            " WHERE " & vbCrLf &
                            " EXISTS (SELECT 1 FROM TB_ORCAMENTOS O " & vbCrLf &
                            " WHERE " & vbCrLf &
                            " O.NRO_ORCAMENTO = TB_CREDIARIO_AUXILIAR.NRO_ORCAMENTO AND " & vbCrLf &
                            " O.DTA_ORCAMENTO = TB_CREDIARIO_AUXILIAR.DTA_ORCAMENTO AND " & vbCrLf &
                            " O.STS_ORCAMENTO IN('U','X') AND " & vbCrLf &
                            " O.COD_LOJA='" & sCodloja & "' AND  " & vbCrLf &
                            " O.DTA_ORCAMENTO <= '" & sDtaOrcamento & "') AND " & vbCrLf &
                            " COD_LOJA= '" & sCodloja & "' " & vbCrLf

        DeletaOrcamentoUso = DeletaOrcamentoUso & " DELETE TB_ORCAMENTO_AUXILIAR " & vbCrLf &
                            " WHERE " & vbCrLf &
                            " EXISTS (SELECT 1 FROM TB_ORCAMENTOS O " & vbCrLf &
                            " WHERE " & vbCrLf &
                            " O.NRO_ORCAMENTO = TB_ORCAMENTO_AUXILIAR.NRO_ORCAMENTO AND " & vbCrLf &
                            " O.DTA_ORCAMENTO = TB_ORCAMENTO_AUXILIAR.DTA_ORCAMENTO AND " & vbCrLf &
                            " O.STS_ORCAMENTO IN('U','X') AND " & vbCrLf &
                            " O.COD_LOJA='" & sCodloja & "' AND  " & vbCrLf &
                            " O.DTA_ORCAMENTO <= '" & sDtaOrcamento & "') AND " & vbCrLf &
                            " COD_LOJA= '" & sCodloja & "' " & vbCrLf

        ' Phase one headers are deleted only after all eight child tables and the card links, so
        ' every EXISTS above still found them.
        DeletaOrcamentoUso = DeletaOrcamentoUso & " DELETE TB_ORCAMENTOS  " & vbCrLf &
                            " WHERE " & vbCrLf &
                            " STS_ORCAMENTO IN('U','X') AND " & vbCrLf &
                            " COD_LOJA='" & sCodloja & "' AND  " & vbCrLf &
                            " DTA_ORCAMENTO <= '" & sDtaOrcamento & "' " & vbCrLf

        ' Phase two matches children by budget number alone through IN, with the date cutoff
        ' applied to the child's own DTA_ORCAMENTO. This differs from the number-and-date EXISTS
        ' of phase one.
        DeletaOrcamentoUso = DeletaOrcamentoUso & " DELETE TB_ENTREGAS " & vbCrLf &
                            " WHERE " & vbCrLf &
                            " DTA_ORCAMENTO <= '" & sDtaOrcamento & "' AND " & vbCrLf &
                            " NRO_ORCAMENTO IN (SELECT NRO_ORCAMENTO FROM TB_ORCAMENTOS " &
                            " WHERE " & vbCrLf &
                            " STS_ORCAMENTO IN('O','V') AND " & vbCrLf &
                            " COD_LOJA= '" & sCodloja & "') AND " & vbCrLf &
                            " COD_LOJA ='" & sCodloja & "' " & vbCrLf

        ' In this card update the store code appears only inside the subquery; the card table is
        ' not filtered by store.
        DeletaOrcamentoUso = DeletaOrcamentoUso & " UPDATE TB_CARTAO_ORCAMENTO SET " & vbCrLf &
                                " NRO_ORCAMENTO=NULL, " & vbCrLf &
                                " DTA_ORCAMENTO=NULL, " & vbCrLf &
                                " DTA_ULT_ALTERACAO=GETDATE() " & vbCrLf &
                                " WHERE  " & vbCrLf &
                                " DTA_ORCAMENTO <= '" & sDtaOrcamento & "' AND " & vbCrLf &
                                " NRO_ORCAMENTO IN (SELECT NRO_ORCAMENTO FROM TB_ORCAMENTOS " & vbCrLf &
                                " WHERE " & vbCrLf &
                                " STS_ORCAMENTO IN('O','V') AND " & vbCrLf &
                                " COD_LOJA='" & sCodloja & "') " & vbCrLf

        DeletaOrcamentoUso = DeletaOrcamentoUso & " DELETE TB_ITENS_AUXILIAR " & vbCrLf &
                            " WHERE " & vbCrLf &
                            " DTA_ORCAMENTO <= '" & sDtaOrcamento & "' AND " & vbCrLf &
                            " NRO_ORCAMENTO IN (SELECT NRO_ORCAMENTO FROM TB_ORCAMENTOS " & vbCrLf &
                            " WHERE " & vbCrLf &
                            " STS_ORCAMENTO IN('O','V') AND " & vbCrLf &
                            " COD_LOJA='" & sCodloja & "') AND " & vbCrLf &
                            " COD_LOJA= '" & sCodloja & "' " & vbCrLf

        DeletaOrcamentoUso = DeletaOrcamentoUso & " DELETE TB_ITENS_ORCAMENTO " & vbCrLf &
                            " WHERE " & vbCrLf &
                            " DTA_ORCAMENTO <= '" & sDtaOrcamento & "' AND " & vbCrLf &
                            " NRO_ORCAMENTO IN (SELECT NRO_ORCAMENTO FROM TB_ORCAMENTOS " & vbCrLf &
                            " WHERE " & vbCrLf &
                            " STS_ORCAMENTO IN('O','V') AND " & vbCrLf &
                            " COD_LOJA='" & sCodloja & "') AND " & vbCrLf &
                            " COD_LOJA= '" & sCodloja & "' " & vbCrLf

        DeletaOrcamentoUso = DeletaOrcamentoUso & " DELETE TB_ITENS_RECEITA " & vbCrLf &
                            " WHERE " & vbCrLf &
                            " DTA_ORCAMENTO <= '" & sDtaOrcamento & "' AND " & vbCrLf &
                            " NRO_ORCAMENTO IN (SELECT NRO_ORCAMENTO FROM TB_ORCAMENTOS " & vbCrLf &
                            " WHERE " & vbCrLf &
                            " STS_ORCAMENTO IN('O','V') AND " & vbCrLf &
                            " COD_LOJA='" & sCodloja & "') AND " & vbCrLf &
                            " COD_LOJA= '" & sCodloja & "' " & vbCrLf

        DeletaOrcamentoUso = DeletaOrcamentoUso & " DELETE TB_ORCAMENTO_PBM " & vbCrLf &
                                " WHERE " & vbCrLf &
                                " DTA_ORCAMENTO <= '" & sDtaOrcamento & "' AND " & vbCrLf &
                                " NRO_ORCAMENTO IN (SELECT NRO_ORCAMENTO FROM TB_ORCAMENTOS " & vbCrLf &
                                " WHERE " & vbCrLf &
                                " STS_ORCAMENTO IN('O','V') AND " & vbCrLf &
                                " COD_LOJA='" & sCodloja & "') AND " & vbCrLf &
                                " COD_LOJA= '" & sCodloja & "' " & vbCrLf

        DeletaOrcamentoUso = DeletaOrcamentoUso & " DELETE TB_PAGTO_ORCAMENTO " & vbCrLf &
                            " WHERE " & vbCrLf &
                            " DTA_ORCAMENTO <= '" & sDtaOrcamento & "' AND " & vbCrLf &
                            " NRO_ORCAMENTO IN (SELECT NRO_ORCAMENTO FROM TB_ORCAMENTOS " & vbCrLf &
                            " WHERE " & vbCrLf &
                            " STS_ORCAMENTO IN('O','V') AND " & vbCrLf &
                            " COD_LOJA='" & sCodloja & "') AND " & vbCrLf &
                            " COD_LOJA= '" & sCodloja & "' " & vbCrLf

        DeletaOrcamentoUso = DeletaOrcamentoUso & " DELETE TB_CREDIARIO_AUXILIAR " & vbCrLf &
                            " WHERE " & vbCrLf &
                            " DTA_ORCAMENTO <= '" & sDtaOrcamento & "' AND " & vbCrLf &
                            " NRO_ORCAMENTO IN (SELECT NRO_ORCAMENTO FROM TB_ORCAMENTOS " & vbCrLf &
                            " WHERE " & vbCrLf &
                            " STS_ORCAMENTO IN('O','V') AND " & vbCrLf &
                            " COD_LOJA='" & sCodloja & "') AND " & vbCrLf &
                            " COD_LOJA= '" & sCodloja & "' " & vbCrLf

        DeletaOrcamentoUso = DeletaOrcamentoUso & " DELETE TB_ORCAMENTO_AUXILIAR " & vbCrLf &
                            " WHERE " & vbCrLf &
                            " DTA_ORCAMENTO <= '" & sDtaOrcamento & "' AND " & vbCrLf &
                            " NRO_ORCAMENTO IN (SELECT NRO_ORCAMENTO FROM TB_ORCAMENTOS " & vbCrLf &
                            " WHERE " & vbCrLf &
                            " STS_ORCAMENTO IN('O','V') AND " & vbCrLf &
                            " COD_LOJA='" & sCodloja & "') AND " & vbCrLf &
                            " COD_LOJA= '" & sCodloja & "' " & vbCrLf

        ' The 'O' and 'V' headers are deleted last so the IN subqueries above still see them.
        DeletaOrcamentoUso = DeletaOrcamentoUso & " DELETE TB_ORCAMENTOS  " & vbCrLf &
                            " WHERE " & vbCrLf &
                            " DTA_ORCAMENTO <= '" & sDtaOrcamento & "' AND " & vbCrLf &
                            " STS_ORCAMENTO IN('O','V') AND " & vbCrLf &
                            " COD_LOJA= '" & sCodloja & "' " & vbCrLf

    End Function

    ''' <summary>
    ''' For budgets dated between the bounds (both inclusive) in every store, lists each budget item
    ''' that was canceled or returned. An item qualifies when its status is 'C' or 'D', or when the
    ''' linked sale has return status 'D'. Each row carries the seller's and cashier's names. The
    ''' WHERE tests on the budget and item columns make those outer joins act as inner ones, so
    ''' sales without a linked budget or items never appear. Rows are ordered by product description
    ''' and budget number.
    ''' </summary>
    Public Shared Function ProdutoCanc(ByVal sDtaInicial As String, ByVal sDtaFinal As String) As String

        ' VLR_DESC_TOTAL adds the three discounts inside ISNULL, so one NULL discount makes the
        ' whole total 0: 1.00 + NULL + 2.00 gives 0, not 3.00.
        ProdutoCanc = "  SELECT  " & vbCrLf &
                      "  V.COD_LOJA,  " & vbCrLf &
                      "  V.NRO_VENDA,  " & vbCrLf &
                      "  V.DTA_HRA_VENDA,  " & vbCrLf &
                      "  OP.COD_PRODUTO,  " & vbCrLf &
                      "  OP.DSC_PRODUTO,  " & vbCrLf &
                      "  OP.COD_VENDEDOR,  " & vbCrLf &
                      "  V.COD_CAIXA,  " & vbCrLf &
                      "  UV.DSC_USUARIO_SISTEMA AS DSC_VENDEDOR,  " & vbCrLf &
                      "  UC.DSC_USUARIO_SISTEMA AS DSC_CAIXA,  " & vbCrLf &
                      "  ISNULL(OP.QTD_PEDIDO,0) AS QTD_PEDIDO,  " & vbCrLf &
                      "  ISNULL(OP.VLR_ITEM,0) AS VLR_ITEM,  " & vbCrLf &
                      "  ISNULL(OP.VLR_LIQUIDO,0) AS VLR_LIQUIDO,  " & vbCrLf &
                      "  ISNULL((OP.VLR_DESC_1 + OP.VLR_DESC_2 + OP.VLR_DESC_3 ) ,0) AS VLR_DESC_TOTAL  " & vbCrLf &
                      "  FROM TB_VENDAS V " & vbCrLf &
                      "  LEFT OUTER JOIN TB_ORCAMENTOS O ON " & vbCrLf &
                      "  O.NRO_ORCAMENTO = V.NRO_ORCAMENTO AND " & vbCrLf &
                      "  O.DTA_ORCAMENTO = V.DTA_ORCAMENTO AND " & vbCrLf &
                      "  O.COD_LOJA = V.COD_LOJA " & vbCrLf &
                      "  LEFT OUTER JOIN TB_ITENS_ORCAMENTO OP ON " & vbCrLf &
                      "  OP.NRO_ORCAMENTO = O.NRO_ORCAMENTO AND " & vbCrLf &
                      "  OP.DTA_ORCAMENTO = O.DTA_ORCAMENTO AND " & vbCrLf &
                      "  OP.COD_LOJA = O.COD_LOJA " & vbCrLf &
                      "  LEFT OUTER JOIN TB_USUARIO_SISTEMA UV ON  " & vbCrLf &
                      "  UV.COD_USUARIO_SISTEMA = OP.COD_VENDEDOR  " & vbCrLf &
                      "  LEFT OUTER JOIN TB_USUARIO_SISTEMA UC ON  " & vbCrLf &
                      "  UC.COD_USUARIO_SISTEMA = V.COD_CAIXA  " & vbCrLf &
                      "  WHERE  " & vbCrLf &
                      "  O.DTA_ORCAMENTO >= '" & sDtaInicial & "' AND  " & vbCrLf &
                      "  O.DTA_ORCAMENTO <= '" & sDtaFinal & "' AND  " & vbCrLf &
                      "  (OP.STS_ITEM_ORCAMENTO IN ('C','D') OR  " & vbCrLf &
                      "   ISNULL(V.STS_DEVOLUCAO,'') = 'D' OR  " & vbCrLf &
                      "   ISNULL(OP.STS_ITEM_ORCAMENTO,'') = 'C')  " & vbCrLf &
                      " ORDER BY OP.DSC_PRODUTO, OP.NRO_ORCAMENTO  " & vbCrLf

    End Function

End Class
