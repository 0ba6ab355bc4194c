Imports Tests.P043
Imports Xunit

Namespace P060

    ''' <summary>Clientes' sub-menu: each button opens its screen, clicked as the user does behind the licence check.</summary>
    Public Class ClienteMenuTests
        Inherits Programa

        Public Sub New(ByVal oFixture As P021Banco.StandIn)
            MyBase.New(oFixture, True)
        End Sub

        ''' <summary>Cadastro: the customers' filter (002), confirmed with no filter, then the register (040) on its search, left with F9 and its question answered.</summary>
        <Fact>
        Public Sub ClienteAbreOCadastro()
            AbreItem(Of EvteVik.FormCliente)("ClienteButton", "ClienteButtonRedim",
                 Pronta(Of TorneRia.Formrelcli)(Sub(f) Passos.Clica(f, "F12Button")),
                 Pronta(Of TorneRia.Formsl004)(Sub(f) Passos.Tecla(f, Keys.F9)),
                 Pronta(Of Formcli001.FormCli001)(Sub(f) Passos.Clica(f, "F9Button")),
                 Passos.Responde("Permite Desconto na Venda ?", "No"))
        End Sub

        ''' <summary>Cobrança: the collections' choice (011).</summary>
        <Fact>
        Public Sub CobrancaAbreAEscolha()
            AbreItem(Of EvteVik.FormCliente)("ClienteButton", "bt_CobrancaRedim",
                 Fechada(Of Clientes_Cobranca.FormEscolha)())
        End Sub

        ''' <summary>Fechamento: the settlement's store choice (072).</summary>
        <Fact>
        Public Sub FechamentoAbreAQuitacao()
            AbreItem(Of EvteVik.FormCliente)("ClienteButton", "FechamentoButtonRedim",
                 Fechada(Of Quitacao.FormSl003)())
        End Sub

    End Class

End Namespace
