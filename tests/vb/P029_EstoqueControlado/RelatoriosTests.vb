Imports Tests.P043
Imports Xunit

Namespace P029

    ''' <summary>Estoque → Movimentação Controlados → F7 → the controlled-stock reports, typed through the display as a user does.</summary>
    Public Class RelatoriosTests
        Inherits P060.Programa

        Public Sub New(ByVal oFixture As P021Banco.StandIn)
            MyBase.New(oFixture, True)
        End Sub

        ''' <summary>
        ''' The Saldo of a store with no active controlled product says there is no data, and the movements screen takes the
        ''' next key (Escape closes it): the "Gerando Relatório..." notice no longer stays over it.
        ''' </summary>
        <Fact>
        Public Sub SaldoSemDadosDeixaATelaUsavel()
            Executa("UPDATE TB_EMPRESAS SET COD_RAMO = 'M' WHERE COD_LOJA = '0001'")
            Try
                AbreItem(Of EvteVik.FormEstoque)("EstoqueButton", "MovControladoButtonRedim",
                     Pronta(Of Estoque_Controlado.FormMovimentacao)(Sub(f) f.BeginInvoke(New Action(Sub() Teclado.Tecla(f, "F7")))),
                     Pronta(Of Estoque_Controlado.FormBrowse)(Sub(f) f.BeginInvoke(New Action(Sub() Teclado.Tecla(f, "Down", "Down", "Down", "Down", "Return")))),
                     Passos.Responde("Não Há Dados Para Gerar Relatório !", "OK"),
                     Pronta(Of Estoque_Controlado.FormMovimentacao)(Sub(f) f.BeginInvoke(New Action(Sub() Teclado.Tecla(f, "Escape")))))
            Finally
                Executa("UPDATE TB_EMPRESAS SET COD_RAMO = NULL WHERE COD_LOJA = '0001'")
            End Try
        End Sub

    End Class

End Namespace
