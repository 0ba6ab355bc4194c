''' <summary>
''' Request listing the items to cancel, each by EAN with the quantity returned.
''' </summary>
Public Class clsPSWS_CANCELAR_PRODUTOS

    Class Rootobject
        Public Property itens As System.Collections.Generic.List(Of Iten)
    End Class

    Class Iten
        Public Property ean As Long
        Public Property qtdeDevolvida As Integer
    End Class

End Class
