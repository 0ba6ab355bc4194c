' Holds one client record for exchange with the API, combining reply fields (a success flag, a
' message, a number or a list of numbers) with registration data, addresses and contacts. How it
' is serialized comes from the base class and the settings given in the JsonClass attribute.
Imports Auxiliares
Imports Auxiliares.JSONWelsarel

Namespace API
    <JsonClass(DoNotLowerCaseFirstLetter:=True, SerializeNullValues:=False)>
    Public Class PostClientes
        Inherits CustomJavaScriptSerializer

        ''' <summary>
        ''' Nullable, so this can stay unset when the object carries registration data instead of a
        ''' reply; Numero below works the same way.
        ''' </summary>
        Public Property Sucesso As Boolean?

        Public Property Messagem As String

        Public Property Numero As Integer?

        Public Property Numeros As Integer()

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

        Public Property Enderecos As Endereco()

        Public Property Contatos As Contato()

        ''' <summary>
        ''' All dates are kept as strings, so their format is whatever the caller or the API
        ''' supplies, and nothing here parses or checks them.
        ''' </summary>
        Public Property DataNascimento As String

        Public Property DataCadastro As String

        Public Property DataValidadeCadastro As String

        ''' <summary>
        ''' This Decimal and the Boolean flags are not nullable, so they hold 0 or False when never
        ''' assigned.
        ''' </summary>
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

        Public Property IndIEDest As String

        Public Property SubstitutoTributario As Boolean

        Public Property OrgaoPublico As Boolean

        Public Property Socios As String

        Public Property Observacoes As String

    End Class
End Namespace
