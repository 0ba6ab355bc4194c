' Drives FormCli010 through its modal ShowDialog with scripted steps, each run once its Quando
' condition holds on the open form. The customer code is typed and confirmed, an impossible birth
' date is typed and the field is left, the warning is expected, and then a valid date replaces it
' before F9 closes the screen.
Imports Tests.P074.Roteiro
Imports Xunit

Namespace P056

    Partial Public Class IdentificacaoTests

        ''' <summary>
        ''' FormCli010 as the sale opens it: a customer with no mobile number, a birth date that is no date
        ''' typed on the keyboard is refused as soon as the field is left, and a real date then passes.
        ''' </summary>
        <Fact>
        Public Sub DataDeNascimentoInvalidaAvisadaSemCelular()
            Cliente("5610", "BIA NASCIMENTO", 1, "A")
            ' Here _sOnline is the string "0", while FormCli005 takes a Boolean False for the same
            ' member.
            Dim oTela As New Identificacao.FormCli010 With {._sChamada = "I", ._sOnline = "0"}
            Durante(Function() oTela.ShowDialog(),
                    New Passo With {.Quando = Function(f) f Is oTela AndAlso Controle(Of Control)(f, "clienteTextBox").Enabled,
                                    .Faz = Sub(f)
                                               Teclado.Digita(f, "5610")
                                               Teclado.Tecla(f, "Return")
                                           End Sub},
                    New Passo With {.Quando = Function(f) f Is oTela AndAlso Controle(Of Control)(f, "dt_nscMaskedTextBox").Enabled,
                                    .Faz = Sub(f)
                                               Teclado.Clica(Controle(Of Control)(f, "dt_nscMaskedTextBox"), Controle(Of Control)(f, "dt_nscMaskedTextBox").ClientRectangle)
                                               ' Home puts the caret at the start of the mask, so
                                               ' "31021990" fills the day, month and year slots in
                                               ' order and reads as 31/02/1990.
                                               Teclado.Tecla(f, "Home")
                                               Teclado.Digita(f, "31021990")
                                               ' The click on the contact field takes focus away
                                               ' from the date, and the field is checked when it
                                               ' loses focus.
                                               Teclado.Clica(Controle(Of Control)(f, "contatoTextBox"), Controle(Of Control)(f, "contatoTextBox").ClientRectangle)
                                           End Sub},
                    Aviso("Data inválida."),
                    New Passo With {.Quando = Function(f) f Is oTela AndAlso Controle(Of Control)(f, "dt_nscMaskedTextBox").Focused,
                                    .Faz = Sub(f)
                                               ' Home and then shift+End select the whole mask, so
                                               ' the new digits replace the refused date instead of
                                               ' being appended to it.
                                               Teclado.Tecla(f, "Home", "shift+End")
                                               Teclado.Digita(f, "15031990")
                                               Teclado.Clica(Controle(Of Control)(f, "contatoTextBox"), Controle(Of Control)(f, "contatoTextBox").ClientRectangle)
                                               Teclado.Tecla(f, "F9")
                                           End Sub})
            Assert.True(oTela._bSair)
        End Sub

    End Class

End Namespace
