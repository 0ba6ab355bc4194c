' Walks the controlled-stock screens with simulated keys and clicks to produce BMPO reports for
' the second quarter of 2024, then reads the rows bound to the report viewer. Cadastra seeds one
' controlled product with a purchase and a sale. Each test then opens the stock menu item through
' AbreItem with a chain of Pronta steps, each waiting for a given form type, and Passos.Responde
' answers the message boxes in between. Limpa runs in a Finally, so the store's COD_RAMO and the
' product's movements are cleared even when a step throws, and the captured text is compared only
' afterwards.
Imports System.Windows.Forms
Imports Tests.P043
Imports Xunit

Namespace P029

    ''' <summary>Estoque → Movimentação Controlados → F7 → BMPO, typed through the display as a user does.</summary>
    Public Class BmpoTests
        Inherits P060.Programa

        Private Const Produto As String = "7891000000622"

        Public Sub New(ByVal oFixture As P021Banco.StandIn)
            MyBase.New(oFixture, True)
        End Sub

        ''' <summary>
        ''' The complete BMPO of the second quarter for a controlled product that carries no stock figure (its stock and
        ''' its movements' stock NULL, as 072's monthly copies and 019's conversion leave them): a purchase of 10 and a
        ''' sale of 1 are listed, the opening stock 0.
        ''' </summary>
        <Fact>
        Public Sub BmpoCompletoListaOProdutoSemEstoque()
            Cadastra()
            ' Stays Nothing unless the report step runs, in which case the final assert fails.
            Dim sLinhas As String = Nothing
            Try
                ' Estoque, then the controlled movements item; the steps follow the order the
                ' screens appear: F7 on the movements form, then two Down and Return on the browse
                ' list to take the row two below the first, then the BMPO form.
                AbreItem(Of EvteVik.FormEstoque)("EstoqueButton", "MovControladoButtonRedim",
                     Pronta(Of Estoque_Controlado.FormMovimentacao)(Sub(f) f.BeginInvoke(New Action(Sub() Teclado.Tecla(f, "F7")))),
                     Pronta(Of Estoque_Controlado.FormBrowse)(Sub(f) f.BeginInvoke(New Action(Sub() Teclado.Tecla(f, "Down", "Down", "Return")))),
                     Pronta(Of Estoque_Controlado.FormBMPO)(Sub(f)
                                                                ' The controls are found inside the step, and the
                                                                ' clicks, typing and key are queued together so they
                                                                ' run on the form's loop in this order.
                                                                Dim oSegundo As Control = Passos.Controle(Of Control)(f, "rb_Segundo"), oAno As Control = Passos.Controle(Of Control)(f, "txt_Ano")
                                                                f.BeginInvoke(New Action(Sub()
                                                                                             ' Picks the second quarter and focuses the year box,
                                                                                             ' then types 2024 before F12 asks for the report.
                                                                                             Teclado.Clica(oSegundo, oSegundo.ClientRectangle)
                                                                                             Teclado.Clica(oAno, oAno.ClientRectangle)
                                                                                             Teclado.Digita(f, "2024")
                                                                                             Teclado.Tecla(f, "F12")
                                                                                         End Sub))
                                                            End Sub),
                     Passos.Responde("Relatório BMPO com Movimentados ?", "Yes"),
                     Pronta(Of Estoque_Controlado.RelatBMPO_Completo)(Sub(f)
                                                                          ' The rows come from the viewer's first data source,
                                                                          ' the table the report renders.
                                                                          Dim oViewer = Passos.Controle(Of Microsoft.Reporting.WinForms.ReportViewer)(f, "rpvBMPOCplt")
                                                                          Dim dt As DataTable = CType(oViewer.LocalReport.DataSources(0).Value, DataTable)
                                                                          ' Each row becomes product|opening|in|out, with rows
                                                                          ' joined by '/'; the seed gives one row, 0, 10 and
                                                                          ' 1.
                                                                          sLinhas = String.Join("/", dt.Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r("DSC_PRODUTO"), CInt(r("QTD_INICIAL")), CInt(r("QTD_ENTRADA")), CInt(r("QTD_SAIDA")))))
                                                                          ' DialogResult Cancel closes the modal report, which
                                                                          ' brings up the cover question.
                                                                          f.BeginInvoke(New Action(Sub() f.DialogResult = DialogResult.Cancel))
                                                                      End Sub),
                     Passos.Responde("Imprime Capa ?", "No"),
                     Pronta(Of Estoque_Controlado.FormBMPO)(Sub(f)
                                                                ' Back on the BMPO form, F9 with the year box
                                                                ' focused leaves it for the movements form, which
                                                                ' Escape then closes.
                                                                Dim oAno As Control = Passos.Controle(Of Control)(f, "txt_Ano")
                                                                f.BeginInvoke(New Action(Sub()
                                                                                             Teclado.Clica(oAno, oAno.ClientRectangle)
                                                                                             Teclado.Tecla(f, "F9")
                                                                                         End Sub))
                                                            End Sub),
                     Pronta(Of Estoque_Controlado.FormMovimentacao)(Sub(f) f.BeginInvoke(New Action(Sub() Teclado.Tecla(f, "Escape")))))
            Finally
                ' Restores COD_RAMO and removes the product's movements and controlled record; the
                ' basic and stock rows remain until the next Cadastra rewrites them.
                Limpa()
            End Try
            Assert.Equal("CLONAZEPAM 2MG|0|10|1", sLinhas)
        End Sub

        ''' <summary>
        ''' The BMPO Aquisições of the second quarter, without the stock's products: the purchase of 10 is listed (the read
        ''' of the movements named their DataSet with an empty name, an error box, and F12 then failed on the disposed report).
        ''' </summary>
        <Fact>
        Public Sub BmpoAquisicoesListaACompra()
            Cadastra()
            ' Only the purchase is expected, since the sale of 1 is no acquisition.
            Assert.Equal("CLONAZEPAM 2MG|10", Aquisicoes())
        End Sub

        ''' <summary>
        ''' The BMPO Aquisições of the second quarter, when a second purchase of 5 was cancelled: only the purchase of 10 is
        ''' listed (the status test was an OR of two inequalities, always true, and listed the cancelled line too).
        ''' </summary>
        <Fact>
        Public Sub BmpoAquisicoesDeixaDeForaACompraCancelada()
            Cadastra()
            ' A second purchase of 5 in May with STS_ITEM_MOVIMENTACAO 'C', unlike the 'Q' of the
            ' seeded lines.
            Executa("INSERT INTO TB_ITENS_MOVIMENTACAO (COD_LOJA, NRO_MOVIMENTACAO, DTA_MOVIMENTACAO, COD_PRODUTO, DSC_PRODUTO, IDE_SEQFIS, FLG_MOVIMENTACAO, FLG_OPERACAO, FLG_CONTROLE, QTD_PEDIDO, STS_ITEM_MOVIMENTACAO) " &
                    "VALUES ('0001', '5502', '20240512 09:00:00', @P, 'CLONAZEPAM 2MG', 1, 'R', 'E', 'S', 5, 'C')", "@P", Produto)
            ' The same text as with no second purchase, so the 5 must not add a row or change the
            ' quantity.
            Assert.Equal("CLONAZEPAM 2MG|10", Aquisicoes())
        End Sub

        ''' <summary>
        ''' The BMPO Aquisições of the second quarter of 2024 typed through F7, its lines as product|quantity; Limpa
        ''' runs after it whether or not the walk got through.
        ''' </summary>
        Private Function Aquisicoes() As String
            ' Stays Nothing if the walk never reaches the report, so the caller's comparison
            ' fails.
            Dim sLinhas As String = Nothing
            Try
                AbreItem(Of EvteVik.FormEstoque)("EstoqueButton", "MovControladoButtonRedim",
                     Pronta(Of Estoque_Controlado.FormMovimentacao)(Sub(f) f.BeginInvoke(New Action(Sub() Teclado.Tecla(f, "F7")))),
                     Pronta(Of Estoque_Controlado.FormBrowse)(Sub(f) f.BeginInvoke(New Action(Sub() Teclado.Tecla(f, "Down", "Down", "Return")))),
                     Pronta(Of Estoque_Controlado.FormBMPO)(Sub(f)
                                                                Dim oAquisicoes As Control = Passos.Controle(Of Control)(f, "rb_Aquisicoes"), oSegundo As Control = Passos.Controle(Of Control)(f, "rb_Segundo"), oAno As Control = Passos.Controle(Of Control)(f, "txt_Ano")
                                                                f.BeginInvoke(New Action(Sub()
                                                                                             ' rb_Aquisicoes is clicked first, then the quarter
                                                                                             ' and the year, all before F12.
                                                                                             Teclado.Clica(oAquisicoes, oAquisicoes.ClientRectangle)
                                                                                             Teclado.Clica(oSegundo, oSegundo.ClientRectangle)
                                                                                             Teclado.Clica(oAno, oAno.ClientRectangle)
                                                                                             Teclado.Digita(f, "2024")
                                                                                             Teclado.Tecla(f, "F12")
                                                                                         End Sub))
                                                            End Sub),
                     Passos.Responde("Relatório BMPO com Movimentados ?", "No"),
                     Pronta(Of Estoque_Controlado.RelatBMPO)(Sub(f)
                                                                 ' Answering No to the movements question leads to
                                                                 ' RelatBMPO rather than the complete report, and its
                                                                 ' rows carry QTD_PEDIDO.
                                                                 Dim oViewer = Passos.Controle(Of Microsoft.Reporting.WinForms.ReportViewer)(f, "rpvBMPO")
                                                                 Dim dt As DataTable = CType(oViewer.LocalReport.DataSources(0).Value, DataTable)
                                                                 ' Rows become product|quantity joined by '/', so the
                                                                 ' single purchase of 10 gives CLONAZEPAM 2MG|10.
                                                                 sLinhas = String.Join("/", dt.Rows.Cast(Of DataRow).Select(Function(r) r("DSC_PRODUTO") & "|" & CInt(r("QTD_PEDIDO"))))
                                                                 f.BeginInvoke(New Action(Sub() f.DialogResult = DialogResult.Cancel))
                                                             End Sub),
                     Passos.Responde("Imprime Capa ?", "No"),
                     Pronta(Of Estoque_Controlado.FormMovimentacao)(Sub(f) f.BeginInvoke(New Action(Sub() Teclado.Tecla(f, "Escape")))))
            Finally
                ' Runs even when a step threw, and before the captured text is returned.
                Limpa()
            End Try
            Return sLinhas
        End Function

        ''' <summary>A controlled product with no stock figure, bought (10) and sold (1) in the second quarter of 2024.</summary>
        Private Sub Cadastra()
            ' COD_RAMO 'M' is set for store 0001, and the product's old rows are deleted and
            ' inserted anew. The stock row is flagged controlled with no quantity, the controlled
            ' record has FLG_BMPO 'S', and the purchase of 10 on 10/05 and the sale of 1 on 20/05
            ' both fall in April to June 2024 with status 'Q'.
            Executa("UPDATE TB_EMPRESAS SET COD_RAMO = 'M' WHERE COD_LOJA = '0001' " &
                    "DELETE FROM TB_ITENS_MOVIMENTACAO WHERE COD_PRODUTO = @P DELETE FROM TB_CONTROLADO WHERE COD_PRODUTO = @P " &
                    "DELETE FROM TB_PRODUTO_ESTOQUE WHERE COD_PRODUTO = @P DELETE FROM TB_PRODUTO_BASICO WHERE COD_PRODUTO = @P " &
                    "INSERT INTO TB_PRODUTO_BASICO (COD_PRODUTO, DSC_PRODUTO, COD_UNIDADE) VALUES (@P, 'CLONAZEPAM 2MG', 'CX') " &
                    "INSERT INTO TB_PRODUTO_ESTOQUE (COD_PRODUTO, COD_LOJA, FLAG_CONTROLE) VALUES (@P, '0001', 'S') " &
                    "INSERT INTO TB_CONTROLADO (COD_PRODUTO, COD_MS, COD_DCB, DSC_APRESENTACAO, DSC_SUBSTANCIA, FLG_BMPO, FLG_MENSAL, COD_LOJA) " &
                    "VALUES (@P, '1000000000002', '02244', 'CX 30 COMP', 'CLONAZEPAM', 'S', 'S', '0001') " &
                    "INSERT INTO TB_ITENS_MOVIMENTACAO (COD_LOJA, NRO_MOVIMENTACAO, DTA_MOVIMENTACAO, COD_PRODUTO, DSC_PRODUTO, IDE_SEQFIS, FLG_MOVIMENTACAO, FLG_OPERACAO, FLG_CONTROLE, QTD_PEDIDO, STS_ITEM_MOVIMENTACAO) " &
                    "VALUES ('0001', '5501', '20240510 09:00:00', @P, 'CLONAZEPAM 2MG', 1, 'R', 'E', 'S', 10, 'Q') " &
                    "INSERT INTO TB_ITENS_MOVIMENTACAO (COD_LOJA, NRO_MOVIMENTACAO, DTA_MOVIMENTACAO, COD_PRODUTO, DSC_PRODUTO, IDE_SEQFIS, FLG_MOVIMENTACAO, FLG_OPERACAO, FLG_CONTROLE, QTD_PEDIDO, STS_ITEM_MOVIMENTACAO) " &
                    "VALUES ('0001', '6102', '20240520 10:00:00', @P, 'CLONAZEPAM 2MG', 2, 'V', 'S', 'S', 1, 'Q')", "@P", Produto)
        End Sub

        Private Sub Limpa()
            ' Puts COD_RAMO back to NULL and deletes the product's movements, including any
            ' cancelled purchase a test added, and its controlled record.
            Executa("UPDATE TB_EMPRESAS SET COD_RAMO = NULL WHERE COD_LOJA = '0001' " &
                    "DELETE FROM TB_ITENS_MOVIMENTACAO WHERE COD_PRODUTO = @P DELETE FROM TB_CONTROLADO WHERE COD_PRODUTO = @P", "@P", Produto)
        End Sub

    End Class

End Namespace
