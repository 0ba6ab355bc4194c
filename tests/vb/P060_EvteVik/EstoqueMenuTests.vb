Imports Tests.P043
Imports Xunit

Namespace P060

    ''' <summary>Estoque's sub-menu: each button opens its screen, clicked as the user does behind the licence check.</summary>
    Public Class EstoqueMenuTests
        Inherits Programa

        Public Sub New(ByVal oFixture As P021Banco.StandIn)
            MyBase.New(oFixture, True)
        End Sub

        ''' <summary>Avaliação: the period, then the inventory valuation (033).</summary>
        <Fact>
        Public Sub AvaliacaoAbre()
            AbreItem(Of EvteVik.FormEstoque)("EstoqueButton", "bt_avaliacaoRedim",
                 Fechada(Of Almevik.FormDat002)(),
                 Fechada(Of FormAva001.FormAva001)())
        End Sub

        ''' <summary>Impressão: the stock reports' picker (030).</summary>
        <Fact>
        Public Sub ImpressaoAbreOsRelatorios()
            AbreItem(Of EvteVik.FormEstoque)("EstoqueButton", "ImprimeButtonRedim",
                 Fechada(Of Estoque_Imprime.FrmEscolha)())
        End Sub

        ''' <summary>Inventário: the inventory's choice of catalogue, print or count (039).</summary>
        <Fact>
        Public Sub InventarioPerguntaAAlternativa()
            AbreItem(Of EvteVik.FormEstoque)("EstoqueButton", "InventarioButtonRedim",
                 Escolhe("Sair"))
        End Sub

        ''' <summary>Movimentação Controlados: in a pharmacy (the store's COD_RAMO M) the controlled drugs' movements (029).</summary>
        <Fact>
        Public Sub ControladosAbreNaFarmacia()
            Executa("UPDATE TB_EMPRESAS SET COD_RAMO = 'M' WHERE COD_LOJA = '0001'")
            Try
                AbreItem(Of EvteVik.FormEstoque)("EstoqueButton", "MovControladoButtonRedim",
                     Fechada(Of Estoque_Controlado.FormMovimentacao)())
            Finally
                Executa("UPDATE TB_EMPRESAS SET COD_RAMO = NULL WHERE COD_LOJA = '0001'")
            End Try
        End Sub

    End Class

End Namespace
