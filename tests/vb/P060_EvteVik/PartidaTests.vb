Imports System.IO
Imports Auxiliares.Publicas
Imports Tests.P043
Imports Xunit

Namespace P060

    ''' <summary>The first start: no settings in the working folder, so a module asks for them.</summary>
    Public Class PrimeiraPartidaTests
        Inherits Programa

        Public Sub New(ByVal oFixture As P021Banco.StandIn)
            MyBase.New(oFixture, False)
        End Sub

        ''' <summary>
        ''' Produto with no Dados.cfg: the contract screen, F9 to the database settings, the stand-in's
        ''' address typed there and saved; the module then connects, and the logged-in user reaches its screen.
        ''' </summary>
        <Fact>
        Public Sub SemDadosOModuloPedeOBancoNaTelaOnline()
            Abrir(Botao("ProdutoButton"),
                  Passos.Responde("Não Existem Dados Para o Banco Configurado !", "OK"),
                  Passos.Em(Of EvteVik.FormContratoWeb)(Sub(oContrato) Passos.Tecla(oContrato, Keys.F9)),
                  Online("0001"),
                  Fecha(Of EvteVik.FormProduto)(),
                  Sair())
            Dim sLido As String = Nothing
            objINI.VarIni("Online", "IP", sLido, Arquivo("Dados.cfg"), "R")
            Assert.Equal("127.0.0.1," & oBanco.Porta, objAUX.Cript(sLido, "X"c))
            objINI.VarIni("Contrato", "Loja", sLido, Arquivo("Dados.cfg"), "R")
            Assert.Equal("0001", sLido)
        End Sub

    End Class

End Namespace
