' Holds one client's CNPJCPF and two date values as plain strings with simple get/set properties
' and no validation, serialized through the CustomJavaScriptSerializer base using the JsonClass
' options set on the class.
Imports Auxiliares.JSONWelsarel

<JsonClass(DoNotLowerCaseFirstLetter:=True, SerializeNullValues:=False)>
Public Class ClientesTXT
     Inherits CustomJavaScriptSerializer

    Private pCNPJCPF As String
    Private pDataControle As String
    Private pDataUltAlteracao As String

    Public Property CNPJCPF As String
        Get
            Return pCNPJCPF
        End Get
        Set(value As String)
            pCNPJCPF = value
        End Set
    End Property

    Public Property DataControle As String
        Get
            Return pDataControle
        End Get
        Set(value As String)
            pDataControle = value
        End Set
    End Property

    Public Property DataUltAlteracao As String
        Get
            Return pDataUltAlteracao
        End Get
        Set(value As String)
            pDataUltAlteracao = value
        End Set
    End Property
End Class
