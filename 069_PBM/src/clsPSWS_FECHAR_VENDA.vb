''' <summary>
''' Request closing a sale: authorization and NSU numbers, the point of sale, the items sold with
''' quantities, and a list of receipt data.
''' </summary>
Public Class clsPSWS_FECHAR_VENDA

    Class Rootobject
        Public Property autorizacao As Integer
        Public Property cupom As System.Collections.Generic.List(Of DadosCupom)
        Public Property itens As System.Collections.Generic.List(Of Itens)
        Public Property nsu As Integer
        Public Property pdv As String
    End Class

    Class Itens
        Public Property ean As Long
        Public Property qtdeVendida As Integer
    End Class

    Class DadosCupom
        ''' <summary>
        ''' Each receipt entry has a list of SAT key and code pairs alongside an ECF receipt string.
        ''' </summary>
        Public Property cupomESAT As System.Collections.Generic.List(Of DadosSAT)
        Public Property cupomECF As String
    End Class

    Class DadosSAT
        Public Property chave As String
        Public Property codigo As String
    End Class
End Class
