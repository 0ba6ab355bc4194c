Imports FenreLix
Imports Tests.P043
Imports Xunit

Namespace P059

    ''' <summary>
    ''' Expedição (FormExpedicao, as FormCaixa opens it): a counter quote, as the sale screen saves it
    ''' (status "O", expedition "V"), checked item by item against a batch in stock and shipped.
    ''' </summary>
    Partial Public Class OperacaoTests

        ''' <summary>Quote 0005903 of 25 April 2024: two of product 5903 at 5,00; batch L59 holds 10 of it.</summary>
        Private Sub OrcamentoDoBalcao()
            oLoja.Executa("DELETE FROM TB_ORCAMENTOS DELETE FROM TB_ITENS_ORCAMENTO DELETE FROM TB_LOTE WHERE COD_PRODUTO = '5903' " &
                          "DELETE FROM TB_PRODUTO_ESTOQUE WHERE COD_PRODUTO = '5903' DELETE FROM TB_PRODUTO_BASICO WHERE COD_PRODUTO = '5903' " &
                          "INSERT INTO TB_PRODUTO_BASICO (COD_PRODUTO, DSC_PRODUTO, COD_UNIDADE) VALUES ('5903', 'PARACETAMOL 750MG', 'UN') " &
                          "INSERT INTO TB_PRODUTO_ESTOQUE (COD_PRODUTO, COD_LOJA, VALOR_VENDA, QTA_ESTOQUE, STATUS_PRODUTO) VALUES ('5903', '0001', 5, 10, 'A') " &
                          "INSERT INTO TB_LOTE (COD_LOJA, COD_PRODUTO, NRO_LOTE, QTA_LOTE, STATUS_LOTE, DTA_FABRICACAO, DTA_VENCIMENTO) VALUES ('0001', '5903', 'L59', 10, 'A', '20240101', '20260101') " &
                          "INSERT INTO TB_ORCAMENTOS (NRO_ORCAMENTO, DTA_ORCAMENTO, COD_LOJA, STS_ORCAMENTO, COD_ATENDENTE, VLR_ORCAMENTO, DTA_ULT_ALTERACAO, FLG_EXPEDICAO) " &
                          "VALUES ('0005903', @D, '0001', 'O', 'ADMIN', 10, @D, 'V') " &
                          "INSERT INTO TB_ITENS_ORCAMENTO (NRO_ORCAMENTO, DTA_ORCAMENTO, COD_LOJA, COD_PRODUTO, IDE_SEQFIS, DSC_PRODUTO, PER_DESC_1, PER_DESC_2, PER_DESC_3, VLR_DESC_1, VLR_DESC_2, VLR_DESC_3, " &
                          "COD_VENDEDOR, VLR_LIQUIDO, VLR_ITEM, STS_ITEM_ORCAMENTO, QTD_ATENDIDO, QTD_PEDIDO) " &
                          "VALUES ('0005903', @D, '0001', '5903', 1, 'PARACETAMOL 750MG', 0, 0, 0, 0, 0, 0, 'ADMIN', 10, 5, 'O', 0, 2)",
                          "@D", New Date(2024, 4, 25, 10, 0, 0))
        End Sub

        ''' <summary>
        ''' Expedição opens, loads quote 0005903 and takes each scan of product 5903 (one unit each,
        ''' from batch L59 in the batch picker); then the steps given, and F9 leaves. Every form the
        ''' screen opened is disposed at the end.
        ''' </summary>
        Private Sub Expede(ByVal iLeituras As Integer, ByVal ParamArray aPassos() As Func(Of Form, Boolean))
            Dim lsTelas As New List(Of Form)
            Dim Guarda = Function(f As Form) As Form
                             If Not lsTelas.Contains(f) Then lsTelas.Add(f)
                             Return f
                         End Function
            Dim lsPassos As New List(Of Func(Of Form, Boolean)) From {
                Passos.Em(Of FormExpedicao)(Sub(f)
                                                Guarda(f)
                                                Passos.Controle(Of TextBox)(f, "OrcamentoTextBox").Text = "5903"
                                                Passos.Tecla(Passos.Controle(Of TextBox)(f, "OrcamentoTextBox"), Keys.Enter)
                                            End Sub)}
            For i As Integer = 1 To iLeituras
                lsPassos.Add(Passos.Em(Of FormExpedicao)(Sub(f)
                                                             Passos.Controle(Of TextBox)(f, "ProdutoTextBox").Text = "5903"
                                                             Passos.Tecla(Passos.Controle(Of TextBox)(f, "ProdutoTextBox"), Keys.Enter)
                                                         End Sub))
                lsPassos.Add(Passos.Em(Of FormLote)(Sub(f)
                                                        Guarda(f)
                                                        Passos.Controle(Of DataGridView)(f, "LoteDataGridView").Rows(0).Cells("QTD_ATENDIDO").Value = 1D
                                                        Passos.Tecla(f, Keys.F12)
                                                    End Sub))
            Next
            lsPassos.AddRange(aPassos.Select(Function(p) New Func(Of Form, Boolean)(Function(f) p(Guarda(f)))))
            ' The store's own number format (pt-BR), in which the weights are typed.
            Dim oCultura As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("pt-BR")
            Try
                Passos.Executar(Sub() Call New FormExpedicao().ShowDialog(), lsPassos.ToArray)
            Finally
                Threading.Thread.CurrentThread.CurrentCulture = oCultura
                lsTelas.ForEach(Sub(f) f.Dispose())
            End Try
        End Sub

        ''' <summary>
        ''' Both units checked from batch L59; F7 prints the dispatch report of the quote and marks it
        ''' printed; F12 confirms: the volumes typed are kept on the quote, which is marked as checked
        ''' ("C"), and the item records its batch and quantity met.
        ''' </summary>
        <Fact>
        Public Sub ExpedicaoConfereOOrcamentoComLoteEVolumes()
            Dim dtRelatorio As DataTable = Nothing
            OrcamentoDoBalcao()
            Expede(2, Passos.Em(Of FormExpedicao)(Sub(f) Passos.Tecla(f, Keys.F7)),
                   Passos.Em(Of FormReport)(Sub(f)
                                                dtRelatorio = f._dtReport
                                                f.BeginInvoke(New Action(Sub() f.Close()))
                                            End Sub),
                   Passos.Em(Of FormExpedicao)(Sub(f) Passos.Tecla(f, Keys.F12)),
                   Passos.Em(Of FormTRAVolumeInfo)(Sub(f)
                                                       Passos.Controle(Of TextBox)(f, "QvolTextBox").Text = "3"
                                                       Passos.Controle(Of TextBox)(f, "NvolTextBox").Text = "1-3"
                                                       Passos.Controle(Of TextBox)(f, "PesoBTextBox").Text = "1,5"
                                                       Passos.Controle(Of TextBox)(f, "PesoLTextBox").Text = "1,2"
                                                       Passos.Tecla(f, Keys.F12)
                                                   End Sub),
                   Passos.Em(Of FormExpedicao)(Sub(f) Passos.Tecla(f, Keys.F9)))
            Assert.Equal({"5903"}, dtRelatorio.Rows.Cast(Of DataRow).Select(Function(r) r("COD_PRODUTO").ToString.Trim).ToArray)
            Dim drOrc As DataRow = oLoja.Ler("SELECT * FROM TB_ORCAMENTOS WHERE NRO_ORCAMENTO = '0005903'").Rows(0)
            Assert.Equal("S", drOrc("FLG_IMPRESSAO").ToString)
            Assert.Equal("C", drOrc("FLG_EXPEDICAO").ToString)
            Assert.Equal(3L, CLng(drOrc("TRA_QVOL")))
            Assert.Equal("1-3", drOrc("TRA_NVOL").ToString)
            Assert.Equal(1.5D, CDec(drOrc("TRA_PESOB")))
            Assert.Equal(1.2D, CDec(drOrc("TRA_PESOL")))
            Dim drItem As DataRow = oLoja.Ler("SELECT * FROM TB_ITENS_ORCAMENTO WHERE NRO_ORCAMENTO = '0005903'").Rows(0)
            Assert.Equal(2D, CDec(drItem("QTD_ATENDIDO")))
            Assert.Equal("L59", drItem("NRO_LOTE").ToString.Trim)
            Assert.Equal(New Date(2026, 1, 1), CDate(drItem("DTA_VENCIMENTO")))
        End Sub

        ''' <summary>
        ''' One unit of the two checked: F12 is refused, naming the item short, and leaving without
        ''' saving keeps the quote waiting for expedition ("V") with nothing met.
        ''' </summary>
        <Fact>
        Public Sub ExpedicaoRecusaOrcamentoComQuantidadeFaltando()
            OrcamentoDoBalcao()
            Expede(1, Passos.Em(Of FormExpedicao)(Sub(f) Passos.Tecla(f, Keys.F12)),
                   Passos.Responde("Existe Produto Com Quantidades Diferentes!" & vbCrLf & "PARACETAMOL 750MG Pedido:     2 Atendido: 1" & vbCrLf, "OK"),
                   Passos.Em(Of FormExpedicao)(Sub(f) Passos.Tecla(f, Keys.F9)),
                   Passos.Responde("Abandonar Conferência ?", "Yes"),
                   Passos.Responde("Grava as Alterações ?", "No"),
                   Passos.Em(Of FormExpedicao)(Sub(f) Passos.Tecla(f, Keys.F9)))
            Dim dtOrc As DataTable = oLoja.Ler("SELECT O.FLG_EXPEDICAO, I.QTD_ATENDIDO FROM TB_ORCAMENTOS O JOIN TB_ITENS_ORCAMENTO I ON I.NRO_ORCAMENTO = O.NRO_ORCAMENTO")
            Assert.Equal("V", dtOrc.Rows(0)("FLG_EXPEDICAO").ToString)
            Assert.Equal(0D, CDec(dtOrc.Rows(0)("QTD_ATENDIDO")))
        End Sub

        ''' <summary>
        ''' Product 5903 with no batch in stock: the unit checked goes in without a batch, and the items saved
        ''' on leaving carry the net value of what was met, one unit at 5,00.
        ''' </summary>
        <Fact>
        Public Sub ExpedicaoSemLoteGravaOValorLiquidoDoAtendido()
            OrcamentoDoBalcao()
            oLoja.Executa("DELETE FROM TB_LOTE WHERE COD_PRODUTO = '5903'")
            Expede(0, Passos.Em(Of FormExpedicao)(Sub(f)
                                                      Passos.Controle(Of TextBox)(f, "ProdutoTextBox").Text = "5903"
                                                      Passos.Tecla(Passos.Controle(Of TextBox)(f, "ProdutoTextBox"), Keys.Enter)
                                                  End Sub),
                   Passos.Em(Of FormExpedicao)(Sub(f) Passos.Tecla(f, Keys.F9)),
                   Passos.Responde("Abandonar Conferência ?", "Yes"),
                   Passos.Responde("Grava as Alterações ?", "Yes"),
                   Passos.Em(Of FormExpedicao)(Sub(f) Passos.Tecla(f, Keys.F9)))
            Dim drItem As DataRow = oLoja.Ler("SELECT QTD_ATENDIDO, VLR_LIQUIDO FROM TB_ITENS_ORCAMENTO WHERE NRO_ORCAMENTO = '0005903'").Rows(0)
            Assert.Equal(1D, CDec(drItem("QTD_ATENDIDO")))
            Assert.Equal(5D, CDec(drItem("VLR_LIQUIDO")))
        End Sub

        ''' <summary>
        ''' The quote once sold with an NF-e (status "Q", its sale pointing at note 4567 carried by
        ''' RAPIDO SUL in 3 volumes): Expedição shows it read-only, and F7 opens the note's volume
        ''' labels (002) with the carrier and the volumes of the note.
        ''' </summary>
        <Fact>
        Public Sub ExpedicaoDeOrcamentoComNotaAbreAsEtiquetasDeVolume()
            OrcamentoDoBalcao()
            oLoja.Executa("DELETE FROM TB_VENDAS WHERE COD_LOJA = '0001' DELETE FROM TB_NOTA WHERE COD_LOJA = '0001' " &
                          "UPDATE TB_ORCAMENTOS SET STS_ORCAMENTO = 'Q' " &
                          "INSERT INTO TB_NOTA (COD_LOJA, COD_RELACIONA, DTA_HRA_NOTA, NRO_CNPJ, NRO_NOTA, DSC_FANTASIA_TRANS, QTA_TRANS, DTA_EMISSAO) VALUES ('0001', '1', '20240425', '1', '4567', 'RAPIDO SUL', 3, '20240425') " &
                          "INSERT INTO TB_VENDAS (NRO_VENDA, DTA_HRA_VENDA, COD_LOJA, STS_VENDA, VLR_VENDA, DTA_ORCAMENTO, IDE_NOTA) " &
                          "SELECT '0005903', '20240425 11:00:00', '0001', 'A', 10, @D, IDE_NOTA FROM TB_NOTA WHERE NRO_NOTA = '4567'",
                          "@D", New Date(2024, 4, 25, 10, 0, 0))
            Expede(0, Passos.Em(Of FormExpedicao)(Sub(f)
                                                      Assert.False(Passos.Controle(Of Button)(f, "F12Button").Enabled)
                                                      Passos.Tecla(f, Keys.F7)
                                                  End Sub),
                   Passos.Em(Of TorneRia.FormImpEtqNFeVolume)(Sub(f)
                                                                  Assert.Equal("RAPIDO SUL", Passos.Controle(Of TextBox)(f, "TextBoxTransportador").Text)
                                                                  Assert.Equal("3", Passos.Controle(Of Control)(f, "EditTotalVolume").Text)
                                                                  Passos.Clica(f, "F9Button")
                                                              End Sub),
                   Passos.Responde("Confirma Abandono ?", "Yes"),
                   Passos.Em(Of FormExpedicao)(Sub(f) Passos.Tecla(f, Keys.F9)),
                   Passos.Responde("Abandonar Operação ?", "Yes"),
                   Passos.Em(Of FormExpedicao)(Sub(f) Passos.Tecla(f, Keys.F9)))
        End Sub

    End Class

End Namespace
