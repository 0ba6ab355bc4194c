''' <summary>
''' Rootobject pairs a status and msg with a historico list; every Historico field, including
''' quantidade, desconto_percent and valor_total, is a String, so numeric use needs parsing.
''' </summary>
Public Class clsHISTORICO_CLIENTE_RET

    Public Class Rootobject
        Public Property historico As List(Of Historico)
        Public Property status As Integer
        Public Property msg As String
    End Class

    Public Class Historico
        Public Property nome As String
        Public Property ean As String
        Public Property data As String
        Public Property quantidade As String
        Public Property desconto_percent As String
        Public Property valor_total As String
        Public Property vendedor As String
    End Class

End Class
