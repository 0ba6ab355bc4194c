' Checkout and till tests of the Atendimento module. Each Fact seeds the store database through
' oLoja. It then drives the counter ("A") or checkout ("C") screens by handing Abre a list of
' steps, each pairing a condition on a form with the keys or clicks to send. Values seen on screen
' are stored into locals declared before Abre and asserted after it returns, together with rows
' read back through oLoja.Ler and the request lines in oSat.Result. The merge test saves two
' quotes before opening the checkout, and the till test builds on
' VendaNoCrediarioGeraAsParcelasDoCliente, so later steps depend on the rows earlier ones leave.
Imports System.IO
Imports Tests.P074.Roteiro
Imports Xunit

Namespace P004

    Partial Public Class AtendimentoTests

        ''' <summary>
        ''' A counter sale of product 400 × 2 (10,00) and 401 × 3 (7,50), saved as a quote, picked up
        ''' with F3 at the checkout and paid with 50,00 in cash: each line keeps its unit price and its
        ''' total, the checkout charges the quote's 42,50 and gives 7,50 change, and the sale's items
        ''' and the SAT request carry the unit prices.
        ''' </summary>
        <Fact>
        Public Sub OrcamentoComQuantidadesPagoNoCheckOut()
            ' Product 401 is deleted and reinserted so it costs 7,50 with 5 in stock, whatever
            ' earlier tests left. Product 400 is not seeded here and is used as the database
            ' already holds it.
            oLoja.Executa("DELETE FROM TB_PRODUTO_ESTOQUE WHERE COD_PRODUTO = '401' DELETE FROM TB_PRODUTO_BASICO WHERE COD_PRODUTO = '401' " &
                          "INSERT INTO TB_PRODUTO_BASICO (COD_PRODUTO, DSC_PRODUTO, COD_UNIDADE, COD_CLASSIFICACAO) VALUES ('401', 'PARACETAMOL 750MG', 'UN', '40') " &
                          "INSERT INTO TB_PRODUTO_ESTOQUE (COD_PRODUTO, COD_LOJA, VALOR_VENDA, QTA_ESTOQUE, STATUS_PRODUTO, PORCENTO_DESCONTO, VALOR_DESCONTO_1) VALUES ('401', '0001', 7.5, 5, 'A', 0, 0)")
            ' At the counter F4 asks for the quantity of the next product.
            Dim Item = Function(sProduto As String, sQtd As String, iLinhas As Integer) As Passo()
                           ' Builds three steps for one product. F4 is sent only when the counter
                           ' is ready, already holds iLinhas lines and has focus on the product
                           ' box, so the second product waits for the first line to appear. For
                           ' example, Item("401", "3", 1) starts only once 400 × 2 is in the grid.
                           Return {Quando(Of Atendimento.FormAtendimento)(Function(f) Pronta(f) AndAlso Linhas(f) = iLinhas AndAlso Ativo(f, "ProdutoTextBox"), Sub(f) Tecla(f, Keys.F4)),
                                   Quando(Of Atendimento.FormAtendimento)(Function(f) Controle(Of Control)(f, "QtdTextBox").Enabled, Sub(f)
                                                                                                                                        ' The product code is typed as soon as the quantity
                                                                                                                                        ' box is enabled, which happens after F4.
                                                                                                                                        Controle(Of TextBox)(f, "ProdutoTextBox").Text = sProduto
                                                                                                                                        ' After Enter on the product box, the next step
                                                                                                                                        ' waits until focus is on the quantity box before
                                                                                                                                        ' typing there.
                                                                                                                                        Tecla(Controle(Of Control)(f, "ProdutoTextBox"), Keys.Enter)
                                                                                                                                    End Sub),
                                   Quando(Of Atendimento.FormAtendimento)(Function(f) Ativo(f, "QtdTextBox"), Sub(f)
                                                                                                                  Controle(Of TextBox)(f, "QtdTextBox").Text = sQtd
                                                                                                                  ' Enter goes to the focused control, which the
                                                                                                                  ' step's condition has just checked is the quantity
                                                                                                                  ' box.
                                                                                                                  Tecla(f.ActiveControl, Keys.Enter)
                                                                                                              End Sub)}
                       End Function
            ' The whole counter session runs as one ordered list. FormInfo is dismissed, the two
            ' items are added, and F12 with two lines saves the quote. Enter then passes the
            ' total-discount box unchanged, and F9 leaves once the grid is empty again.
            Abre("A", {Na(Of Atendimento.FormInfo)(Sub(f) Tecla(f, Keys.F12))}.Concat(Item("400", "2", 0)).Concat(Item("401", "3", 1)).Concat({
                 Quando(Of Atendimento.FormAtendimento)(Function(f) Linhas(f) = 2, Sub(f) Tecla(f, Keys.F12)),
                 Quando(Of Atendimento.FormAtendimento)(Function(f) Ativo(f, "PerDescTotTextBox"), Sub(f) Tecla(f.ActiveControl, Keys.Enter)),
                 Aviso("Gerada com Sucesso!"),
                 Quando(Of Atendimento.FormAtendimento)(Function(f) Linhas(f) = 0, Sub(f) Tecla(f, Keys.F9)),
                 Aviso("Confirma Abandono Do Módulo Atendimento ?", "Yes")}).ToArray)
            ' 2 × 10,00 + 3 × 7,50 = 20,00 + 22,50 = 42,50, with no discount taken.
            Assert.Equal(42.5D, CDec(oLoja.Ler("SELECT VLR_ORCAMENTO FROM TB_ORCAMENTOS").Rows(0)(0)))

            ' Filled from inside a step while the checkout grid still shows the quote's lines.
            Dim lsLinhas As New List(Of String)
            Dim aPagamento As String() = Nothing
            ' oSat is obtained before Abre, and its Result is read only after the sale is done.
            Dim oSat = Integrador()
            ' F9 leaves the cash position, F3 on the ready checkout opens the browser, and Enter
            ' on its grid takes the quote under the cursor.
            Abre("C", Na(Of Atendimento.FormPosicaoPix)(Sub(f) Tecla(f, Keys.F9)),
                 Quando(Of Atendimento.FormCheckOut)(AddressOf Pronta, Sub(f) Tecla(f, Keys.F3)),
                 Na(Of Almevik.Formbrowser)(Sub(f) Tecla(Controle(Of Control)(f, "DataGrid"), Keys.Enter)),
                 Quando(Of Atendimento.FormCheckOut)(Function(f) Linhas(f) = 2, Sub(f)
                                                                                    ' The grid is read in the same step that waits for
                                                                                    ' two lines, before F12 moves on to payment.
                                                                                    For Each oLinha As DataGridViewRow In Controle(Of DataGridView)(f, "ProdutoDataGridView").Rows
                                                                                        ' Columns 2, 12, 13, 14 and 15 are each turned into
                                                                                        ' a decimal with two places, so the product code 401
                                                                                        ' becomes "401,00". The comma comes from the current
                                                                                        ' culture, as the expected strings show.
                                                                                        lsLinhas.Add(String.Join("|", {2, 12, 13, 14, 15}.Select(Function(i) CDec(oLinha.Cells(i).Value).ToString("0.00"))))
                                                                                    Next
                                                                                    ' F12 is sent only after the lines are copied.
                                                                                    Tecla(f, Keys.F12)
                                                                                End Sub),
                 Quando(Of Atendimento.FormCheckOut)(Function(f) Ativo(f, "PerDescTotTextBox"), Sub(f) Tecla(f.ActiveControl, Keys.Enter)),
                 Quando(Of Atendimento.FormCheckOut)(Function(f) Ativo(f, "VlrDescCxTextBox"), Sub(f) Tecla(f.ActiveControl, Keys.Enter)),
                 Quando(Of Atendimento.FormPagamentoPix)(Function(f) True, Sub(f)
                                                                              ' 50,00 is typed over the cash box, more than the
                                                                              ' 42,50 due, so change must be given.
                                                                              Controle(Of TextBox)(f, "DinheiroTextBox").Text = "50,00"
                                                                              Tecla(Controle(Of Control)(f, "DinheiroTextBox"), Keys.Enter)
                                                                          End Sub),
                 New Passo With {.Quando = Aviso("Confirma Pagamento ?", "Yes").Quando,
                                 .Faz = Sub(f)
                                            ' The step's form is the confirmation box, so the
                                            ' payment form is looked up among the open forms.
                                            ' First throws if none is open.
                                            Dim oPagamento As Atendimento.FormPagamentoPix = Application.OpenForms.OfType(Of Atendimento.FormPagamentoPix).First
                                            ' Subtotal, received and change are read while the
                                            ' payment form still shows them, before the question
                                            ' is answered.
                                            aPagamento = {oPagamento.VlrSubTotalLabel.Text, Controle(Of Control)(oPagamento, "RecebidoLabel").Text, Controle(Of Control)(oPagamento, "TrocoLabel").Text}
                                            ' The box is then answered exactly as the plain Aviso
                                            ' step would answer it, by reusing that step's Faz.
                                            Aviso("Confirma Pagamento ?", "Yes").Faz(f)
                                        End Sub},
                 Quando(Of Atendimento.FormCheckOut)(Function(f) Linhas(f) = 0, Sub(f) Tecla(f, Keys.F9)),
                 Aviso("Confirma Abandono do Check-Out ?", "Yes"))

            ' Code, list and base unit prices, quantity, line total: as the counter puts them.
            Assert.Equal({"401,00|7,50|7,50|3,00|22,50", "400,00|10,00|10,00|2,00|20,00"}, lsLinhas)
            ' 50,00 − 42,50 = 7,50 change.
            Assert.Equal({"42,50", "50,00", "7,50"}, aPagamento)
            Dim aPedido As String() = oSat.Result
            ' Lines starting "10|" are split on "|", and fields 7, 3 and 4 are joined. Sorting
            ' makes the comparison independent of the order in which the items were sold, e.g.
            ' "400|2.0000|10.000".
            Assert.Equal({"400|2.0000|10.000", "401|3.0000|7.500"},
                         aPedido.Where(Function(l) l.StartsWith("10|")).Select(Function(l) l.Split("|"c)).Select(Function(a) a(7) & "|" & a(3) & "|" & a(4)).OrderBy(Function(s) s))
            ' The first "14|" line must carry 50.00, the amount handed over, not the 42,50
            ' charged.
            Assert.Equal("14|01|50.00|", aPedido.First(Function(l) l.StartsWith("14|")))
            ' The first row of TB_VENDAS is taken as the sale just made.
            Dim drVenda As DataRow = oLoja.Ler("SELECT * FROM TB_VENDAS").Rows(0)
            Assert.Equal(42.5D, CDec(drVenda("VLR_VENDA")))
            ' Items are filtered by that sale's number with flag 'V' and ordered by product, to
            ' match the expected order.
            Dim dtItens As DataTable = oLoja.Ler("SELECT COD_PRODUTO, QTD_PEDIDO, VLR_ITEM, VLR_LIQUIDO FROM TB_ITENS_MOVIMENTACAO WHERE NRO_MOVIMENTACAO = @V AND FLG_MOVIMENTACAO = 'V' ORDER BY COD_PRODUTO", "@V", drVenda("NRO_VENDA"))
            ' "0.##" drops trailing zeros, so 7,50 prints as "7,5" and a quantity of 2 as "2".
            Assert.Equal({"400|2|10|20", "401|3|7,5|22,5"}, dtItens.Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r(0).ToString.Trim, CDec(r(1)).ToString("0.##"), CDec(r(2)).ToString("0.##"), CDec(r(3)).ToString("0.##"))))
        End Sub

        ''' <summary>
        ''' The store-credit sale of 10,00 (VendaNoCrediarioGeraAsParcelasDoCliente) in the till's customer
        ''' column: the cash position shows it beside the 50,00 in cash, and the partial closing (F3) sweeps
        ''' the cash and closes the till with the customer's total kept in its row.
        ''' </summary>
        <Fact>
        Public Sub VendaNoCrediarioNoTotalDoClienteDoCaixa()
            ' The till as the program opens it, each column at zero.
            oLoja.Executa("UPDATE TB_DADOS_CAIXA SET VLR_CLIENTE_VENDAS = 0, VLR_CLIENTE_ENTRADA = 0, VLR_CLIENTE_SAIDA = 0, VLR_CLIENTE_DEVOLUCAO = 0")
            ' Leaves a store-credit sale of 10,00 on till V1. The customer columns are zeroed
            ' beforehand, so they hold only this sale.
            VendaNoCrediarioGeraAsParcelasDoCliente()
            Dim aPosicao As String() = Nothing
            Dim oSat = Integrador()
            ' The labels are read on the cash position before F3 starts the partial closing.
            Abre("C", Na(Of Atendimento.FormPosicaoPix)(Sub(f)
                                                            aPosicao = {"VendaClienteLabel", "SaldoClienteLabel", "SaldoDinheiroLabel", "SaldoTotalLabel"}.Select(Function(s) Controle(Of Control)(f, s).Text).ToArray
                                                            Tecla(f, Keys.F3)
                                                        End Sub),
                 Aviso("Confirma Fechamento de Caixa ?", "Yes"),
                 Quando(Of ClassSAT.FormSat)(Function(f) Controle(Of Control)(f, "OkButton").Visible, Sub(f) Controle(Of Button)(f, "OkButton").PerformClick()))
            ' The customer's 10,00 is shown twice, and the total is 10,00 + 50,00 in cash = 60,00.
            Assert.Equal({"10,00", "10,00", "50,00", "60,00"}, aPosicao)
            Dim drCaixa As DataRow = oLoja.Ler("SELECT STS_CAIXA, VLR_CLIENTE_VENDAS FROM TB_DADOS_CAIXA WHERE COD_USUARIO_SISTEMA = 'V1'").Rows(0)
            ' "F" is the status the closing leaves on the till's row.
            Assert.Equal("F", drCaixa("STS_CAIXA").ToString)
            ' The closing keeps the customer's 10,00 in its column instead of zeroing it.
            Assert.Equal(10D, CDec(drCaixa("VLR_CLIENTE_VENDAS")))
            Dim dtMov As DataTable = oLoja.Ler("SELECT DSC_MOVCAIXA, VLR_MOVCAIXA FROM TB_CAIXA WHERE COD_CAIXA = 'V1' ORDER BY VLR_MOVCAIXA DESC")
            ' Ordering by value descending puts DINHEIRO 50 before FECHAMENTO 0.
            Assert.Equal({"DINHEIRO|50", "FECHAMENTO|0"}, dtMov.Rows.Cast(Of DataRow).Select(Function(r) r(0).ToString & "|" & CDec(r(1)).ToString("0.##")))
            ' Among oSat's lines, one must start with 82 and show the 50,00 cash value.
            Assert.Contains(oSat.Result, Function(l) l.StartsWith("82|""Valor      : 50,00"))
        End Sub

        ''' <summary>
        ''' Two counter quotes, of 400 and of 401, merged at the checkout (F3, both marked with Space, F12, the merge
        ''' confirmed) once 401 is out of stock: 401, the last item, is refused at the stock question and the merged
        ''' sale keeps 400, with no "Não Foi Possível Juntar Orcamento!" and nothing cancelled.
        ''' </summary>
        <Fact>
        Public Sub OrcamentosUnificadosSemEstoqueDoUltimoItem()
            ' Resets 401 to 7,50 with stock 5, so it can be quoted before its stock is taken away.
            oLoja.Executa("DELETE FROM TB_PRODUTO_ESTOQUE WHERE COD_PRODUTO = '401' DELETE FROM TB_PRODUTO_BASICO WHERE COD_PRODUTO = '401' " &
                          "INSERT INTO TB_PRODUTO_BASICO (COD_PRODUTO, DSC_PRODUTO, COD_UNIDADE, COD_CLASSIFICACAO) VALUES ('401', 'PARACETAMOL 750MG', 'UN', '40') " &
                          "INSERT INTO TB_PRODUTO_ESTOQUE (COD_PRODUTO, COD_LOJA, VALOR_VENDA, QTA_ESTOQUE, STATUS_PRODUTO, PORCENTO_DESCONTO, VALOR_DESCONTO_1) VALUES ('401', '0001', 7.5, 5, 'A', 0, 0)")
            ' Each product becomes its own one-line quote in a separate counter session.
            For Each sProduto As String In {"400", "401"}
                Abre("A", Na(Of Atendimento.FormInfo)(Sub(f) Tecla(f, Keys.F12)),
                     Quando(Of Atendimento.FormAtendimento)(AddressOf Pronta, Sub(f)
                                                                                  Controle(Of TextBox)(f, "ProdutoTextBox").Text = sProduto
                                                                                  Tecla(Controle(Of Control)(f, "ProdutoTextBox"), Keys.Enter)
                                                                              End Sub),
                     Quando(Of Atendimento.FormAtendimento)(Function(f) Linhas(f) = 1, Sub(f) Tecla(f, Keys.F12)),
                     Quando(Of Atendimento.FormAtendimento)(Function(f) Ativo(f, "PerDescTotTextBox"), Sub(f) Tecla(f.ActiveControl, Keys.Enter)),
                     Aviso("Gerada com Sucesso!"),
                     Quando(Of Atendimento.FormAtendimento)(Function(f) Linhas(f) = 0, Sub(f) Tecla(f, Keys.F9)),
                     Aviso("Confirma Abandono Do Módulo Atendimento ?", "Yes"))
            Next
            ' Stock of 401 is zeroed only after both quotes exist, so only the merge meets the
            ' missing stock.
            oLoja.Executa("UPDATE TB_PRODUTO_ESTOQUE SET QTA_ESTOQUE = 0 WHERE COD_PRODUTO = '401'")
            Dim lsProdutos As New List(Of String)
            Abre("C", Na(Of Atendimento.FormPosicaoPix)(Sub(f) Tecla(f, Keys.F9)),
                 Quando(Of Atendimento.FormCheckOut)(AddressOf Pronta, Sub(f) Tecla(f, Keys.F3)),
                 Na(Of Almevik.Formbrowser)(Sub(f)
                                                ' Two Space presses and then F12 lead to the
                                                ' confirmation for merging 2 sales.
                                                Tecla(f, Keys.Space)
                                                Tecla(f, Keys.Space)
                                                Tecla(f, Keys.F12)
                                            End Sub),
                 Aviso("Confirma a UNIFICAÇÃO de 2 Vendas ?", "Yes"),
                 Aviso("Sem ESTOQUE para Venda !" & vbNewLine & "Autoriza?", "No"),
                 Quando(Of Atendimento.FormCheckOut)(Function(f) Linhas(f) = 1 AndAlso Ativo(f, "ProdutoTextBox"), Sub(f)
                                                                                                                    ' Cell 2 of the first, and only, row holds the
                                                                                                                    ' product code, trimmed of padding.
                                                                                                                    lsProdutos.Add(Controle(Of DataGridView)(f, "ProdutoDataGridView").Rows(0).Cells(2).Value.ToString.Trim)
                                                                                                                    ' The merged sale is abandoned and the question
                                                                                                                    ' answered Yes, so nothing is paid.
                                                                                                                    Tecla(f, Keys.F9)
                                                                                                                End Sub),
                 Aviso("Abandona Venda ?", "Yes"),
                 Quando(Of Atendimento.FormCheckOut)(Function(f) Linhas(f) = 0, Sub(f) Tecla(f, Keys.F9)),
                 Aviso("Confirma Abandono do Check-Out ?", "Yes"))
            ' Only 400 remains after 401 is refused at the stock question.
            Assert.Equal({"400"}, lsProdutos)
        End Sub

        ''' <summary>
        ''' A till whose row has no FLG_ALTERA_VENDEDOR (the column the structure script adds later, NULL on older
        ''' rows): the checkout sells product 400 in cash as on any till, with no error box, and the next sale
        ''' starts with F7 off and F8, F10, F11 and the PBM button on.
        ''' </summary>
        <Fact>
        Public Sub CaixaSemAlteraVendedorVendeNoCheckOut()
            ' Clears the column on every till row, not just V1's.
            oLoja.Executa("UPDATE TB_DADOS_CAIXA SET FLG_ALTERA_VENDEDOR = NULL")
            Dim lsBotoes As New List(Of String)
            Dim oSat = Integrador()
            ' Enter is pressed on the cash box without typing over its shown value, so the 10,00
            ' sale of 400 is paid in full.
            Abre("C", AtePagamento.Concat({
                 Quando(Of Atendimento.FormPagamentoPix)(Function(f) True, Sub(f) Tecla(Controle(Of Control)(f, "DinheiroTextBox"), Keys.Enter)),
                 Aviso("Confirma Pagamento ?", "Yes"),
                 Quando(Of Atendimento.FormCheckOut)(Function(f) Linhas(f) = 0, Sub(f)
                                                                                    ' The buttons are checked on the emptied checkout
                                                                                    ' before F9. Where keeps only the enabled ones in
                                                                                    ' listed order, so F7's absence means it was off.
                                                                                    lsBotoes.AddRange({"F7Button", "F8Button", "F10Button", "F11Button", "PbmButton"}.Where(Function(s) Controle(Of Control)(f, s).Enabled))
                                                                                    Tecla(f, Keys.F9)
                                                                                End Sub),
                 Aviso("Confirma Abandono do Check-Out ?", "Yes")}).ToArray)
            ' The whole 10,00 is sent as the "14|" line.
            Assert.Contains("14|01|10.00|", oSat.Result)
            Assert.Equal({"F8Button", "F10Button", "F11Button", "PbmButton"}, lsBotoes)
        End Sub

        ''' <summary>
        ''' The cash limit (SANGRIA, VALOR MAXIMO) typed for terminal 01 on the Sistema screen (10, which the box shows as
        ''' 0,10): the checkout opened on a till holding 50,00 in cash warns that a sweep is due.
        ''' </summary>
        <Fact>
        Public Sub LimiteDeDinheiroDoSistemaAvisaSangria()
            Try
                ' "10" is typed into the box, which shows it as 0,10. The till's 50,00 in cash is
                ' above that limit.
                NoSistema({"ValorMaxTextBox", "10"})
                Abre("C", Na(Of Atendimento.FormPosicaoPix)(Sub(f) Tecla(f, Keys.F9)),
                     Aviso("Saldo em Dinheiro Acima Do Permitido, Necessário Efetuar Sangria !"),
                     Quando(Of Atendimento.FormCheckOut)(AddressOf Pronta, Sub(f) Tecla(f, Keys.F9)),
                     Aviso("Confirma Abandono do Check-Out ?", "Yes"))
            Finally
                ' Runs even if the checkout fails, so later tests don't meet the limit. It removes
                ' every row with that key, whichever terminal it belongs to.
                oLoja.Executa("DELETE FROM TB_CONFIGURACAO WHERE DSC_CHAVE = 'VALOR MAXIMO'")
            End Try
        End Sub

        ''' <summary>
        ''' The till adjustment (F6 on the cash position, FormAcerto) with sales 0000101 and 0000102 of cashier V1 today:
        ''' the type Venda chosen and the number 0000102 typed, F3 lists that sale alone.
        ''' </summary>
        <Fact>
        Public Sub AcertoDoCaixaListaAVendaDoNumeroEscolhido()
            For Each sVenda As String In {"0000101", "0000102"}
                ' Each sale gets a payment row with the same number, both of 10 at 9:00 today, so
                ' only the typed number tells them apart.
                oLoja.Executa("INSERT INTO TB_VENDAS (NRO_VENDA, DTA_HRA_VENDA, COD_LOJA, STS_VENDA, VLR_VENDA, COD_CAIXA, COD_TERMINAL) VALUES (@V, @D, '0001', 'A', 10, 'V1', '01') " &
                              "INSERT INTO TB_PAGAMENTOS (NRO_PAGAMENTO, DTA_HRA_MOVIMENTACAO, COD_LOJA, COD_MEIO_PAGAMENTO, VLR_PAGAMENTO, STS_PAGAMENTO, IDE_SEQFIS) VALUES (@V, @D, '0001', '01', 10, 'Q', 1)",
                              "@V", sVenda, "@D", Date.Today.AddHours(9))
            Next
            Dim lsVendas As New List(Of String)
            ' F6 is clicked on the cash position to open FormAcerto.
            Abre("C", Na(Of Atendimento.FormPosicaoPix)(Sub(f) Controle(Of Button)(f, "F6Button").PerformClick()),
                 NaTela(Of Atendimento.FormAcerto)(Sub(f)
                                                       ' The type is set by using the enum value as the
                                                       ' combo's index.
                                                       Controle(Of ComboBox)(f, "TipoComboBox").SelectedIndex = Atendimento.FormAcerto.SelTipo.Venda
                                                       ' The number is typed where the form's focus lies,
                                                       ' after the type has been chosen.
                                                       Teclado.Digita(f, "0000102")
                                                       Teclado.Tecla(f, "F3")
                                                       ' The sale number is read from the column that
                                                       ' FormAcerto.Colunas names.
                                                       For Each oLinha As DataGridViewRow In Controle(Of DataGridView)(f, "MovimentacaoDataGridView").Rows
                                                           lsVendas.Add(oLinha.Cells(Atendimento.FormAcerto.Colunas.NRO_MOVCAIXA).Value.ToString.Trim)
                                                       Next
                                                       ' F9 leaves the adjustment, and the next steps close
                                                       ' the cash position and then the checkout.
                                                       Tecla(f, Keys.F9)
                                                   End Sub),
                 Na(Of Atendimento.FormPosicaoPix)(Sub(f) Tecla(f, Keys.F9)),
                 Quando(Of Atendimento.FormCheckOut)(AddressOf Pronta, Sub(f) Tecla(f, Keys.F9)),
                 Aviso("Confirma Abandono do Check-Out ?", "Yes"))
            ' Only 0000102 may appear, although both sales share the cashier, the day and the
            ' amount.
            Assert.Equal({"0000102"}, lsVendas)
        End Sub

    End Class

End Namespace
