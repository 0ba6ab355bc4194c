''' <summary>
''' Data-only container with no methods: Rootobject nests one Transacao and one Cadastro. Transacao
''' has the same fields as clsPSWS_INICIAR_VENDA_RET.Rootobject, but they are distinct types, so
''' values must be copied field by field. Every Cadastro field, cep and data_nascimento included, is
''' a plain String with no parsing or checks.
''' </summary>
Public Class clsPSWS_INICIAR_VENDA_COMPLETO_RET
    Public Class Rootobject
        Public Property transacao As Transacao
        Public Property cadastro As Cadastro
    End Class

    Public Class Transacao
        Public Property status As Integer
        Public Property msg As String
        Public Property nomecliente As String
        Public Property cpf As String
        Public Property cartao As String
        Public Property autorizacao As Integer
    End Class

    Public Class Cadastro
        Public Property endereco As String
        Public Property numero As String
        Public Property complemento As String
        Public Property bairro As String
        Public Property cep As String
        Public Property telefone As String
        Public Property sexo As String
        Public Property data_nascimento As String
        Public Property id_endereco As String
        Public Property cidade As String
        Public Property codigo_municipio As String
        Public Property uf As String
        Public Property uf_ibge As String
    End Class
End Class
