''' <summary>
''' SQL text of the price-checker export. The callers hand in the store's code, not a command, so it
''' is written into the text with its quotes doubled.
''' </summary>
Public Class Comando

    ''' <summary>The stores (COD_LOJA, DSC_LOJA), sLoja first, so the list opens on it.</summary>
    Public Shared Function ListaLoja(ByVal sLoja As String) As String
        Return " SELECT COD_LOJA, DSC_LOJA FROM TB_EMPRESAS " & vbCrLf &
               " ORDER BY CASE WHEN COD_LOJA = '" & Texto(sLoja) & "' THEN 0 ELSE 1 END, DSC_LOJA "
    End Function

    ''' <summary>A row when the store's product view (VW_PRODUTOS_ and the store's code) exists.</summary>
    Public Shared Function ConsultaView(ByVal sLoja As String) As String
        Return " SELECT name FROM sys.views WHERE name = '" & Texto(Visao(sLoja)) & "' "
    End Function

    ''' <summary>Creates the store's product view: code, description and sale price, as the export file holds them.</summary>
    Public Shared Function CriaViewProdutos(ByVal sLoja As String) As String
        Return " CREATE VIEW [" & Visao(sLoja).Replace("]", "]]") & "] AS " & vbCrLf & Produtos(sLoja)
    End Function

    ''' <summary>The store's products with their sale price (COD_PRODUTO, DSC_PRODUTO, VALOR_VENDA), by description.</summary>
    Public Shared Function ListaProduto(ByVal sLoja As String) As String
        Return Produtos(sLoja) & " ORDER BY B.DSC_PRODUTO "
    End Function

    Private Shared Function Produtos(ByVal sLoja As String) As String
        Return " SELECT B.COD_PRODUTO, B.DSC_PRODUTO, E.VALOR_VENDA " & vbCrLf &
               " FROM TB_PRODUTO_BASICO B " & vbCrLf &
               " INNER JOIN TB_PRODUTO_ESTOQUE E ON E.COD_PRODUTO = B.COD_PRODUTO " & vbCrLf &
               " WHERE E.COD_LOJA = '" & Texto(sLoja) & "' " & vbCrLf
    End Function

    Private Shared Function Visao(ByVal sLoja As String) As String
        Return "VW_PRODUTOS_" & ("" & sLoja).Trim
    End Function

    Private Shared Function Texto(ByVal sValor As String) As String
        Return ("" & sValor).Replace("'", "''")
    End Function

End Class
