Imports Tests.P043
Imports Xunit

Namespace P060

    ''' <summary>The sub-menus' buttons that open the other parts' screens, clicked as the user does behind the licence check.</summary>
    Public Class MenusTests
        Inherits Programa

        Public Sub New(ByVal oFixture As P021Banco.StandIn)
            MyBase.New(oFixture, True)
        End Sub

        ''' <summary>The menu's sMenu opens the sub-menu T, whose sBotao is clicked; the screens follow, each closed as the user does.</summary>
        Private Sub Abre(Of T As Form)(ByVal sMenu As String, ByVal sBotao As String, ByVal ParamArray aTela() As Func(Of Form, Boolean))
            Abrir({Liberado(), Botao(sMenu), Pronta(Of T)(Sub(f) Passos.Clica(f, sBotao))}.
                  Concat(aTela).Concat({Pronta(Of T)(Sub(f) f.Close()), Sair()}).ToArray)
        End Sub

        Private Shared Function Fechada(Of T As Form)() As Func(Of Form, Boolean)
            Return Pronta(Of T)(Sub(f) f.Close())
        End Function

        ''' <summary>Clientes, Cobrança: the collections' choice (011).</summary>
        <Fact>
        Public Sub CobrancaAbreAEscolha()
            Abre(Of EvteVik.FormCliente)("ClienteButton", "bt_CobrancaRedim", Fechada(Of Clientes_Cobranca.FormEscolha)())
        End Sub

        ''' <summary>Clientes, Fechamento: the settlement's store choice (072).</summary>
        <Fact>
        Public Sub FechamentoAbreAQuitacao()
            Abre(Of EvteVik.FormCliente)("ClienteButton", "FechamentoButtonRedim", Fechada(Of Quitacao.FormSl003)())
        End Sub

        ''' <summary>Compras, Transferência: the stores' choice that the transfer starts with (055).</summary>
        <Fact>
        Public Sub TransferenciaAbreAEscolhaDeLojas()
            Abre(Of EvteVik.FormCompras)("ComprasButton", "TransferenciaButtonRedim", Pronta(Of Almevik.FormLoja)(Sub(f) Passos.Clica(f, "F9Button")))
        End Sub

        ''' <summary>Estoque, Impressão: the stock reports' picker (030).</summary>
        <Fact>
        Public Sub ImpressaoAbreOsRelatorios()
            Abre(Of EvteVik.FormEstoque)("EstoqueButton", "ImprimeButtonRedim", Fechada(Of Estoque_Imprime.FrmEscolha)())
        End Sub

        ''' <summary>Produtos, Cadastro: the products' register (053), which opens on its selection; leaving that closes it.</summary>
        <Fact>
        Public Sub ProdutoAbreOCadastro()
            Abre(Of EvteVik.FormProduto)("ProdutoButton", "ProdutoButtonRedim",
                 Pronta(Of Sel001.FrmSel001)(Sub(f) Passos.Tecla(f, Keys.F9)), Passos.Responde("Permitir Desconto na Venda ?", "No"))
        End Sub

        ''' <summary>Produtos, Preço Comunicação: the price communication (050), which on a database with no supplier set up says so and closes.</summary>
        <Fact>
        Public Sub PrecoAbreAComunicacao()
            Abre(Of EvteVik.FormProduto)("ProdutoButton", "PrecoButtonRedim", Passos.Responde("A Função Comunicação Não Está Configurada !", "OK"))
        End Sub

        ''' <summary>Produtos, Promoção: the promotions' screen (052).</summary>
        <Fact>
        Public Sub PromocaoAbreAPromocao()
            Abre(Of EvteVik.FormProduto)("ProdutoButton", "PromocaoButtonRedim", Fechada(Of FormPrm001.FormPrm001)())
        End Sub

        ''' <summary>Clientes, Cadastro: the customers' filter (002), confirmed with no filter, then the register (040) on its search, left with F9 and its question answered.</summary>
        <Fact>
        Public Sub ClienteAbreOCadastro()
            Abre(Of EvteVik.FormCliente)("ClienteButton", "ClienteButtonRedim",
                 Pronta(Of TorneRia.Formrelcli)(Sub(f) Passos.Clica(f, "F12Button")),
                 Pronta(Of TorneRia.Formsl004)(Sub(f) Passos.Tecla(f, Keys.F9)),
                 Pronta(Of Formcli001.FormCli001)(Sub(f) Passos.Clica(f, "F9Button")), Passos.Responde("Permite Desconto na Venda ?", "No"))
        End Sub

        ''' <summary>Manutenção, Sistema, Configurar NFe: with the NF-e service active for the store, its settings screen (008).</summary>
        <Fact>
        Public Sub SistemaAbreAConfiguracaoNFe()
            Executa("DELETE FROM TB_NFE_CAD WHERE COD_LOJA = '0001' INSERT INTO TB_NFE_CAD (COD_NFE, DSC_NFE, STATUS_NFE, DSC_DESCRICAO, DTA_ULT_ALTERACAO, COD_LOJA) VALUES ('I', 'Invoicy WS', 'A', '', GETDATE(), '0001')")
            Abre(Of EvteVik.FormManutencao)("ConfiguracaoButton", "SistemaButtonRedim",
                 Pronta(Of EvteVik.FormSistema)(Sub(f) f.BeginInvoke(New Action(Sub() GetType(LinkLabel).GetMethod("OnLinkClicked", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Passos.Controle(Of LinkLabel)(f, "llblConfigurarNFe"), {New LinkLabelLinkClickedEventArgs(Nothing)})))),
                 Pronta(Of ClassNota.FormConfigNFe)(Sub(f) Passos.Clica(f, "F9Button")),
                 Fecha(Of EvteVik.FormSistema)())
        End Sub

    End Class

End Namespace
