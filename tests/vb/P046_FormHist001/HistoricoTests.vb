Imports Almevik
Imports Tests.P021Banco
Imports Tests.P074
Imports Xunit

Namespace P046

    ''' <summary>
    ''' The product history as Produto opens it (FormHist001, daily or monthly): a product typed by
    ''' code, the period asked in FormDat002, and the day or month totals read from the store's
    ''' movements (TB_ITENS_MOVIMENTACAO) in the stand-in, checked against the current stock.
    ''' </summary>
    Public Class HistoricoTests
        Implements IClassFixture(Of StandIn)

        Private ReadOnly oBanco As StandIn

        Public Sub New(ByVal oFixture As StandIn)
            oBanco = oFixture
        End Sub

        ''' <summary>
        ''' Opens the screen for store 1 with product 4601 (current stock iEstoque) holding a purchase
        ''' of 2 boxes of 6 on 18/03/2024, from a stock of 5, and a sale of 5 on 19/03/2024.
        ''' </summary>
        Private Sub Abrir(ByVal bMensal As Boolean, ByVal iEstoque As Integer, ParamArray aPassos() As Roteiro.Passo)
            Abrir(bMensal, iEstoque, String.Empty, aPassos)
        End Sub

        ''' <summary>As above, with the movements of sMais (further rows of the same insert) added.</summary>
        Private Sub Abrir(ByVal bMensal As Boolean, ByVal iEstoque As Integer, ByVal sMais As String, ParamArray aPassos() As Roteiro.Passo)
            Dim oForm As New Global.FormHist001.FormHist001 With {._bMensal = bMensal}
            Using oPrograma As New Programa(oBanco, "1")
                oPrograma.Executar("DELETE FROM TB_ITENS_MOVIMENTACAO WHERE COD_PRODUTO = '4601' " &
                                   "DELETE FROM TB_PRODUTO_ESTOQUE WHERE COD_PRODUTO = '4601' " &
                                   "DELETE FROM TB_PRODUTO_BASICO WHERE COD_PRODUTO = '4601' " &
                                   "INSERT INTO TB_PRODUTO_BASICO (COD_PRODUTO, DSC_PRODUTO) VALUES ('4601', 'HISTORICO TESTE') " &
                                   "INSERT INTO TB_PRODUTO_ESTOQUE (COD_PRODUTO, COD_LOJA, QTA_ESTOQUE, QTA_EMBALAGEM, STATUS_PRODUTO) VALUES ('4601', '1', @EST, 1, 'A') " &
                                   "INSERT INTO TB_ITENS_MOVIMENTACAO (COD_LOJA, COD_PRODUTO, NRO_MOVIMENTACAO, FLG_MOVIMENTACAO, DTA_MOVIMENTACAO, IDE_SEQFIS, FLG_OPERACAO, " &
                                   "QTD_PEDIDO, QTD_EMBALAGEM, QTD_ESTOQUE_ANTERIOR, QTD_ESTOQUE, STS_ITEM_MOVIMENTACAO, FLG_TROCA) VALUES " &
                                   "('1', '4601', '100', 'R', @COMPRA, 1, 'E', 2, 6, 5, 17, 'A', ''), ('1', '4601', '200', 'V', @VENDA, 2, 'S', 5, 1, 17, 12, 'A', '')" & sMais,
                                   "@EST", iEstoque, "@COMPRA", New Date(2024, 3, 18, 10, 0, 0), "@VENDA", New Date(2024, 3, 19, 11, 0, 0))
                Roteiro.Durante(Function() oForm.ShowDialog(), aPassos)
            End Using
        End Sub

        ''' <summary>The product typed in the description field and Enter.</summary>
        Private Shared Function Produto(ByVal sProduto As String) As Roteiro.Passo
            Return Roteiro.Na(Of Global.FormHist001.FormHist001)(
                Sub(f)
                    Dim oCampo = Roteiro.Controle(Of Control)(f, "DescricaoTextBox")
                    oCampo.Text = sProduto
                    Roteiro.Tecla(oCampo, Keys.Enter)
                End Sub)
        End Function

        ''' <summary>The period given in FormDat002, confirmed with Enter on its end date.</summary>
        Private Shared Function Periodo(ByVal sInicio As String, ByVal sFim As String) As Roteiro.Passo
            Return Roteiro.Na(Of FormDat002)(
                Sub(f)
                    Roteiro.Controle(Of Control)(f, "InicioMaskedTextBox").Text = sInicio
                    Roteiro.Controle(Of Control)(f, "FinalMaskedTextBox").Text = sFim
                    Roteiro.Tecla(Roteiro.Controle(Of Control)(f, "FinalMaskedTextBox"), Keys.Enter)
                End Sub)
        End Function

        ''' <summary>Reads the grid as "day or month: opening, purchases, entries, exits, sales, status", then leaves with F9.</summary>
        Private Shared Function Ler(ByVal aLinhas As List(Of String)) As Roteiro.Passo
            Return Roteiro.Na(Of Global.FormHist001.FormHist001)(
                Sub(f)
                    Dim oGrade = Roteiro.Controle(Of DataGridView)(f, "ProdutoDataGridView")
                    Dim sData As String = If(oGrade.Columns.Contains("Data"), "Data", "DSC_MES")
                    For Each oLinha As DataGridViewRow In oGrade.Rows
                        aLinhas.Add(oLinha.Cells(sData).Value & ": " & String.Join(" ", {"Anterior", "Compras", "Entradas", "Saidas", "Vendas"}.Select(Function(c) CInt(oLinha.Cells(c).Value))) & " " & oLinha.Cells("Status").Value)
                    Next
                    Roteiro.Tecla(f, Keys.F9)
                End Sub)
        End Function

        <Fact>
        Public Sub HistoricoDiarioSomaComprasEVendas()
            Dim aLinhas As New List(Of String)
            Abrir(False, 12, Produto("4601"), Periodo("18/03/2024", "20/03/2024"), Ler(aLinhas))
            Assert.Equal({"18/03/2024: 5 12 0 0 0 OK", "19/03/2024: 17 0 0 0 5 OK"}, aLinhas)
        End Sub

        ''' <summary>An exchange on 19/03/2024: one unit comes back, kept apart from the sales.</summary>
        Private Const Troca As String = ", ('1', '4601', '201', 'V', '20240319 12:00:00', -1, 'E', -1, 1, 12, 13, 'A', 'S')"

        ''' <summary>The exchange enters the day's entries and its closing stock, which then matches the current stock.</summary>
        <Fact>
        Public Sub HistoricoDiarioContaATrocaNoSaldo()
            Dim aLinhas As New List(Of String)
            Abrir(False, 13, Troca, Produto("4601"), Periodo("18/03/2024", "20/03/2024"), Ler(aLinhas))
            Assert.Equal({"18/03/2024: 5 12 0 0 0 OK", "19/03/2024: 17 0 1 0 5 OK"}, aLinhas)
        End Sub

        ''' <summary>A period over two years lists its months in order, each opening where the one before closed, the exchange counted once.</summary>
        <Fact>
        Public Sub HistoricoMensalDeDoisAnosEmOrdem()
            Dim aLinhas As New List(Of String)
            Abrir(True, 13, ", ('1', '4601', '50', 'V', '20231220 09:00:00', 3, 'S', 1, 1, 6, 5, 'A', '')" & Troca,
                  Produto("4601"), Periodo("01/12/2023", "31/03/2024"), Ler(aLinhas))
            Assert.Equal({"DEZEMBRO: 6 0 0 0 1 OK", "MARÇO: 5 12 1 0 5 OK"}, aLinhas)
        End Sub

        ''' <summary>A product not found, also among the deleted ones, and a period without movements are each told and leave the grid empty.</summary>
        <Fact>
        Public Sub ProdutoAusenteOuPeriodoSemMovimentoAvisa()
            Dim aLinhas As New List(Of String)
            Abrir(False, 12, Produto("ZZZ NENHUM"),
                  Roteiro.Aviso("Procura como Excluido", "No"),
                  Roteiro.Aviso("Produto Não Localizado."),
                  Produto("4601"), Periodo("01/02/2024", "29/02/2024"),
                  Roteiro.Aviso("Não Há Movimentação Para o Período Informado."),
                  Ler(aLinhas))
            Assert.Empty(aLinhas)
        End Sub

        ''' <summary>
        ''' By month the days add up to one row, whose closing stock is checked against the current
        ''' stock: one short of it is marked ERRO. F1 on the month lists its movements (FormDet001).
        ''' </summary>
        <Fact>
        Public Sub HistoricoMensalMarcaEstoqueQueNaoFechaEDetalhaOMes()
            Dim aLinhas As New List(Of String)
            Dim aDetalhe As New List(Of String)
            Abrir(True, 11, Produto("4601"), Periodo("01/03/2024", "31/03/2024"),
                  Roteiro.Na(Of Global.FormHist001.FormHist001)(Sub(f) Roteiro.Tecla(Roteiro.Controle(Of Control)(f, "ProdutoDataGridView"), Keys.F1)),
                  Roteiro.Na(Of Global.FormHist001.FormDet001)(
                      Sub(f)
                          For Each oLinha As DataGridViewRow In Roteiro.Controle(Of DataGridView)(f, "MovDataGridView").Rows
                              aDetalhe.Add(oLinha.Cells("DTA_MOVIMENTACAO").Value & " " & oLinha.Cells("Numero").Value & " " & oLinha.Cells("Movimentacao").Value & " " & oLinha.Cells("Operacao").Value & " " & CInt(oLinha.Cells("QTD").Value))
                          Next
                          Roteiro.Tecla(f, Keys.F9)
                      End Sub),
                  Ler(aLinhas))
            Assert.Equal({"MARÇO: 5 12 0 0 5 ERRO"}, aLinhas)
            Assert.Equal({"18/03/2024 10:00:00 100 COMPRA E 2", "19/03/2024 11:00:00 200 VENDA S 5"}, aDetalhe)
        End Sub

    End Class

End Namespace
