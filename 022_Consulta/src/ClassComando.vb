''' <summary>
''' SQL of the price lookup. It builds text only and runs nothing; each value placed inside quotes
''' has its single quotes doubled.
''' </summary>
Public Class ClassComando

    ''' <summary>
    ''' The store's products matching sProduto, with the columns the lookup screen and the product
    ''' browser read. bDescricao False matches the product code or one of its alternative (bar)
    ''' codes exactly; True matches the start of the name, so an empty sProduto lists every
    ''' product. VLR_FINAL1 is the lowest price of the store's promotions in force on sDtFaturamento
    ''' (yyyymmdd), or the sale price when none applies.
    ''' </summary>
    Public Shared Function SELECAO(ByVal sCodLoja As String, ByVal sProduto As String, ByVal sDtFaturamento As String, ByVal bDescricao As Boolean) As String

        SELECAO = " SELECT " & vbCrLf &
                  " PB.COD_PRODUTO, " & vbCrLf &
                  " PB.DSC_PRODUTO, " & vbCrLf &
                  " PB.COD_UNIDADE, " & vbCrLf &
                  " F.DSC_FANTASIA, " & vbCrLf &
                  " ISNULL(PE.VALOR_VENDA, 0) AS VALOR_VENDA, " & vbCrLf &
                  " ISNULL((SELECT MIN(PP.VLR_FINAL) FROM TB_PROMO_PRODUTO PP " & vbCrLf &
                  "   INNER JOIN TB_PROMOCAO P ON P.COD_PROMOCAO = PP.COD_PROMOCAO " & vbCrLf &
                  "   LEFT OUTER JOIN TB_PROMO_LOJA PL ON PL.COD_PROMOCAO = P.COD_PROMOCAO AND PL.COD_LOJA = PE.COD_LOJA " & vbCrLf &
                  "   WHERE PP.COD_PRODUTO = PE.COD_PRODUTO AND " & vbCrLf &
                  "   ISNULL(PP.VLR_FINAL, 0) > 0 AND " & vbCrLf &
                  "   ISNULL(P.STATUS_PROMOCAO, '') = 'A' AND " & vbCrLf &
                  "   (P.FLAG_SHARE = 'M' OR PL.COD_LOJA IS NOT NULL) AND " & vbCrLf &
                  "   (P.DTA_INIVAL <= '" & Aspas(sDtFaturamento) & " 23:59:59' OR P.DTA_INIVAL IS NULL) AND " & vbCrLf &
                  "   (P.DTA_FIMVAL >= '" & Aspas(sDtFaturamento) & "' OR P.DTA_FIMVAL IS NULL)), " & vbCrLf &
                  "   ISNULL(PE.VALOR_VENDA, 0)) AS VLR_FINAL1, " & vbCrLf &
                  " ISNULL(PE.PORCENTO_DESCONTO, 0) AS PORCENTO_DESCONTO, " & vbCrLf &
                  " ISNULL(PE.VALOR_DESCONTO_1, 0) AS VALOR_DESCONTO_1, " & vbCrLf &
                  " ISNULL(PE.QTA_ESTOQUE, 0) AS QTA_ESTOQUE, " & vbCrLf &
                  " ISNULL(PB.IMG_PRODUTO, '') AS IMG_PRODUTO " & vbCrLf &
                  " FROM TB_PRODUTO_ESTOQUE PE (NOLOCK) " & vbCrLf &
                  " INNER JOIN TB_PRODUTO_BASICO PB (NOLOCK) ON " & vbCrLf &
                  " PB.COD_PRODUTO = PE.COD_PRODUTO " & vbCrLf &
                  " LEFT OUTER JOIN TB_FABRICANTE F (NOLOCK) ON " & vbCrLf &
                  " F.COD_FABRICANTE = PB.COD_FABRICANTE " & vbCrLf &
                  " WHERE " & vbCrLf &
                  " PE.COD_LOJA = '" & Aspas(sCodLoja) & "' AND " & vbCrLf

        If bDescricao Then
            SELECAO &= " PB.DSC_PRODUTO LIKE '" & Aspas(sProduto) & "%' " & vbCrLf &
                       " ORDER BY PB.DSC_PRODUTO " & vbCrLf
        Else
            SELECAO &= " (PE.COD_PRODUTO = '" & Aspas(sProduto) & "' OR " & vbCrLf &
                       " PE.COD_PRODUTO IN (SELECT CA.COD_PRODUTO FROM TB_CODIGO_ALTERNATIVO CA " & vbCrLf &
                       "   WHERE CA.COD_LOJA = PE.COD_LOJA AND CA.COD_ALTERNATIVO = '" & Aspas(sProduto) & "')) " & vbCrLf
        End If

    End Function

    Private Shared Function Aspas(ByVal sValor As String) As String
        Return If(sValor, String.Empty).Replace("'", "''")
    End Function

End Class
