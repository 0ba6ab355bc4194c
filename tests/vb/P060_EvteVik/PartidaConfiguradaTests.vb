Imports System.Collections.ObjectModel
Imports System.Reflection
Imports Tests.P043
Imports Xunit

Namespace P060

    ''' <summary>The start with the store's settings in place, on the stand-in's database.</summary>
    Public Class PartidaTests
        Inherits Programa

        Public Sub New(ByVal oFixture As P021Banco.StandIn)
            MyBase.New(oFixture, True)
        End Sub

        ''' <summary>
        ''' The licence check on a new database: the licence server holds no contract for the store, so
        ''' every module is refused, while Manutenção, where the settings are, still opens.
        ''' </summary>
        <Fact>
        Public Sub LicencaRecusadaBloqueiaOsModulosMenosAManutencao()
            Abrir(Menu(Sub(oMenu)
                           Assert.True(Campo(Of Boolean)(oMenu, "_bBloqueado"))
                           Assert.Equal("Contrato: 0001", Passos.Controle(Of Label)(oMenu, "ContratoLabel").Text)
                       End Sub),
                  Botao("ProdutoButton"),
                  Passos.Responde("Sistema Com Acesso Bloqueado!", "OK"),
                  Botao("ConfiguracaoButton"),
                  Fecha(Of EvteVik.FormManutencao)(),
                  Sair())
        End Sub

        ''' <summary>The point-of-sale buttons on that store: each answers as the other modules do, and opens nothing.</summary>
        <Fact>
        Public Sub LicencaRecusadaBloqueiaOPontoDeVenda()
            Dim aBotoes As String() = {"CheckoutButton", "AtendimentoButton", "OperacaoButton", "ConsultaButton", "PontoButton", "ExpedicaoButton"}
            Abrir(aBotoes.SelectMany(Function(b) {Botao(b), Passos.Responde("Sistema Com Acesso Bloqueado!", "OK")}).Concat({
                  Menu(Sub(oMenu) Assert.All(aBotoes, Sub(b) Assert.True(Passos.Controle(Of Button)(oMenu, b).Enabled))), Sair()}).ToArray)
        End Sub

        ''' <summary>The first argument picks the layout: A without the web modules, C the checkout's, E the office's.</summary>
        <Theory>
        <InlineData("A", "FinanceiroButton", "ProdutoButton")>
        <InlineData("c", "ProdutoButton", "CheckoutButton")>
        <InlineData("E", "CheckoutButton", "ProdutoButton")>
        Public Sub ArgumentoEscolheOsBotoes(ByVal sArgumento As String, ByVal sEscondido As String, ByVal sVisivel As String)
            Dim oAplicacao As Object = Type.GetType("EvteVik.My.MyProject, EvteVik").GetProperty("Application", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
            Dim oLinha As PropertyInfo = GetType(Microsoft.VisualBasic.ApplicationServices.ConsoleApplicationBase).GetProperty("InternalCommandLine", BindingFlags.NonPublic Or BindingFlags.Instance)
            oLinha.SetValue(oAplicacao, New ReadOnlyCollection(Of String)({sArgumento}))
            Try
                Dim iTopoProduto As Integer
                Abrir(Menu(Sub(oMenu)
                               Assert.False(Passos.Controle(Of Button)(oMenu, sEscondido).Visible)
                               Assert.True(Passos.Controle(Of Button)(oMenu, sVisivel).Visible)
                               iTopoProduto = Passos.Controle(Of Button)(oMenu, "ProdutoButton").Top
                               If sArgumento = "c" Then Assert.Equal("Sistema Welsarel - Caixa", oMenu.Text)
                           End Sub),
                      Sair())
                Dim iTopoDesenho As Integer
                Using oDesenho As New EvteVik.FormEvteVik
                    iTopoDesenho = Passos.Controle(Of Button)(oDesenho, "ProdutoButton").Top
                End Using
                Assert.Equal(If(sArgumento = "E", iTopoDesenho - 180, iTopoDesenho), iTopoProduto)
            Finally
                oLinha.SetValue(oAplicacao, New ReadOnlyCollection(Of String)(New String() {}))
            End Try
        End Sub

    End Class

End Namespace
