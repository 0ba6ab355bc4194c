''' <summary>
''' SQL text of the inventory valuation. Only command text is built here; FormAva001 runs it.
''' </summary>
Public Class ComandoAvaliacao

    ''' <summary>
    ''' One row per posted count line ('F') of the inventories whose date lies in the period, for
    ''' the stores in sCodLoja (one code, or a list such as '01','02'). Beside the counted and
    ''' stock quantities it brings the product's entries, exits and sales of the period (the
    ''' count's own 'I' movements left out), the sale and purchase prices, and VALOR_COMPRA1, the
    ''' purchase price of one unit (the package price divided by its size, a size of 0 or none
    ''' counting as 1). Quantities are rounded to iCasasQtd places. The caller hands the values
    ''' in, not a command, so they are written into the text escaped.
    ''' </summary>
    Public Shared Function SelInventario(ByVal sCodLoja As String, ByVal sDtaInicio As String, ByVal sDtaFim As String, ByVal iCasasQtd As Integer) As String
        Dim sMov As String = " FROM TB_ITENS_MOVIMENTACAO M WHERE M.COD_LOJA = IP.COD_LOJA AND M.COD_PRODUTO = IP.COD_PRODUTO AND " &
                             " M.DTA_MOVIMENTACAO >= '" & SqlTexto(sDtaInicio) & "' AND M.DTA_MOVIMENTACAO <= '" & SqlTexto(sDtaFim) & "' AND M.FLG_MOVIMENTACAO <> 'I'"
        Dim sCasas As String = CStr(iCasasQtd)

        Return " SELECT " & vbCrLf &
               "  IP.COD_LOJA, " & vbCrLf &
               "  E.DSC_LOJA, " & vbCrLf &
               "  IP.NRO_INVENTARIO, " & vbCrLf &
               "  IP.COD_PRODUTO, " & vbCrLf &
               "  IP.DSC_PRODUTO, " & vbCrLf &
               "  IP.COD_USUARIO, " & vbCrLf &
               "  U.DSC_USUARIO_SISTEMA, " & vbCrLf &
               "  IP.DTA_ULT_ALTERACAO, " & vbCrLf &
               "  ROUND(ISNULL(IP.QTD_ESTOQUE, 0), " & sCasas & ") AS QTD_ESTOQUE, " & vbCrLf &
               "  ROUND(ISNULL((SELECT SUM(M.QTD_PEDIDO) " & sMov & " AND M.FLG_OPERACAO = 'E' AND M.FLG_MOVIMENTACAO <> 'V'), 0), " & sCasas & ") AS QTD_ENTRADA, " & vbCrLf &
               "  ROUND(ISNULL((SELECT SUM(M.QTD_PEDIDO) " & sMov & " AND M.FLG_OPERACAO = 'S' AND M.FLG_MOVIMENTACAO <> 'V'), 0), " & sCasas & ") AS QTD_SAIDA, " & vbCrLf &
               "  ROUND(ISNULL((SELECT SUM(M.QTD_PEDIDO) " & sMov & " AND M.FLG_MOVIMENTACAO = 'V' AND ISNULL(M.STS_ITEM_MOVIMENTACAO, '') NOT IN ('C','D')), 0), " & sCasas & ") AS QTD_VDA, " & vbCrLf &
               "  ROUND(ISNULL(IP.QTD_INFORMADO, 0), " & sCasas & ") AS QTD_INFORMADO, " & vbCrLf &
               "  ISNULL(PE.VALOR_VENDA, 0) AS VALOR_VENDA, " & vbCrLf &
               "  ISNULL(PE.VALOR_COMPRA, 0) AS VALOR_COMPRA, " & vbCrLf &
               "  ISNULL(PE.VALOR_COMPRA, 0) / (CASE WHEN ISNULL(PE.QTA_EMBALAGEM, 0) = 0 THEN 1 ELSE PE.QTA_EMBALAGEM END) AS VALOR_COMPRA1 " & vbCrLf &
               " FROM TB_INVENTARIO_PRODUTO IP " & vbCrLf &
               "  INNER JOIN TB_INVENTARIO I ON I.NRO_INVENTARIO = IP.NRO_INVENTARIO AND I.COD_LOJA = IP.COD_LOJA " & vbCrLf &
               "  LEFT OUTER JOIN TB_PRODUTO_ESTOQUE PE ON PE.COD_PRODUTO = IP.COD_PRODUTO AND PE.COD_LOJA = IP.COD_LOJA " & vbCrLf &
               "  LEFT OUTER JOIN TB_EMPRESAS E ON E.COD_LOJA = IP.COD_LOJA " & vbCrLf &
               "  LEFT OUTER JOIN TB_USUARIO_SISTEMA U ON U.COD_USUARIO_SISTEMA = IP.COD_USUARIO " & vbCrLf &
               " WHERE " & vbCrLf &
               "  IP.COD_LOJA IN (" & ListaTexto(sCodLoja) & ") AND " & vbCrLf &
               "  IP.STATUS_INVENTARIO_PRODUTO = 'F' AND " & vbCrLf &
               "  I.DTA_MOVIMENTACAO >= '" & SqlTexto(sDtaInicio) & "' AND " & vbCrLf &
               "  I.DTA_MOVIMENTACAO <= '" & SqlTexto(sDtaFim) & "' " & vbCrLf &
               " ORDER BY IP.COD_LOJA, CAST(IP.NRO_INVENTARIO AS INT), IP.DSC_PRODUTO " & vbCrLf
    End Function

    Private Shared Function SqlTexto(ByVal sValor As String) As String
        Return ("" & sValor).Replace("'", "''")
    End Function

    ''' <summary>"01" or "'01','02'" as a quoted list for IN.</summary>
    Private Shared Function ListaTexto(ByVal sValores As String) As String
        Dim aItens As String() = ("" & sValores).Split(","c)
        For i As Integer = 0 To aItens.Length - 1
            aItens(i) = "'" & SqlTexto(aItens(i).Trim().Trim("'"c)) & "'"
        Next
        Return String.Join(",", aItens)
    End Function

End Class
