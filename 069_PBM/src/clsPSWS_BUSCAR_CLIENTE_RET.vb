''' <summary>
''' Reply of the PrevSaude beneficiary search: the customers found for the name,
''' CPF or card asked.
''' </summary>
Public Class clsPSWS_BUSCAR_CLIENTE_RET

    Public Class Rootobject
        Public Property clientes As List(Of Cliente)
        Public Property status As Integer
        Public Property msg As String
    End Class

    Public Class Cliente
        Public Property nome As String
        Public Property numero_cartao As String
        Public Property cpf As String
        Public Property telefone As String
        Public Property endereco As String
    End Class

End Class
