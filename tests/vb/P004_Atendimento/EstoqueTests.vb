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

        ''' <summary>
        ''' Product 400 with one active lot of a single unit, sold (one unit) at the checkout and paid in cash: the
        ''' sale takes that unit from the lot, which is left empty and closed.
        ''' </summary>
        <Fact>
        Public Sub VendaBaixaOLoteQueEsgota()
            oLoja.Executa("DELETE FROM TB_LOTE WHERE COD_PRODUTO = '400' " &
                          "INSERT INTO TB_LOTE (COD_LOJA, COD_PRODUTO, NRO_LOTE, QTA_LOTE, STATUS_LOTE, DTA_FABRICACAO, DTA_VENCIMENTO, NRO_MOVIMENTACAO, DTA_MOVIMENTACAO, DTA_ULT_ALTERACAO) " &
                          "VALUES ('0001', '400', 'L40', 1, 'A', '20240101', @V, '77', '20240102', GETDATE())", "@V", Date.Today.AddYears(1))
            Dim oSat = Integrador()
            Abre("C", AtePagamento.Concat({
                 Quando(Of Atendimento.FormPagamentoPix)(Function(f) True, Sub(f) Tecla(Controle(Of Control)(f, "DinheiroTextBox"), Keys.Enter)),
                 Aviso("Confirma Pagamento ?", "Yes"),
                 Quando(Of Atendimento.FormCheckOut)(Function(f) Linhas(f) = 0, Sub(f) Tecla(f, Keys.F9)),
                 Aviso("Confirma Abandono do Check-Out ?", "Yes")}).ToArray)
            Assert.Contains("14|01|10.00|", oSat.Result)
            Dim drLote As DataRow = oLoja.Ler("SELECT QTA_LOTE, STATUS_LOTE FROM TB_LOTE WHERE COD_PRODUTO = '400'").Rows(0)
            Assert.Equal(0D, CDec(drLote("QTA_LOTE")))
            Assert.Equal("E", drLote("STATUS_LOTE").ToString)
        End Sub

    End Class

End Namespace
