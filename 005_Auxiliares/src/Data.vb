Imports System.Globalization

''' <summary>
''' Date conversions between the program's text forms: dd/MM/yyyy on screen, yyyyMMdd in fields and
''' yyyyMMdd HH:mm:ss for the database, which SQL Server reads whatever its language.
''' </summary>
Public Class Data

    Private Shared ReadOnly _oCultura As CultureInfo = CultureInfo.InvariantCulture

    ''' <summary>dd/MM/yyyy (or dd/MM/yy, as a short-year mask gives it), with or without its time, to the day; text that is no date gives Date.MinValue.</summary>
    Public Function CToD(ByVal sData As String) As Date
        Dim dRet As Date
        If Date.TryParseExact(("" & sData).Trim, {"d/M/yyyy", "d/M/yy", "d/M/yyyy H:mm:ss", "d/M/yyyy H:mm"}, _oCultura, DateTimeStyles.None, dRet) Then Return dRet.Date
        Return Date.MinValue
    End Function

    ''' <summary>The date as yyyyMMdd.</summary>
    Public Function DToS(ByVal dData As Date) As String
        Return dData.ToString("yyyyMMdd", _oCultura)
    End Function

    ''' <summary>Date and time as yyyyMMdd HH:mm:ss, with the milliseconds when bMilissegundos.</summary>
    Public Function DToST(ByVal dData As Date, Optional ByVal bMilissegundos As Boolean = False) As String
        Return dData.ToString(If(bMilissegundos, "yyyyMMdd HH:mm:ss.fff", "yyyyMMdd HH:mm:ss"), _oCultura)
    End Function

    ''' <summary>The culture saved by CultureChange("A"), put back by CultureChange("V").</summary>
    Private Shared _oCulturaAnterior As CultureInfo

    ''' <summary>A date as dd/MM/yyyy.</summary>
    Public Function DToC(ByVal dData As Date) As String
        Return dData.ToString("dd/MM/yyyy", _oCultura)
    End Function

    ''' <summary>Date and time as dd/MM/yyyy HH:mm:ss.</summary>
    Public Function DToCT(ByVal dData As Date) As String
        Return dData.ToString("dd/MM/yyyy HH:mm:ss", _oCultura)
    End Function

    ''' <summary>dd/MM/yyyy to yyyyMMdd, and a month MM/yyyy to yyyyMM; text that is neither gives "".</summary>
    Public Function CToS(ByVal sData As String) As String
        Dim dData As Date = CToD(sData)
        If dData = Date.MinValue AndAlso Date.TryParseExact(("" & sData).Trim, "M/yyyy", _oCultura, DateTimeStyles.None, dData) Then Return dData.ToString("yyyyMM", _oCultura)
        If dData = Date.MinValue Then Return String.Empty
        Return DToS(dData)
    End Function

    ''' <summary>yyyyMMdd (or a date value, or dd/MM/yyyy with its time as DToCT writes it) to dd/MM/yyyy, or dd/MM/yy when bAnoCurto; anything else gives "".</summary>
    Public Function SToC(ByVal oData As Object, Optional ByVal bAnoCurto As Boolean = False) As String
        Dim dData As Date = SToD(oData)
        If dData = Date.MinValue Then dData = CToDT("" & oData)
        If dData = Date.MinValue Then Return String.Empty
        Return DToC(dData, bAnoCurto)
    End Function

    ''' <summary>yyyyMMdd (a time after it is dropped) to a date; a date value is taken as it is, and anything else gives Date.MinValue.</summary>
    Public Function SToD(ByVal oData As Object) As Date
        If TypeOf oData Is Date Then Return CDate(oData)
        Dim dRet As Date
        If Date.TryParseExact(("" & oData).Trim, {"yyyyMMdd", "yyyyMMdd HH:mm:ss"}, _oCultura, DateTimeStyles.None, dRet) Then Return dRet.Date
        Return Date.MinValue
    End Function

    ''' <summary>A date value, yyyyMMdd or dd/MM/yyyy as a date with its time; anything else gives Date.MinValue.</summary>
    Public Function DToDT(ByVal oData As Object) As Date
        If TypeOf oData Is Date Then Return CDate(oData)
        Dim dRet As Date = SToD(oData)
        If dRet = Date.MinValue Then dRet = CToD("" & oData)
        Return dRet
    End Function

    ''' <summary>True when sData is a real date written dd/MM/yyyy.</summary>
    Public Function ValidaData(ByVal sData As String) As Boolean
        Return CToD(sData) <> Date.MinValue
    End Function

    ''' <summary>
    ''' "A" saves the thread's culture and switches to pt-BR, so dates and values typed dd/MM/yyyy
    ''' and 0,00 parse; "V" puts the saved culture back.
    ''' </summary>
    Public Sub CultureChange(ByVal cModo As Char)
        Select Case Char.ToUpper(cModo)
            Case "A"c
                _oCulturaAnterior = Threading.Thread.CurrentThread.CurrentCulture
                Threading.Thread.CurrentThread.CurrentCulture = New CultureInfo("pt-BR")
            Case "V"c
                If _oCulturaAnterior IsNot Nothing Then Threading.Thread.CurrentThread.CurrentCulture = _oCulturaAnterior
                _oCulturaAnterior = Nothing
        End Select
    End Sub

    ''' <summary>yyyyMMdd HH:mm:ss, as DToST writes it (or HH:mm, or the day alone at midnight), to a date with its time; anything else gives Date.MinValue.</summary>
    Public Function SToDT(ByVal sData As String) As Date
        Dim dRet As Date
        If Date.TryParseExact(("" & sData).Trim, {"yyyyMMdd HH:mm:ss", "yyyyMMdd HH:mm", "yyyyMMdd"}, _oCultura, DateTimeStyles.None, dRet) Then Return dRet
        Return Date.MinValue
    End Function

    ''' <summary>A date value, or dd/MM/yyyy with or without its time, as yyyyMMdd HH:mm:ss (DToST); anything else gives "".</summary>
    Public Function CToST(ByVal oData As Object) As String
        Dim dRet As Date
        If TypeOf oData Is Date Then Return DToST(CDate(oData))
        If Not Date.TryParseExact(("" & oData).Trim, {"d/M/yyyy H:mm:ss", "d/M/yyyy H:mm", "d/M/yyyy"}, _oCultura, DateTimeStyles.None, dRet) Then Return String.Empty
        Return DToST(dRet)
    End Function

    ''' <summary>yyyyMMdd (or a date value) as yyyy-MM-dd, as the product API takes it; anything else gives "".</summary>
    Public Function SToM(ByVal oData As Object) As String
        Dim dData As Date = SToD(oData)
        If dData = Date.MinValue Then Return String.Empty
        Return DToM(dData)
    End Function

    ''' <summary>The date as yyyy-MM-dd.</summary>
    Public Function DToM(ByVal dData As Date) As String
        Return dData.ToString("yyyy-MM-dd", _oCultura)
    End Function

    ''' <summary>The time of dData as HH:mm:ss.</summary>
    Public Function DToHS(ByVal dData As Date) As String
        Return dData.ToString("HH:mm:ss", _oCultura)
    End Function

    ''' <summary>yyyyMMdd, with or without " HH:mm:ss", as dd/MM/yyyy with the same time part; anything else gives "".</summary>
    Public Function SToCT(ByVal sData As String) As String
        Dim dRet As Date
        Dim sTexto As String = ("" & sData).Trim
        If Date.TryParseExact(sTexto, "yyyyMMdd HH:mm:ss", _oCultura, DateTimeStyles.None, dRet) Then Return DToCT(dRet)
        Return SToC(sTexto)
    End Function

    ''' <summary>The name of month iMes (1 to 12) in Portuguese, as the reports write it ("Janeiro").</summary>
    Public Function NomeMes(ByVal iMes As Integer) As String
        Return {"Janeiro", "Fevereiro", "Março", "Abril", "Maio", "Junho", "Julho", "Agosto", "Setembro", "Outubro", "Novembro", "Dezembro"}(iMes - 1)
    End Function

    ''' <summary>A date as dd/MM/yy when bAnoCurto, else as dd/MM/yyyy.</summary>
    Public Function DToC(ByVal dData As Date, ByVal bAnoCurto As Boolean) As String
        Return dData.ToString(If(bAnoCurto, "dd/MM/yy", "dd/MM/yyyy"), _oCultura)
    End Function

    ''' <summary>The time now as HH:mm:ss (iFormato 0, the only form the callers ask for).</summary>
    Public Function HorarioAtual(Optional ByVal iFormato As Integer = 0) As String
        Return Date.Now.ToString("HH:mm:ss", _oCultura)
    End Function

    ''' <summary>The days from dInicio to dFim, negative when dFim comes first.</summary>
    Public Function DifData(ByVal dInicio As Date, ByVal dFim As Date) As Integer
        Return CInt((dFim.Date - dInicio.Date).TotalDays)
    End Function

    ''' <summary>The moment now as yyyyMMddHHmmss, for file names (iFormato 0, the only form the callers ask for).</summary>
    Public Function TimeStamp(Optional ByVal iFormato As Integer = 0) As String
        Return Date.Now.ToString("yyyyMMddHHmmss", _oCultura)
    End Function

    ''' <summary>dd/MM/yyyy, with or without the time, to a date; anything else gives Date.MinValue.</summary>
    Public Function CToDT(ByVal sData As String) As Date
        Dim dRet As Date
        If Date.TryParseExact(("" & sData).Trim, {"d/M/yyyy H:mm:ss", "d/M/yyyy H:mm", "d/M/yyyy"}, _oCultura, DateTimeStyles.None, dRet) Then Return dRet
        Return Date.MinValue
    End Function

    ''' <summary>
    ''' A date (yyyyMMdd text, with or without its time, or a date value) in another form. "T": the
    ''' three-digit day of the year ("001" to "366"), the extension of the daily data files; blank
    ''' when the date can't be read.
    ''' </summary>
    Public Function ConvData(ByVal oData As Object, ByVal cTipo As Char) As String
        Dim dData As Date = SToD(oData)
        If dData = Date.MinValue Then Return String.Empty
        If Char.ToUpperInvariant(cTipo) = "T"c Then Return dData.DayOfYear.ToString("000", _oCultura)
        Return String.Empty
    End Function

End Class
