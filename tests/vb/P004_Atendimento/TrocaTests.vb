' Drives the counter and checkout screens end to end through lists of steps, each matching a form
' by type and, where given, a condition, then pressing keys or setting controls, with the message
' boxes in between answered. Afterwards it reads the store database through oLoja to check what
' the screens wrote. The exchange test seeds two earlier sales, then runs the counter module and
' the checkout module, each with its own step list. The cheque tests share AtePagamento's steps
' and the Cheque and NaTela helpers, and differ in what is typed on FormCheque.
Imports Tests.P074.Roteiro
Imports Xunit

Namespace P004

    Partial Public Class AtendimentoTests

        ''' <summary>
        ''' An exchange at the counter: the unit of product 400 bought for 4,00 in sale 900 and the two bought
        ''' for 3,00 in sale 901 are picked in FormTroca (its browser), another unit is sold, and the checkout
        ''' takes the 7,00 as credit: 3,00 is paid, the returned units go back into stock and both sales'
        ''' items are marked exchanged.
        ''' </summary>
        <Fact>
        Public Sub TrocaDeItemDeVendaAnteriorAbateNaNovaVenda()
            ' Seeds two earlier sales of product 400, five days back at 10:00: sale 900 with one
            ' unit at 4, and sale 901 with two at 1,5 (net 3). Their net values add up to the 7,00
            ' the exchange must credit.
            oLoja.Executa("INSERT INTO TB_VENDAS (NRO_VENDA, DTA_HRA_VENDA, COD_LOJA, STS_VENDA, VLR_VENDA) VALUES ('900', @D, '0001', 'A', 4) " &
                          "INSERT INTO TB_ITENS_MOVIMENTACAO (COD_LOJA, COD_PRODUTO, NRO_MOVIMENTACAO, FLG_MOVIMENTACAO, DTA_MOVIMENTACAO, IDE_SEQFIS, FLG_OPERACAO, STS_ITEM_MOVIMENTACAO, " &
                          "QTD_PEDIDO, VLR_ITEM, VLR_LIQUIDO, COD_VENDEDOR) VALUES ('0001', '400', '900', 'V', @D, 1, 'S', 'A', 1, 4, 4, 'V1') " &
                          "INSERT INTO TB_VENDAS (NRO_VENDA, DTA_HRA_VENDA, COD_LOJA, STS_VENDA, VLR_VENDA) VALUES ('901', @D, '0001', 'A', 3) " &
                          "INSERT INTO TB_ITENS_MOVIMENTACAO (COD_LOJA, COD_PRODUTO, NRO_MOVIMENTACAO, FLG_MOVIMENTACAO, DTA_MOVIMENTACAO, IDE_SEQFIS, FLG_OPERACAO, STS_ITEM_MOVIMENTACAO, " &
                          "QTD_PEDIDO, VLR_ITEM, VLR_LIQUIDO, COD_VENDEDOR) VALUES ('0001', '400', '901', 'V', @D, 1, 'S', 'A', 2, 1.5, 3, 'V1')", "@D", Date.Today.AddDays(-5).AddHours(10))
            ' Counter module: F12 leaves FormInfo, and the exchange button opens FormTroca once
            ' the counter form is ready. After the two returned items arrive (2 rows), Produto400
            ' adds the new unit (3 rows), F12 and Enter on the total discount generate the sale,
            ' and F9 leaves once the grid is empty.
            Abre("A", Na(Of Atendimento.FormInfo)(Sub(f) Tecla(f, Keys.F12)),
                 Quando(Of Atendimento.FormAtendimento)(AddressOf Pronta, Sub(f) Controle(Of Button)(f, "TrocaButton").PerformClick()),
                 Na(Of Atendimento.FormTroca)(Sub(f) Tecla(f, Keys.F12)),
                 Aviso("Confirma Dados Informados ?", "Yes"),
                 Na(Of Almevik.Formbrowser)(Sub(f)
                                                ' F5 twice on the grid takes the two earlier items,
                                                ' which is why the counter grid shows 2 rows
                                                ' afterwards; F12 then returns them to the counter.
                                                Tecla(Controle(Of Control)(f, "DataGrid"), Keys.F5)
                                                Tecla(Controle(Of Control)(f, "DataGrid"), Keys.F5)
                                                Tecla(f, Keys.F12)
                                            End Sub),
                 Aviso("Confirma Itens para Troca ?", "Yes"),
                 Produto400(Of Atendimento.FormAtendimento)(Function(f) Linhas(f) = 2),
                 Quando(Of Atendimento.FormAtendimento)(Function(f) Linhas(f) = 3, Sub(f) Tecla(f, Keys.F12)),
                 Quando(Of Atendimento.FormAtendimento)(Function(f) Ativo(f, "PerDescTotTextBox"), Sub(f) Tecla(f.ActiveControl, Keys.Enter)),
                 Aviso("Gerada com Sucesso!"),
                 Quando(Of Atendimento.FormAtendimento)(Function(f) Linhas(f) = 0, Sub(f) Tecla(f, Keys.F9)),
                 Aviso("Confirma Abandono Do Módulo Atendimento ?", "Yes"))
            ' Set up before the checkout module opens; its Result is read only after the payment
            ' is confirmed.
            Dim oSat = Integrador()
            ' Checkout module: F9 closes the Pix position screen, F3 opens a browser whose current
            ' row, the sale just generated, Enter loads. F12 and Enter on the total discount lead
            ' to payment, where Enter on the cash field pays what is left after the credit.
            Abre("C", Na(Of Atendimento.FormPosicaoPix)(Sub(f) Tecla(f, Keys.F9)),
                 Quando(Of Atendimento.FormCheckOut)(AddressOf Pronta, Sub(f) Tecla(f, Keys.F3)),
                 Na(Of Almevik.Formbrowser)(Sub(f) Tecla(Controle(Of Control)(f, "DataGrid"), Keys.Enter)),
                 Quando(Of Atendimento.FormCheckOut)(Function(f) Linhas(f) >= 1, Sub(f) Tecla(f, Keys.F12)),
                 Quando(Of Atendimento.FormCheckOut)(Function(f) Ativo(f, "PerDescTotTextBox"), Sub(f) Tecla(f.ActiveControl, Keys.Enter)),
                 Quando(Of Atendimento.FormPagamentoPix)(Function(f) True, Sub(f) Tecla(Controle(Of Control)(f, "DinheiroTextBox"), Keys.Enter)),
                 Aviso("Confirma Pagamento ?", "Yes"),
                 Quando(Of Atendimento.FormCheckOut)(Function(f) Linhas(f) = 0, Sub(f) Tecla(f, Keys.F9)),
                 Aviso("Confirma Abandono do Check-Out ?", "Yes"))
            ' 3.00 is the 10,00 of the new unit less the 7,00 credit (4 from sale 900 plus 3 from
            ' sale 901); only this remainder reaches the integrator's output.
            Assert.Contains("14|01|3.00|", oSat.Result)
            ' The checkout's sale is the only one besides the seeded 900 and 901; Rows(0) throws
            ' if none was written.
            Dim sVenda As String = oLoja.Ler("SELECT NRO_VENDA FROM TB_VENDAS WHERE NRO_VENDA NOT IN ('900', '901')").Rows(0)(0).ToString
            ' Exactly one payment row must exist, for 3. The credit is not stored as a payment but
            ' as the sold item's discount checked below.
            Assert.Equal(3D, CDec(Assert.Single(oLoja.Ler("SELECT VLR_PAGAMENTO FROM TB_PAGAMENTOS").Rows.Cast(Of DataRow))(0)))
            ' The new sale: the unit sold with the 7,00 credit as its discount, and the returned units.
            Dim dtItens As DataTable = oLoja.Ler("SELECT QTD_PEDIDO, VLR_LIQUIDO, VLR_DESC_TOTAL, FLG_TROCA FROM TB_ITENS_MOVIMENTACAO WHERE NRO_MOVIMENTACAO = @V ORDER BY QTD_PEDIDO", "@V", sVenda)
            ' Ordered by quantity, the returned units come first as negatives (-2 from sale 901,
            ' -1 from sale 900) with zero values and FLG_TROCA 'S', then the sold unit with 3 net
            ' and 7 discount. '0.##' turns 3.00 into '3', and Trim drops any padding of the flag.
            Assert.Equal({"-2|0|0|S", "-1|0|0|S", "1|3|7|N"}, dtItens.Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", CDec(r(0)).ToString("0.##"), CDec(r(1)).ToString("0.##"), CDec(r(2)).ToString("0.##"), r(3).ToString.Trim)))
            ' Both seeded items, one per earlier sale, must now be flagged 'S', so the order in
            ' which the two rows come back does not matter.
            Assert.Equal({"S", "S"}, oLoja.Ler("SELECT FLG_TROCA FROM TB_ITENS_MOVIMENTACAO WHERE NRO_MOVIMENTACAO IN ('900', '901')").Rows.Cast(Of DataRow).Select(Function(r) r(0).ToString))
            ' One unit sold and three back: the stock goes from 5 to 7.
            Assert.Equal(7D, CDec(oLoja.Ler("SELECT QTA_ESTOQUE FROM TB_PRODUTO_ESTOQUE WHERE COD_PRODUTO = '400'").Rows(0)(0)))
        End Sub

        ''' <summary>A step on TForm once it is on the display, its Load (and the registration FormClienCheque's runs) over.</summary>
        Private Shared Function NaTela(Of TForm As Form)(ByVal acao As Action(Of Form)) As Passo
            ' The step's condition needs both the TForm type and Mostrada, so acao only runs on a
            ' form already shown, where the keys it sends can land.
            Return New Passo With {.Quando = Function(f) TypeOf f Is TForm AndAlso Mostrada(f), .Faz = acao}
        End Function

        ''' <summary>The keys of sTexto's digits, then Enter.</summary>
        Private Shared Function Teclas(ByVal sTexto As String) As String()
            ' Each character becomes its own key name, so Teclas("12") gives {"1", "2", "Return"},
            ' which Teclado.Envia sends in order.
            Return sTexto.Select(Function(c) c.ToString).Concat({"Return"}).ToArray
        End Function

        ''' <summary>FormCheque as FormPagamentoPix opens it for the cheque field: agency, number and date typed in its one row, then F12.</summary>
        Private Shared Function Cheque(ByVal sData As String) As Passo
            ' Sets the first grid row's cells directly, addressed by FormCheque.Cheque's column
            ' constants rather than typed, then F12 submits them and raises the confirmation the
            ' callers answer.
            Return Na(Of Atendimento.FormCheque)(Sub(f)
                                                     With Controle(Of DataGridView)(f, "ChequeDataGridView").Rows(0)
                                                         .Cells(Atendimento.FormCheque.Cheque.NRO_AGENCIA).Value = "1234"
                                                         .Cells(Atendimento.FormCheque.Cheque.NRO_CHEQUE).Value = "000777"
                                                         ' The date is the only value the callers vary:
                                                         ' today's date is accepted, and yesterday's is
                                                         ' refused as earlier than the billing date.
                                                         .Cells(Atendimento.FormCheque.Cheque.DTA_CHEQUE).Value = sData
                                                     End With
                                                     Tecla(f, Keys.F12)
                                                 End Sub)
        End Function

        ''' <summary>
        ''' A sale paid by cheque at the checkout, the cheque of a new customer: an invalid CPF typed on the cheque
        ''' is refused and cleared, the customer's CPF typed then finds no customer, FormClienCheque registers one,
        ''' and the sale records the cheque payment and the cheque's own title (agency, number, the customer, settled on the day).
        ''' </summary>
        <Fact>
        Public Sub VendaPagaEmChequeGravaOCheque()
            ' Typed after the refused CPF; it must pass the form's check and match no customer,
            ' which the cleanup below ensures before and after the run.
            Const sCpf As String = "11144477735"
            ' The two dependent tables are cleared first because their subqueries find COD_CLIENTE
            ' through TB_CLIENTE; deleting the customer row first would leave their rows behind.
            Dim sApaga As String = "DELETE FROM TB_CONSUMIDOR_SEC WHERE COD_CLIENTE IN (SELECT COD_CLIENTE FROM TB_CLIENTE WHERE CNPJ_CPF = @C) " &
                                   "DELETE FROM TB_CONSUMIDOR_PRINC WHERE COD_CLIENTE IN (SELECT COD_CLIENTE FROM TB_CLIENTE WHERE CNPJ_CPF = @C) DELETE FROM TB_CLIENTE WHERE CNPJ_CPF = @C"
            ' Emptying TB_TITULO_FINANCEIRO lets Assert.Single below see only this sale's cheque
            ' title, and removing the customer makes the "not located" prompt appear.
            oLoja.Executa("DELETE FROM TB_TITULO_FINANCEIRO " & sApaga, "@C", sCpf)
            Dim oSat = Integrador()
            ' The Finally removes the registered customer even when a step or assertion fails, so
            ' the next run starts without it.
            Try
                Abre("C", AtePagamento.Concat({
                     Quando(Of Atendimento.FormPagamentoPix)(Function(f) True, Sub(f)
                                                                                  ' The amount is typed with a decimal comma, as the
                                                                                  ' boxes show it; Enter on the cheque field then
                                                                                  ' opens FormCheque.
                                                                                  Controle(Of TextBox)(f, "ChequeTextBox").Text = "10,00"
                                                                                  Tecla(Controle(Of Control)(f, "ChequeTextBox"), Keys.Enter)
                                                                              End Sub),
                     NaTela(Of Atendimento.FormCheque)(Sub(f)
                                                           ' Enter on the quantity goes to the CPF cell, where an invalid CPF is typed and Enter.
                                                           Teclado.Envia(f, {"Return"}.Concat(Teclas("12345678900")).ToArray)
                                                       End Sub),
                     Aviso("CPF/CNPJ Inválido ."),
                     Na(Of Atendimento.FormCheque)(Sub(f)
                                                       ' The refused CPF must leave the cell empty before
                                                       ' the valid one is typed into it.
                                                       Assert.Equal("", Controle(Of DataGridView)(f, "ChequeDataGridView").Rows(0).Cells(Atendimento.FormCheque.Cheque.NRO_CPFCNPJ).Value)
                                                       Teclado.Envia(f, Teclas(sCpf))
                                                   End Sub),
                     Aviso("Cliente Não Localizado, Cadastrar?", "Yes"),
                     NaTela(Of Atendimento.FormClienCheque)(Sub(f)
                                                            ' Only name, area code and phone are filled; F12,
                                                            ' once its confirmation is answered, saves the
                                                            ' customer and returns to FormCheque for Cheque's
                                                            ' values.
                                                            Controle(Of Control)(f, "NomeTextBox").Text = "JOSE DO CHEQUE"
                                                            Controle(Of Control)(f, "DDDTextBox").Text = "11"
                                                            Controle(Of Control)(f, "FoneTextBox").Text = "33334444"
                                                            Teclado.Envia(f, "F12")
                                                        End Sub),
                     Aviso("Confirma Dados ?", "Yes"),
                     Cheque(Date.Today.ToString("dd/MM/yyyy")),
                     Aviso("Confirma Cheque(s) Informado(s) ?", "Yes"),
                     Aviso("Confirma Pagamento ?", "Yes"),
                     Quando(Of Atendimento.FormCheckOut)(Function(f) Linhas(f) = 0, Sub(f) Tecla(f, Keys.F9)),
                     Aviso("Confirma Abandono do Check-Out ?", "Yes")}).ToArray)
                ' The integrator's output carries the 10.00 with '02', not the '01' that the
                ' cash-paid tests expect.
                Assert.Contains("14|02|10.00|", oSat.Result)
                ' Rows(0) fails if FormClienCheque saved no customer for the CPF; the customer's
                ' code is compared with the title's below.
                Dim drCliente As DataRow = oLoja.Ler("SELECT COD_CLIENTE, NOME_FANTASIA, NRO_FONE FROM TB_CLIENTE WHERE CNPJ_CPF = @C", "@C", sCpf).Rows(0)
                Assert.Equal({"JOSE DO CHEQUE", "33334444"}, {drCliente(1).ToString.Trim, drCliente(2).ToString.Trim})
                Dim drPagamento As DataRow = Assert.Single(oLoja.Ler("SELECT COD_MEIO_PAGAMENTO, VLR_PAGAMENTO FROM TB_PAGAMENTOS").Rows.Cast(Of DataRow))
                ' The stored medium code is cast from its integer to FormPagamentoPix's enum so it
                ' can be compared with Cheque.
                Assert.Equal(Atendimento.FormPagamentoPix.MeioPagamento.Cheque, CType(CInt(drPagamento(0)), Atendimento.FormPagamentoPix.MeioPagamento))
                Assert.Equal(10D, CDec(drPagamento(1)))
                Dim drTitulo As DataRow = Assert.Single(oLoja.Ler("SELECT * FROM TB_TITULO_FINANCEIRO").Rows.Cast(Of DataRow))
                ' Each expected value is paired by position with a column name read from the
                ' single title row and trimmed; COD_RELACIONADO must be the new customer's code
                ' and NRO_CGCPF the CPF typed.
                Assert.Equal({"CH", "1234", "000777", sCpf, drCliente(0).ToString.Trim, "Q"},
                             {"FLG_SERVICO", "NRO_AGENCIA", "NRO_CHEQUE", "NRO_CGCPF", "COD_RELACIONADO", "STS_TITULO_FINANCEIRO"}.Select(Function(c) drTitulo(c).ToString.Trim))
                Assert.Equal(10D, CDec(drTitulo("VLR_TITULO")))
            Finally
                oLoja.Executa(sApaga, "@C", sCpf)
            End Try
        End Sub

        ''' <summary>A cheque dated before the billing date is refused at F12 and the screen stays open; abandoned, the sale is paid in cash with no cheque title.</summary>
        <Fact>
        Public Sub ChequeComDataAnteriorAoFaturamentoERecusado()
            ' All titles are removed so that Assert.Empty at the end shows the refused cheque
            ' wrote none.
            oLoja.Executa("DELETE FROM TB_TITULO_FINANCEIRO")
            Dim oSat = Integrador()
            Abre("C", AtePagamento.Concat({
                 Quando(Of Atendimento.FormPagamentoPix)(Function(f) True, Sub(f)
                                                                              Controle(Of TextBox)(f, "ChequeTextBox").Text = "10,00"
                                                                              Tecla(Controle(Of Control)(f, "ChequeTextBox"), Keys.Enter)
                                                                          End Sub),
                 Cheque(Date.Today.AddDays(-1).ToString("dd/MM/yyyy")),
                 Aviso("Confirma Cheque(s) Informado(s) ?", "Yes"),
                 Aviso("Data Inválida Verifique !"),
                 Na(Of Atendimento.FormCheque)(Sub(f) Tecla(f, Keys.F9)),
                 Aviso("Confirma Abandono ?", "Yes"),
                 Quando(Of Atendimento.FormPagamentoPix)(Function(f) True, Sub(f) Tecla(Controle(Of Control)(f, "DinheiroTextBox"), Keys.Enter)),
                 Aviso("Confirma Pagamento ?", "Yes"),
                 Quando(Of Atendimento.FormCheckOut)(Function(f) Linhas(f) = 0, Sub(f) Tecla(f, Keys.F9)),
                 Aviso("Confirma Abandono do Check-Out ?", "Yes")}).ToArray)
            Assert.Contains("14|01|10.00|", oSat.Result)
            ' A single payment, in cash: nothing of the abandoned cheque survives as a payment.
            Assert.Equal(Atendimento.FormPagamentoPix.MeioPagamento.Dinheiro, CType(CInt(Assert.Single(oLoja.Ler("SELECT COD_MEIO_PAGAMENTO FROM TB_PAGAMENTOS").Rows.Cast(Of DataRow))(0)), Atendimento.FormPagamentoPix.MeioPagamento))
            Assert.Empty(oLoja.Ler("SELECT * FROM TB_TITULO_FINANCEIRO").Rows)
        End Sub

        ''' <summary>A count of 0 cheques typed on FormCheque is refused and put back to 1; abandoned, the sale is paid in cash.</summary>
        <Fact>
        Public Sub QuantidadeZeroDeChequesERecusada()
            ' Set inside a step and checked only after Abre returns; if the step never ran it
            ' stays Nothing and the final assertion fails.
            Dim sQtd As String = Nothing
            Dim oSat = Integrador()
            Abre("C", AtePagamento.Concat({
                 Quando(Of Atendimento.FormPagamentoPix)(Function(f) True, Sub(f)
                                                                              Controle(Of TextBox)(f, "ChequeTextBox").Text = "10,00"
                                                                              Tecla(Controle(Of Control)(f, "ChequeTextBox"), Keys.Enter)
                                                                          End Sub),
                 NaTela(Of Atendimento.FormCheque)(Sub(f) Teclado.Envia(f, {"0", "Return", "Return"})),
                 Aviso("Não é Possível a Alteração de Quantidade de Cheques ."),
                 Na(Of Atendimento.FormCheque)(Sub(f)
                                                   ' Read before F9 closes the form; after the refusal
                                                   ' the cell must hold 1 again.
                                                   sQtd = CStr(Controle(Of DataGridView)(f, "ChequeDataGridView").Rows(0).Cells(Atendimento.FormCheque.Cheque.QTD_CHEQUES).Value)
                                                   Tecla(f, Keys.F9)
                                               End Sub),
                 Aviso("Confirma Abandono ?", "Yes"),
                 Quando(Of Atendimento.FormPagamentoPix)(Function(f) True, Sub(f) Tecla(Controle(Of Control)(f, "DinheiroTextBox"), Keys.Enter)),
                 Aviso("Confirma Pagamento ?", "Yes"),
                 Quando(Of Atendimento.FormCheckOut)(Function(f) Linhas(f) = 0, Sub(f) Tecla(f, Keys.F9)),
                 Aviso("Confirma Abandono do Check-Out ?", "Yes")}).ToArray)
            Assert.Equal("1", sQtd)
            Assert.Contains("14|01|10.00|", oSat.Result)
        End Sub

    End Class

End Namespace
