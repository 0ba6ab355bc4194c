Imports Tests.P043
Imports Xunit

Namespace P060

    ''' <summary>Gerência's own screens, reached from the menu behind the licence check.</summary>
    Public Class GerenciaTests
        Inherits Programa

        Public Sub New(ByVal oFixture As P021Banco.StandIn)
            MyBase.New(oFixture, True)
        End Sub

        Private Sub Abre(ByVal sBotao As String, ByVal ParamArray aTela() As Func(Of Form, Boolean))
            Abrir({Liberado(), Botao("GerenciaButton"), Pronta(Of EvteVik.FormGerencia)(Sub(f) Passos.Clica(f, sBotao))}.
                  Concat(aTela).Concat({Fecha(Of EvteVik.FormGerencia)(), Sair()}).ToArray)
        End Sub

        ''' <summary>Relatórios opens the management reports' screen.</summary>
        <Fact>
        Public Sub RelatoriosAbre()
            Abre("RelatorioButton", Fecha(Of EvteVik.FormRelatorio)())
        End Sub

    End Class

End Namespace
