Imports Tests.P074.Roteiro
Imports Xunit

Namespace P060

    ''' <summary>
    ''' Manutenção → Sistema on its tab Online as the store uses it: the boxes typed through the display over
    ''' what they show, F12, "Deseja Gravar as Alterações?" Yes; F9 closes the screen.
    ''' </summary>
    Friend NotInheritable Class SistemaOnline

        ''' <summary>Each box (its name, its text) typed and saved.</summary>
        Public Shared Sub Digita(ParamArray aCampos As String()())
            Abre(Sub(f)
                     For Each aCampo As String() In aCampos
                         Controle(Of TextBox)(f, aCampo(0)).Focus()
                         Controle(Of TextBox)(f, aCampo(0)).SelectAll()
                         Teclado.Digita(f, aCampo(1))
                     Next
                     Teclado.Tecla(f, "F12")
                 End Sub, Aviso("Deseja Gravar as Alterações?", "Yes"))
        End Sub

        ''' <summary>What the named boxes show once the screen has opened.</summary>
        Public Shared Function Mostra(ParamArray aNomes As String()) As String()
            Dim aTextos As String() = Nothing
            Abre(Sub(f) aTextos = aNomes.Select(Function(s) Controle(Of TextBox)(f, s).Text).ToArray())
            Return aTextos
        End Function

        Private Shared Sub Abre(ByVal acao As Action(Of Form), ParamArray aAvisos As Passo())
            Dim oAbre As New Passo With {.Quando = Function(f) TypeOf f Is EvteVik.FormSistema AndAlso Mostrada(f),
                                         .Faz = Sub(f)
                                                    Dim oAba As TabPage = Controle(Of TabPage)(f, "Online")
                                                    CType(oAba.Parent, TabControl).SelectedTab = oAba
                                                    acao(f)
                                                End Sub}
            Dim oFecha As New Passo With {.Quando = Function(f) TypeOf f Is EvteVik.FormSistema AndAlso Controle(Of Button)(f, "F12Button").Enabled,
                                          .Faz = Sub(f) Teclado.Tecla(f, "F9")}
            Durante(Function() New EvteVik.FormSistema().ShowDialog(), {oAbre}.Concat(aAvisos).Concat({oFecha}).ToArray())
        End Sub

    End Class

    ''' <summary>The Sistema screen's tab Online against the SQL Server stand-in, opened as the menu opens it.</summary>
    Public Class SistemaOnlineTests
        Implements IClassFixture(Of P021Banco.StandIn), IDisposable

        Private ReadOnly oLoja As P042.Loja

        Public Sub New(ByVal oFixture As P021Banco.StandIn)
            oLoja = New P042.Loja(oFixture)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            oLoja.Dispose()
        End Sub

        ''' <summary>The customer's and the product's starting codes and the XML folder typed and saved: the screen reopened shows them.</summary>
        <Fact>
        Public Sub CodigosIniciaisGravadosVoltamAoReabrir()
            SistemaOnline.Digita({"CodIniCliTextBox", "4500"}, {"CodIniProdTextBox", "7800"}, {"CaminhoxmlTextBox", "NOTAS"})
            Assert.Equal({"4500", "7800", "NOTAS"}, SistemaOnline.Mostra("CodIniCliTextBox", "CodIniProdTextBox", "CaminhoxmlTextBox"))
        End Sub

    End Class

End Namespace
