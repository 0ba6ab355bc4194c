''' <summary>
''' Text helpers for SQL literals, fixed-width fields and delimited lists.
''' </summary>
Public Class SStrings

    ''' <summary>
    ''' With bSimples, the text between single quotes with its own single quotes doubled, as a SQL
    ''' literal; without it, between double quotes.
    ''' </summary>
    Public Function QuotedStr(ByVal sTexto As String, Optional ByVal bSimples As Boolean = True) As String
        If bSimples Then Return "'" & ("" & sTexto).Replace("'", "''") & "'"
        Return """" & sTexto & """"
    End Function

    ''' <summary>QuotedStr undone: the text without its enclosing quotes, single quotes undoubled with bSimples.</summary>
    Public Function RetQuotedStr(ByVal sTexto As String, Optional ByVal bSimples As Boolean = True) As String
        Dim sAspas As String = If(bSimples, "'", ControlChars.Quote)
        sTexto = "" & sTexto
        If sTexto.Length >= 2 AndAlso sTexto.StartsWith(sAspas) AndAlso sTexto.EndsWith(sAspas) Then sTexto = sTexto.Substring(1, sTexto.Length - 2)
        Return If(bSimples, sTexto.Replace("''", "'"), sTexto)
    End Function

    ''' <summary>
    ''' The digits of a CPF (11) as 000.000.000-00 or of a CNPJ (14) as 00.000.000/0000-00; any
    ''' other text comes back as it is.
    ''' </summary>
    Public Function FormatCnpjCpf(ByVal sCnpjCpf As String) As String
        sCnpjCpf = ("" & sCnpjCpf).Trim
        If sCnpjCpf.Length = 11 AndAlso IsNumeric(sCnpjCpf) Then Return sCnpjCpf.Substring(0, 3) & "." & sCnpjCpf.Substring(3, 3) & "." & sCnpjCpf.Substring(6, 3) & "-" & sCnpjCpf.Substring(9, 2)
        If sCnpjCpf.Length = 14 AndAlso IsNumeric(sCnpjCpf) Then Return sCnpjCpf.Substring(0, 2) & "." & sCnpjCpf.Substring(2, 3) & "." & sCnpjCpf.Substring(5, 3) & "/" & sCnpjCpf.Substring(8, 4) & "-" & sCnpjCpf.Substring(12, 2)
        Return sCnpjCpf
    End Function

    ''' <summary>The iPos-th piece (from 1) of sTexto cut at each sSeparador, or "" when there is none.</summary>
    Public Function RetString(ByVal sTexto As String, ByVal sSeparador As String, ByVal iPos As Integer) As String
        Dim aPartes() As String = Split("" & sTexto, sSeparador)
        If iPos < 1 OrElse iPos > aPartes.Length Then Return String.Empty
        Return aPartes(iPos - 1)
    End Function

    ''' <summary>sTexto cut or filled on the right with cCaracter to iTamanho characters.</summary>
    Public Function PadR(ByVal sTexto As String, ByVal iTamanho As Integer, Optional ByVal cCaracter As Char = " "c) As String
        sTexto = "" & sTexto
        If sTexto.Length > iTamanho Then Return sTexto.Substring(0, iTamanho)
        Return sTexto.PadRight(iTamanho, cCaracter)
    End Function

    ''' <summary>sTexto cut to iTamanho characters or filled on the left with cCaracter.</summary>
    Public Function PadL(ByVal sTexto As String, ByVal iTamanho As Integer, Optional ByVal cCaracter As Char = " "c) As String
        sTexto = "" & sTexto
        If sTexto.Length > iTamanho Then Return sTexto.Substring(0, iTamanho)
        Return sTexto.PadLeft(iTamanho, cCaracter)
    End Function

    ''' <summary>How many times sProcura stands in sTexto.</summary>
    Public Function Occurs(ByVal sTexto As String, ByVal sProcura As String) As Integer
        If String.IsNullOrEmpty(sTexto) OrElse String.IsNullOrEmpty(sProcura) Then Return 0
        Return (sTexto.Length - sTexto.Replace(sProcura, String.Empty).Length) \ sProcura.Length
    End Function

    ''' <summary>sTexto cut to iTamanho characters or centred between cCaracter fillings.</summary>
    Public Function PadC(ByVal sTexto As String, ByVal iTamanho As Integer, Optional ByVal cCaracter As Char = " "c) As String
        sTexto = "" & sTexto
        If sTexto.Length >= iTamanho Then Return sTexto.Substring(0, iTamanho)
        Return sTexto.PadLeft(sTexto.Length + (iTamanho - sTexto.Length) \ 2, cCaracter).PadRight(iTamanho, cCaracter)
    End Function

    ''' <summary>PadR for text whose filling is a string (an HTML "&amp;nbsp"): each sPreenche counts as one position.</summary>
    Public Function PadRw(ByVal sTexto As String, ByVal iTamanho As Integer, ByVal sPreenche As String) As String
        sTexto = "" & sTexto
        If sTexto.Length >= iTamanho Then Return sTexto.Substring(0, iTamanho)
        Return sTexto & String.Concat(Enumerable.Repeat(sPreenche, iTamanho - sTexto.Length))
    End Function

    ''' <summary>PadC for text whose filling is a string: each sPreenche counts as one position.</summary>
    Public Function PadCw(ByVal sTexto As String, ByVal iTamanho As Integer, ByVal sPreenche As String) As String
        sTexto = "" & sTexto
        If sTexto.Length >= iTamanho Then Return sTexto.Substring(0, iTamanho)
        Dim iEsquerda As Integer = (iTamanho - sTexto.Length) \ 2
        Return String.Concat(Enumerable.Repeat(sPreenche, iEsquerda)) & sTexto & String.Concat(Enumerable.Repeat(sPreenche, iTamanho - sTexto.Length - iEsquerda))
    End Function

    ''' <summary>The position (from 1) of the iVez-th sProcura in sTexto, or 0 when it stands fewer times.</summary>
    Public Function At(ByVal sProcura As String, ByVal sTexto As String, Optional ByVal iVez As Integer = 1) As Integer
        Dim iPos As Integer = -1
        For i As Integer = 1 To iVez
            iPos = ("" & sTexto).IndexOf(sProcura, iPos + 1, StringComparison.Ordinal)
            If iPos < 0 Then Return 0
        Next
        Return iPos + 1
    End Function

    ''' <summary>sTexto with the accents and the cedilla taken off the letters.</summary>
    Public Function SemAcento(ByVal sTexto As String) As String
        Dim sDecomposto As String = ("" & sTexto).Normalize(System.Text.NormalizationForm.FormD)
        Dim oRet As New System.Text.StringBuilder
        For Each cLetra As Char In sDecomposto
            If Globalization.CharUnicodeInfo.GetUnicodeCategory(cLetra) <> Globalization.UnicodeCategory.NonSpacingMark Then oRet.Append(cLetra)
        Next
        Return oRet.ToString.Normalize(System.Text.NormalizationForm.FormC)
    End Function

    ''' <summary>True when sTexto is one of the items of sLista, each ended by sSeparador ("S;N;").</summary>
    Public Function InList(ByVal sTexto As String, ByVal sLista As String, ByVal sSeparador As String) As Boolean
        Return ("" & sLista).Split({sSeparador}, StringSplitOptions.RemoveEmptyEntries).Contains("" & sTexto)
    End Function

    ''' <summary>iTamanho spaces.</summary>
    Public Function Space(ByVal iTamanho As Integer) As String
        Return New String(" "c, Math.Max(iTamanho, 0))
    End Function

    ''' <summary>sTexto written iVezes times in a row.</summary>
    Public Function Replicate(ByVal sTexto As String, ByVal iVezes As Integer) As String
        Return String.Concat(Enumerable.Repeat("" & sTexto, Math.Max(iVezes, 0)))
    End Function

    ''' <summary>
    ''' The number in sValor (read as Auxiliar.IXROVELStrToFloat reads it) with iCasas decimals and a point as
    ''' the separator, as the data files take it; with iTamanho above 0, filled on the left with cCaracter.
    ''' </summary>
    Public Function SetPoint(ByVal sValor As String, ByVal iCasas As Integer, ByVal iTamanho As Integer, ByVal cCaracter As Char) As String
        Dim sRet As String = CDec(Val(Auxiliar.PontoDecimal(sValor))).ToString("F" & Math.Max(iCasas, 0), Globalization.CultureInfo.InvariantCulture)
        If iTamanho > 0 Then sRet = sRet.PadLeft(iTamanho, cCaracter)
        Return sRet
    End Function

End Class
