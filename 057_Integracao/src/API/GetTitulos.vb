' Describes a response that lists financial titles: a success flag, a message and an array of
' Titulo records. The class adds no logic beyond its CustomJavaScriptSerializer base.
Imports Auxiliares.JSONWelsarel

Namespace API

<JsonClass(DoNotLowerCaseFirstLetter:=True, SerializeNullValues:=False)>
Public Class GetTitulos
        Inherits CustomJavaScriptSerializer

Public Property Sucesso As Boolean
    Public Property Messagem As String
    Public Property Titulos As Titulo()

    Public Class Titulo

        Public Property Numero As Integer
        Public Property CpfCnpj As String
        Public Property DataEmissao As String
        Public Property DataVencimento As String
        Public Property DataBaixa As String
        Public Property Historico As String
        Public Property Status As String
        Public Property TipoDocumento As String
        Public Property NumDocOrigem As String
        Public Property Parcela As Integer
        Public Property FormaPagamento As String
        Public Property Valor As Decimal
        Public Property ValorLiquido As Decimal
        ''' <summary>
        ''' Valor, ValorLiquido and Saldo are Decimal, so they hold exact decimal amounts and start
        ''' at 0 when unset.
        ''' </summary>
        Public Property Saldo As Decimal

    End Class

End Class
    End Namespace
