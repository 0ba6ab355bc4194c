''' <summary>
''' Request body for a client lookup: a key string with a numeric type.
''' </summary>
Public Class clsPSWS_BUSCAR_CLIENTE

    Class Rootobject
        Public Property chave As String
        Public Property tipo As Integer
    End Class

End Class
