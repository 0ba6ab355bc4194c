Imports ClassSAT
Imports Tests.P043
Imports Xunit

Namespace P010

    ''' <summary>
    ''' The complementary CF-e screen as 001 FormAdm's SAT menu opens it: F12 without a receipt's
    ''' key (no XML loaded) is refused before anything is sent, and F9, its only way out, closes it.
    ''' </summary>
    Public Class CFeComplementarTests

        <Fact>
        Public Sub SemChaveNadaEEnviado()
            ' F9 closes it at once: the steps' own way out, which the screen refuses, would take 90 s.
            Dim oRelogio As Stopwatch = Stopwatch.StartNew
            Using oTela As New FormCFeComplementar
                Passos.Executar(Sub() oTela.ShowDialog(),
                    Passos.Em(Of FormCFeComplementar)(Sub(f) Passos.Clica(f, "F12Button")),
                    Passos.Responde("Chave Inválida", "OK"),
                    Passos.Em(Of FormCFeComplementar)(Sub(f) Passos.Clica(f, "F9Button")))
                Assert.Equal(DialogResult.Cancel, oTela.DialogResult)
                Assert.InRange(oRelogio.Elapsed.TotalSeconds, 0, 60)
            End Using
        End Sub

    End Class

End Namespace
