''' <summary>
''' The answer of the Bloco X service's ConsultarPendenciasContribuinte, as FormExibirPendencias
''' shows it: the operation's situation, the pending items per ECF (Redução Z) and of the stock.
''' </summary>
Public Class XML_Resposta_CPC

    Public Class RespostaConsultarPendenciasContribuinte
        Public SituacaoOperacaoCodigo As String
        Public SituacaoOperacaoDescricao As String
        ''' <summary>yyyy-MM-dd, or empty when no obligation has started.</summary>
        Public DataInicioObrigacao As String
        Public TransmiteEstoque As Boolean
        Public ReducoesZ As New List(Of Ecf)
        Public Estoques As Estoques
    End Class

    Public Class Ecf
        Public NumeroFabricacaoEcf As String
        Public SituacaoPafEcfCodigo As String
        Public SituacaoPafEcfDescricao As String
        Public QuantidadePendencias As Integer
        Public QuantidadeAvisos As Integer
        Public Pendencias As New List(Of Pendencia)
        Public Avisos As New List(Of Aviso)
    End Class

    Public Class Estoques
        Public QuantidadePendencias As Integer
        Public QuantidadeAvisos As Integer
        Public Estoque As New List(Of clsEstoque)
    End Class

    Public Class clsEstoque
        ''' <summary>yyyy-MM-dd.</summary>
        Public DataReferencia As String
        Public Pendencias As New List(Of Pendencia)
        Public Avisos As New List(Of Aviso)
    End Class

    Public Class Pendencia
        Public Codigo As String
        Public Descricao As String
        Public Quantidade As Integer
        Public Recibos As New List(Of String)
    End Class

    Public Class Aviso
        Public Codigo As String
        Public Descricao As String
    End Class

End Class
