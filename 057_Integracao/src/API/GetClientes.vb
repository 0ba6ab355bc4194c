' Describes the response for one registered person: a success flag, a message and a Pessoa record
' that holds its addresses and contacts as arrays. The class adds no logic of its own, so any
' reading or writing goes through its CustomJavaScriptSerializer base and the JsonClass options.
Imports Auxiliares.JSONWelsarel

Namespace API
<JsonClass(DoNotLowerCaseFirstLetter:=True, SerializeNullValues:=False)>
    Public Class GetClientes
    Inherits CustomJavaScriptSerializer

    ''' <summary>
    ''' Sucesso starts as False and Pessoa as Nothing until they are assigned, so an unset response
    ''' reads as a failure with no record.
    ''' </summary>
    Public Property Sucesso As Boolean
    Public Property Messagem As String
    Public Property Pessoa As Pessoas

    Public Class Pessoas

        Public Property Numero As Integer
        Public Property CpfCnpj As String
        Public Property Nome As String
        Public Property NomeFantasia As String
        Public Property RG As String
        Public Property Status As String
        Public Property TelefoneComercial As String
        Public Property TelefoneResidencial As String
        Public Property TelefoneCelular As String
        Public Property Fax As String
        Public Property Email As String
        ''' <summary>
        ''' Both arrays start as Nothing rather than empty, so code that loops over them has to
        ''' check for Nothing first.
        ''' </summary>
        Public Property Enderecos As Endereco()
        Public Property Contatos As Contato()
        ''' <summary>
        ''' The dates here are plain strings, so the type enforces no format and any parsing is left
        ''' to the caller.
        ''' </summary>
        Public Property DataNascimento As String
        Public Property DataCadastro As String
        Public Property DataValidadeCadastro As String
        Public Property LimiteCredito As Decimal
        Public Property DataValidadeLimiteCredito As String
        Public Property LocalDeTrabalho As String
        Public Property Cargo As String
        Public Property Cliente As Boolean
        Public Property Fornecedor As Boolean
        Public Property Transportador As Boolean
        Public Property Obra As Boolean
        Public Property Funcionario As Boolean
        Public Property SimplesNacional As Boolean
        Public Property InscricaoMunicipal As String
        Public Property InscricaoEstadual As String
        Public Property IndIEDest As String ' Conforme definição na nota fiscal eletrônica
        Public Property SubstitutoTributario As Boolean
        Public Property OrgaoPublico As Boolean
        Public Property Socios As String
        Public Property Observacoes As String

    End Class

    ''' <summary>
    ''' Endereco and Contato are nested in GetClientes, not in Pessoas, despite the indentation.
    ''' Here Numero is a String, while the person's Numero is an Integer.
    ''' </summary>
    Public Class Endereco

        Public Property CpfCnpj As String
        Public Property Logradouro As String
        Public Property Numero As String
        Public Property Complemento As String
        Public Property Bairro As String
        Public Property Cidade As String
        Public Property UF As String
        Public Property Descricao As String
        Public Property CEP As String
        Public Property Ativo As Boolean
        Public Property Principal As Boolean
        Public Property Cobranca As Boolean

    End Class

    Public Class Contato

        Public Property Nome As String
        Public Property Telefone As String
        Public Property Email As String
        Public Property Cargo As String
        Public Property Ativo As Boolean

    End Class

End Class
End Namespace
