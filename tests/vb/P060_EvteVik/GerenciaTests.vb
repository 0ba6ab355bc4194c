' Tests for the management menu's screens, each run as one ordered list of steps over the topmost
' form, handed to Abrir. Most tests first seed rows under a product code made unique per run, then
' walk the screens the way a user would, copying what the grid or report viewer shows into a
' local. A Finally block deletes the seeded rows, and only after that cleanup do the assertions
' run. The Abre helper wraps each test's screen steps between the licence and menu steps and the
' closing steps, so a test lists only what happens after its button is clicked. The stock-by-line
' test skips the screens and reads the query strings of EvteVik.LandeZaOn directly through Ler.
Imports Tests.P043
Imports Xunit

Namespace P060

    ''' <summary>Gerência's own screens, reached from the menu behind the licence check.</summary>
    Public Class GerenciaTests
        Inherits Programa

        Public Sub New(ByVal oFixture As P021Banco.StandIn)
            MyBase.New(oFixture, True)
        End Sub

        ''' <summary>
        ''' The steps run in the listed order: the licence, the Gerência button, a click on sBotao
        ''' once FormGerencia is ready, then the caller's aTela steps, and finally closing
        ''' FormGerencia and Sair. The caller's steps must therefore follow the order in which its
        ''' screens appear.
        ''' </summary>
        Private Sub Abre(ByVal sBotao As String, ByVal ParamArray aTela() As Func(Of Form, Boolean))
            ' Concat joins the three sequences, and ToArray turns the result into the single array
            ' that Abrir takes.
            Abrir({Liberado(), Botao("GerenciaButton"), Pronta(Of EvteVik.FormGerencia)(Sub(f) Passos.Clica(f, sBotao))}.
                  Concat(aTela).Concat({Fecha(Of EvteVik.FormGerencia)(), Sair()}).ToArray)
        End Sub

        ''' <summary>Relatórios opens the management reports' screen.</summary>
        <Fact>
        Public Sub RelatoriosAbre()
            Abre("RelatorioButton", Fecha(Of EvteVik.FormRelatorio)())
        End Sub

        ''' <summary>Rentabilidade: the profitability (073) starts on its product selection.</summary>
        <Fact>
        Public Sub RentabilidadeAbreASelecao()
            Abre("RentabilidadeButtonRedim", Fechada(Of Sel001.FrmSel001)())
        End Sub

        ''' <summary>
        ''' Relatórios, Alteração de Preço: the products picked in the selection whose sale price
        ''' changed in the period reach the report viewer through the report's layout.
        ''' </summary>
        <Fact>
        Public Sub AlteracaoDePrecoMostraOProdutoAlterado()
            ' The code is "P60" plus the first 9 hex digits of a new GUID, 12 characters in all.
            ' Repeated runs therefore never share a product, and the cleanup deletes only this
            ' run's rows.
            Dim sProduto As String = "P60" & Guid.NewGuid.ToString("N").Substring(0, 9)
            ' The previous price is 10 and the new one 12.5, and the change is dated Date.Now, so
            ' it falls inside the today-to-today period entered on FormDat002 below.
            Executa("INSERT INTO TB_PRODUTO_BASICO (COD_PRODUTO, DSC_PRODUTO) VALUES (@PROD, 'PRECO NOVO TESTE') " &
                    "INSERT INTO TB_PRODUTO_ESTOQUE (COD_LOJA, COD_PRODUTO, VALOR_VENDA_ANTERIOR, VALOR_VENDA, DTA_ALTERACAO_VENDA, STATUS_PRODUTO, QTA_EMBALAGEM) " &
                    "VALUES ('0001', @PROD, 10, 12.5, @DATA, 'A', 1)", "@PROD", sProduto, "@DATA", Date.Now)
            ' The report screen's step fills this in. It stays Nothing if the steps never reach
            ' FormReport, and then the final Assert.Contains fails.
            Dim sRelatorio As String = Nothing
            Try
                Abre("RelatorioButton",
                     Pronta(Of EvteVik.FormRelatorio)(Sub(oTela)
                                                          Dim oGrade As DataGridView = Passos.Controle(Of DataGridView)(oTela, "RelatorioDataGrid")
                                                          ' Index 7 is the grid's eighth row, the entry this
                                                          ' test opens with Enter. Reordering that grid's list
                                                          ' would send the test to another report.
                                                          oGrade.CurrentCell = oGrade.Rows(7).Cells(0)
                                                          Passos.Tecla(oTela, Keys.Enter)
                                                      End Sub),
                     Passos.Em(Of Sel001.FrmSel001)(Sub(f)
                                                        ' Typing the seeded description narrows the
                                                        ' selection to the seeded product before F12.
                                                        Passos.Controle(Of Control)(f, "DescricaodeTextBox").Text = "PRECO NOVO TESTE"
                                                        Passos.Tecla(f, Keys.F12)
                                                    End Sub),
                     Passos.Em(Of Almevik.FormDat002)(Sub(oData)
                                                          ' Start and end are both today, in the dd/MM/yyyy
                                                          ' form the masked boxes take. Enter on the final box
                                                          ' sends the period.
                                                          oData.InicioMaskedTextBox.Text = Date.Today.ToString("dd/MM/yyyy")
                                                          oData.FinalMaskedTextBox.Text = Date.Today.ToString("dd/MM/yyyy")
                                                          Passos.Tecla(oData.FinalMaskedTextBox, Keys.Enter)
                                                      End Sub),
                     Pronta(Of EvteVik.FormReport)(Sub(oTela)
                                                       ' The report's rendered text is read from the
                                                       ' viewer's first child control. The form is closed
                                                       ' here so that Abre's closing steps find
                                                       ' FormGerencia on top again.
                                                       sRelatorio = Passos.Controle(Of Microsoft.Reporting.WinForms.ReportViewer)(oTela, "ReportViewer1").Controls(0).Text
                                                       oTela.Close()
                                                   End Sub))
            Finally
                ' Deleting the stock row before the basic product row removes both seeded rows,
                ' and it runs even when a step or the report fails.
                Executa("DELETE FROM TB_PRODUTO_ESTOQUE WHERE COD_PRODUTO = @PROD DELETE FROM TB_PRODUTO_BASICO WHERE COD_PRODUTO = @PROD", "@PROD", sProduto)
            End Try
            ' The report shows the product as "code | description", so this substring proves that
            ' the seeded product reached the report.
            Assert.Contains(sProduto & " | PRECO NOVO TESTE", sRelatorio)
        End Sub

        ''' <summary>
        ''' Relatórios, Venda Mensal: the current month (up to the billing day) gives the product's sales
        ''' of the month under its short title, through the monthly sales layout.
        ''' </summary>
        <Fact>
        Public Sub VendaMensalMostraAVendaDoMes()
            Dim sProduto As String = "M60" & Guid.NewGuid.ToString("N").Substring(0, 9)
            ' This seeds one sale (flag 'V', status 'A') of quantity 2 at 20 each, 40 net, at
            ' 10:00 today. That moment lies inside the current month up to today.
            Executa("INSERT INTO TB_PRODUTO_BASICO (COD_PRODUTO, DSC_PRODUTO) VALUES (@PROD, 'VENDA MENSAL TESTE') " &
                    "INSERT INTO TB_PRODUTO_ESTOQUE (COD_LOJA, COD_PRODUTO, STATUS_PRODUTO, QTA_EMBALAGEM) VALUES ('0001', @PROD, 'A', 1) " &
                    "INSERT INTO TB_ITENS_MOVIMENTACAO (COD_LOJA, COD_PRODUTO, NRO_MOVIMENTACAO, FLG_MOVIMENTACAO, DTA_MOVIMENTACAO, IDE_SEQFIS, QTD_PEDIDO, VLR_ITEM, VLR_LIQUIDO, STS_ITEM_MOVIMENTACAO) " &
                    "VALUES ('0001', @PROD, 'M60', 'V', @DATA, 1, 2, 20, 40, 'A')", "@PROD", sProduto, "@DATA", Date.Today.AddHours(10))
            Dim sRelatorio As String = Nothing
            Try
                Abre("RelatorioButton",
                     Pronta(Of EvteVik.FormRelatorio)(Sub(oTela)
                                                          Dim oGrade As DataGridView = Passos.Controle(Of DataGridView)(oTela, "RelatorioDataGrid")
                                                          ' Index 4 is the fifth row of the reports grid, the
                                                          ' monthly sales entry. It depends on the grid's list
                                                          ' order.
                                                          oGrade.CurrentCell = oGrade.Rows(4).Cells(0)
                                                          Passos.Tecla(oTela, Keys.Enter)
                                                      End Sub),
                     Passos.Em(Of Sel001.FrmSel001)(Sub(f)
                                                        Passos.Controle(Of Control)(f, "DescricaodeTextBox").Text = "VENDA MENSAL TESTE"
                                                        Passos.Tecla(f, Keys.F12)
                                                    End Sub),
                     Passos.Em(Of Almevik.FormDat003)(Sub(oMes)
                                                          ' The month is entered as MM/yyyy, and Enter on the
                                                          ' same box sends it.
                                                          oMes.DataMaskedTextBox.Text = Date.Today.ToString("MM/yyyy")
                                                          Passos.Tecla(oMes.DataMaskedTextBox, Keys.Enter)
                                                      End Sub),
                     Pronta(Of EvteVik.FormReport)(Sub(oTela)
                                                       sRelatorio = Passos.Controle(Of Microsoft.Reporting.WinForms.ReportViewer)(oTela, "ReportViewer1").Controls(0).Text
                                                       oTela.Close()
                                                   End Sub))
            Finally
                Executa("DELETE FROM TB_ITENS_MOVIMENTACAO WHERE COD_PRODUTO = @PROD DELETE FROM TB_PRODUTO_ESTOQUE WHERE COD_PRODUTO = @PROD DELETE FROM TB_PRODUTO_BASICO WHERE COD_PRODUTO = @PROD", "@PROD", sProduto)
            End Try
            ' This splits the report text on line feeds and picks the one line for store 0001,
            ' CENTRO and the seeded product. Single fails when that line is missing or appears
            ' twice.
            Dim sLinha As String = sRelatorio.Split({vbLf}, StringSplitOptions.None).Single(Function(l) l.StartsWith("0001 | CENTRO | " & sProduto & " | VENDA MENSAL TESTE | "))
            ' The quantity 2 and net value 40 appear with four decimals and a comma separator, as
            ' "2,0000" and "40,0000".
            Assert.Contains(" | 2,0000 | 40,0000", sLinha)
        End Sub

        ''' <summary>
        ''' Lucratividade: the period and the selection give the product's sales, all marked; F4 shows
        ''' their totals (sale, average cost, gross profit).
        ''' </summary>
        <Fact>
        Public Sub LucratividadeTotalizaAsVendasMarcadas()
            Dim sProduto As String = "L60" & Guid.NewGuid.ToString("N").Substring(0, 9)
            ' The cost per unit is 8 (VLR_PMU) for 2 units sold at 20, 40 net with no discount.
            ' That gives a sale of 40, a cost of 2 × 8 = 16 and a gross profit of 40 − 16 = 24.
            Executa("INSERT INTO TB_PRODUTO_BASICO (COD_PRODUTO, DSC_PRODUTO) VALUES (@PROD, 'LUCRO TESTE') " &
                    "INSERT INTO TB_PRODUTO_ESTOQUE (COD_LOJA, COD_PRODUTO, VALOR_VENDA, VALOR_COMPRA, QTA_EMBALAGEM, STATUS_PRODUTO) VALUES ('0001', @PROD, 20, 8, 1, 'A') " &
                    "INSERT INTO TB_ITENS_MOVIMENTACAO (COD_LOJA, COD_PRODUTO, NRO_MOVIMENTACAO, FLG_MOVIMENTACAO, DTA_MOVIMENTACAO, IDE_SEQFIS, QTD_PEDIDO, VLR_ITEM, VLR_LIQUIDO, VLR_PMU, VLR_DESC_TOTAL) " &
                    "VALUES ('0001', @PROD, @PROD, 'V', @DATA, 1, 2, 20, 40, 8, 0)", "@PROD", sProduto, "@DATA", Date.Today.AddHours(10))
            Dim lTotais As New List(Of String)
            Try
                Abre("LucratividadeButton",
                     Passos.Em(Of Almevik.FormDat002)(Sub(oData)
                                                          oData.InicioMaskedTextBox.Text = Date.Today.ToString("dd/MM/yyyy")
                                                          oData.FinalMaskedTextBox.Text = Date.Today.ToString("dd/MM/yyyy")
                                                          Passos.Tecla(oData.FinalMaskedTextBox, Keys.Enter)
                                                      End Sub),
                     Passos.Em(Of Sel001.FrmSel001)(Sub(f)
                                                        Passos.Controle(Of Control)(f, "DescricaodeTextBox").Text = "LUCRO TESTE"
                                                        Passos.Tecla(f, Keys.F12)
                                                    End Sub),
                     Pronta(Of EvteVik.FormLucratividade)(Sub(oTela)
                                                              ' One row proves that the selection filtered down to
                                                              ' the seeded product alone. F4 then opens the totals
                                                              ' screen.
                                                              Assert.Equal(1, Passos.Controle(Of DataGridView)(oTela, "ProdutoDataGridView").RowCount)
                                                              Passos.Tecla(oTela, Keys.F4)
                                                          End Sub),
                     Pronta(Of EvteVik.FormTotal)(Sub(oTela)
                                                      ' Each totals row is kept as "name=value" from its
                                                      ' first two cells, in grid order.
                                                      For Each oLinha As DataGridViewRow In Passos.Controle(Of DataGridView)(oTela, "TotaisDataGridView").Rows
                                                          lTotais.Add(oLinha.Cells(0).Value & "=" & oLinha.Cells(1).Value)
                                                      Next
                                                      oTela.Close()
                                                  End Sub),
                     Fecha(Of EvteVik.FormLucratividade)(),
                     Passos.Responde("Confirma Abandono ?", "Yes"))
            Finally
                Executa("DELETE FROM TB_ITENS_MOVIMENTACAO WHERE COD_PRODUTO = @PROD DELETE FROM TB_PRODUTO_ESTOQUE WHERE COD_PRODUTO = @PROD DELETE FROM TB_PRODUTO_BASICO WHERE COD_PRODUTO = @PROD", "@PROD", sProduto)
            End Try
            ' Only the first three totals are compared, against the numbers worked out from the
            ' seeded sale.
            Assert.Equal({"VENDA=40,00", "PMU=16,00", "LUCRO BRUTO=24,00"}, lTotais.Take(3))
        End Sub

        ''' <summary>
        ''' Lucratividade, F2 as typed: the current product's sales in the detail screen, under its
        ''' columns (the cost column was read under another case than it is added with, which Mono's
        ''' grid doesn't find).
        ''' </summary>
        <Fact>
        Public Sub LucratividadeF2MostraODetalheDoProduto()
            Dim sProduto As String = "D60" & Guid.NewGuid.ToString("N").Substring(0, 9)
            ' The seed is the same as in the totals test: 2 units at 20 each, 40 net, cost 8 per
            ' unit.
            Executa("INSERT INTO TB_PRODUTO_BASICO (COD_PRODUTO, DSC_PRODUTO) VALUES (@PROD, 'DETALHE TESTE') " &
                    "INSERT INTO TB_PRODUTO_ESTOQUE (COD_LOJA, COD_PRODUTO, VALOR_VENDA, VALOR_COMPRA, QTA_EMBALAGEM, STATUS_PRODUTO) VALUES ('0001', @PROD, 20, 8, 1, 'A') " &
                    "INSERT INTO TB_ITENS_MOVIMENTACAO (COD_LOJA, COD_PRODUTO, NRO_MOVIMENTACAO, FLG_MOVIMENTACAO, DTA_MOVIMENTACAO, IDE_SEQFIS, QTD_PEDIDO, VLR_ITEM, VLR_LIQUIDO, VLR_PMU, VLR_DESC_TOTAL) " &
                    "VALUES ('0001', @PROD, @PROD, 'V', @DATA, 1, 2, 20, 40, 8, 0)", "@PROD", sProduto, "@DATA", Date.Today.AddHours(10))
            Dim sDetalhe As String = Nothing
            Try
                Abre("LucratividadeButton",
                     Passos.Em(Of Almevik.FormDat002)(Sub(oData)
                                                          oData.InicioMaskedTextBox.Text = Date.Today.ToString("dd/MM/yyyy")
                                                          oData.FinalMaskedTextBox.Text = Date.Today.ToString("dd/MM/yyyy")
                                                          Passos.Tecla(oData.FinalMaskedTextBox, Keys.Enter)
                                                      End Sub),
                     Passos.Em(Of Sel001.FrmSel001)(Sub(f)
                                                        Passos.Controle(Of Control)(f, "DescricaodeTextBox").Text = "DETALHE TESTE"
                                                        Passos.Tecla(f, Keys.F12)
                                                    End Sub),
                     Pronta(Of EvteVik.FormLucratividade)(Sub(oTela) oTela.BeginInvoke(New Action(Sub() Teclado.Tecla(oTela, "F2")))),
                     Pronta(Of EvteVik.FormDetalhe)(Sub(oTela)
                                                        Dim oGrade As DataGridView = Passos.Controle(Of DataGridView)(oTela, "ProdutoDataGridView")
                                                        ' The result reads as "row
                                                        ' count|code;quantity;sale;cost", each taken from
                                                        ' row 0 by column name. This tests that every one of
                                                        ' those columns is found by its name.
                                                        sDetalhe = oGrade.RowCount & "|" & String.Join(";", {"COD_PRODUTO", "QTD_PEDIDO", "VLR_VENDA", "VLR_PMU"}.Select(Function(c) CStr(oGrade.Rows(0).Cells(c).Value)))
                                                        oTela.Close()
                                                    End Sub),
                     Fecha(Of EvteVik.FormLucratividade)(),
                     Passos.Responde("Confirma Abandono ?", "Yes"))
            Finally
                Executa("DELETE FROM TB_ITENS_MOVIMENTACAO WHERE COD_PRODUTO = @PROD DELETE FROM TB_PRODUTO_ESTOQUE WHERE COD_PRODUTO = @PROD DELETE FROM TB_PRODUTO_BASICO WHERE COD_PRODUTO = @PROD", "@PROD", sProduto)
            End Try
            ' One row is expected, with quantity 2, sale 40 and cost 16 (2 × 8), as in the totals.
            Assert.Equal("1|" & sProduto & ";2;40;16", sDetalhe)
        End Sub

        ''' <summary>
        ''' Relatórios' stock by line (EstLinhaCTE, and EstLinhaCurva by curve): a product of the line with 10 in stock and a
        ''' demand of 2, sold for 30 and returned for 10 in the period, gives 5 days of stock once in each, and sales of 30 - 10 = 20.
        ''' </summary>
        <Fact>
        Public Sub EstoquePorLinhaContaOsDiasUmaVezEDescontaADevolucao()
            Dim sProduto As String = "E60" & Guid.NewGuid.ToString("N").Substring(0, 9)
            ' The day as yyyyMMdd, passed to both queries as the start and the end of the period.
            Dim sDia As String = Date.Today.ToString("yyyyMMdd")
            ' Line Z9 holds one product with 10 in stock and a demand of 2, giving 10 / 2 = 5
            ' days. It has a sale of 30 with status 'A' and a return of 10 with status 'D' on the
            ' same day, giving net sales of 30 − 10 = 20.
            Executa("INSERT INTO TB_LINHA_PRODUTO (COD_LINHA_PRODUTO, DSC_LINHA_PRODUTO) VALUES ('Z9', 'LINHA TESTE') " &
                    "INSERT INTO TB_PRODUTO_BASICO (COD_PRODUTO, DSC_PRODUTO, COD_LINHA_PRODUTO) VALUES (@PROD, 'LINHA TESTE', 'Z9') " &
                    "INSERT INTO TB_PRODUTO_ESTOQUE (COD_LOJA, COD_PRODUTO, QTA_ESTOQUE, QTA_DEMANDA_CALCULADA, STATUS_PRODUTO, QTA_EMBALAGEM) VALUES ('0001', @PROD, 10, 2, 'A', 1) " &
                    "INSERT INTO TB_ITENS_MOVIMENTACAO (COD_LOJA, COD_PRODUTO, NRO_MOVIMENTACAO, FLG_MOVIMENTACAO, DTA_MOVIMENTACAO, IDE_SEQFIS, QTD_PEDIDO, VLR_ITEM, VLR_LIQUIDO, STS_ITEM_MOVIMENTACAO) " &
                    "VALUES ('0001', @PROD, @PROD, 'V', @DATA, 1, 3, 10, 30, 'A'), ('0001', @PROD, @PROD, 'V', @DATA, 2, 1, 10, 10, 'D')",
                    "@PROD", sProduto, "@DATA", Date.Today.AddHours(10))
            Try
                ' Single on line Z9 requires one row per line, so the days come out as 5 even with
                ' two movement rows.
                Assert.Equal(5D, CDec(Ler(EvteVik.LandeZaOn.EstLinhaCTE("0001", "", "", "", sDia, sDia)).Select("COD_LINHA_PRODUTO = 'Z9'").Single()("DIAS")))
                Dim oCurva As DataRow = Ler(EvteVik.LandeZaOn.EstLinhaCurva("0001", "", "", "", sDia, sDia)).Select("COD_LINHA_PRODUTO = 'Z9'").Single()
                ' VENDAS and DIAS are compared as decimals: 20 after the return is taken off, and
                ' 5.
                Assert.Equal({20D, 5D}, {CDec(oCurva("VENDAS")), CDec(oCurva("DIAS"))})
            Finally
                ' The product rows are deleted first and line Z9 last.
                Executa("DELETE FROM TB_ITENS_MOVIMENTACAO WHERE COD_PRODUTO = @PROD DELETE FROM TB_PRODUTO_ESTOQUE WHERE COD_PRODUTO = @PROD DELETE FROM TB_PRODUTO_BASICO WHERE COD_PRODUTO = @PROD " &
                        "DELETE FROM TB_LINHA_PRODUTO WHERE COD_LINHA_PRODUTO = 'Z9'", "@PROD", sProduto)
            End Try
        End Sub

    End Class

End Namespace
