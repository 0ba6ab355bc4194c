Module MyExtensions

    <System.Runtime.CompilerServices.Extension()>
    Public Function Parametro(ByVal sTexto As String, ByVal sParam As String, ByVal oConteudo As Object, Optional ByVal bSemAspas As Boolean = False, Optional ByVal bLiteralString As Boolean = False) As String
        ' Nothing and DBNull both become the bare keyword NULL, without quotes.
        If oConteudo Is Nothing OrElse oConteudo Is DBNull.Value Then
            sTexto = TrocarParametro(sTexto, sParam, "NULL")
        ElseIf oConteudo.GetType Is GetType(String) OrElse oConteudo.GetType Is GetType(Char) Then
            ' Single quotes are doubled unless bLiteralString is set, so O'Brien becomes O''Brien.
            If oConteudo.ToString.IndexOf("'") > -1 AndAlso Not bLiteralString Then
                oConteudo = oConteudo.ToString.Replace("'", "''")
            End If
            If bSemAspas Then
                sTexto = TrocarParametro(sTexto, sParam, oConteudo.ToString)
            Else
                sTexto = TrocarParametro(sTexto, sParam, Auxiliares.Publicas.objSTR.QuotedStr(oConteudo.ToString, True))
            End If
        ElseIf oConteudo.GetType Is GetType(Date) Then
            sTexto = TrocarParametro(sTexto, sParam, Auxiliares.Publicas.objSTR.QuotedStr(Auxiliares.Publicas.objDATA.DToST(CDate(oConteudo), False), True))
        ElseIf oConteudo.GetType Is GetType(Boolean) Then
            sTexto = TrocarParametro(sTexto, sParam, If(CBool(oConteudo), "true", "false"))
        ElseIf oConteudo.GetType Is GetType(Short) OrElse oConteudo.GetType Is GetType(Integer) OrElse oConteudo.GetType Is GetType(Long) OrElse oConteudo.GetType Is GetType(Byte) OrElse oConteudo.GetType Is GetType(SByte) OrElse oConteudo.GetType Is GetType(UShort) OrElse oConteudo.GetType Is GetType(UInteger) OrElse oConteudo.GetType Is GetType(ULong) Then
            sTexto = TrocarParametro(sTexto, sParam, oConteudo.ToString)
        ElseIf oConteudo.GetType Is GetType(Decimal) OrElse oConteudo.GetType Is GetType(Double) OrElse oConteudo.GetType Is GetType(Single) Then
            ' A culture that prints 1,5 still yields 1.5 here.
            sTexto = TrocarParametro(sTexto, sParam, oConteudo.ToString.Replace(",", "."))
        End If
        ' Values of any other type leave the placeholder in place.
        Return sTexto
    End Function

    Private Function TrocarParametro(ByVal sTexto As String, ByVal sParam As String, ByVal sValor As String) As String
        ' The (?!\w) lookahead keeps @id from matching inside @idade. The lambda inserts sValor
        ' verbatim, so a "$" in the value is not read as a substitution token.
        Return Text.RegularExpressions.Regex.Replace(sTexto, "@" & Text.RegularExpressions.Regex.Escape(sParam) & "(?!\w)", Function(m) sValor)
    End Function

End Module
