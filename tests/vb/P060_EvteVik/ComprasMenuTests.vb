Imports Tests.P043
Imports Xunit

Namespace P060

    ''' <summary>Compras' sub-menu: each button opens its screen, clicked as the user does behind the licence check.</summary>
    Public Class ComprasMenuTests
        Inherits Programa

        Public Sub New(ByVal oFixture As P021Banco.StandIn)
            MyBase.New(oFixture, True)
        End Sub

        ''' <summary>Comunicação: the supplier's choice of the purchase communication (041).</summary>
        <Fact>
        Public Sub ComunicacaoAbre()
            AbreItem(Of EvteVik.FormCompras)("ComprasButton", "ComunicacaoButtonRedim",
                 Fechada(Of FormCom001.FormCom001)())
        End Sub

        ''' <summary>Condição Comercial: the commercial conditions (020).</summary>
        <Fact>
        Public Sub CondicaoComercialAbre()
            AbreItem(Of EvteVik.FormCompras)("ComprasButton", "CondicaoButtonRedim",
                 Fechada(Of Compras.frm_condCom)())
        End Sub

        ''' <summary>Pedido: the automatic order starts on its product selection (023).</summary>
        <Fact>
        Public Sub PedidoAbreASelecao()
            AbreItem(Of EvteVik.FormCompras)("ComprasButton", "PedidoButtonRedim",
                 Fechada(Of Sel001.FrmSel001)())
        End Sub

        ''' <summary>Transferência: the stores' choice that the transfer starts with (055).</summary>
        <Fact>
        Public Sub TransferenciaAbreAEscolhaDeLojas()
            AbreItem(Of EvteVik.FormCompras)("ComprasButton", "TransferenciaButtonRedim",
                 Pronta(Of Almevik.FormLoja)(Sub(f) Passos.Clica(f, "F9Button")))
        End Sub

    End Class

End Namespace
