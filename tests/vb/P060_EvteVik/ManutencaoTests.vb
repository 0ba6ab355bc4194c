Imports Tests.P043
Imports Xunit

Namespace P060

    ''' <summary>Manutenção's own screens, reached from the menu as the user does (it opens on a blocked licence too).</summary>
    Public Class ManutencaoTests
        Inherits Programa

        Public Sub New(ByVal oFixture As P021Banco.StandIn)
            MyBase.New(oFixture, True)
        End Sub

        Private Sub Abre(ByVal sBotao As String, ByVal ParamArray aTela() As Func(Of Form, Boolean))
            Abrir({Liberado(), Botao("ConfiguracaoButton"), Pronta(Of EvteVik.FormManutencao)(Sub(f) Passos.Clica(f, sBotao))}.
                  Concat(aTela).Concat({Fecha(Of EvteVik.FormManutencao)(), Sair()}).ToArray)
        End Sub

        ''' <summary>Sistema: a setting changed on the screen and saved with F12 lands in TB_CONFIGURACAO.</summary>
        <Fact>
        Public Sub SistemaGravaAConfiguracao()
            Abre("SistemaButtonRedim",
                 Pronta(Of EvteVik.FormSistema)(Sub(oTela)
                                                    Assert.Equal("30", Passos.Controle(Of ZenreRa.TEdit)(oTela, "TEditDuracaoTelaLogin").Text)
                                                    Passos.Controle(Of ZenreRa.TEdit)(oTela, "TEditDuracaoTelaLogin").Text = "45"
                                                    Passos.Clica(oTela, "F12Button")
                                                End Sub),
                 Passos.Responde("Deseja Gravar as Alterações?", "Yes"),
                 Fecha(Of EvteVik.FormSistema)())
            Assert.Equal("45", Ler("SELECT DSC_VALOR FROM TB_CONFIGURACAO WHERE COD_LOJA = '0001' AND DSC_SECAO = 'GERAL' AND DSC_CHAVE = 'DURACAO TELA LOGIN' AND FLG_TIPO = '1'").Rows(0)(0).ToString)
        End Sub

        ''' <summary>Limpeza opens on the store it cleans.</summary>
        <Fact>
        Public Sub LimpezaAbreNaLoja()
            Abre("LimpezaButtonRedim", Fecha(Of EvteVik.FormLimpeza)(Sub(oTela) Assert.Equal("Limpeza de Banco de Dados (0001 - CENTRO)", oTela.Text)))
        End Sub

        ''' <summary>Conciliação opens the stock adjustment screen.</summary>
        <Fact>
        Public Sub ConciliacaoAbreOAcerto()
            Abre("ConciliacaoButtonRedim", Fecha(Of EvteVik.FormAcerto)())
        End Sub

    End Class

End Namespace
