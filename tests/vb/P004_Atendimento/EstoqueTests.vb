Imports Tests.P074.Roteiro
Imports Xunit

Namespace P004

    Partial Public Class AtendimentoTests

        ''' <summary>
        ''' Sale without stock (GERAL, VENDA SEM ESTOQUE) typed for terminal 01 on the Sistema screen, and product 400
        ''' with none in stock typed at the checkout: with S it goes onto the sale with no question; with N the
        ''' checkout asks "Sem ESTOQUE para Venda ! Autoriza?", and No keeps it off.
        ''' </summary>
        <Fact>
        Public Sub VendaSemEstoqueDoSistemaNoCheckOut()
            Dim iLinhas As Integer = -1
            oLoja.Executa("UPDATE TB_PRODUTO_ESTOQUE SET QTA_ESTOQUE = 0 WHERE COD_PRODUTO = '400'")
            Try
                NoSistema({"VSemEstoqueTextBox", "S"})
                Abre("C", AtePagamento.Take(2).Concat({
                     Quando(Of Atendimento.FormCheckOut)(Function(f) Linhas(f) = 1, Sub(f) Tecla(f, Keys.F9)),
                     Aviso("Abandona Venda ?", "Yes"),
                     Quando(Of Atendimento.FormCheckOut)(Function(f) Linhas(f) = 0, Sub(f) Tecla(f, Keys.F9)),
                     Aviso("Confirma Abandono do Check-Out ?", "Yes")}).ToArray)

                NoSistema({"VSemEstoqueTextBox", "N"})
                Abre("C", AtePagamento.Take(2).Concat({
                     Aviso("Sem ESTOQUE para Venda !" & vbNewLine & "Autoriza?", "No"),
                     Quando(Of Atendimento.FormCheckOut)(Function(f) True, Sub(f)
                                                                              iLinhas = Linhas(f)
                                                                              Tecla(f, Keys.F9)
                                                                          End Sub),
                     Aviso("Confirma Abandono do Check-Out ?", "Yes")}).ToArray)
            Finally
                oLoja.Executa("DELETE FROM TB_CONFIGURACAO WHERE DSC_CHAVE = 'VENDA SEM ESTOQUE'")
            End Try
            Assert.Equal(0, iLinhas)
        End Sub

    End Class

End Namespace
