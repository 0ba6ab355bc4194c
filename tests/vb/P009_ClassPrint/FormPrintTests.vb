Imports System.IO
Imports Microsoft.Reporting.WinForms
Imports Tests.P043
Imports Xunit

Namespace P009

    ''' <summary>
    ''' FormPrint, the preview of a label model: the caller hands in the model and the table of
    ''' labels, and Load picks the layout (ClassPrint.ReportNNN.rdlc) and binds the table to it.
    ''' </summary>
    Public Class FormPrintTests

        ''' <summary>What the viewer shows once the form has loaded, read before it closes.</summary>
        Private Shared Function Visualizar(ByVal iEtiqueta As Integer, ByVal dt As DataTable, ByVal ParamArray aPassos() As Func(Of Form, Boolean)) As String
            Dim sTexto As String = Nothing
            Using oForm As New ClassPrint.FormPrint With {.iEtiqueta = iEtiqueta, .dtEtiqueta = dt, ._sImg = Path.Combine(Path.GetTempPath(), "LogoLoja.jpg")}
                Dim lPassos As New List(Of Func(Of Form, Boolean))(aPassos)
                If aPassos.Length = 0 Then
                    lPassos.Add(Passos.Em(Of ClassPrint.FormPrint)(
                        Sub(f)
                            sTexto = Passos.Controle(Of ReportViewer)(f, "EtiquetaReportViewer").Controls.OfType(Of TextBox).First.Text
                            f.Close()
                        End Sub))
                End If
                Passos.Executar(Sub() oForm.ShowDialog(), lPassos.ToArray)
            End Using
            Return sTexto
        End Function

        <Fact>
        Public Sub EtiquetaDeVolumeMostraCadaLinhaNoLayoutDoModelo()
            Dim dt As New DataTable
            For Each sColuna As String In {"NOME_CLIENTE1", "NRO_FISCAL1", "NRO_VOLUME1", "NOME_CLIENTE2", "NRO_FISCAL2", "NRO_VOLUME2"}
                dt.Columns.Add(sColuna)
            Next
            dt.Rows.Add("FARMACIA BOA", "123", "1/3", "FARMACIA BOA", "123", "2/3")
            dt.Rows.Add("FARMACIA BOA", "123", "3/3", "", "", "")

            Dim lsLinhas As String() = Visualizar(705, dt).Split({vbCrLf, vbLf}, StringSplitOptions.None)
            ' The store logo is the layout's parameter, then a header of the layout's fields and a line per row.
            Assert.Equal("sImg | " & Path.Combine(Path.GetTempPath(), "LogoLoja.jpg"), lsLinhas(0))
            Assert.StartsWith("NOME_CLIENTE1 | DSC_ENDERECO1 |", lsLinhas(1))
            Assert.StartsWith("FARMACIA BOA |  |  |  |  |  | 123 | 1/3 |", lsLinhas(2))
            Assert.StartsWith("FARMACIA BOA |  |  |  |  |  | 123 | 3/3 |", lsLinhas(3))
            Assert.Equal(4, lsLinhas.Length)
        End Sub

        ' Model 13 binds the table through its own source under the name that the viewer
        ' already holds from its design.
        <Theory>
        <InlineData(1)>
        <InlineData(13)>
        Public Sub ModeloDePrecoUsaOLayoutDaGondola(ByVal iModelo As Integer)
            Dim dt As New DataTable
            For Each sColuna As String In {"DSC_PRODUTO1", "COD_PRODUTO1", "VALOR_VENDA1"}
                dt.Columns.Add(sColuna)
            Next
            dt.Rows.Add("DIPIRONA 500MG", "7891000000011", "9,90")
            Dim sTexto As String = Visualizar(iModelo, dt)
            Assert.Contains("DIPIRONA 500MG | 7891000000011 | 9,90", sTexto)
        End Sub

        <Fact>
        Public Sub ModeloInexistenteOuNenhumAvisaEFecha()
            Visualizar(999, New DataTable, Passos.Responde("Etiqueta 999 Não Encontrada !", "OK"))
            Visualizar(0, New DataTable, Passos.Responde("Não Existe Etiqueta Selecionada", "OK"))
        End Sub

    End Class

End Namespace
