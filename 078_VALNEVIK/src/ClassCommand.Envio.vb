Partial Public Class ClassCommand

    ''' <summary>The payments of a sale: @CODLOJA, @NROVENDA, @DTAHRAVENDA.</summary>
    Public Shared Function PagamentoVenda() As String
        Return " SELECT * FROM TB_PAGAMENTOS (NOLOCK) " & vbCrLf &
               " WHERE COD_LOJA = @CODLOJA AND NRO_PAGAMENTO = @NROVENDA AND DTA_HRA_MOVIMENTACAO = @DTAHRAVENDA " & vbCrLf &
               " ORDER BY IDE_SEQFIS "
    End Function

    ''' <summary>The earliest sale of the day @DIA changed since @DESDE: @CODLOJA, @DIA, @DESDE.</summary>
    Public Shared Function VendaAlterada() As String
        Return " SELECT MIN(DTA_HRA_VENDA) FROM TB_VENDAS (NOLOCK) " & vbCrLf &
               " WHERE COD_LOJA = @CODLOJA AND DTA_HRA_VENDA >= @DIA AND DTA_HRA_VENDA < DATEADD(DAY, 1, @DIA) AND DTA_ULT_ALTERACAO >= @DESDE "
    End Function

End Class
