''' <summary>
''' SQL text of the store parameters (FormPre003: the suppliers whose price lists the store takes,
''' kept in TB_PRECO_FORNECEDOR). The callers hand values in, not a command, and join several
''' statements into one batch, so the values are written into the text with their quotes doubled.
''' </summary>
Public Class ClassParametros

    ''' <summary>The store's suppliers, by trade name.</summary>
    Public Shared Function Seleciona_Preco(ByVal sCodLoja As String) As String
        Return " SELECT " & vbCrLf &
               " TB_PRECO_FORNECEDOR.COD_FABRICANTE, " & vbCrLf &
               " TB_PRECO_FORNECEDOR.COD_LOJA, " & vbCrLf &
               " TB_PRECO_FORNECEDOR.COD_USUARIO, " & vbCrLf &
               " TB_PRECO_FORNECEDOR.DTA_ULT_ALTERACAO, " & vbCrLf &
               " TB_FABRICANTE.DSC_FANTASIA " & vbCrLf &
               " FROM TB_PRECO_FORNECEDOR " & vbCrLf &
               " LEFT OUTER JOIN TB_FABRICANTE ON " & vbCrLf &
               " TB_FABRICANTE.COD_FABRICANTE = TB_PRECO_FORNECEDOR.COD_FABRICANTE " & vbCrLf &
               " WHERE " & vbCrLf &
               " TB_PRECO_FORNECEDOR.COD_LOJA = '" & Texto(sCodLoja) & "' " & vbCrLf &
               " ORDER BY TB_FABRICANTE.DSC_FANTASIA " & vbCrLf
    End Function

    ''' <summary>Suppliers whose trade name starts with sPesquisa (all of them when it is blank).</summary>
    Public Shared Function Seleciona_Fornecedor(ByVal sPesquisa As String) As String
        Return " SELECT " & vbCrLf &
               " COD_FABRICANTE, " & vbCrLf &
               " DSC_FANTASIA, " & vbCrLf &
               " DSC_RAZAO " & vbCrLf &
               " FROM TB_FABRICANTE " & vbCrLf &
               " WHERE " & vbCrLf &
               " DSC_FANTASIA LIKE '" & Texto(sPesquisa) & "%' " & vbCrLf &
               " ORDER BY DSC_FANTASIA " & vbCrLf
    End Function

    Public Shared Function Inserir_Fornecedor(ByVal sCodLoja As String, ByVal sCodFabricante As String, ByVal sCodUsuario As String) As String
        Return " INSERT INTO TB_PRECO_FORNECEDOR " & vbCrLf &
               " (COD_LOJA, COD_FABRICANTE, COD_USUARIO, DTA_ULT_ALTERACAO) " & vbCrLf &
               " VALUES ('" & Texto(sCodLoja) & "', '" & Texto(sCodFabricante) & "', '" & Texto(sCodUsuario) & "', GETDATE()); " & vbCrLf
    End Function

    Public Shared Function Deleta_Fornecedor(ByVal sCodLoja As String, ByVal sCodFabricante As String) As String
        Return " DELETE FROM TB_PRECO_FORNECEDOR " & vbCrLf &
               " WHERE COD_LOJA = '" & Texto(sCodLoja) & "' AND COD_FABRICANTE = '" & Texto(sCodFabricante) & "'; " & vbCrLf
    End Function

    Private Shared Function Texto(ByVal sValor As String) As String
        Return Trim("" & sValor).Replace("'", "''")
    End Function

End Class
