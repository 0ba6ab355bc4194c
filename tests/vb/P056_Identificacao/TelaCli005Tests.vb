Imports Tests.P074.Roteiro
Imports Xunit

Namespace P056

    Partial Public Class IdentificacaoTests

        ''' <summary>
        ''' FormCli005 on the screen as 059's Histórico de Vendas opens it: every control laid out inside
        ''' the window; the customer's code typed on the keyboard into the field that holds the focus once
        ''' the screen has connected, Enter finds the customer and F12 hands it back.
        ''' </summary>
        <Fact>
        Public Sub ClienteDoHistoricoPeloTeclado()
            Cliente("5606", "RITA TECLADO", 1, "A")
            Dim oTela As New Identificacao.FormCli005 With {._sOnline = False}
            Dim oFalha As Exception = Nothing
            Durante(Function() oTela.ShowDialog(),
                    New Passo With {.Quando = Function(f) f Is oTela AndAlso Controle(Of Control)(f, "clienteTextBox").Enabled,
                                    .Faz = Sub(f)
                                               Try
                                                   Leiaute.Verifica(f)
                                               Catch ex As Exception
                                                   oFalha = ex
                                               End Try
                                               Teclado.Digita(f, "5606")
                                               Teclado.Tecla(f, "Return")
                                           End Sub},
                    New Passo With {.Quando = Function(f) f Is oTela AndAlso TorneRia.publica.oCliDataRow IsNot Nothing,
                                    .Faz = Sub(f) Teclado.Tecla(f, "F12")})
            If oFalha IsNot Nothing Then Throw oFalha
            Assert.False(oTela._bSair)
            Assert.Equal("5606", TorneRia.publica.oCliDataRow("COD_CLIENTE").ToString.Trim)
        End Sub

    End Class

End Namespace
