''' <summary>
''' Data shapes with no behavior. Rootobject carries plano, matricula, dtNascimento, descontoFolha
''' and a list of Itens. Each item holds an EAN, a quantity, pmc and pvf prices, a continuous-use
''' flag, and dtReceita, CR, ufCR and codigoNoCR.
''' </summary>
Public Class clsPSWS_AUTORIZACOES
    'Pagamento 
    Public Class Rootobject
        Public Property itens As List(Of Itens)
        Public Property plano As Integer
        Public Property matricula As String
        Public Property dtNascimento As String
        Public Property descontoFolha As Boolean
    End Class

    Public Class Itens
        Public Property ean As Long
        Public Property qtde As Integer
        Public Property pmc As Decimal
        Public Property pvf As Decimal
        Public Property usoContinuo As Boolean
        Public Property dtReceita As String
        Public Property CR As String
        Public Property ufCR As String
        Public Property codigoNoCR As String
    End Class
End Class
