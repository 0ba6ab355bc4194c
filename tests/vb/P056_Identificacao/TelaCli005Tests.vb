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

        ''' <summary>
        ''' A birth date that is no date is refused as Enter leaves the field, though the cell phone that follows is
        ''' still empty; the date typed again passes.
        ''' </summary>
        <Fact>
        Public Sub DataDeNascimentoInvalidaRecusada()
            Cliente("5611", "BETO DATA", 1, "A")
            Dim oTela As New Identificacao.FormCli005 With {._sOnline = False}
            Dim Digita As Func(Of String, Action(Of Form)) = Function(sData) Sub(f)
                                                                                 Dim oData As Control = Controle(Of Control)(f, "dt_nscMaskedTextBox")
                                                                                 Teclado.Clica(oData, oData.ClientRectangle)
                                                                                 Teclado.Tecla(f, "End", "shift+Home", "BackSpace")
                                                                                 Teclado.Digita(f, sData)
                                                                                 Teclado.Tecla(f, "Return")
                                                                             End Sub
            Durante(Function() oTela.ShowDialog(),
                    New Passo With {.Quando = Function(f) f Is oTela AndAlso Controle(Of Control)(f, "clienteTextBox").Enabled,
                                    .Faz = Sub(f)
                                               Teclado.Digita(f, "5611")
                                               Teclado.Tecla(f, "Return")
                                           End Sub},
                    New Passo With {.Quando = Function(f) f Is oTela AndAlso Controle(Of Control)(f, "dt_nscMaskedTextBox").Enabled, .Faz = Digita("31/02/2020")},
                    Aviso("Data inválida."),
                    Na(oTela, Digita("28/02/2020")),
                    Na(oTela, Sub(f) Teclado.Tecla(f, "F9")))
            Assert.True(oTela._bSair)
        End Sub

    End Class

End Namespace
