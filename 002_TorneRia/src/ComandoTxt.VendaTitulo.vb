' Builds SQL text for sales, sale items, financial titles and products, which the caller then runs
' against the database. Each public shared function takes a type letter or key values and returns
' one command string. The type letter is upper-cased, so "a" and "A" pick the same case. An
' unknown letter gives an empty string, and so does any exception caught inside the Try, so
' callers see one failure value for both. Some queries expect the caller to bind named @
' parameters, while others splice values into quoted literals after passing them through TextoSql.
Partial Public Class ComandoTxt

    ''' <summary>
    ''' Turns a value into text for a single-quoted SQL literal by doubling each apostrophe, so a
    ''' value such as AB'C becomes AB''C and the quote cannot end the literal early. Nothing and
    ''' DBNull both become an empty string instead of raising an error from CStr.
    ''' </summary>
    Private Shared Function TextoSql(ByVal oValor As Object) As String
        If oValor Is Nothing OrElse IsDBNull(oValor) Then Return String.Empty
        Return CStr(oValor).Replace("'", "''")
    End Function

    ''' <summary>
    ''' Returns sale-item and sale-title queries chosen by sTipo. Only case C reads
    ''' vendaDataGridView. Cases A and B return fixed text with @ parameters that the caller must
    ''' bind.
    ''' </summary>
    Public Shared Function Venda_Produto(ByVal sTipo As String, ByVal vendaDataGridView As DataGridView) As String
        Dim sSelect As String
        Try
            ' ToUpper on a Nothing sTipo throws, and the Catch below turns that into an empty
            ' string.
            Select Case sTipo.ToUpper
                ' Joins a sale title to its sale, sale data, payments, payment method and
                ' financial title. The WHERE filters on TB_TITULO_FINANCEIRO and TB_MEIOS_PAGTO
                ' columns, so rows with no matching financial title or payment method compare
                ' against NULL and drop out, just as an inner join would. @DTAGERACAOTITULO is
                ' compared with DTA_VENCIMENTO, so the caller binds the due date under that name.
                ' DESCONTO sums VLR_DESC_TOTAL over the sale's 'V' items and becomes 0 when there
                ' are none. When no sale row matches, COD_CAIXA falls back to '99999' and
                ' VLR_VENDA falls back to 0.
                Case "A" ' SELECT
                    sSelect = " SELECT " & vbNewLine &
                              " TB_TITULO_VENDA.*, " & vbNewLine &
                              " ISNULL(TB_VENDAS.VLR_VENDA,0) AS VLR_VENDA, " & vbNewLine &
                              " ISNULL(TB_VENDAS.COD_CAIXA,'99999') AS COD_CAIXA, " & vbNewLine &
                              " ISNULL((SELECT SUM(VLR_DESC_TOTAL) FROM TB_ITENS_MOVIMENTACAO (NOLOCK)" & vbNewLine &
                              " WHERE " & vbNewLine &
                              " COD_LOJA = TB_VENDAS.COD_LOJA AND " & vbNewLine &
                              " NRO_MOVIMENTACAO = TB_VENDAS.NRO_VENDA AND " & vbNewLine &
                              " DTA_MOVIMENTACAO = TB_VENDAS.DTA_HRA_VENDA AND " &
                              " FLG_MOVIMENTACAO = 'V' ),0) AS DESCONTO, " & vbNewLine &
                              " TB_PAGAMENTOS.COD_MEIO_PAGAMENTO, " & vbNewLine &
                              " TB_PAGAMENTOS.VLR_PAGAMENTO, " & vbNewLine &
                              " TB_MEIOS_PAGTO.FLAG_FATURAVEL, " & vbNewLine &
                              " TB_TITULO_FINANCEIRO.DTA_TITULO_FINANCEIRO " & vbNewLine &
                              " FROM TB_TITULO_VENDA (NOLOCK)" & vbNewLine &
                              " LEFT OUTER JOIN TB_VENDAS (NOLOCK) ON " & vbNewLine &
                              " TB_VENDAS.NRO_VENDA = TB_TITULO_VENDA.NRO_VENDA And " & vbNewLine &
                              " TB_VENDAS.DTA_HRA_VENDA = TB_TITULO_VENDA.DTA_HRA_VENDA And " & vbNewLine &
                              " TB_VENDAS.COD_LOJA = TB_TITULO_VENDA.COD_LOJA " & vbNewLine &
                              " LEFT OUTER JOIN TB_DADOS_VENDAS (NOLOCK) ON " & vbNewLine &
                              " TB_DADOS_VENDAS.NRO_VENDA = TB_TITULO_VENDA.NRO_VENDA And " & vbNewLine &
                              " TB_DADOS_VENDAS.DTA_HRA_VENDA = TB_TITULO_VENDA.DTA_HRA_VENDA And " & vbNewLine &
                              " TB_DADOS_VENDAS.COD_LOJA = TB_TITULO_VENDA.COD_LOJA And " & vbNewLine &
                              " TB_DADOS_VENDAS.COD_CLIENTE = TB_TITULO_VENDA.COD_CLIENTE And " & vbNewLine &
                              " TB_DADOS_VENDAS.COD_CONSUMIDOR = TB_TITULO_VENDA.COD_CONSUMIDOR And " & vbNewLine &
                              " TB_DADOS_VENDAS.FLG_DADOS_VENDAS = 'I' " & vbNewLine &
                              " LEFT OUTER JOIN TB_PAGAMENTOS (NOLOCK) ON  " & vbNewLine &
                              " TB_PAGAMENTOS.NRO_PAGAMENTO = TB_TITULO_VENDA.NRO_VENDA And " & vbNewLine &
                              " TB_PAGAMENTOS.DTA_HRA_MOVIMENTACAO = TB_TITULO_VENDA.DTA_HRA_VENDA And " & vbNewLine &
                              " TB_PAGAMENTOS.COD_LOJA = TB_TITULO_VENDA.COD_LOJA And " & vbNewLine &
                              " TB_PAGAMENTOS.COD_CLIENTE = TB_TITULO_VENDA.COD_CLIENTE And " & vbNewLine &
                              " TB_PAGAMENTOS.COD_CONSUMIDOR = TB_TITULO_VENDA.COD_CONSUMIDOR " & vbNewLine &
                              " LEFT OUTER JOIN TB_MEIOS_PAGTO (NOLOCK) ON " & vbNewLine &
                              " TB_MEIOS_PAGTO.COD_MEIO_PAGTO = TB_PAGAMENTOS.COD_MEIO_PAGAMENTO " & vbNewLine &
                              " LEFT OUTER JOIN TB_TITULO_FINANCEIRO ON " & vbNewLine &
                              " TB_TITULO_FINANCEIRO.NRO_TITULO_FINANCEIRO = TB_TITULO_VENDA.NRO_TITULO AND " & vbNewLine &
                              " TB_TITULO_FINANCEIRO.DTA_TITULO_FINANCEIRO = TB_TITULO_VENDA.DTA_GERACAO_TITULO AND " & vbNewLine &
                              " TB_TITULO_FINANCEIRO.COD_RELACIONADO = TB_TITULO_VENDA.COD_CLIENTE   " & vbNewLine &
                              " WHERE " & vbNewLine &
                              " TB_TITULO_VENDA.COD_CLIENTE=@CODCLIENTE AND " & vbNewLine &
                              " TB_TITULO_VENDA.NRO_TITULO=@NROTITULO AND " & vbNewLine &
                              " TB_TITULO_FINANCEIRO.COD_LOJA = @CODLOJA AND " & vbNewLine &
                              " TB_TITULO_FINANCEIRO.COD_RELACIONADO=@CODCLIENTE AND " & vbNewLine &
                              " TB_TITULO_FINANCEIRO.NRO_TITULO_FINANCEIRO=@NROTITULO AND " & vbNewLine &
                              " TB_TITULO_FINANCEIRO.DTA_VENCIMENTO=@DTAGERACAOTITULO AND " & vbNewLine &
                              " TB_MEIOS_PAGTO.FLAG_FATURAVEL=@FLAGFATURAVEL"

                ' Lists the sold items of one movement, identified by @CODLOJA, @DTAMOVIMENTACAO
                ' and @NROMOVIMENTACAO. Kit rows are left out, but a NULL FLG_KIT counts as not a
                ' kit. Rows need a positive IDE_SEQFIS and a positive QTD_PEDIDO, and NULL counts
                ' as 0 for both. A NULL status becomes '' and so passes the NOT IN ('C','T','Q')
                ' test. The discount, quantity and value columns come back as 0 instead of NULL.
                Case "B" ' SELECT
                    sSelect = " SELECT " & vbNewLine &
                              " NRO_MOVIMENTACAO, " & vbNewLine &
                              " DTA_MOVIMENTACAO, " & vbNewLine &
                              " COD_LOJA, " & vbNewLine &
                              " COD_VENDEDOR, " & vbNewLine &
                              " COD_PRODUTO, " & vbNewLine &
                              " DSC_PRODUTO, " & vbNewLine &
                              " NRO_CRM, " & vbNewLine &
                              " ISNULL(VLR_DESC_CAIXA,0) AS VLR_DESC_CAIXA, " & vbNewLine &
                              " ISNULL(VLR_DESC_1,0) AS VLR_DESC_1, " & vbNewLine &
                              " ISNULL(VLR_DESC_2,0) AS VLR_DESC_2, " & vbNewLine &
                              " ISNULL(VLR_DESC_3,0) AS VLR_DESC_3, " & vbNewLine &
                              " ISNULL(QTD_PEDIDO,0) AS QTD_PEDIDO, " & vbNewLine &
                              " ISNULL(VLR_ITEM,0) AS VLR_ITEM, " & vbNewLine &
                              " IDE_MAQUINA, " & vbNewLine &
                              " IDE_SEQFIS, " & vbNewLine &
                              " STS_ITEM_MOVIMENTACAO, " & vbNewLine &
                              " DIA_DURACAO, " & vbNewLine &
                              " DTA_DURACAO " & vbNewLine &
                              " FROM TB_ITENS_MOVIMENTACAO (NOLOCK) " & vbNewLine &
                              " WHERE " & vbNewLine &
                              " TB_ITENS_MOVIMENTACAO.FLG_MOVIMENTACAO = 'V' AND " & vbNewLine &
                              " COD_LOJA=@CODLOJA AND " & vbNewLine &
                              " DTA_MOVIMENTACAO=@DTAMOVIMENTACAO AND " & vbNewLine &
                              " NRO_MOVIMENTACAO=@NROMOVIMENTACAO AND " & vbNewLine &
                              " (FLG_KIT <> 'S' OR FLG_KIT IS NULL) AND " & vbNewLine &
                              " ISNULL(IDE_SEQFIS,0) > 0 AND " & vbNewLine &
                              " ISNULL(QTD_PEDIDO,0) > 0 AND " & vbNewLine &
                              " ISNULL(STS_ITEM_MOVIMENTACAO,'') NOT IN ('C', 'T','Q') "

                ' Has the same columns as case B plus DTA_MOV, which joins style 112 (yyyymmdd)
                ' and style 108 (hh:mi:ss) with a space. The base text ends without a filter, and
                ' the loop below appends one bracketed condition for each marked grid row.
                Case "C" ' SELECT
                    sSelect = " SELECT " & vbNewLine &
                              " NRO_MOVIMENTACAO, " & vbNewLine &
                              " DTA_MOVIMENTACAO, " & vbNewLine &
                              " (CONVERT(VARCHAR,DTA_MOVIMENTACAO,112) + ' ' + CONVERT(VARCHAR,DTA_MOVIMENTACAO,108)) AS DTA_MOV , " & vbNewLine &
                              " COD_LOJA, " & vbNewLine &
                              " COD_VENDEDOR, " & vbNewLine &
                              " COD_PRODUTO, " & vbNewLine &
                              " DSC_PRODUTO, " & vbNewLine &
                              " NRO_CRM, " & vbNewLine &
                              " ISNULL(VLR_DESC_CAIXA,0) AS VLR_DESC_CAIXA, " & vbNewLine &
                              " ISNULL(VLR_DESC_1,0) AS VLR_DESC_1, " & vbNewLine &
                              " ISNULL(VLR_DESC_2,0) AS VLR_DESC_2, " & vbNewLine &
                              " ISNULL(VLR_DESC_3,0) AS VLR_DESC_3, " & vbNewLine &
                              " ISNULL(QTD_PEDIDO,0) AS QTD_PEDIDO, " & vbNewLine &
                              " ISNULL(VLR_ITEM,0) AS VLR_ITEM, " & vbNewLine &
                              " IDE_MAQUINA, " & vbNewLine &
                              " IDE_SEQFIS, " & vbNewLine &
                              " STS_ITEM_MOVIMENTACAO, " & vbNewLine &
                              " DIA_DURACAO, " & vbNewLine &
                              " DTA_DURACAO " & vbNewLine &
                              " FROM TB_ITENS_MOVIMENTACAO (NOLOCK) " & vbNewLine

                    ' Walks every grid row in order. Marked rows add conditions joined by OR, so
                    ' with two marked rows the text ends in " WHERE (…) OR (…) ". With no marked
                    ' row, no WHERE is added and the statement covers all rows of
                    ' TB_ITENS_MOVIMENTACAO.
                    For i As Integer = 0 To vendaDataGridView.RowCount - 1
                        With vendaDataGridView.Rows(i)
                            ' The cell value is tested as a Boolean through late binding. Nothing
                            ' counts as False, and a value that cannot convert raises an
                            ' exception, which the Catch turns into an empty string.
                            If .Cells("MARCAR").Value Then
                                ' The first marked row is told apart by searching for "WHERE" in
                                ' the text built so far. If any base column name or alias ever
                                ' contains WHERE, the first condition would start with OR instead.
                                If sSelect.IndexOf("WHERE") < 0 Then
                                    sSelect = sSelect & " WHERE "
                                Else
                                    sSelect = sSelect & " OR "
                                End If
                                ' Each condition matches the movement number from coluna1, the
                                ' date from coluna4 (passed through oData.DToST with False) and
                                ' the store from COD_LOJA. The number and store pass through
                                ' TextoSql before being quoted.
                                sSelect = sSelect & " (TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO = '" & TextoSql(.Cells("coluna1").Value) & "' AND " &
                                                    " TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO ='" & oData.DToST(.Cells("coluna4").Value, False) & "' AND " &
                                                    " TB_ITENS_MOVIMENTACAO.COD_LOJA = '" & TextoSql(vendaDataGridView.Rows(i).Cells("COD_LOJA").Value) & "') "
                            End If
                        End With
                    Next
                ' Any other type letter gives an empty string, the same value the Catch returns.
                Case Else
                    sSelect = String.Empty
            End Select
            Return (sSelect)

        Catch Excecao As Exception
            sSelect = String.Empty
            Return (sSelect)

        End Try

    End Function

    ''' <summary>
    ''' Returns sale and financial-title queries chosen by sTipo. Every case uses @ parameters that
    ''' the caller binds, and the function itself takes no values.
    ''' </summary>
    Public Shared Function Venda_Titulo(ByVal sTipo As String) As String
        Dim sSelect As String
        Try

            Select Case sTipo.ToUpper
                ' Finds the sales linked to one title through @NROTITULO, @DTAGERACAOTITULO and
                ' @CODCLIENTE. The WHERE filters on TB_TITULO_VENDA and TB_DADOS_VENDAS, so sales
                ' without a link row or an 'I' data row with the same consumer and client are
                ' dropped.
                Case "A" ' SELECT
                    sSelect = " SELECT " & vbNewLine &
                              " TB_DADOS_VENDAS.COD_CONSUMIDOR, " & vbNewLine &
                              " TB_DADOS_VENDAS.COD_CLIENTE, " & vbNewLine &
                              " TB_VENDAS.NRO_VENDA, " & vbNewLine &
                              " TB_VENDAS.DTA_HRA_VENDA, " & vbNewLine &
                              " TB_VENDAS.COD_LOJA " & vbNewLine &
                              " FROM TB_VENDAS (NOLOCK) " & vbNewLine &
                              " LEFT OUTER JOIN TB_TITULO_VENDA (NOLOCK) ON " & vbNewLine &
                              " TB_TITULO_VENDA.NRO_VENDA = TB_VENDAS.NRO_VENDA AND " & vbNewLine &
                              " TB_TITULO_VENDA.DTA_HRA_VENDA = TB_VENDAS.DTA_HRA_VENDA AND " & vbNewLine &
                              " TB_TITULO_VENDA.COD_LOJA = TB_VENDAS.COD_LOJA " & vbNewLine &
                              " LEFT OUTER JOIN TB_DADOS_VENDAS (NOLOCK) ON " & vbNewLine &
                              " TB_DADOS_VENDAS.NRO_VENDA = TB_VENDAS.NRO_VENDA AND " & vbNewLine &
                              " TB_DADOS_VENDAS.DTA_HRA_VENDA = TB_VENDAS.DTA_HRA_VENDA AND " & vbNewLine &
                              " TB_DADOS_VENDAS.COD_LOJA = TB_VENDAS.COD_LOJA AND " & vbNewLine &
                              " TB_DADOS_VENDAS.STS_VENDA = TB_VENDAS.STS_VENDA AND " & vbNewLine &
                              " TB_DADOS_VENDAS.FLG_DADOS_VENDAS = 'I' " & vbNewLine &
                              " WHERE " & vbNewLine &
                              " TB_TITULO_VENDA.NRO_TITULO=@NROTITULO AND " & vbNewLine &
                              " TB_TITULO_VENDA.DTA_GERACAO_TITULO=@DTAGERACAOTITULO AND " & vbNewLine &
                              " TB_TITULO_VENDA.COD_CLIENTE=@CODCLIENTE AND " & vbNewLine &
                              " TB_DADOS_VENDAS.COD_CONSUMIDOR=TB_TITULO_VENDA.COD_CONSUMIDOR AND " & vbNewLine &
                              " TB_DADOS_VENDAS.COD_CLIENTE=TB_TITULO_VENDA.COD_CLIENTE "

                ' Lists a client's sales in either of two statuses (@STSVENDA or @STSVENDA2) whose
                ' payment method has the bound FLAG_FATURAVEL. Payments are reached through DV, so
                ' a sale without an 'I' data row has no client and no payment, and the WHERE drops
                ' it. DESCONTO and LIQUIDO sum only 'V' items with IDE_SEQFIS above 0, and ISNULL
                ' makes both 0 when no item joins. The text ends with a line break after the
                ' filter.
                Case "B" ' SELECT
                    sSelect = " SELECT " & vbNewLine &
                              " V.NRO_VENDA," & vbNewLine &
                              " V.DTA_HRA_VENDA," & vbNewLine &
                              " V.COD_LOJA, " & vbNewLine &
                              " V.VLR_VENDA," & vbNewLine &
                              " V.STS_VENDA," & vbNewLine &
                              " V.COD_CAIXA," & vbNewLine &
                              " DV.COD_CLIENTE," & vbNewLine &
                              " DV.COD_CONSUMIDOR, " & vbNewLine &
                              " P.IDE_SEQFIS, " & vbNewLine &
                              " P.COD_MEIO_PAGAMENTO, " & vbNewLine &
                              " ISNULL(P.VLR_PAGAMENTO,0) AS VLR_PAGAMENTO, " & vbNewLine &
                              " MP.FLAG_FATURAVEL, " & vbNewLine &
                              " ISNULL(SUM(I.VLR_DESC_TOTAL),0) AS DESCONTO, " & vbNewLine &
                              " ISNULL(SUM(I.VLR_LIQUIDO),0) AS LIQUIDO " & vbNewLine &
                              " FROM TB_VENDAS V (NOLOCK) " & vbNewLine &
                              " LEFT OUTER JOIN TB_DADOS_VENDAS DV (NOLOCK) ON " & vbNewLine &
                              " DV.NRO_VENDA = V.NRO_VENDA And " & vbNewLine &
                              " DV.DTA_HRA_VENDA = V.DTA_HRA_VENDA And " & vbNewLine &
                              " DV.COD_LOJA = V.COD_LOJA And " & vbNewLine &
                              " DV.STS_VENDA = V.STS_VENDA And " & vbNewLine &
                              " DV.FLG_DADOS_VENDAS = 'I' " & vbNewLine &
                              " LEFT OUTER JOIN TB_PAGAMENTOS P (NOLOCK) ON " & vbNewLine &
                              " P.COD_CLIENTE = DV.COD_CLIENTE AND " & vbNewLine &
                              " P.NRO_PAGAMENTO = DV.NRO_VENDA AND " & vbNewLine &
                              " P.DTA_HRA_MOVIMENTACAO = DV.DTA_HRA_VENDA AND " & vbNewLine &
                              " P.COD_LOJA = DV.COD_LOJA " & vbNewLine &
                              " LEFT OUTER JOIN TB_MEIOS_PAGTO MP (NOLOCK) ON " & vbNewLine &
                              " MP.COD_MEIO_PAGTO = P.COD_MEIO_PAGAMENTO " & vbNewLine &
                              " LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO I (NOLOCK) ON" & vbNewLine &
                              " I.NRO_MOVIMENTACAO = V.NRO_VENDA AND" & vbNewLine &
                              " I.COD_LOJA = V.COD_LOJA AND" & vbNewLine &
                              " I.DTA_MOVIMENTACAO = V.DTA_HRA_VENDA AND" & vbNewLine &
                              " I.FLG_MOVIMENTACAO = 'V' AND" & vbNewLine &
                              " I.IDE_SEQFIS > 0" & vbNewLine &
                              " WHERE  " & vbNewLine &
                              " (DV.COD_CLIENTE=@CODCLIENTE) AND " & vbNewLine &
                              " (V.STS_VENDA=@STSVENDA OR V.STS_VENDA=@STSVENDA2) AND " & vbNewLine &
                              " (MP.FLAG_FATURAVEL=@FLAGFATURAVEL) " & vbNewLine

                ' Lists a client's financial titles with flag 'C' and the bound status, in any of
                ' the three states @CODESTADOTITULO, @CODESTADOTITULO1 and @CODESTADOTITULO2. All
                ' three parameters must be bound even when fewer states are wanted.
                Case "C" ' SELECT
                    sSelect = " SELECT " & vbNewLine &
                              " NRO_TITULO_FINANCEIRO, " & vbNewLine &
                              " DTA_TITULO_FINANCEIRO, " & vbNewLine &
                              " DTA_VENCIMENTO, " & vbNewLine &
                              " COD_ESTADO_TITULO, " & vbNewLine &
                              " COD_RELACIONADO, " & vbNewLine &
                              " COD_LOJA, " & vbNewLine &
                              " DSC_OBSERVACAO, " & vbNewLine &
                              " VLR_TITULO, " & vbNewLine &
                              " VLR_ACRESCIMO, " & vbNewLine &
                              " VLR_DESCONTO, " & vbNewLine &
                              " VLR_JUROS  " & vbNewLine &
                              " FROM TB_TITULO_FINANCEIRO (NOLOCK) " & vbNewLine &
                              " WHERE " & vbNewLine &
                              " COD_RELACIONADO=@CODRELACIONADO AND " & vbNewLine &
                              " STS_TITULO_FINANCEIRO=@STSTITULOFINANCEIRO AND " & vbNewLine &
                              " COD_ESTADO_TITULO IN (@CODESTADOTITULO,@CODESTADOTITULO1,@CODESTADOTITULO2) AND " & vbNewLine &
                              " FLG_TITULO_FINANCEIRO = 'C' "
                ' Uses the same columns and filters as case C, but keeps only the state bound to
                ' @CODESTADOTITULO2.
                Case "D" ' SELECT
                    sSelect = " SELECT " & vbNewLine &
                              " NRO_TITULO_FINANCEIRO, " & vbNewLine &
                              " DTA_TITULO_FINANCEIRO, " & vbNewLine &
                              " DTA_VENCIMENTO, " & vbNewLine &
                              " COD_ESTADO_TITULO, " & vbNewLine &
                              " COD_RELACIONADO, " & vbNewLine &
                              " COD_LOJA, " & vbNewLine &
                              " DSC_OBSERVACAO, " & vbNewLine &
                              " VLR_TITULO, " & vbNewLine &
                              " VLR_ACRESCIMO, " & vbNewLine &
                              " VLR_DESCONTO, " & vbNewLine &
                              " VLR_JUROS  " & vbNewLine &
                              " FROM TB_TITULO_FINANCEIRO (NOLOCK)" & vbNewLine &
                              " WHERE " & vbNewLine &
                              " COD_RELACIONADO=@CODRELACIONADO AND " & vbNewLine &
                              " STS_TITULO_FINANCEIRO=@STSTITULOFINANCEIRO AND " & vbNewLine &
                              " COD_ESTADO_TITULO=@CODESTADOTITULO2 And " & vbNewLine &
                              " FLG_TITULO_FINANCEIRO = 'C' "
                ' Builds the same query as case C, apart from spacing, with the same three state
                ' parameters.
                Case "E" ' SELECT
                    sSelect = " SELECT " & vbNewLine &
                              " NRO_TITULO_FINANCEIRO, " & vbNewLine &
                              " DTA_TITULO_FINANCEIRO, " & vbNewLine &
                              " DTA_VENCIMENTO, " & vbNewLine &
                              " COD_ESTADO_TITULO, " & vbNewLine &
                              " COD_RELACIONADO, " & vbNewLine &
                              " COD_LOJA, " & vbNewLine &
                              " DSC_OBSERVACAO, " & vbNewLine &
                              " VLR_TITULO, " & vbNewLine &
                              " VLR_ACRESCIMO, " & vbNewLine &
                              " VLR_DESCONTO, " & vbNewLine &
                              " VLR_JUROS  " & vbNewLine &
                              " FROM TB_TITULO_FINANCEIRO (NOLOCK)" & vbNewLine &
                              " WHERE " & vbNewLine &
                              " COD_RELACIONADO=@CODRELACIONADO AND " & vbNewLine &
                              " STS_TITULO_FINANCEIRO=@STSTITULOFINANCEIRO AND " & vbNewLine &
                              " COD_ESTADO_TITULO IN (@CODESTADOTITULO,@CODESTADOTITULO1,@CODESTADOTITULO2) AND " & vbNewLine &
                              " FLG_TITULO_FINANCEIRO = 'C' "

                ' An unknown letter gives an empty string, the same as the Catch.
                Case Else
                    sSelect = String.Empty
            End Select
            Return (sSelect)

        Catch Excecao As Exception
            sSelect = String.Empty
            Return (sSelect)

        End Try
    End Function

    ''' <summary>
    ''' Builds commands that undo a title: reopening sales and financial titles, listing grouped
    ''' titles, and deleting links. Every value argument passes through TextoSql before it is quoted
    ''' into the text, and a Nothing argument becomes an empty literal. sTipo picks the case and is
    ''' not quoted.
    ''' </summary>
    Public Shared Function Volta_Titulo(ByVal sTipo As String, ByVal sCodCliente As String, ByVal sNroVenda As String, ByVal sDtVenda As String, ByVal sCodConsumidor As String, ByVal sCodLoja As String, ByVal sNroTitulo As String, ByVal sDtTitulo As String, ByVal sDtVencimento As String) As String
        Dim sSelect As String
        Try
            ' The escaping runs once, up front, so every case below can quote these values
            ' directly.
            sCodCliente = TextoSql(sCodCliente)
            sNroVenda = TextoSql(sNroVenda)
            sDtVenda = TextoSql(sDtVenda)
            sCodConsumidor = TextoSql(sCodConsumidor)
            sCodLoja = TextoSql(sCodLoja)
            sNroTitulo = TextoSql(sNroTitulo)
            sDtTitulo = TextoSql(sDtTitulo)
            sDtVencimento = TextoSql(sDtVencimento)

            ' A Nothing sTipo throws here and ends up as an empty string from the Catch.
            Select Case sTipo.ToUpper
                ' Builds one T-SQL batch. If the sale's STS_DEVOLUCAO is 'D', the sale items, the
                ' sale and its sale data are all marked 'D'; otherwise they are marked 'A'. When
                ' no sale row matches, the subquery yields NULL, the comparison is not true, and
                ' the ELSE branch runs.
                Case "A" ' SELECT
                    sSelect = " IF (SELECT STS_DEVOLUCAO FROM TB_VENDAS " & vbNewLine &
                              " WHERE " & vbNewLine &
                              " NRO_VENDA = '" & sNroVenda & "' AND " & vbNewLine &
                              " DTA_HRA_VENDA = '" & sDtVenda & "' AND " & vbNewLine &
                              " COD_LOJA = '" & sCodLoja & "' ) = 'D'" & vbNewLine &
                              " BEGIN " & vbNewLine
                    ' Only 'V' movement rows of this sale are updated, matching the filter the
                    ' item queries above use.
                    sSelect = sSelect & " UPDATE TB_ITENS_MOVIMENTACAO SET " & vbNewLine &
                              " STS_ITEM_MOVIMENTACAO = 'D' " & vbNewLine &
                              " WHERE " & vbNewLine &
                              " NRO_MOVIMENTACAO = '" & sNroVenda & "' AND " & vbNewLine &
                              " DTA_MOVIMENTACAO = '" & sDtVenda & "' AND " & vbNewLine &
                              " COD_LOJA = '" & sCodLoja & "' AND " & vbNewLine &
                              " FLG_MOVIMENTACAO = 'V' " & vbNewLine
                    sSelect = sSelect & " UPDATE TB_VENDAS SET " & vbNewLine &
                              " STS_VENDA = 'D' " & vbNewLine &
                              " WHERE " & vbNewLine &
                              " NRO_VENDA = '" & sNroVenda & "' AND " & vbNewLine &
                              " DTA_HRA_VENDA = '" & sDtVenda & "' AND " & vbNewLine &
                              " COD_LOJA = '" & sCodLoja & "' " & vbNewLine
                    sSelect = sSelect & " UPDATE TB_DADOS_VENDAS SET " & vbNewLine &
                              " STS_VENDA = 'D' " & vbNewLine &
                              " WHERE " & vbNewLine &
                              " NRO_VENDA = '" & sNroVenda & "' AND " & vbNewLine &
                              " DTA_HRA_VENDA = '" & sDtVenda & "' AND " & vbNewLine &
                              " COD_LOJA = '" & sCodLoja & "' " & vbNewLine
                    ' The ELSE branch repeats the same three updates with status 'A'. Any change
                    ' to the keys or tables has to be made in both branches.
                    sSelect = sSelect & " END " & vbNewLine &
                              " ELSE " & vbNewLine &
                              " BEGIN " & vbNewLine
                    sSelect = sSelect & " UPDATE TB_ITENS_MOVIMENTACAO SET " & vbNewLine &
                              " STS_ITEM_MOVIMENTACAO = 'A' " & vbNewLine &
                              " WHERE " & vbNewLine &
                              " NRO_MOVIMENTACAO = '" & sNroVenda & "' AND " & vbNewLine &
                              " DTA_MOVIMENTACAO = '" & sDtVenda & "' AND " & vbNewLine &
                              " COD_LOJA = '" & sCodLoja & "' AND " & vbNewLine &
                              " FLG_MOVIMENTACAO = 'V' " & vbNewLine
                    sSelect = sSelect & " UPDATE TB_VENDAS SET " & vbNewLine &
                              " STS_VENDA = 'A' " & vbNewLine &
                              " WHERE " & vbNewLine &
                              " NRO_VENDA = '" & sNroVenda & "' AND " & vbNewLine &
                              " DTA_HRA_VENDA = '" & sDtVenda & "' AND " & vbNewLine &
                              " COD_LOJA = '" & sCodLoja & "' " & vbNewLine
                    sSelect = sSelect & " UPDATE TB_DADOS_VENDAS SET " & vbNewLine &
                              " STS_VENDA = 'A' " & vbNewLine &
                              " WHERE " & vbNewLine &
                              " NRO_VENDA = '" & sNroVenda & "' AND " & vbNewLine &
                              " DTA_HRA_VENDA = '" & sDtVenda & "' AND " & vbNewLine &
                              " COD_LOJA = '" & sCodLoja & "' " & vbNewLine
                    sSelect = sSelect & " END " & vbNewLine

                    ' Both deletes come after END, so they run whichever branch ran. The
                    ' TB_QUITACAO delete matches on client, sale, sale date, title and store, but
                    ' not on title date or consumer.
                    sSelect = sSelect & " DELETE TB_QUITACAO " & vbNewLine &
                              " WHERE " & vbNewLine &
                              " COD_CLIENTE = '" & sCodCliente & "' AND " & vbNewLine &
                              " NRO_VENDA = '" & sNroVenda & "' AND " & vbNewLine &
                              " DTA_HRA_VENDA = '" & sDtVenda & "' AND " & vbNewLine &
                              " NRO_TITULO = '" & sNroTitulo & "' AND " & vbNewLine &
                              " COD_LOJA = '" & sCodLoja & "' " & vbNewLine
                    ' Removes the title-sale link. This filter also requires DTA_GERACAO_TITULO
                    ' and COD_CONSUMIDOR, so sDtTitulo and sCodConsumidor must match the stored
                    ' row exactly or nothing is deleted.
                    sSelect = sSelect & " DELETE TB_TITULO_VENDA " & vbNewLine &
                              " WHERE " & vbNewLine &
                              " COD_CLIENTE = '" & sCodCliente & "' AND " & vbNewLine &
                              " NRO_VENDA = '" & sNroVenda & "' AND " & vbNewLine &
                              " DTA_HRA_VENDA = '" & sDtVenda & "' AND " & vbNewLine &
                              " NRO_TITULO = '" & sNroTitulo & "' AND " & vbNewLine &
                              " DTA_GERACAO_TITULO = '" & sDtTitulo & "' AND " & vbNewLine &
                              " COD_CONSUMIDOR = '" & sCodConsumidor & "' AND " & vbNewLine &
                              " COD_LOJA = '" & sCodLoja & "' " & vbNewLine

                ' Lists the 'C' financial titles of this client and store whose NRO_TITULO_GERADO
                ' equals sNroTitulo, together with their keys, state, due date and status.
                Case "B" ' SELECT
                    sSelect = " SELECT " & vbNewLine &
                              " NRO_TITULO_FINANCEIRO, " & vbNewLine &
                              " DTA_TITULO_FINANCEIRO, " & vbNewLine &
                              " COD_RELACIONADO, " & vbNewLine &
                              " COD_LOJA, " & vbNewLine &
                              " COD_ESTADO_TITULO, " & vbNewLine &
                              " DTA_VENCIMENTO, " & vbNewLine &
                              " STS_TITULO_FINANCEIRO " & vbNewLine &
                              " FROM TB_TITULO_FINANCEIRO " & vbNewLine &
                              " WHERE " & vbNewLine &
                              " NRO_TITULO_GERADO = '" & sNroTitulo & "' AND " & vbNewLine &
                              " COD_LOJA = '" & sCodLoja & "' AND " & vbNewLine &
                              " COD_RELACIONADO = '" & sCodCliente & "' AND " & vbNewLine &
                              " FLG_TITULO_FINANCEIRO = 'C' "

                ' Sets one 'C' financial title back to status 'A' and empties its
                ' NRO_TITULO_GERADO. After this, the row no longer matches case B's filter for
                ' that generated title number.
                Case "C" ' UPDATE
                    sSelect = " UPDATE TB_TITULO_FINANCEIRO SET " & vbNewLine &
                              " STS_TITULO_FINANCEIRO = 'A', " & vbNewLine &
                              " NRO_TITULO_GERADO = '' " & vbNewLine &
                              " WHERE " & vbNewLine &
                              " COD_RELACIONADO = '" & sCodCliente & "' AND " & vbNewLine &
                              " NRO_TITULO_FINANCEIRO = '" & sNroTitulo & "' AND " & vbNewLine &
                              " DTA_TITULO_FINANCEIRO = '" & sDtTitulo & "' AND " & vbNewLine &
                              " COD_LOJA = '" & sCodLoja & "' AND " & vbNewLine &
                              " FLG_TITULO_FINANCEIRO = 'C' "


                ' Deletes by client, title number and due date only. Store and flag are not
                ' tested, so every row with those three values goes.
                Case "D" ' DELETE
                    sSelect = " DELETE TB_TITULO_FINANCEIRO " & vbNewLine &
                              " WHERE " & vbNewLine &
                              " COD_RELACIONADO = '" & sCodCliente & "' AND " & vbNewLine &
                              " NRO_TITULO_FINANCEIRO = '" & sNroTitulo & "' AND " & vbNewLine &
                              " DTA_VENCIMENTO = '" & sDtVencimento & "' "

                ' An unknown letter gives an empty string, the same as the Catch.
                Case Else
                    sSelect = String.Empty
            End Select
            Return (sSelect)

        Catch Excecao As Exception
            sSelect = String.Empty
            Return (sSelect)

        End Try
    End Function

    ''' <summary>
    ''' Lists each store once where the client has sales with status 'A'. The client is matched
    ''' through the 'I' data row with the same status, so a sale lacking that row never counts. The
    ''' client code is escaped and quoted.
    ''' </summary>
    Public Shared Function Distinct_Loja(ByVal sCodCliente As String) As String
        Dim sSelect As String
        Try
            sCodCliente = TextoSql(sCodCliente)
            sSelect = " SELECT " & vbNewLine &
                      " DISTINCT COD_LOJA " & vbNewLine &
                      " FROM TB_VENDAS " & vbNewLine &
                      " LEFT OUTER JOIN TB_DADOS_VENDAS ON " & vbNewLine &
                      " TB_DADOS_VENDAS.NRO_VENDA = TB_VENDAS.NRO_VENDA AND " & vbNewLine &
                      " TB_DADOS_VENDAS.DTA_HRA_VENDA = TB_VENDAS.DTA_HRA_VENDA AND " & vbNewLine &
                      " TB_DADOS_VENDAS.COD_LOJA = TB_VENDAS.COD_LOJA AND " & vbNewLine &
                      " TB_DADOS_VENDAS.STS_VENDA = TB_VENDAS.STS_VENDA AND " & vbNewLine &
                      " TB_DADOS_VENDAS.FLG_DADOS_VENDAS = 'I' " & vbNewLine &
                      " WHERE " & vbNewLine &
                      " TB_VENDAS.STS_VENDA = 'A' AND " & vbNewLine &
                      " TB_DADOS_VENDAS.COD_CLIENTE = '" & sCodCliente & "' "
            Return (sSelect)

        Catch Excecao As Exception
            sSelect = String.Empty
            Return (sSelect)

        End Try
    End Function

    Public Shared Function Ultima_Venda() As String
        Dim sSelect As String
        Try
            sSelect = " SELECT " & vbNewLine &
                      " MIN(TB_VENDAS.DTA_HRA_VENDA) AS DATA " & vbNewLine &
                      " FROM TB_VENDAS " & vbNewLine &
                      " LEFT OUTER JOIN TB_DADOS_VENDAS ON " & vbNewLine &
                      " TB_DADOS_VENDAS.NRO_VENDA = TB_VENDAS.NRO_VENDA AND " & vbNewLine &
                      " TB_DADOS_VENDAS.DTA_HRA_VENDA = TB_VENDAS.DTA_HRA_VENDA AND " & vbNewLine &
                      " TB_DADOS_VENDAS.COD_LOJA = TB_VENDAS.COD_LOJA AND " & vbNewLine &
                      " TB_DADOS_VENDAS.STS_VENDA = TB_VENDAS.STS_VENDA AND " & vbNewLine &
                      " TB_DADOS_VENDAS.FLG_DADOS_VENDAS = 'I' " & vbNewLine &
                      " WHERE " & vbNewLine &
                      " TB_DADOS_VENDAS.COD_CLIENTE = @COD_CLIENTE AND " & vbNewLine &
                      " TB_VENDAS.STS_VENDA = @STATUS_VENDA"
        Catch Excecao As Exception
            ' If building the text fails, the empty string flows to the single Return below.
            sSelect = String.Empty
        End Try

        Return (sSelect)
    End Function

    ''' <summary>
    ''' Builds a lookup of one product's basic description, CEST, classification and TUSS columns by
    ''' product code. It has no Try, so any exception reaches the caller instead of becoming an
    ''' empty string.
    ''' </summary>
    Public Shared Function SelectPrd(scodProd As String) As String
        Dim sSelect As String
        ' Escaping lets a code containing an apostrophe still form one literal, and Nothing
        ' becomes an empty code.
        scodProd = TextoSql(scodProd)
        sSelect = " SELECT " & vbNewLine &
                  " COD_PRODUTO, " & vbNewLine &
                  " DSC_PRODUTO, " & vbNewLine &
                  " DSC_CEST , " & vbNewLine &
                  " COD_CLASSIFICACAO, " & vbNewLine &
                  " COD_TUSS " & vbNewLine &
                  " FROM TB_PRODUTO_BASICO " & vbNewLine &
                      " WHERE " & vbNewLine &
                  " COD_PRODUTO = '" & scodProd & "'"

        Return (sSelect)
    End Function

End Class
