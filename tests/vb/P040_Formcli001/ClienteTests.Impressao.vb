Imports Tests.P043
Imports Xunit

Namespace P040

    Partial Public Class ClienteTests

        ''' <summary>
        ''' The store sales report (Chamada's case 10) left at its date dialog with F9: the report
        ''' does not run, so no message follows, and the report list stays open for another choice.
        ''' </summary>
        <Fact>
        Public Sub VendasPorLojaDeixadaNasDatasNaoRoda()
            Dim iDeixou As Integer = -1
            Dim iFechou As Integer = -1
            Cliente("4007", "DATAS LTDA")
            Cadastro("4007", New Dictionary(Of String, DialogResult),
                     Function(f)
                         Select Case f.GetType().Name
                             Case "Formimprime"
                                 Dim oGrade As DataGridView = Passos.Controle(Of DataGridView)(f, "RelatorioDataGridView")
                                 oGrade.CurrentCell = oGrade.Rows(10).Cells(0)
                                 If iDeixou < 0 Then
                                     Passos.Tecla(oGrade, Keys.Enter)
                                 Else
                                     iFechou = oLog.Length
                                     f.Close()
                                 End If
                             Case "Formdat001"
                                 If iDeixou < 0 Then
                                     iDeixou = oLog.Length
                                     Passos.Clica(f, "F9Button")
                                 End If
                             Case Else
                                 Return False
                         End Select
                         Return True
                     End Function,
                     Clica("F7Button"))
            Assert.True(iDeixou >= 0 AndAlso iFechou >= iDeixou, oLog.ToString)
            Assert.DoesNotContain("Atenção", oLog.ToString.Substring(iDeixou, iFechou - iDeixou))
        End Sub

    End Class

End Namespace
