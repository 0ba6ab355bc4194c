Imports System.Globalization

''' <summary>
''' SQL of the supplier price communication. The promotion texts it shares with the promotion
''' screen come from CommandPromocao.
''' </summary>
Public Class CommandPreco
    Inherits FormPrm001.CommandPromocao

    ''' <summary>The store's products with the prices, margin and pack size the new prices are set against.</summary>
    Public Shared Function Produtos(ByVal sCodLoja As String) As String
        Return " SELECT " & vbCrLf &
               " TB_PRODUTO_BASICO.COD_PRODUTO, " & vbCrLf &
               " TB_PRODUTO_BASICO.DSC_PRODUTO, " & vbCrLf &
               " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_VENDA,0) AS VALOR_VENDA, " & vbCrLf &
               " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_COMPRA,0) AS VALOR_COMPRA, " & vbCrLf &
               " ISNULL(TB_PRODUTO_ESTOQUE.QTA_EMBALAGEM,0) AS QTA_EMBALAGEM, " & vbCrLf &
               " ISNULL(TB_PRODUTO_ESTOQUE.PER_MARGEM,0) AS PER_MARGEM, " & vbCrLf &
               " ISNULL(TB_PRODUTO_ESTOQUE.FLG_MARGEM,'N') AS FLG_MARGEM " & vbCrLf &
               " FROM TB_PRODUTO_BASICO " & vbCrLf &
               " INNER JOIN TB_PRODUTO_ESTOQUE ON " & vbCrLf &
               " TB_PRODUTO_ESTOQUE.COD_PRODUTO = TB_PRODUTO_BASICO.COD_PRODUTO " & vbCrLf &
               " WHERE " & vbCrLf &
               " TB_PRODUTO_ESTOQUE.COD_LOJA = '" & Replace(sCodLoja, "'", "''") & "' "
    End Function

    ''' <summary>
    ''' The item fields of the supplier's price layout, each with the ICMS rate sAliq whose price
    ''' columns the web server's answer is read from.
    ''' </summary>
    Public Shared Function LayoutWs(ByVal sAliq As String, ByVal sCodFabricante As String) As String
        Return " SELECT " & vbCrLf &
               " TB_CAMPOS.DSC_CAMPO, " & vbCrLf &
               " TB_ARQUIVO_LAYOUT.NUM_INICIO, " & vbCrLf &
               " TB_ARQUIVO_LAYOUT.NUM_FINAL, " & vbCrLf &
               " TB_ARQUIVO_LAYOUT.NUM_TAMANHO, " & vbCrLf &
               " ISNULL(TB_ARQUIVO_LAYOUT.QTA_CASAS,0) AS QTA_CASAS, " & vbCrLf &
               " TB_ARQUIVO_LAYOUT.FLAG_DECIMAL, " & vbCrLf &
               " " & Decimal.Parse(sAliq, CultureInfo.InvariantCulture).ToString(CultureInfo.InvariantCulture) & " AS PER_ALIQUOTA " & vbCrLf &
               " FROM TB_ARQUIVO_LAYOUT " & vbCrLf &
               " INNER JOIN TB_ARQUIVO_FTP ON " & vbCrLf &
               " TB_ARQUIVO_FTP.IDE_ARQUIVO_FTP = TB_ARQUIVO_LAYOUT.COD_ARQUIVO_FTP AND " & vbCrLf &
               " TB_ARQUIVO_FTP.FLAG_ARQUIVO_FTP = TB_ARQUIVO_LAYOUT.FLAG_ARQUIVO_LAYOUT " & vbCrLf &
               " INNER JOIN TB_CAMPOS ON " & vbCrLf &
               " TB_CAMPOS.COD_CAMPO = TB_ARQUIVO_LAYOUT.COD_CAMPO " & vbCrLf &
               " WHERE " & vbCrLf &
               " TB_ARQUIVO_FTP.COD_FABRICANTE = '" & Replace(sCodFabricante, "'", "''") & "' AND " & vbCrLf &
               " TB_ARQUIVO_FTP.FLAG_ARQUIVO_FTP = 'P' AND " & vbCrLf &
               " TB_ARQUIVO_LAYOUT.FLAG_REGISTRO = 'P' " & vbCrLf &
               " ORDER BY TB_ARQUIVO_LAYOUT.NUM_SEQ "
    End Function

End Class
