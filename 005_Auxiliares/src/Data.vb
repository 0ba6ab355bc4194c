Imports System.Globalization

''' <summary>
''' Date conversions between the program's text forms: dd/MM/yyyy on screen, yyyyMMdd in fields and
''' yyyy-MM-ddTHH:mm:ss for the database, which SQL Server reads whatever its language.
''' </summary>
Public Class Data

    Private Shared ReadOnly _oCultura As CultureInfo = CultureInfo.InvariantCulture

    ''' <summary>dd/MM/yyyy to a date; text that is no date gives Date.MinValue.</summary>
    Public Function CToD(ByVal sData As String) As Date
        Dim dRet As Date
        If Date.TryParseExact(("" & sData).Trim, "d/M/yyyy", _oCultura, DateTimeStyles.None, dRet) Then Return dRet
        Return Date.MinValue
    End Function

    ''' <summary>The date as yyyyMMdd.</summary>
    Public Function DToS(ByVal dData As Date) As String
        Return dData.ToString("yyyyMMdd", _oCultura)
    End Function

    ''' <summary>Date and time as yyyy-MM-ddTHH:mm:ss, with the milliseconds when bMilissegundos.</summary>
    Public Function DToST(ByVal dData As Date, Optional ByVal bMilissegundos As Boolean = False) As String
        Return dData.ToString(If(bMilissegundos, "yyyy-MM-ddTHH:mm:ss.fff", "yyyy-MM-ddTHH:mm:ss"), _oCultura)
    End Function

End Class
