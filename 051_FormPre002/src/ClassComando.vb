''' <summary>
''' SQL text of the automatic price change. The caller hands values in, not a command, and joins
''' the statements of many products into one batch, so the values are written into the text,
''' strings with their quotes doubled and numbers with a point for decimals.
''' </summary>
Public Class ClassComando

    ''' <summary>
    ''' A price change that takes effect on a later day (sDtaValidade, yyyyMMdd): one pending TB_PRECO
    ''' row per store, product and day, replacing any row of that key; the program applies it on that
    ''' day. sTipo is how the change was made (I individual, D index, V value), sField the field
    ''' changed (C purchase, M margin, V sale).
    ''' </summary>
    Public Shared Function ProdutoPreco(ByVal sCodProd As String, ByVal sCodLoja As String, ByVal sDtaValidade As String, ByVal sDscProduto As String,
                                        ByVal dEmbalagem As Decimal, ByVal dCompra As Decimal, ByVal dMargem As Decimal, ByVal dVenda As Decimal,
                                        ByVal sTipo As String, ByVal sField As String, ByVal sUsuario As String) As String
        Dim sChave As String = " WHERE COD_LOJA = '" & Texto(sCodLoja) & "' AND COD_PRODUTO = '" & Texto(sCodProd) & "' AND DTA_VALIDADE = '" & Texto(sDtaValidade) & "' "

        Return " DELETE FROM TB_PRECO " & sChave & vbCrLf &
               " INSERT INTO TB_PRECO " & vbCrLf &
               " (COD_LOJA, COD_PRODUTO, DTA_VALIDADE, DSC_PRODUTO, QTD_EMBALAGEM, VLR_COMPRA, PER_MARGEM, VLR_VENDA, FLG_PRECO, FLG_VALOR, COD_USUARIO) " & vbCrLf &
               " VALUES ('" & Texto(sCodLoja) & "', '" & Texto(sCodProd) & "', '" & Texto(sDtaValidade) & "', '" & Texto(Left(Trim("" & sDscProduto), 50)) & "', " &
               Numero(Decimal.Truncate(dEmbalagem)) & ", " & Numero(dCompra) & ", " & Numero(dMargem) & ", " & Numero(dVenda) & ", '" &
               Texto(sTipo) & "', '" & Texto(sField) & "', '" & Texto(sUsuario) & "') " & vbCrLf
    End Function

    Private Shared Function Texto(ByVal sValor As String) As String
        Return ("" & sValor).Replace("'", "''")
    End Function

    Private Shared Function Numero(ByVal dValor As Decimal) As String
        Return dValor.ToString(Globalization.CultureInfo.InvariantCulture)
    End Function

End Class
