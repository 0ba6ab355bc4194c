Imports System.Globalization
Imports System.Threading
Imports Auxiliares
Imports Xunit

Namespace P005

    ''' <summary>
    ''' Numbers read as the callers hand them to Auxiliar: their boxes' text as the program writes it (a comma
    ''' for decimals, points for thousands), and the data files' and the NF-e XML's (one point for decimals),
    ''' which 019's and 021's DBF fields and 008's notes pass on.
    ''' </summary>
    Public Class NumerosTests

        <Fact>
        Public Sub TextoDasCaixasEDosArquivosLidoComoNumero()
            Dim oAux As New Auxiliar
            Assert.Equal(10.5D, oAux.IXROVELStrToFloat("10,50"))
            Assert.Equal(1234.56D, oAux.IXROVELStrToFloat("1.234,56"))
            Assert.Equal(1234567D, oAux.IXROVELStrToFloat("1.234.567"))
            Assert.Equal(0D, oAux.IXROVELStrToFloat(""))
            Assert.Equal(12.5D, oAux.IXROVELStrToFloat("12.50"))
            Assert.Equal(12.5D, oAux.GetValueDecimal("12.50", -1D))
            Assert.Equal(1234, oAux.IXROVELStrToInt("1.234,99"))
            Dim oCultura As CultureInfo = Thread.CurrentThread.CurrentCulture
            Try
                Thread.CurrentThread.CurrentCulture = New CultureInfo("pt-BR")
                Assert.Equal("1234,56", oAux.FormatDec("1.234,567", 2, True))
                Assert.Equal("1234.57", New SStrings().SetPoint("1.234,567", 2, 0, " "c))
            Finally
                Thread.CurrentThread.CurrentCulture = oCultura
            End Try
        End Sub

    End Class

End Namespace
