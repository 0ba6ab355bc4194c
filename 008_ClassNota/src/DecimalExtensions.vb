' Provides two-place rounding helpers for decimal amounts, optionally multiplied by a quantity
' first. The ArredondarComFormatDec variants also turn the rounded value into text through
' objAUX.FormatDec.
Imports Auxiliares.Publicas
Imports ZenreRa
Imports Conexao.Publicas

Public Module DecimalExtensions
    ''' <summary>
    ''' Function Arredondar
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function Arredondar(pValor As Decimal) As Decimal
        Return Math.Round(pValor, 2)
    End Function

    ''' <summary>
    ''' Function Arredondar
    ''' </summary>
    Public Function Arredondar(pValor As Decimal, pQuantidade As Decimal) As Decimal
        Return Math.Round(pValor * pQuantidade, 2)
    End Function

    Public Function ArredondarComFormatDec(pValor As Decimal) As String
        Return objAUX.FormatDec(CStr(Math.Round(pValor, 2)), 2, True)
    End Function

    Public Function ArredondarComFormatDec(pValor As Decimal, pQuantidade As Decimal) As String
        Return objAUX.FormatDec(CStr(Math.Round(pValor * pQuantidade, 2)), 2, True)
    End Function

    Public Function ArredondarComFormatDec(pValor As Decimal, pQuantidade As Decimal, pDecimais As Int16) As String
        ' The product is always rounded to two places, and pDecimais only reaches the formatting
        ' call.
        Return objAUX.FormatDec(CStr(Math.Round(pValor * pQuantidade, 2)), pDecimais, True)
    End Function
End Module
