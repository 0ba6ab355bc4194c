Imports Tests.P043
Imports Xunit

Namespace P059

    ''' <summary>
    ''' The menu's point-of-sale buttons, which hand over to 059's FormCaixa: each reaches its screen
    ''' as the user meets it, behind the licence check, with the user's session alive.
    ''' </summary>
    Public Class CaixaTests
        Inherits P060.Programa

        Public Sub New(ByVal oFixture As P021Banco.StandIn)
            MyBase.New(oFixture, True)
        End Sub

        Private Sub Caixa(ByVal sBotao As String, ByVal ParamArray aTela() As Func(Of Form, Boolean))
            Abrir({Liberado(), Botao(sBotao), SemReorganizar()}.Concat(aTela).Concat({Sair()}).ToArray)
        End Sub

        ''' <summary>The database's periodic re-organisation that the buttons offer first (003 VerificaIndexacao), declined.</summary>
        Private Shared Function SemReorganizar() As Func(Of Form, Boolean)
            Return Passos.Em(Of Auxiliares.FormMessage)(Sub(f) f.BeginInvoke(New Action(Sub() BotaoNao(f).PerformClick())))
        End Function

        Private Shared Function BotaoNao(ByVal f As Form) As Button
            Return P074.Roteiro.Controles(f).OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = "Não")
        End Function

        <Fact>
        Public Sub ConsultaAbreAConsultaDePrecos()
            Caixa("ConsultaButton", Passos.Responde("Valor com Promoção ?", "No"),
                  Pronta(Of Consulta.FormConsulta)(Sub(f) Passos.Tecla(Passos.Controle(Of TextBox)(f, "ProdutoTextBox"), Keys.F9)))
        End Sub

        <Fact>
        Public Sub OperacaoAbreAOperacao()
            Caixa("OperacaoButton", Pronta(Of FenreLix.FormOperacao)(Sub(f) Passos.Clica(f, "F9Button")))
        End Sub

        <Fact>
        Public Sub ExpedicaoAbreAExpedicao()
            Caixa("ExpedicaoButton", Fecha(Of FenreLix.FormExpedicao)())
        End Sub

    End Class

End Namespace
