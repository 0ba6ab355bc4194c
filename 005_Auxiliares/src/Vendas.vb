''' <summary>The kind of movement a sale summary (Vendas) records.</summary>
Public Enum VendaTipoMovimentacao
    Venda
    Devolucao
    ORCAMENTO
End Enum

''' <summary>What a sale summary's movement is for.</summary>
Public Enum VendaFinalidadeVenda
    VENDA_OU_ORCAMENTO
    Devolucao
    Quitacao
End Enum

''' <summary>The totals of a sale summary.</summary>
Public Class VendaTotal
    Public Property ValorVendaBruto As Decimal
    Public Property ValorVendaTroco As Decimal
End Class

''' <summary>The summary of the sale, return or settlement that 004's checkout closes or cancels.</summary>
Public Class Vendas
    Public Property CodLoja As String
    Public Property NroVenda As String
    Public Property DtaHraVenda As String
    Public Property NroOrcamento As String
    Public Property DtaHraOrcamento As String
    Public Property TipoVenda As VendaTipoMovimentacao
    Public Property FinalidadeVenda As VendaFinalidadeVenda
    Public Property Totais As VendaTotal
End Class
