' Checks that Alt+T in the Sistema screen's integration token box fills the box with the store's
' key from the integration stub, and that the stub keeps that key under the store's CNPJ. The test
' sets the CNPJ and starts the stub service. It then drives the menu through Manutenção to
' Sistema, brings the token box's tab forward, focuses the box and presses Alt+T. A polling step
' waits until the box holds text, pressing again after 5 seconds with nothing. It then closes the
' screens and compares the stub's stored clients file with the token read.
Imports System.IO
Imports Tests.P043
Imports Xunit

Namespace P060

    ''' <summary>
    ''' Manutenção → Sistema: Alt+T in the integration's token box asks Yandeh's CLIENTS for the store's key, at the
    ''' address the program's configuration gives (tests/vb/App.config: the stand-in stubs/Integracoes on its port).
    ''' </summary>
    Public Class YandehTokenTests
        Inherits Programa

        Public Sub New(ByVal oFixture As P021Banco.StandIn)
            MyBase.New(oFixture, True)
        End Sub

        <Fact>
        Public Sub AltTTrazOTokenDaLoja()
            ' The CNPJ set on store 0001 is the key that the final assertion looks for in the
            ' stub's stored clients file.
            Executa("UPDATE TB_EMPRESAS SET NRO_CNPJ = '11222333000181' WHERE COD_LOJA = '0001'")
            ' The stub is disposed only after the assertion, so its stored file is read while the
            ' service is still alive.
            Using oServico As New P078.ServicoIntegracoes(18801)
                Dim sToken As String = Nothing
                Dim dtTecla As Date = Date.MaxValue
                Abrir(Liberado(), Botao("ConfiguracaoButton"), Pronta(Of EvteVik.FormManutencao)(Sub(f) Passos.Clica(f, "SistemaButtonRedim")),
                      Pronta(Of EvteVik.FormSistema)(Sub(f)
                                                         Dim oToken As TextBox = Passos.Controle(Of TextBox)(f, "TokenIntegracaoTextBox")
                                                         Dim oPagina As Control = oToken
                                                         ' Climbs from the box to the first TabPage above it;
                                                         ' if the box sits on no tab, the loop stops at the
                                                         ' root and no tab is selected.
                                                         While Not TypeOf oPagina Is TabPage AndAlso oPagina.Parent IsNot Nothing
                                                             oPagina = oPagina.Parent
                                                         End While
                                                         If TypeOf oPagina Is TabPage Then CType(oPagina.Parent, TabControl).SelectedTab = CType(oPagina, TabPage)
                                                         oToken.Focus()
                                                         dtTecla = Date.Now
                                                         ' The key press is posted to the form's message
                                                         ' queue, so it runs after this step's action has
                                                         ' returned and the focus change has been processed.
                                                         f.BeginInvoke(New Action(Sub() Teclado.Tecla(f, "alt+t")))
                                                     End Sub),
                      Function(oTopo)
                          ' Returning False leaves this step pending, so it is asked again on the
                          ' next check until the box fills.
                          If Not TypeOf oTopo Is EvteVik.FormSistema Then Return False
                          Dim oToken As TextBox = Passos.Controle(Of TextBox)(oTopo, "TokenIntegracaoTextBox")
                          If oToken.Text = "" Then
                              ' Under load the keys can reach the screen before its box holds the focus: pressed again.
                              If Date.Now > dtTecla.AddSeconds(5) Then
                                  dtTecla = Date.Now
                                  oToken.Focus()
                                  oTopo.BeginInvoke(New Action(Sub() Teclado.Tecla(oTopo, "alt+t")))
                              End If
                              Return False
                          End If
                          sToken = oToken.Text
                          ' Closing Sistema ends its dialog, so the next step can close Manutenção
                          ' and then leave the menu.
                          oTopo.Close()
                          Return True
                      End Function,
                      Fecha(Of EvteVik.FormManutencao)(), Sair())
                ' Expects a JSON pair "cnpj":"token" in the stub's file; e.g. a token ABC gives
                ' "11222333000181":"ABC".
                Assert.Contains("""11222333000181"":""" & sToken & """", oServico.Guardado("Yandeh", "clients.json"))
            End Using
        End Sub

    End Class

End Namespace
