Imports Tests.P043
Imports Xunit

Namespace P060

    ''' <summary>Produtos' sub-menu: each button opens its screen, clicked as the user does behind the licence check.</summary>
    Public Class ProdutoMenuTests
        Inherits Programa

        Public Sub New(ByVal oFixture As P021Banco.StandIn)
            MyBase.New(oFixture, True)
        End Sub

        ''' <summary>Cadastro: the products' register (053), which opens on its selection; leaving that closes it.</summary>
        <Fact>
        Public Sub CadastroAbreNaSelecao()
            AbreItem(Of EvteVik.FormProduto)("ProdutoButton", "ProdutoButtonRedim",
                 Pronta(Of Sel001.FrmSel001)(Sub(f) Passos.Tecla(f, Keys.F9)),
                 Passos.Responde("Permitir Desconto na Venda ?", "No"))
        End Sub

        ''' <summary>Preço Comunicação: the price communication (050), which on a database with no supplier set up says so and closes.</summary>
        <Fact>
        Public Sub PrecoAbreAComunicacao()
            AbreItem(Of EvteVik.FormProduto)("ProdutoButton", "PrecoButtonRedim",
                 Passos.Responde("A Função Comunicação Não Está Configurada !", "OK"))
        End Sub

        ''' <summary>Preço Automático: the selection, then the automatic price screen (051).</summary>
        <Fact>
        Public Sub PrecoAutomaticoAbre()
            AbreItem(Of EvteVik.FormProduto)("ProdutoButton", "AutomaticoButtonRedim",
                 Fechada(Of Sel001.FrmSel001)(),
                 Fechada(Of FormPre002.FormPre002)())
        End Sub

        ''' <summary>Dados Fiscais: the fiscal operations' register (054).</summary>
        <Fact>
        Public Sub DadosFiscaisAbre()
            AbreItem(Of EvteVik.FormProduto)("ProdutoButton", "DadosButtonRedim",
                 Fechada(Of FormTab001.FormFiscal001)())
        End Sub

        ''' <summary>Dados Fiscais Comunicação: with no product pending, the choice of the whole communication, its report or the sheet.</summary>
        <Fact>
        Public Sub DadosFiscaisComunicacaoPerguntaOQueFazer()
            AbreItem(Of EvteVik.FormProduto)("ProdutoButton", "DadosComuButtonRedim",
                 Escolhe("Cancelar"))
        End Sub

        ''' <summary>Histórico: the monthly question, then the product history (046).</summary>
        <Fact>
        Public Sub HistoricoAbre()
            AbreItem(Of EvteVik.FormProduto)("ProdutoButton", "HistoricoButtonRedim",
                 Passos.Responde("Histórico de Produto Mensal ?", "No"),
                 Fechada(Of FormHist001.FormHist001)())
        End Sub

        ''' <summary>Padrão de Seleção: the search of the saved selections, then their register (067).</summary>
        <Fact>
        Public Sub PadraoDeSelecaoAbre()
            AbreItem(Of EvteVik.FormProduto)("ProdutoButton", "PadraoButtonRedim",
                 Fechada(Of Padrao_Selecao.FormPesquisa)(),
                 Fechada(Of Padrao_Selecao.FormPped01)())
        End Sub

        ''' <summary>Promoção: the promotions' screen (052).</summary>
        <Fact>
        Public Sub PromocaoAbre()
            AbreItem(Of EvteVik.FormProduto)("ProdutoButton", "PromocaoButtonRedim",
                 Fechada(Of FormPrm001.FormPrm001)())
        End Sub

    End Class

End Namespace
