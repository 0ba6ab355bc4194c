Imports System.Globalization

''' <summary>
''' SQL of the transfer screen that StringConexao does not hold: the transfer's items, which the
''' screen joins into one batch per transfer (so each item's values are written into its text), and
''' the removal of a transfer whose items could not be written.
''' </summary>
Public Class CommandTransferencia

    ''' <summary>
    ''' One item of transfer sNroTransLoja in TB_ITENS_MOVIMENTACAO, as the store-online screen writes
    ''' it: the ordering store, the item's sequence, the stock it had, and sPrimeiro "S" when it is the
    ''' product's first movement of the day.
    ''' </summary>
    Public Shared Function InserirTransLojaProd(ByVal dEstoque As Decimal, ByVal dQtdPedido As Decimal, ByVal dQtdAtendido As Decimal,
                                                ByVal dQtdRecebido As Decimal, ByVal dCompra As Decimal, ByVal dPMU As Decimal,
                                                ByVal sNroTransLoja As String, ByVal sCodProduto As String, ByVal sFlgMovimentacao As String,
                                                ByVal sCodLoja As String, ByVal sDtaMovimentacao As String, ByVal iSeq As Integer,
                                                ByVal sFlgOperacao As String, ByVal sPrimeiro As String, ByVal sDscProduto As String,
                                                ByVal dEmbalagem As Decimal) As String
        Return " INSERT INTO TB_ITENS_MOVIMENTACAO (NRO_MOVIMENTACAO, QTD_PEDIDO, QTD_ATENDIDO, QTD_RECEBIDO, VLR_ITEM, VLR_COMPRA, VLR_PMU, " &
               " COD_PRODUTO, FLG_MOVIMENTACAO, COD_LOJA, DTA_MOVIMENTACAO, IDE_SEQFIS, DTA_ULT_ALTERACAO, QTD_ESTOQUE_ANTERIOR, QTD_ESTOQUE, " &
               " QTD_EMBALAGEM, FLG_OPERACAO, DSC_PRODUTO, FLG_PRIMEIRO) VALUES (" &
               Texto(sNroTransLoja) & ", " & Numero(dQtdPedido) & ", " & Numero(dQtdAtendido) & ", " & Numero(dQtdRecebido) & ", " &
               Numero(dCompra) & ", " & Numero(dCompra) & ", " & Numero(dPMU) & ", " & Texto(sCodProduto) & ", " & Texto(sFlgMovimentacao) & ", " &
               Texto(sCodLoja) & ", " & Texto(sDtaMovimentacao) & ", " & iSeq & ", GETDATE(), " & Numero(dEstoque) & ", " & Numero(dEstoque) & ", " &
               Numero(dEmbalagem) & ", " & Texto(sFlgOperacao) & ", " & Texto(sDscProduto) & ", " & Texto(sPrimeiro) & ")" & vbNewLine
    End Function

    ''' <summary>Removes the transfer @NROTRANSLOJA.</summary>
    Public Shared Function DeleteTransferencia() As String
        Return " DELETE FROM TB_TRANSLOJA WHERE NRO_TRANSLOJA = @NROTRANSLOJA "
    End Function

    Private Shared Function Texto(ByVal sValor As String) As String
        Return "'" & If(sValor, String.Empty).Replace("'", "''") & "'"
    End Function

    Private Shared Function Numero(ByVal dValor As Decimal) As String
        Return dValor.ToString(CultureInfo.InvariantCulture)
    End Function

End Class
