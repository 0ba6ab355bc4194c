' Tests for delivery sales, payment days entered on FormPrazo, abandoning a sale at the checkout,
' and the cash position's analytic report. Each Fact seeds rows through oLoja, drives the screens
' with the step sequence passed to Abre, and then checks tables or captured values. Both delivery
' tests go through VendaParaEntrega. The on-terms test inserts its FormPrazo step between the
' customer's identification and the success message. Values captured inside steps (iLinhas,
' dtRelatorio, sRelatorio) are declared before Abre and read after it returns.
Imports System.IO
Imports Auxiliares.Publicas
Imports Tests.P074.Roteiro
Imports Xunit

Namespace P004

    Partial Public Class AtendimentoTests

        ''' <summary>
        ''' A counter sale marked for delivery (FormInfo), on terms when aPrazo holds the steps on FormPrazo: on saving
        ''' the quote the delivery screen identifies customer 4101 and takes its address.
        ''' </summary>
        Private Sub VendaParaEntrega(ByVal ParamArray aPrazo() As Passo)
            ' Deleting all deliveries and customer 4101 before inserting makes the seed
            ' repeatable, so the delivery found afterwards is this run's alone.
            oLoja.Executa("DELETE FROM TB_ENTREGAS DELETE FROM TB_CLIENTE WHERE COD_CLIENTE = '4101' " &
                          "INSERT INTO TB_CLIENTE (COD_CLIENTE, NOME_FANTASIA, RAZAO_SOCIAL, COD_TIPO_CLIENTE, DTA_INCLUSAO, STATUS_CLIENTE, FLAG_LIMITE_CREDITO, FLAG_MILHAGEM, FLAG_GERA_COD_DEPENDENTE, FLAG_DEBITO_CUPOM, SENHA, " &
                          "NOME_LOGRADOURO, NRO_IMOVEL, BAIRRO, MUNICIPIO, UF, NRO_CEP) " &
                          "VALUES ('4101', 'BRUNO ENTREGA', 'BRUNO ENTREGA', 2, '20240101', 'A', 'N', 'N', 'N', 'N', '', 'RUA DAS FLORES', '12', 'CENTRO', 'SAO PAULO', 'SP', '01001000')")
            ' The store's own base only: no online base to look the customer up in.
            objINI.VarIni("Geral", "OnLine", "N", Path.Combine(oLoja.Pasta, "Clien.ini"), "W")
            ' The delivery choice and the on-terms choice are set on FormInfo before the product
            ' is typed.
            Abre("A", {Na(Of Atendimento.FormInfo)(Sub(f)
                                                       Controle(Of RadioButton)(f, "SimEntregaRadioButton").Checked = True
                                                       ' The on-terms option is checked only when steps are
                                                       ' passed. With an empty aPrazo the sale is not on
                                                       ' terms, and the sequence has no FormPrazo step.
                                                       Controle(Of RadioButton)(f, "PrzPagtoSimRadioButton").Checked = aPrazo.Length > 0
                                                       Tecla(f, Keys.F12)
                                                   End Sub),
                 Produto400(Of Atendimento.FormAtendimento)(AddressOf Pronta),
                 Quando(Of Atendimento.FormAtendimento)(Function(f) Linhas(f) = 1, Sub(f) Tecla(f, Keys.F12)),
                 Quando(Of Atendimento.FormAtendimento)(Function(f) Ativo(f, "PerDescTotTextBox"), Sub(f) Tecla(f.ActiveControl, Keys.Enter)),
                 Na(Of Atendimento.FormEntrega)(Sub(f)
                                                    ' Enter on the code box makes the screen look
                                                    ' customer 4101 up before F12 confirms the delivery.
                                                    Controle(Of TextBox)(f, "ClienteTextBox").Text = "4101"
                                                    Tecla(Controle(Of Control)(f, "ClienteTextBox"), Keys.Enter)
                                                    Tecla(f, Keys.F12)
                                                End Sub),
                 Aviso("Confirma Entrega?", "Yes"),
                 Aviso("Cliente 4101 - BRUNO ENTREGA Identificado.")}.Concat(aPrazo).Concat({
                 Aviso("Gerada com Sucesso!"),
                 Quando(Of Atendimento.FormAtendimento)(Function(f) Linhas(f) = 0, Sub(f) Tecla(f, Keys.F9)),
                 Aviso("Confirma Abandono Do Módulo Atendimento ?", "Yes")}).ToArray)
        End Sub

        ''' <summary>A counter sale marked for delivery: the quote's delivery is recorded with the customer's address.</summary>
        <Fact>
        Public Sub VendaParaEntregaGravaAEntrega()
            ' Called with no steps, so the sale is not on terms.
            VendaParaEntrega()
            ' The left join keeps the delivery row even when no quote matches. ORCAMENTO is then
            ' null, and the next assertion fails unless the delivery points at a saved quote of
            ' the same store.
            Dim drEntrega As DataRow = Assert.Single(oLoja.Ler("SELECT E.*, O.NRO_ORCAMENTO AS ORCAMENTO FROM TB_ENTREGAS E LEFT JOIN TB_ORCAMENTOS O ON O.NRO_ORCAMENTO = E.NRO_ORCAMENTO AND O.COD_LOJA = E.COD_LOJA").Rows.Cast(Of DataRow))
            Assert.Equal(drEntrega("NRO_ORCAMENTO").ToString, drEntrega("ORCAMENTO").ToString)
            ' Trim removes any padding the columns keep, so the texts compare equal to the
            ' customer's seeded address.
            Assert.Equal({"RUA DAS FLORES", "12", "CENTRO", "SAO PAULO"}, {"DSC_ENDERECO", "NRO_IMOVEL", "DSC_BAIRRO", "DSC_MUNICIPIO"}.Select(Function(c) drEntrega(c).ToString.Trim))
        End Sub

        ''' <summary>
        ''' A delivery sold on terms: the payment's days typed through the display in FormPrazo and its F12 button clicked,
        ''' whose click first leaves the days box (its Validated); the quote keeps the 30 days, with no error box.
        ''' </summary>
        <Fact>
        Public Sub PrazoDigitadoEConfirmadoComCliqueNoF12()
            ' The days are typed as keystrokes and the button is clicked, not set in code.
            ' Clicking F12Button moves focus off the days box, so its Validated runs before the
            ' button's handler.
            VendaParaEntrega(Quando(Of Atendimento.FormPrazo)(AddressOf Mostrada, Sub(f)
                                                                                      Teclado.Digita(f, "30")
                                                                                      Dim oF12 As Control = Controle(Of Control)(f, "F12Button")
                                                                                      Teclado.Clica(oF12, oF12.ClientRectangle)
                                                                                  End Sub))
            ' Joining the items limits the check to quotes that have items, and Single demands
            ' exactly one such quote.
            Dim drOrcamento As DataRow = Assert.Single(oLoja.Ler("SELECT O.NRO_DIAS_PRAZO, O.DSC_OBSERVACAO FROM TB_ORCAMENTOS O JOIN TB_ITENS_ORCAMENTO I ON I.NRO_ORCAMENTO = O.NRO_ORCAMENTO AND I.COD_LOJA = O.COD_LOJA").Rows.Cast(Of DataRow))
            Assert.Equal(30, CInt(drOrcamento("NRO_DIAS_PRAZO")))
            ' The observation text must state the 30 days as well as the days column.
            Assert.Contains("30 Dias", drOrcamento("DSC_OBSERVACAO").ToString)
        End Sub

        ''' <summary>F9 on a sale at the checkout, abandoned with Yes: the items leave the screen and F9 then offers to leave the checkout.</summary>
        <Fact>
        Public Sub VendaAbandonadaComF9EsvaziaOCheckOut()
            ' Starting at -1 makes the final assertion fail if the step that reads the count never
            ' ran, instead of passing on a default 0.
            Dim iLinhas As Integer = -1
            ' Product 400 typed at the till, as on the way to the payment.
            Abre("C", AtePagamento.Take(2).Concat({
                 Quando(Of Atendimento.FormCheckOut)(Function(f) Linhas(f) = 1, Sub(f) Tecla(f, Keys.F9)),
                 Aviso("Abandona Venda ?", "Yes"),
                 Quando(Of Atendimento.FormCheckOut)(Function(f) True, Sub(f)
                                                                          ' The count is read after "Abandona Venda ?" was
                                                                          ' answered Yes, before the second F9.
                                                                          iLinhas = Linhas(f)
                                                                          Tecla(f, Keys.F9)
                                                                      End Sub),
                 Aviso("Confirma Abandono do Check-Out ?", "Yes")}).ToArray)
            Assert.Equal(0, iLinhas)
        End Sub

        ''' <summary>The cash position's total link: the analytic report reads the day's sale of cashier V1 into its data.</summary>
        <Fact>
        Public Sub RelatorioAnaliticoLeAsVendasDoDia()
            Dim dtRelatorio As DataTable = Nothing
            Dim sRelatorio As String = Nothing
            ' Seeds a 10,00 sale and its payment at 10:00 today for cashier V1. Both share number
            ' 4201, so the day's report has one known movement to find.
            oLoja.Executa("INSERT INTO TB_VENDAS (NRO_VENDA, DTA_HRA_VENDA, COD_LOJA, COD_CAIXA, STS_VENDA, VLR_VENDA) VALUES ('4201', @D, '0001', 'V1', 'A', 10) " &
                          "INSERT INTO TB_PAGAMENTOS (NRO_PAGAMENTO, DTA_HRA_MOVIMENTACAO, COD_LOJA, IDE_SEQFIS, COD_MEIO_PAGAMENTO, VLR_PAGAMENTO, STS_PAGAMENTO) VALUES ('4201', @D, '0001', 1, 1, 10, 'A')",
                          "@D", Date.Today.AddHours(10))
            Abre("C", Na(Of Atendimento.FormPosicaoPix)(Sub(f)
                                                            Dim oLink As LinkLabel = Controle(Of LinkLabel)(f, "TotalLink")
                                                            ' OnLinkClicked is not public. Invoking it through
                                                            ' reflection with the first link raises LinkClicked
                                                            ' as a mouse click on the link would.
                                                            GetType(LinkLabel).GetMethod("OnLinkClicked", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(oLink, {New LinkLabelLinkClickedEventArgs(oLink.Links(0))})
                                                        End Sub),
                 Na(Of Atendimento.FormReport)(Sub(f)
                                                   Dim oViewer = Controle(Of Microsoft.Reporting.WinForms.ReportViewer)(f, "AnaliticoReportViewer")
                                                   ' Single throws unless exactly one report source is
                                                   ' named AnaliticoDataSet.
                                                   Dim oFonte = oViewer.LocalReport.DataSources.Single(Function(d) d.Name = "AnaliticoDataSet")
                                                   ' The text is taken from the single TextBox among
                                                   ' the viewer's controls. Any other count throws.
                                                   sRelatorio = Controles(oViewer).OfType(Of TextBox).Single.Text
                                                   ' Casting requires the source's value to be a
                                                   ' BindingSource over a DataTable. Anything else
                                                   ' throws here.
                                                   dtRelatorio = CType(CType(oFonte.Value, BindingSource).DataSource, DataTable)
                                                   ' BeginInvoke closes the form only after this step
                                                   ' has returned, not from inside its own handler.
                                                   f.BeginInvoke(New Action(Sub() f.Close()))
                                               End Sub),
                 Na(Of Atendimento.FormPosicaoPix)(Sub(f) Tecla(f, Keys.F9)),
                 Quando(Of Atendimento.FormCheckOut)(AddressOf Pronta, Sub(f) Tecla(f, Keys.F9)),
                 Aviso("Confirma Abandono do Check-Out ?", "Yes"))
            ' Among the day's rows, exactly one must be sale 4201.
            Dim drVenda As DataRow = Assert.Single(dtRelatorio.Rows.Cast(Of DataRow), Function(r) r("NRO_VENDA").ToString = "4201")
            Assert.Contains("VENDA |  |  | + | 4201 |", sRelatorio)
            ' The amount is compared as text, so "10,00" depends on how the column's value
            ' converts to a string.
            Assert.Equal({"VENDA", "+", "10,00"}, {drVenda("DSC_TIPO").ToString, drVenda("FLG_OPERACAO").ToString, drVenda("VLR_MOVIMENTACAO").ToString})
        End Sub

    End Class

End Namespace
