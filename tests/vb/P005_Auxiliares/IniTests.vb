Imports System.IO
Imports System.Threading
Imports Auxiliares
Imports Xunit

Namespace P005

    Public Class IniTests

        ''' <summary>
        ''' The upload program's threads (its own, the integrations' and the e-commerce's) read and write online.ini at
        ''' once, each its defaults ("RW"): no call fails on a file another thread has open, and no key written is lost.
        ''' </summary>
        <Fact>
        Public Sub ThreadsLeemEGravamOMesmoArquivo()
            Dim sArquivo As String = Path.Combine(Path.GetTempPath(), "online_" & Guid.NewGuid.ToString("N") & ".ini")
            File.WriteAllLines(sArquivo, {"[PING]", "Verifica=N"})
            Dim lsErros As New Concurrent.ConcurrentBag(Of String)
            Dim aThreads = {"Integracao", "Ecommerce", "Envio"}.Select(
                Function(sSecao) New Thread(Sub()
                                                Try
                                                    For i As Integer = 1 To 100
                                                        Dim sValor As String = "N"
                                                        Publicas.objINI.VarInis(sSecao, "Chave" & i, sValor, sArquivo, "RW")
                                                        Publicas.objINI.VarIni("PING", "Verifica", sValor, sArquivo, "R")
                                                    Next
                                                Catch ex As Exception
                                                    lsErros.Add(ex.Message)
                                                End Try
                                            End Sub)).ToList
            aThreads.ForEach(Sub(t) t.Start())
            aThreads.ForEach(Sub(t) t.Join())
            Dim sTexto As String = File.ReadAllText(sArquivo)
            File.Delete(sArquivo)
            Assert.Empty(lsErros)
            Assert.Equal(301, sTexto.Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries).Count(Function(s) s.Contains("=")))
        End Sub

    End Class

End Namespace
