Imports Almevik
Imports Sel001
Imports Tests.P021Banco
Imports Tests.P074
Imports Xunit

Namespace P055

    ''' <summary>
    ''' The transfer between stores as 060's formCompras opens it (New FormTrans001.Transferencia,
    ''' Inicializa): the two stores picked, the transfer selection (30 days of stock, 60 without sales),
    ''' then the screen's suggestion from the store with too much stock to the store that lacks it. The
    ''' stores hold what a store's register and sales give them: stock, minimum and the last sale (the
    ''' selection takes a product only where its last sale is older than the days without sales), no
    ''' demand.
    ''' </summary>
    Public Class TransferenciaTests
        Implements IClassFixture(Of StandIn)

        Private Const Dipirona As String = "5500001"
        Private Const Paracetamol As String = "5500002"
        Private ReadOnly oBanco As StandIn
        ''' <summary>The pack size of both products in both stores.</summary>
        Private dEmbalagem As Decimal = 1D

        Public Sub New(ByVal oFixture As StandIn)
            oBanco = oFixture
        End Sub

        ''' <summary>
        ''' Store 551 holds dEstoque551 units of each product, with minimums 10 (DIPIRONA) and 5
        ''' (PARACETAMOL): with 30, 20 and 25 too many. Store 552 holds 5 and 0 against minimums 20 and 40:
        ''' it lacks 15 and 40. Neither sold them in the last 60 days.
        ''' </summary>
        Private Sub Abrir(ByVal dEstoque551 As Decimal, ParamArray aPassos() As Roteiro.Passo)
            Using oProg As New Programa(oBanco, "551")
                oProg.Executar("DELETE FROM TB_ITENS_MOVIMENTACAO WHERE COD_PRODUTO IN (@DIP, @PAR) DELETE FROM TB_TRANSLOJA " &
                               "DELETE FROM TB_EMPRESAS WHERE COD_LOJA IN ('551', '552') " &
                               "INSERT INTO TB_EMPRESAS (COD_LOJA, DSC_LOJA, FLAG_EMPRESA, UF, DTA_FATURAMENTO) VALUES ('551', 'CENTRO', 'M', 'SP', '20240320'), ('552', 'BAIRRO', 'F', 'SP', '20240320') " &
                               "DELETE FROM TB_PRODUTO_ESTOQUE WHERE COD_PRODUTO IN (@DIP, @PAR) DELETE FROM TB_PRODUTO_BASICO WHERE COD_PRODUTO IN (@DIP, @PAR) " &
                               "INSERT INTO TB_PRODUTO_BASICO (COD_PRODUTO, DSC_PRODUTO, COD_UNIDADE) VALUES (@DIP, 'TRANSF DIPIRONA', 'UN'), (@PAR, 'TRANSF PARACETAMOL', 'UN') " &
                               "INSERT INTO TB_PRODUTO_ESTOQUE (COD_LOJA, COD_PRODUTO, QTA_ESTOQUE, QTA_ESTOQUE_MINIMO, QTA_EMBALAGEM, VALOR_COMPRA, VALOR_PMU, VALOR_VENDA, STATUS_PRODUTO, DTA_ULTIMA_VENDA) " &
                               "VALUES ('551', @DIP, @EST, 10, @EMB, 10, 10, 15, 'A', '20200101'), ('552', @DIP, 5, 20, @EMB, 10, 10, 15, 'A', '20200101'), " &
                               "('551', @PAR, @EST, 5, @EMB, 4, 4, 7.25, 'A', '20200101'), ('552', @PAR, 0, 40, @EMB, 4, 4, 7.25, 'A', '20200101')",
                               "@DIP", Dipirona, "@PAR", Paracetamol, "@EST", dEstoque551, "@EMB", dEmbalagem)
                Roteiro.Durante(Function()
                                    Call New FormTrans001.Transferencia().Inicializa(Nothing)
                                    Return True
                                End Function, aPassos)
            End Using
        End Sub

        ''' <summary>Both stores ticked and confirmed.</summary>
        Private Shared Function Lojas() As Roteiro.Passo
            Return Roteiro.Na(Of FormLoja)(Sub(f)
                                               For Each oLinha As DataGridViewRow In Roteiro.Controle(Of DataGridView)(f, "LojasDataGridView").Rows
                                                   oLinha.Cells("check").Value = {"551", "552"}.Contains(oLinha.Cells("cod_loja").Value.ToString.Trim)
                                               Next
                                               Roteiro.Controle(Of Button)(f, "F12Button").PerformClick()
                                           End Sub)
        End Function

        ''' <summary>The transfer selection: the products by their description, 30 days of stock, 60 and 90 days without sales and purchases.</summary>
        Private Shared Function Selecao() As Roteiro.Passo
            Return Roteiro.Na(Of FrmSel001)(Sub(f)
                                                For Each aCampo In {({"DescricaodeTextBox", "TRANSF DIPIRONA"}), ({"descricaoateTextBox", "TRANSF PARACETAMOL"}),
                                                                    ({"DiaTextBox", "30"}), ({"DiasNVdaTextBox", "60"}), ({"DiasCpaTextBox", "90"})}
                                                    Roteiro.Controle(Of Control)(f, aCampo(0)).Text = aCampo(1)
                                                Next
                                                Roteiro.Tecla(f, Keys.F12)
                                            End Sub)
        End Function

        ''' <summary>A step on the transfer screen once its grid holds the suggestion.</summary>
        Private Shared Function Tela(ByVal acao As Action(Of Form)) As Roteiro.Passo
            Return New Roteiro.Passo With {.Quando = Function(f) TypeOf f Is FormTrans001.FormTrans001 AndAlso Grade(f).Rows.Count > 0, .Faz = acao}
        End Function

        Private Shared Function Grade(ByVal oForm As Form) As DataGridView
            Return Roteiro.Controle(Of DataGridView)(oForm, "ProdutosDataGridView")
        End Function

        Private Function Ler(ByVal sSql As String) As DataTable
            Using oCn As New Programa(oBanco, "551")
                Return oCn.Executar(sSql, "@DIP", Dipirona, "@PAR", Paracetamol)
            End Using
        End Function

        ''' <summary>
        ''' Store 552 gets what it lacks of DIPIRONA (15 of the 20 too many; 5 go to discard/promotion) and
        ''' the whole excess of PARACETAMOL (25, less than the 40 it lacks), marked; each row's value is its
        ''' quantity at cost (the discard row's, what is left of the excess). F12 writes the order: its header
        ''' from 552 to 551 and its two items.
        ''' </summary>
        <Fact>
        Public Sub PedidoDeTransferenciaEntreDuasLojas()
            Dim aSugestao As String() = Nothing
            Dim aTotal As Decimal() = Nothing
            Abrir(30D, Lojas(), Selecao(),
                  Tela(Sub(f)
                           aSugestao = Grade(f).Rows.Cast(Of DataGridViewRow).Select(Function(r) String.Join("|", r.Cells("LOJAOR").Value, r.Cells("LOJADEST").Value, CDbl(r.Cells("QTD_PEDIDO").Value), r.Cells("Sel").Value)).ToArray
                           aTotal = Grade(f).Rows.Cast(Of DataGridViewRow).Select(Function(r) CDec(r.Cells("TOTAL").Value)).ToArray
                           Roteiro.Tecla(f, Keys.F12)
                       End Sub),
                  Roteiro.Aviso("Confirma Geração de Pedido ?", "Yes"),
                  Roteiro.Aviso("Pedido de Transferência Gerado com Sucesso !"))
            Assert.Equal({"552|551|15|True", "Descarte/Promoção|551|5|False", "552|551|25|True", "Descarte/Promoção|551|0|False"}, aSugestao)
            Assert.Equal({150D, 50D, 100D, 0D}, aTotal)
            Dim dtTrans As DataTable = Ler("SELECT NRO_TRANSLOJA, COD_LOJA_ORIGEM, COD_LOJA_DESTINO, FLAG_TRANSLOJA FROM TB_TRANSLOJA")
            Assert.Equal(1, dtTrans.Rows.Count)
            Assert.Equal("552|551|P", String.Join("|", dtTrans.Rows(0)("COD_LOJA_ORIGEM"), dtTrans.Rows(0)("COD_LOJA_DESTINO"), dtTrans.Rows(0)("FLAG_TRANSLOJA")))
            Dim dtItem As DataTable = Ler("SELECT NRO_MOVIMENTACAO, COD_LOJA, COD_PRODUTO, QTD_PEDIDO, FLG_MOVIMENTACAO, FLG_OPERACAO, IDE_SEQFIS, VLR_COMPRA FROM TB_ITENS_MOVIMENTACAO WHERE COD_PRODUTO IN (@DIP, @PAR) ORDER BY IDE_SEQFIS")
            Assert.Equal(2, dtItem.Rows.Count)
            For Each oItem As DataRow In dtItem.Rows
                Assert.Equal(dtTrans.Rows(0)("NRO_TRANSLOJA").ToString, oItem("NRO_MOVIMENTACAO").ToString)
                Assert.Equal("552|T|P", String.Join("|", oItem("COD_LOJA"), oItem("FLG_MOVIMENTACAO"), oItem("FLG_OPERACAO")))
            Next
            Assert.Equal({Dipirona & "|1|15|10", Paracetamol & "|2|25|4"},
                         dtItem.Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r("COD_PRODUTO").ToString.Trim, r("IDE_SEQFIS"), CDbl(r("QTD_PEDIDO")), CDbl(r("VLR_COMPRA")))).ToArray)
        End Sub

        ''' <summary>
        ''' The products registered in both stores with no pack size (0): the need and the cost are taken in
        ''' units, and the suggestion is the one of packs of one.
        ''' </summary>
        <Fact>
        Public Sub ProdutoSemEmbalagemDaAMesmaSugestao()
            Dim aSugestao As String() = Nothing
            dEmbalagem = 0D
            Abrir(30D, Lojas(), Selecao(),
                  Tela(Sub(f)
                           aSugestao = Grade(f).Rows.Cast(Of DataGridViewRow).Select(Function(r) String.Join("|", r.Cells("LOJAOR").Value, r.Cells("LOJADEST").Value, CDbl(r.Cells("QTD_PEDIDO").Value), r.Cells("Sel").Value)).ToArray
                           Roteiro.Tecla(f, Keys.F9)
                       End Sub))
            Assert.Equal({"552|551|15|True", "Descarte/Promoção|551|5|False", "552|551|25|True", "Descarte/Promoção|551|0|False"}, aSugestao)
        End Sub

        ''' <summary>
        ''' F7 with one store's report and the discard rows left out: EXC002, the excesses report, lists the
        ''' products the store 551 sends to 552 under the selection's days.
        ''' </summary>
        <Fact>
        Public Sub RelatorioDeExcessosDaLoja()
            Dim sRelatorio As String = Nothing
            Abrir(30D, Lojas(), Selecao(),
                  Tela(Sub(f) Roteiro.Tecla(f, Keys.F7)),
                  Roteiro.Aviso("Relatório de Remanejamento:", "&Loja"),
                  Roteiro.Aviso("Ignora Descarte/Promoção?", "Yes"),
                  New Roteiro.Passo With {.Quando = Function(f) f.Name = "FormRelatorio",
                                          .Faz = Sub(f)
                                                     sRelatorio = Roteiro.Controle(Of Control)(f, "RelatorioTextBox").Text
                                                     Roteiro.Tecla(f, Keys.F9)
                                                     ' The screen hid itself to print; Mono keeps a hidden dialog open where .NET ends it.
                                                     Application.OpenForms.OfType(Of FormTrans001.FormTrans001).First.Close()
                                                 End Sub})
            Dim aLinhas As String() = sRelatorio.Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
            Assert.StartsWith("551", aLinhas(0))
            Assert.Contains("EXC002 - Excessos", aLinhas(1))
            Assert.Contains("30 Dias / Não Vendidos a 60 Dias", aLinhas(1))
            Dim aProduto As String() = aLinhas.Where(Function(l) l.Contains("TRANSF ")).ToArray
            Assert.Equal(2, aProduto.Length)
            Assert.StartsWith("551  TRANSF DIPIRONA", aProduto(0))
            Assert.StartsWith("551  TRANSF PARACETAMOL", aProduto(1))
            Assert.All(aProduto, Sub(l) Assert.EndsWith("552", l.TrimEnd))
            Assert.Equal(0, Ler("SELECT NRO_TRANSLOJA FROM TB_TRANSLOJA").Rows.Count)
        End Sub

        ''' <summary>No store with stock above its minimum: the screen says so and closes. With the suggestion unmarked (F6, all), F12 writes nothing.</summary>
        <Fact>
        Public Sub SemExcessoOuSemItemMarcadoNadaEGerado()
            Abrir(5D, Lojas(), Selecao(), Roteiro.Aviso("Não Há Dados Para Essa Seleção!"))
            Abrir(30D, Lojas(), Selecao(),
                  Tela(Sub(f)
                           Roteiro.Tecla(f, Keys.F8)
                           Roteiro.Tecla(Grade(f), Keys.F6)
                           Assert.DoesNotContain(True, Grade(f).Rows.Cast(Of DataGridViewRow).Select(Function(r) CBool(r.Cells("Sel").Value)))
                           Roteiro.Tecla(f, Keys.F12)
                       End Sub),
                  Roteiro.Aviso("Confirma Geração de Pedido ?", "Yes"),
                  Roteiro.Aviso("Não Há Itens Marcados para Movimentação !"),
                  Tela(Sub(f) Roteiro.Tecla(f, Keys.F9)))
            Assert.Equal(0, Ler("SELECT NRO_TRANSLOJA FROM TB_TRANSLOJA").Rows.Count)
        End Sub

    End Class

End Namespace
