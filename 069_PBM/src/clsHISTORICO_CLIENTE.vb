''' <summary>
''' Rootobject carries a single cpf string and nothing else.
''' </summary>
Public Class clsHISTORICO_CLIENTE

    Public Class Rootobject
        Public Property cpf As String
    End Class

End Class
