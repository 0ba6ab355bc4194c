' Data shapes for HTTP call results and JSON replies. One is a plain status, message and raw-body
' holder, one is a send result carrying per-line XML errors, and one is a product-list reply. Two
' are serializable classes that inherit CustomJavaScriptSerializer.
Imports Auxiliares.JSONWelsarel

Namespace API
    Public Class ClassRetornoHTTP
        Public Property RetornoCodigo As Integer
        Public Property RetornoMensagem As String
        Public Property APIRestResult As String
    End Class

    ''' <summary>
    ''' The attribute switches, as named, keep property names capitalized as written and leave null
    ''' values out of serialized output.
    ''' </summary>
    <JsonClass(DoNotLowerCaseFirstLetter:=True, SerializeNullValues:=False)>
    Public Class ClassRetornoEnvioVendaSistema
        Inherits CustomJavaScriptSerializer
        Public Property Codigo As Integer
        Public Property Mensagem As String
        Public Property XMLErros As List(Of Xmlerro)
        ''' <summary>
        ''' One entry per reported problem, with the line it refers to, its text and whether it is
        ''' critical.
        ''' </summary>
        Public Class Xmlerro
            Inherits CustomJavaScriptSerializer
            Public Property Linha As Integer
            Public Property Erro As String
            Public Property Critico As Boolean
        End Class
    End Class

    <JsonClass(DoNotLowerCaseFirstLetter:=True, SerializeNullValues:=False)>
    Public Class ClassRetornoProdutos
        Inherits CustomJavaScriptSerializer
        <JsonProperty("@odata.context")>
        Public Property odatacontext As String
        ''' <summary>
        ''' Lower-case name matching the JSON "value" key; each entry is a Value holding a code, a
        ''' name and a modality.
        ''' </summary>
        Public Property value As List(Of Value)
        Public Property Message As String
    End Class

    Public Class Value
        Public Property Codigo As Integer
        Public Property Nome As String
        Public Property Modalidade As String
    End Class

End Namespace
