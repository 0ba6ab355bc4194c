' Tests of the menu's start against a configured folder and a database whose store has no licence
' contract. Each test plays steps through Abrir, and Menu waits until the start has run and
' enabled SairButton before a step acts. The tests check that the refused licence blocks every
' module except Manutenção. They check that a pending price for the day is applied at the start
' together with the running promotion's final price. They also check that the command-line
' argument picks which buttons show and where they sit.
Imports System.Collections.ObjectModel
Imports System.Reflection
Imports Tests.P043
Imports Xunit

Namespace P060

    ''' <summary>The start with the store's settings in place, on the stand-in's database.</summary>
    Public Class PartidaTests
        Inherits Programa

        ''' <summary>
        ''' True gives the folder a Dados.cfg, so the start connects and goes straight to the
        ''' licence check.
        ''' </summary>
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
                           ' Campo reads the private _bBloqueado field, which shows the start's
                           ' verdict directly and not only through its messages.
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
            ' These are the point-of-sale buttons; each one is clicked and answered in turn.
            Dim aBotoes As String() = {"CheckoutButton", "AtendimentoButton", "OperacaoButton", "ConsultaButton", "PontoButton", "ExpedicaoButton"}
            ' Each button becomes two steps: a click, then the block message answered with OK. The
            ' final Menu step confirms the buttons stay enabled, so the refusal is only the
            ' message.
            Abrir(aBotoes.SelectMany(Function(b) {Botao(b), Passos.Responde("Sistema Com Acesso Bloqueado!", "OK")}).Concat({
                  Menu(Sub(oMenu) Assert.All(aBotoes, Sub(b) Assert.True(Passos.Controle(Of Button)(oMenu, b).Enabled))), Sair()}).ToArray)
        End Sub

        ''' <summary>
        ''' A price change pending for the day (TB_PRECO) is applied at the start, and the product's running promotion
        ''' (10 % off) follows it: 10,80 of 12,00 becomes 18,00 of 20,00; a promotion that ended yesterday keeps its price.
        ''' </summary>
        <Fact>
        Public Sub PrecoPendenteRecalculaAPromocaoEmVigor()
            ' The setup gives the stock price 12 and two 10 % promotions at 10,80, one running
            ' (from five days ago to ten days ahead) and one that ended yesterday. A TB_PRECO row
            ' dated today then sets the price to 20.
            Executa("DELETE FROM TB_PROMO_PRODUTO WHERE COD_PRODUTO = @PROD DELETE FROM TB_PROMO_LOJA WHERE COD_PROMOCAO IN ('601', '602') " &
                    "DELETE FROM TB_PROMOCAO WHERE COD_PROMOCAO IN ('601', '602') DELETE FROM TB_PRECO WHERE COD_PRODUTO = @PROD DELETE FROM TB_PRODUTO_ESTOQUE WHERE COD_PRODUTO = @PROD " &
                    "INSERT INTO TB_PRODUTO_ESTOQUE (COD_LOJA, COD_PRODUTO, VALOR_COMPRA, VALOR_PMU, PER_MARGEM, VALOR_VENDA, QTA_EMBALAGEM, QTA_ESTOQUE, STATUS_PRODUTO) VALUES ('0001', @PROD, 6, 6, 100, 12, 1, 4, 'A') " &
                    "INSERT INTO TB_PROMOCAO (COD_PROMOCAO, DSC_PROMOCAO, DTA_INIVAL, DTA_FIMVAL, STATUS_PROMOCAO, FLAG_TABELA, FLAG_IDENTIFICA, FLAG_CRM, FLAG_CLI, FLAG_PROMOCAO, FLAG_SHARE, PER_INDICE, FLAG_ECOMMERCE, COD_ECOMMERCE, DTA_ULT_ALTERACAO) " &
                    "VALUES ('601', 'EM VIGOR', DATEADD(DAY, -5, @DATA), DATEADD(DAY, 10, @DATA), 'A', 'P', 'N', 'N', 'N', 'D', 'L', 0, 'N', '', GETDATE()), " &
                    "('602', 'ENCERRADA', DATEADD(DAY, -5, @DATA), DATEADD(DAY, -1, @DATA), 'A', 'P', 'N', 'N', 'N', 'D', 'L', 0, 'N', '', GETDATE()) " &
                    "INSERT INTO TB_PROMO_LOJA (COD_LOJA, COD_PROMOCAO, DTA_ULT_ALTERACAO) VALUES ('0001', '601', GETDATE()), ('0001', '602', GETDATE()) " &
                    "INSERT INTO TB_PROMO_PRODUTO (COD_PRODUTO, COD_PROMOCAO, NRO_DESCONTO, VLR_FINAL, STATUS_PRODUTO, QTD_PAGUE, QTD_COMPRE, DTA_ULT_ALTERACAO) " &
                    "VALUES (@PROD, '601', 10, 10.8, 'A', 0, 0, GETDATE()), (@PROD, '602', 10, 10.8, 'A', 0, 0, GETDATE()) " &
                    "INSERT INTO TB_PRECO (COD_LOJA, COD_PRODUTO, DTA_VALIDADE, DSC_PRODUTO, QTD_EMBALAGEM, VLR_COMPRA, PER_MARGEM, VLR_VENDA, FLG_PRECO, FLG_VALOR) VALUES ('0001', @PROD, @DATA, 'PROMOCIONAL', 1, 10, 100, 20, 'V', 'V')",
                    "@PROD", "6000054", "@DATA", Date.Today)
            ' The stock price is read inside the Menu step, because the start has applied the
            ' pending price by the time SairButton is enabled.
            Abrir(Menu(Sub(oMenu) Assert.Equal(20D, CDec(Ler("SELECT VALOR_VENDA FROM TB_PRODUTO_ESTOQUE WHERE COD_PRODUTO = '6000054'").Rows(0)(0)))), Sair())
            With Ler("SELECT COD_PROMOCAO, VLR_FINAL FROM TB_PROMO_PRODUTO WHERE COD_PRODUTO = '6000054' ORDER BY COD_PROMOCAO")
                ' Ordered by code, row 0 is promotion 601: 20 × (1 − 10/100) = 18.
                Assert.Equal(18D, CDec(.Rows(0)("VLR_FINAL")))
                ' Row 1 is promotion 602, which ended yesterday, so it keeps its 10,80.
                Assert.Equal(10.8D, CDec(.Rows(1)("VLR_FINAL")))
            End With
        End Sub

        ''' <summary>The first argument picks the layout: A without the web modules, C the checkout's, E the office's.</summary>
        <Theory>
        <InlineData("A", "FinanceiroButton", "ProdutoButton")>
        <InlineData("c", "ProdutoButton", "CheckoutButton")>
        <InlineData("E", "CheckoutButton", "ProdutoButton")>
        Public Sub ArgumentoEscolheOsBotoes(ByVal sArgumento As String, ByVal sEscondido As String, ByVal sVisivel As String)
            ' This reads the non-public static My.Application of the EvteVik assembly, whose
            ' command line the menu reads at its start.
            Dim oAplicacao As Object = Type.GetType("EvteVik.My.MyProject, EvteVik").GetProperty("Application", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
            Dim oLinha As PropertyInfo = GetType(Microsoft.VisualBasic.ApplicationServices.ConsoleApplicationBase).GetProperty("InternalCommandLine", BindingFlags.NonPublic Or BindingFlags.Instance)
            ' Overwriting the private InternalCommandLine makes sArgumento the program's only
            ' argument. The lowercase "c" case shows the letter's case does not matter.
            oLinha.SetValue(oAplicacao, New ReadOnlyCollection(Of String)({sArgumento}))
            Try
                Dim iTopoProduto As Integer
                Abrir(Menu(Sub(oMenu)
                               Assert.False(Passos.Controle(Of Button)(oMenu, sEscondido).Visible)
                               Assert.True(Passos.Controle(Of Button)(oMenu, sVisivel).Visible)
                               ' The Top of ProdutoButton is kept so it can be compared with the
                               ' designer's position after the menu closes.
                               iTopoProduto = Passos.Controle(Of Button)(oMenu, "ProdutoButton").Top
                               ' Only the checkout layout changes the menu's title.
                               If sArgumento = "c" Then Assert.Equal("Sistema Welsarel - Caixa", oMenu.Text)
                           End Sub),
                      Sair())
                Dim iTopoDesenho As Integer
                ' A new menu that is never shown runs no start, so its Top is the designer's
                ' position.
                Using oDesenho As New EvteVik.FormEvteVik
                    iTopoDesenho = Passos.Controle(Of Button)(oDesenho, "ProdutoButton").Top
                End Using
                ' Under "E" the button moves up 180, so a designer Top of 400 becomes 220. The
                ' other layouts leave it in place.
                Assert.Equal(If(sArgumento = "E", iTopoDesenho - 180, iTopoDesenho), iTopoProduto)
            Finally
                ' An empty command line is restored in the Finally block, so later tests in the
                ' same process start with no argument.
                oLinha.SetValue(oAplicacao, New ReadOnlyCollection(Of String)(New String() {}))
            End Try
        End Sub

    End Class

End Namespace
