''' <summary>
''' Data-only container with no methods: Rootobject is the top type and holds status and text fields
''' plus lists of nested Iten and Mensagen objects. The brackets on [error] let a Visual Basic
''' keyword serve as a property name.
''' </summary>
Public Class clsPSWS_FECHAR_VENDA_RET
    Public Class Rootobject
        Public Property codigo As String
        Public Property mensagem As String
        Public Property status As Integer
        Public Property [error] As String
        Public Property exception As String
        Public Property message As String
        Public Property codigoVenda As Integer
        Public Property situacao As String
        Public Property cupomVinculado As String
        Public Property mensagens As List(Of Mensagen)
        Public Property itens As List(Of Iten)
    End Class

    Public Class Iten
        Public Property ean As Long
        Public Property qtdeVendida As Integer
        Public Property situacao As String
    End Class

    Public Class Mensagen
        Public Property mensagem As String
    End Class
End Class
