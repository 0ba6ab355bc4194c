Imports Tests.P074.Roteiro
Imports Xunit

Namespace P004

    Partial Public Class AtendimentoTests

        ''' <summary>
        ''' Part of the sale on terms for crediário customer 4001: 0,10 typed through the display in the payment
        ''' screen's Prazo field and Enter, the customer, plan and instalments confirmed; the payment screen, hidden
        ''' for the plan, ends with the rest unpaid, no sale is recorded, and the checkout takes the keys again
        ''' (F9 typed on the display leaves it).
        ''' </summary>
        <Fact>
        Public Sub PrazoParcialDevolveOCheckOutSemVenda()
            ClienteCrediario()
            ' The till takes payments on terms, with no receipt copy for them.
            oLoja.Executa("UPDATE TB_DADOS_CAIXA SET FLG_CONTA_CORRENTE = 'S'")
            Abre("C", {AtePagamento(0), Aviso("Imprime Via de Cupom Para Vendas a Prazo ?", "No")}.Concat(AtePagamento.Skip(1)).Concat({
                 Quando(Of Atendimento.FormPagamentoPix)(AddressOf Mostrada, Sub(f)
                                                                                 Teclado.Clica(Controle(Of Control)(f, "PrazoTextBox"), Controle(Of Control)(f, "PrazoTextBox").ClientRectangle)
                                                                                 Teclado.Digita(f, "0,10")
                                                                                 Tecla(Controle(Of Control)(f, "PrazoTextBox"), Keys.Enter)
                                                                             End Sub),
                 Identifica("cliTextBox", "4001"),
                 Identifica("depTextBox", "1"),
                 New Passo With {.Quando = Function(f) TypeOf f Is Identificacao.rtCli001 AndAlso Controle(Of Control)(f, "f12Button").Enabled,
                                 .Faz = Sub(f) Controle(Of Button)(f, "f12Button").PerformClick()},
                 Na(Of Atendimento.FormCrediario)(Sub(f) Tecla(f, Keys.F12)),
                 Na(Of Atendimento.FormFatura)(Sub(f) Tecla(f, Keys.F12)),
                 Aviso("Confirma Parcelas ?", "Yes"),
                 Aviso("Confirma Geração de Títulos ?", "Yes"),
                 Quando(Of Atendimento.FormCheckOut)(Function(f) f.Enabled AndAlso Controle(Of Control)(f, "F12Button").Enabled, Sub(f) Teclado.Envia(f, "F9")),
                 Aviso("Abandona Venda ?", "Yes"),
                 Quando(Of Atendimento.FormCheckOut)(Function(f) Linhas(f) = 0, Sub(f) Tecla(f, Keys.F9)),
                 Aviso("Confirma Abandono do Check-Out ?", "Yes")}).ToArray)
            Assert.Equal(0, CInt(oLoja.Ler("SELECT COUNT(*) FROM TB_VENDAS").Rows(0)(0)))
        End Sub

        ''' <summary>
        ''' The sale of 10,00 paid 3,00 in cash, then 20,00 typed through the display in the Prazo field: the credit is held
        ''' to the 7,00 still owed, and the crediário's two instalments share those 7,00.
        ''' </summary>
        <Fact>
        Public Sub PrazoAcimaDoLiquidoFicaNoQueFalta()
            ClienteCrediario()
            oLoja.Executa("UPDATE TB_DADOS_CAIXA SET FLG_CONTA_CORRENTE = 'S'")
            Dim oSat = Integrador()
            Abre("C", {AtePagamento(0), Aviso("Imprime Via de Cupom Para Vendas a Prazo ?", "No")}.Concat(AtePagamento.Skip(1)).Concat({
                 Quando(Of Atendimento.FormPagamentoPix)(AddressOf Mostrada, Sub(f)
                                                                                 For Each aPago As String() In {({"DinheiroTextBox", "3,00"}), ({"PrazoTextBox", "20,00"})}
                                                                                     Teclado.Clica(Controle(Of Control)(f, aPago(0)), Controle(Of Control)(f, aPago(0)).ClientRectangle)
                                                                                     Teclado.Digita(f, aPago(1))
                                                                                     Tecla(Controle(Of Control)(f, aPago(0)), Keys.Enter)
                                                                                 Next
                                                                             End Sub),
                 Identifica("cliTextBox", "4001"),
                 Identifica("depTextBox", "1"),
                 New Passo With {.Quando = Function(f) TypeOf f Is Identificacao.rtCli001 AndAlso Controle(Of Control)(f, "f12Button").Enabled,
                                 .Faz = Sub(f) Controle(Of Button)(f, "f12Button").PerformClick()},
                 Na(Of Atendimento.FormCrediario)(Sub(f) Tecla(f, Keys.F12)),
                 Na(Of Atendimento.FormFatura)(Sub(f) Tecla(f, Keys.F12)),
                 Aviso("Confirma Parcelas ?", "Yes"),
                 Aviso("Confirma Geração de Títulos ?", "Yes"),
                 Aviso("Confirma Pagamento ?", "Yes"),
                 Quando(Of Atendimento.FormCheckOut)(Function(f) Linhas(f) = 0, Sub(f) Tecla(f, Keys.F9)),
                 Aviso("Confirma Abandono do Check-Out ?", "Yes")}).ToArray)
            Dim dtTitulos As DataTable = oLoja.Ler("SELECT VLR_TITULO FROM TB_TITULO_FINANCEIRO WHERE COD_RELACIONADO = '4001'")
            Assert.Equal({3.5D, 3.5D}, dtTitulos.Rows.Cast(Of DataRow).Select(Function(r) CDec(r(0))))
            Assert.Contains(oSat.Result, Function(l) l.StartsWith("14|05|7.00|"))
        End Sub

    End Class

End Namespace
