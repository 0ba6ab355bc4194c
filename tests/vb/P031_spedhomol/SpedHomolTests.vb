Imports System.IO
Imports spedhomol
Imports Tests.P021Banco
Imports Tests.P074
Imports Tests.P079
Imports Xunit

Namespace P031

    ''' <summary>
    ''' The SPED test program as its start opens it (FormSpedHomol, which connects through Dados.cfg
    ''' on loading): the suppliers that SPED.INI lists under [SPED] FORNECEDOR (a list) are left
    ''' out of the EFD-ICMS/IPI it generates, the one under [SINTEGRA] (a single code) out of the
    ''' SINTEGRA file.
    ''' </summary>
    Public Class SpedHomolTests
        Implements IClassFixture(Of StandIn)

        Private ReadOnly oBanco As StandIn

        Public Sub New(ByVal oFixture As StandIn)
            oBanco = oFixture
        End Sub

        <Fact>
        Public Sub FornecedoresDoIniFicamFora()
            Using oLoja As New Escrituracao(oBanco)
                ' The supplier's code is hexadecimal: X and Y never give it again.
                Dim sOutro As String = "X" & oLoja.Fornecedor.Substring(1)
                Dim sTerceiro As String = "Y" & oLoja.Fornecedor.Substring(1)
                oLoja.Fornecer(sOutro, "77888999000155")
                oLoja.Nota(sOutro, "77888999000155", "5678", New Date(2026, 3, 5, 9, 0, 0))
                oLoja.Fornecer(sTerceiro, "12312312000112")
                oLoja.Nota(sTerceiro, "12312312000112", "9012", New Date(2026, 3, 6, 9, 0, 0))
                File.WriteAllLines(Path.Combine(CurDir(), "SPED.INI"), {"[SPED]", "FORNECEDOR=" & sOutro & ";" & sTerceiro & ";", "[SINTEGRA]", "FORNECEDOR=" & sOutro})
                Using oForm As New FormSpedHomol
                    Roteiro.Durante(Function() oForm.ShowDialog(),
                                    Roteiro.Na(Of FormSpedHomol)(Sub(f) Roteiro.Controle(Of Button)(f, "SpedIcmsButton").PerformClick()),
                                    Escrituracao.Marco(),
                                    Roteiro.Aviso("Geração de SPED ICMS/IPI:", "Gerar"),
                                    Roteiro.Aviso("Geração de Inventário:", "Não"),
                                    Roteiro.Aviso("Arquivo Sped Gerado com Sucesso"),
                                    Roteiro.Na(Of FormSpedHomol)(Sub(f) Roteiro.Controle(Of Button)(f, "SintegraButton").PerformClick()),
                                    Escrituracao.Marco(),
                                    Roteiro.Na(Of Sped.FormFiltro)(Sub(f) Roteiro.Controle(Of Button)(f, "F12").PerformClick()),
                                    Roteiro.Aviso("Arquivo Sintegra Gerado com Sucesso"),
                                    Roteiro.Na(Of FormSpedHomol)(Sub(f) f.Close()))
                End Using
                Dim aLinhas As String() = oLoja.Linhas("SPED", "SPED.txt")
                Assert.Equal({"1234"}, Escrituracao.Registros(aLinhas, "C100").Select(Function(r) r(8)))
                Assert.Equal({"44555666000199"}, Escrituracao.Registros(aLinhas, "0150").Select(Function(r) r(5)))
                Escrituracao.ConfereTotais(aLinhas)
                Dim a50 = oLoja.Linhas("SINTEGRA", "Sintegra.txt").Where(Function(l) l.StartsWith("50"))
                Assert.Equal({"001234", "009012"}, a50.Select(Function(l) l.Substring(45, 6)).OrderBy(Function(n) n))
            End Using
        End Sub

    End Class

End Namespace
