Imports Tests.P074.Roteiro
Imports Xunit

Namespace P004

    Partial Public Class AtendimentoTests

        ''' <summary>The counter sale's screen, once open, lays out every control the designer names, and F9 leaves it.</summary>
        <Fact>
        Public Sub TelaDoAtendimentoMostraCadaControle()
            Abre("A", Na(Of Atendimento.FormInfo)(Sub(f) Tecla(f, Keys.F12)),
                 Quando(Of Atendimento.FormAtendimento)(AddressOf Pronta, Sub(f)
                                                                             Leiaute.Verifica(f)
                                                                             Tecla(f, Keys.F9)
                                                                         End Sub),
                 Aviso("Confirma Abandono Do Módulo Atendimento ?", "Yes"))
        End Sub

        ''' <summary>The checkout's screen, once open after the till's position, lays out every control the designer names.</summary>
        <Fact>
        Public Sub TelaDoCheckOutMostraCadaControle()
            Abre("C", Na(Of Atendimento.FormPosicaoPix)(Sub(f) Tecla(f, Keys.F9)),
                 Quando(Of Atendimento.FormCheckOut)(AddressOf Pronta, Sub(f)
                                                                          Leiaute.Verifica(f)
                                                                          Tecla(f, Keys.F9)
                                                                      End Sub),
                 Aviso("Confirma Abandono do Check-Out ?", "Yes"))
        End Sub

        ''' <summary>
        ''' The counter as the keyboard works it: product 400 typed through the display into whatever holds
        ''' the focus when the screen opens, and Enter; then F12 and Enter on the total discount save the quote.
        ''' </summary>
        <Fact>
        Public Sub ProdutoDigitadoAoAbrirOBalcaoEntraNoOrcamento()
            Abre("A", Na(Of Atendimento.FormInfo)(Sub(f) Tecla(f, Keys.F12)),
                 Quando(Of Atendimento.FormAtendimento)(AddressOf Pronta, Sub(f)
                                                                             Teclado.Digita(f, "400")
                                                                             Teclado.Tecla(f, "Return")
                                                                         End Sub),
                 Quando(Of Atendimento.FormAtendimento)(Function(f) Linhas(f) = 1, Sub(f) Tecla(f, Keys.F12)),
                 Quando(Of Atendimento.FormAtendimento)(Function(f) Ativo(f, "PerDescTotTextBox"), Sub(f) Tecla(f.ActiveControl, Keys.Enter)),
                 Aviso("Gerada com Sucesso!"),
                 Quando(Of Atendimento.FormAtendimento)(Function(f) Linhas(f) = 0, Sub(f) Tecla(f, Keys.F9)),
                 Aviso("Confirma Abandono Do Módulo Atendimento ?", "Yes"))
            Dim drItem As DataRow = oLoja.Ler("SELECT O.VLR_ORCAMENTO, I.COD_PRODUTO FROM TB_ORCAMENTOS O JOIN TB_ITENS_ORCAMENTO I ON I.NRO_ORCAMENTO = O.NRO_ORCAMENTO AND I.COD_LOJA = O.COD_LOJA").Rows(0)
            Assert.Equal("400", drItem("COD_PRODUTO").ToString.Trim)
            Assert.Equal(10D, CDec(drItem("VLR_ORCAMENTO")))
        End Sub

    End Class

End Namespace
