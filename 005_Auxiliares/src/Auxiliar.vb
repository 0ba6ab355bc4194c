''' <summary>
''' General helpers: the cipher of the settings and passwords, value tests, paths and the closing of
''' notice forms.
''' </summary>
Public Class Auxiliar

    Public Enum TipoConexao
        Local
        ShopDono
    End Enum

    ''' <summary>Command timeout in seconds for the timed commands; 0 takes the connection's.</summary>
    Public Shared _iTimer As Integer

    ''' <summary>
    ''' Type "X" mirrors each printable character within the range space to tilde (space and tilde
    ''' swap, "0" becomes "n"), so the same call encodes and decodes; other characters stay. No other
    ''' type is known here.
    ''' </summary>
    Public Function Cript(ByVal sTexto As String, Optional ByVal cTipo As Char = "X"c) As String
        If cTipo <> "X"c Then Throw New ArgumentException("Cript: tipo '" & cTipo & "' desconhecido.")
        Dim aTexto() As Char = ("" & sTexto).ToCharArray
        For i As Integer = 0 To aTexto.Length - 1
            If aTexto(i) >= " "c AndAlso aTexto(i) <= "~"c Then aTexto(i) = ChrW(158 - AscW(aTexto(i)))
        Next
        Return New String(aTexto)
    End Function

    ''' <summary>Writes a trace line of the given kind.</summary>
    Public Sub Debug(ByVal sTexto As String, ByVal sTipo As String, ByVal bData As Boolean)
        System.Diagnostics.Trace.WriteLine(If(bData, Date.Now.ToString("dd/MM/yyyy HH:mm:ss") & " ", "") & sTipo & ": " & sTexto)
    End Sub

    ''' <summary>True when sData is a date written dd/MM/yyyy.</summary>
    Public Function TestData(ByVal sData As String) As Boolean
        Return New Data().CToD(sData) <> Date.MinValue
    End Function

    ''' <summary>True when sTexto holds digits only.</summary>
    Public Function TestNumero(ByVal sTexto As String) As Boolean
        sTexto = ("" & sTexto).Trim
        Return sTexto <> String.Empty AndAlso sTexto.All(Function(c) Char.IsDigit(c))
    End Function

    ''' <summary>True when sTexto is a whole number, with or without a sign.</summary>
    Public Function TestNumeroInt(ByVal sTexto As String) As Boolean
        Dim iValor As Integer
        Return Integer.TryParse(("" & sTexto).Trim, Globalization.NumberStyles.AllowLeadingSign, Globalization.CultureInfo.InvariantCulture, iValor)
    End Function

    ''' <summary>Ends sPath with sSeparador when it does not already end with it.</summary>
    Public Sub AjeitaPath(ByRef sPath As String, ByVal sSeparador As String)
        sPath = "" & sPath
        If Not sPath.EndsWith(sSeparador) Then sPath &= sSeparador
    End Sub

    ''' <summary>Minimizes the program's windows except the modal one, leaving the desktop in view.</summary>
    Public Sub MostrarDesktop()
        For Each oForm As Form In Application.OpenForms
            If Not oForm.Modal Then oForm.WindowState = FormWindowState.Minimized
        Next
    End Sub

    ''' <summary>A number as the data files write it, with a point for decimals; blank is zero.</summary>
    Public Function IXROVELStrToFloat(ByVal sValor As String) As Decimal
        Return CDec(Val(("" & sValor).Trim))
    End Function

    ''' <summary>The whole number at the start of sValor; blank is zero.</summary>
    Public Function IXROVELStrToInt(ByVal sValor As String) As Integer
        Return CInt(Fix(Val(("" & sValor).Trim)))
    End Function

    ''' <summary>Closes the notice form, if any.</summary>
    Public Shared Sub FechaShow(ByVal oForm As Form)
        If oForm IsNot Nothing AndAlso Not oForm.IsDisposed Then oForm.Close()
    End Sub

    ''' <summary>Closes the notice form, if any, and clears the caller's reference.</summary>
    Public Shared Sub FechaShowAndNull(ByRef oForm As Form)
        FechaShow(oForm)
        oForm = Nothing
    End Sub

End Class
