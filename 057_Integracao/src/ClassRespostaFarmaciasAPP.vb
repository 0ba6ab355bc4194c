Public Class ClassRespostaFarmaciasAPP
    ''' <summary>
    ''' Keeps the JSON field name as written and omits null values.
    ''' </summary>
    <Auxiliares.JSONWelsarel.JsonClass(DoNotLowerCaseFirstLetter:=True, SerializeNullValues:=False)>
    Class RetornoAPI
        Inherits Auxiliares.JSONWelsarel.CustomJavaScriptSerializer

        ''' <summary>
        ''' O campou JSON é message
        ''' </summary>
        Public Property message As String

    End Class
End Class
