''' <summary>
''' Rootobject carries an overall status, msg and nomecliente plus a produtos list; each Produto
''' repeats status and msg per item, alongside quantidade_cancelada and a Decimal preco_liquido.
''' </summary>
Public Class clsCANCELAR_PRODUTOS_RET

    Public Class Rootobject
        Public Property status As Integer
        Public Property msg As String
        Public Property nomecliente As String
        Public Property produtos As List(Of Produto)
    End Class

    Public Class Produto
        Public Property ean As String
        Public Property codigo_interno As String
        Public Property quantidade_cancelada As Integer
        Public Property preco_liquido As Decimal
        Public Property status As Integer
        Public Property msg As String
    End Class

End Class
