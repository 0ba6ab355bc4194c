Imports Auxiliares
Imports Tests.P043
Imports Xunit

Namespace P060

    ''' <summary>Manutenção → Sistema's e-commerce link (014), with a channel active for the store.</summary>
    Public Class EcommerceTests
        Inherits Programa

        Public Sub New(ByVal oFixture As P021Banco.StandIn)
            MyBase.New(oFixture, True)
        End Sub

        ''' <summary>
        ''' The settings screen opens on the store's active channel, whose fields it shows (the list named the entries
        ''' by their type, so no platform's fields were drawn), and F9 closes it.
        ''' </summary>
        <Fact>
        Public Sub SistemaAbreAConfiguracaoDoECommerce()
            Executa("DELETE FROM TB_ECOMMERCE_CONFIG WHERE COD_LOJA = '0001' " &
                    "INSERT INTO TB_ECOMMERCE_CONFIG (COD_ECOMMERCE, DSC_ECOMMERCE, STATUS_ECOMMERCE, COD_LOJA, DTA_ULT_ALTERACAO) VALUES (@COD, 'eMagento2', 'A', '0001', GETDATE())",
                    "@COD", Publicas.EnumDescription(Publicas.enumeCommerce.eMagento2))
            Dim sTela As String = Nothing
            Try
                Abrir(Liberado(), Botao("ConfiguracaoButton"),
                      Pronta(Of EvteVik.FormManutencao)(Sub(f) Passos.Clica(f, "SistemaButtonRedim")),
                      Pronta(Of EvteVik.FormSistema)(Sub(f) f.BeginInvoke(New Action(Sub() GetType(LinkLabel).GetMethod("OnLinkClicked", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Passos.Controle(Of LinkLabel)(f, "llblConfigurareCommerce"), {New LinkLabelLinkClickedEventArgs(Nothing)})))),
                      Pronta(Of clseCommerce.Forms.FormConfigeCommerce)(Sub(f)
                                                                           sTela = Passos.Controle(Of ComboBox)(f, "ComboBoxSelecionar").Text & " " & Passos.Controle(Of Label)(f, "Label001").Text & " " & Passos.Controle(Of Label)(f, "Label001").Visible
                                                                           Teclado.Tecla(f, "F9")
                                                                       End Sub),
                      Fecha(Of EvteVik.FormSistema)(), Fecha(Of EvteVik.FormManutencao)(), Sair())
            Finally
                Executa("DELETE FROM TB_ECOMMERCE_CONFIG WHERE COD_LOJA = '0001'")
            End Try
            Assert.Equal("eMagento2 URL True", sTela)
        End Sub

    End Class

End Namespace
