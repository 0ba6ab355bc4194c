''' <summary>
''' Replaces every "@" plus parameter-name marker in the text with a literal for the given value,
''' formatted according to the value's exact runtime type, and returns the new text.
''' </summary>
Module MyExtensions
    <System.Runtime.CompilerServices.Extension()>
    Public Function Parametro(sTexto As String, sParam As String, oConteudo As Object, Optional ByVal bSemAspas As Boolean = False) As String
        ' Nothing becomes the bare word NULL, whatever bSemAspas says.
        If oConteudo Is Nothing Then
            sTexto = sTexto.Replace("@" & sParam, "NULL")

        ElseIf oConteudo.GetType = GetType(String) OrElse oConteudo.GetType = GetType(Char) Then
            If bSemAspas Then
                sTexto = sTexto.Replace("@" & sParam, oConteudo.ToString)
            Else
                sTexto = sTexto.Replace("@" & sParam, Auxiliares.Publicas.objSTR.QuotedStr(oConteudo.ToString, True))
            End If

        ElseIf oConteudo.GetType = GetType(Date) Then
            Dim objData As Auxiliares.Data = New Auxiliares.Data
            ' With bSemAspas the DToST text is inserted as is, without QuotedStr.
            If bSemAspas Then
                sTexto = sTexto.Replace("@" & sParam, objData.DToST(CDate(oConteudo), False))
            Else
                sTexto = sTexto.Replace("@" & sParam, Auxiliares.Publicas.objSTR.QuotedStr(objData.DToST(CDate(oConteudo), False), True))
            End If
            objData = Nothing

        ElseIf oConteudo.GetType = GetType(Boolean) Then
            sTexto = sTexto.Replace("@" & sParam, If(CBool(oConteudo), "true", "false"))

        ElseIf oConteudo.GetType = GetType(Int16) OrElse oConteudo.GetType = GetType(Int32) OrElse oConteudo.GetType = GetType(Int64) Then
            sTexto = sTexto.Replace("@" & sParam, oConteudo.ToString)

        ElseIf oConteudo.GetType = GetType(Decimal) OrElse oConteudo.GetType = GetType(Double) Then
            ' A decimal comma becomes a dot, so 3,5 formatted under a comma culture is written as
            ' 3.5.
            sTexto = sTexto.Replace("@" & sParam, oConteudo.ToString.Replace(",", "."))

        End If

        Return sTexto
    End Function
End Module
