' Drives the automatic purchase order screens from the purchase selection to a saved order, then
' checks what reached the database. Each test calls Abrir, which rebuilds store 231, supplier 2301
' and the product (and store 232 when several stores take part). Abrir then runs
' CpaAut001.Automatica.Inicializa under Roteiro.Durante with a list of steps. The helper steps
' Lojas, Selecao, Tela and TelaLojas answer the store list, selection and order screens in the
' order the program opens them. After each run the test reads TB_PEDIDO and TB_PEDIDO_PRODUTO back
' through a fresh Programa; the ProPublicas flags are static state that Abrir sets and clears
' around every run.
Imports Almevik
Imports Sel001
Imports Tests.P021Banco
Imports Tests.P074
Imports Xunit

Namespace P023

    ''' <summary>
    ''' The automatic purchase order as 060's formCompras opens it (New CpaAut001.Automatica,
    ''' Inicializa): the purchase selection, then the screen's suggestion from minimum stock, saved as an
    ''' order to the supplier picked.
    ''' </summary>
    Public Class PedidoTests
        Implements IClassFixture(Of StandIn)

        ''' <summary>
        ''' The product every test seeds and queries. With the stock rows Abrir writes, its
        ''' suggestion works out to 10 minimum − 2 in stock = 8 at store 231, and 6 − 1 = 5 at store
        ''' 232.
        ''' </summary>
        Private Const Produto As String = "2300001"
        ''' <summary>
        ''' xUnit hands every test of the class the same StandIn through IClassFixture, so rows one
        ''' test writes are still there for the next; that is why each seeding batch deletes before
        ''' it inserts.
        ''' </summary>
        Private ReadOnly oBanco As StandIn

        Public Sub New(ByVal oFixture As StandIn)
            oBanco = oFixture
        End Sub

        ''' <summary>Store 231 holds 2 units of the product, whose minimum stock is 10; supplier 2301 sells it.</summary>
        Private Sub Abrir(ParamArray aPassos() As Roteiro.Passo)
            ' Single-store form: passes False so only store 231 is seeded and the stores' setting
            ' is not added to the settings file.
            Abrir(False, aPassos)
        End Sub

        ''' <summary>With bMultiloja, store 232 (1 unit, minimum 6) takes part too, picked with 231 in the store list.</summary>
        Private Sub Abrir(ByVal bMultiloja As Boolean, ByVal aPassos() As Roteiro.Passo)
            ' ProPublicas.bMultiloja is shared static state, so it is set here before the screens
            ' start and cleared again in the Finally below.
            ProPublicas.bMultiloja = bMultiloja
            ' The user code every order in these tests is made under.
            ProPublicas.sUser = "00023"
            Using oProg As New Programa(oBanco, "231")
                ' The product's order lines are deleted before the stores' orders, and stock
                ' before the product row, so each table is emptied before the rows it points to.
                ' With no orders left at 231 or 232, the tests can expect the "Pedido 1" notices.
                ' When bMultiloja is False, the If adds an empty string and the batch ends with
                ' store 231's stock row.
                oProg.Executar("DELETE FROM TB_PEDIDO_PRODUTO WHERE COD_PRODUTO = @PROD DELETE FROM TB_PEDIDO WHERE COD_LOJA IN ('231', '232') " &
                               "DELETE FROM TB_EMPRESAS WHERE COD_LOJA IN ('231', '232') " &
                               "INSERT INTO TB_EMPRESAS (COD_LOJA, DSC_LOJA, FLAG_EMPRESA, UF, DTA_FATURAMENTO) VALUES ('231', 'CENTRO', 'M', 'SP', '20240320') " &
                               "DELETE FROM TB_FABRICANTE WHERE COD_FABRICANTE = '2301' " &
                               "INSERT INTO TB_FABRICANTE (COD_FABRICANTE, DSC_FANTASIA, DSC_RAZAO, STATUS_FABRICANTE, COD_TIPO_FABRICANTE) VALUES ('2301', 'FORNECEDOR CPA', 'FORNECEDOR CPA LTDA', 'A', 'F') " &
                               "DELETE FROM TB_PRODUTO_FORNECEDOR WHERE COD_PRODUTO = @PROD INSERT INTO TB_PRODUTO_FORNECEDOR (COD_PRODUTO, COD_FABRICANTE, COD_LOJA, STATUS_PROFAB) VALUES (@PROD, '2301', '231', 'A') " &
                               "DELETE FROM TB_PRODUTO_ESTOQUE WHERE COD_PRODUTO = @PROD DELETE FROM TB_PRODUTO_BASICO WHERE COD_PRODUTO = @PROD " &
                               "INSERT INTO TB_PRODUTO_BASICO (COD_PRODUTO, DSC_PRODUTO, COD_UNIDADE, COD_FABRICANTE) VALUES (@PROD, 'COMPRA PRODUTO', 'UN', '2301') " &
                               "INSERT INTO TB_PRODUTO_ESTOQUE (COD_LOJA, COD_PRODUTO, QTA_ESTOQUE, QTA_ESTOQUE_MINIMO, QTA_DEMANDA_CALCULADA, QTA_DEMANDA_INFORMADA, QTA_EMBALAGEM, VALOR_COMPRA, VALOR_PMU, VALOR_VENDA, STATUS_PRODUTO) " &
                               "VALUES ('231', @PROD, 2, 10, 0, 0, 1, 5, 5, 9, 'A')" &
                               If(bMultiloja, " INSERT INTO TB_EMPRESAS (COD_LOJA, DSC_LOJA, FLAG_EMPRESA, UF) VALUES ('232', 'BAIRRO', 'F', 'SP') " &
                                  "INSERT INTO TB_PRODUTO_ESTOQUE (COD_LOJA, COD_PRODUTO, QTA_ESTOQUE, QTA_ESTOQUE_MINIMO, QTA_DEMANDA_CALCULADA, QTA_DEMANDA_INFORMADA, QTA_EMBALAGEM, VALOR_COMPRA, VALOR_PMU, VALOR_VENDA, STATUS_PRODUTO) " &
                                  "VALUES ('232', @PROD, 1, 6, 0, 0, 1, 5, 5, 9, 'A')", ""),
                               "@PROD", Produto)
                ' The stores' setting is read again from the settings file as the screens connect.
                If bMultiloja Then IO.File.AppendAllText(IO.Path.Combine(CurDir(), "Dados.cfg"), "Multiloja=S" & vbCrLf)
                ' The Finally clears the flag even when a step or the screen throws, so a failing
                ' multi-store test does not turn the next test into a multi-store one.
                Try
                    ' Inicializa is given Nothing, as the summary's caller does. The lambda
                    ' returns True only because Durante takes a Function; the screens it opens are
                    ' answered by aPassos.
                    Roteiro.Durante(Function()
                                        Call New CpaAut001.Automatica().Inicializa(Nothing)
                                        Return True
                                    End Function, aPassos)
                Finally
                    ' Puts the store flag back to single store for whichever test runs next.
                    ProPublicas.bMultiloja = False
                End Try
            End Using
        End Sub

        ''' <summary>The purchase selection: the products by their description, from the product's up to sAte.</summary>
        Private Shared Function Selecao(Optional ByVal sAte As String = "COMPRA PRODUTO") As Roteiro.Passo
            ' Both ends of the description range are set. With the default sAte equal to the
            ' start, the range holds only "COMPRA PRODUTO". Passing "COMPRA PRODUTO 2" widens it
            ' to take product 2300003, whose description sorts right after.
            Return Roteiro.Na(Of FrmSel001)(Sub(f)
                                                Roteiro.Controle(Of Control)(f, "DescricaodeTextBox").Text = "COMPRA PRODUTO"
                                                Roteiro.Controle(Of Control)(f, "descricaoateTextBox").Text = sAte
                                                ' F12 confirms the selection and lets the program
                                                ' move on to the order screen.
                                                Roteiro.Tecla(f, Keys.F12)
                                            End Sub)
        End Function

        ''' <summary>
        ''' A step on the order screen once its grid holds the suggestion and has the keyboard on the quantity
        ''' cell, and Shown's F8 (which pumps messages while F8 is disabled) has ended.
        ''' </summary>
        Private Shared Function Tela(ByVal acao As Action(Of Form)) As Roteiro.Passo
            ' Every clause must hold before the step acts. Rows.Count > 0 and Focused mean the
            ' suggestion is loaded and the grid has the keyboard. The column test puts typed
            ' digits in the quantity cell. F8Button.Enabled signals that the F8 run from Shown has
            ' returned. Keys sent any earlier could land while the grid is still being filled.
            Return New Roteiro.Passo With {.Quando = Function(f) TypeOf f Is CpaAut001.FormCpa002 AndAlso Grade(f).Rows.Count > 0 AndAlso Grade(f).Focused AndAlso
                                               Grade(f).CurrentCell.ColumnIndex = 7 AndAlso Roteiro.Controle(Of Control)(f, "F8Button").Enabled, .Faz = acao}
        End Function

        ''' <summary>
        ''' Looks the order grid up by name on whichever form the step is given; Tela, TelaLojas and
        ''' the tests all read the grid through this.
        ''' </summary>
        Private Shared Function Grade(ByVal oForm As Form) As DataGridView
            Return Roteiro.Controle(Of DataGridView)(oForm, "ProdutosDataGridView")
        End Function

        ''' <summary>
        ''' Single store: takes the suggestion, types over it, picks a delivery date and the
        ''' supplier, and checks the one order saved.
        ''' </summary>
        <Fact>
        Public Sub PedidoSugeridoPeloEstoqueMinimoEGravado()
            ' Filled inside the step and asserted only after Abrir returns, once the screens are
            ' closed.
            Dim sSugestao As String = Nothing
            Abrir(Selecao(), Tela(Sub(f)
                           With Grade(f).Rows(0)
                               ' Read before typing, so it records the program's suggestion rather
                               ' than the typed quantity. CDbl makes a stored 8.000 compare as
                               ' "8".
                               sSugestao = String.Join("|", .Cells("CODIGO").Value, CDbl(.Cells("COMPRA").Value))
                           End With
                           ' The quantity typed over the suggestion, as a user does: every digit reaches the grid.
                           Teclado.Digita(f, "15")
                           ' F12 on the order screen leads to the delivery date screen answered by
                           ' the next step.
                           Roteiro.Tecla(f, Keys.F12)
                       End Sub),
                  Roteiro.Na(Of CpaAut001.FormEntrega)(Sub(f)
                                                          ' The date goes in as text; it is read back from
                                                          ' DTA_PRAZO_ENTREGA after the run.
                                                          Roteiro.Controle(Of Control)(f, "TEditData").Text = "30/03/2024"
                                                          Roteiro.Controle(Of Button)(f, "F12Button").PerformClick()
                                                      End Sub),
                  Roteiro.Na(Of FormCpa005)(Sub(f)
                                                ' On FormCpa005 the supplier code is typed and
                                                ' Return picks it, which produces the "Pedido 1
                                                ' Gerado !" notice.
                                                Teclado.Digita(f, "2301")
                                                Teclado.Tecla(f, "Return")
                                            End Sub),
                  Roteiro.Aviso("Pedido 1 Gerado !"))
            ' The suggestion checked here is the minimum less stock: 10 − 2 = 8.
            Assert.Equal(Produto & "|8", sSugestao)
            Using oProg As New Programa(oBanco, "231")
                ' Joins the order to its lines and filters by store and product, so a second order
                ' or a doubled line would show up as an extra row.
                Dim dtPedido As DataTable = oProg.Executar("SELECT P.NRO_PEDIDO, P.COD_RELACIONA, P.DTA_PRAZO_ENTREGA, P.VLR_BRUTO, I.QTA_PEDIDA FROM TB_PEDIDO P " &
                                                           "INNER JOIN TB_PEDIDO_PRODUTO I ON I.IDE_PEDIDO = P.IDE_PEDIDO WHERE P.COD_LOJA = '231' AND I.COD_PRODUTO = @PROD", "@PROD", Produto)
                ' Exactly one order line for the product at store 231; Abrir removed any earlier
                ' ones.
                Assert.Equal(1, dtPedido.Rows.Count)
                ' The order's value is the typed quantity's: 15 at 5.
                Assert.Equal("1|2301|15|75", String.Join("|", CStr(dtPedido.Rows(0)("NRO_PEDIDO")).Trim, dtPedido.Rows(0)("COD_RELACIONA"), CDbl(dtPedido.Rows(0)("QTA_PEDIDA")), CDbl(dtPedido.Rows(0)("VLR_BRUTO"))))
                ' Only the date part is compared, so any time stored with the delivery date does
                ' not matter.
                Assert.Equal(New Date(2024, 3, 30), CDate(dtPedido.Rows(0)("DTA_PRAZO_ENTREGA")).Date)
            End Using
        End Sub

        ''' <summary>
        ''' A product outside the selection joins the order by its description: F8 leaves the grid for the product
        ''' box, and Enter there adds the product's row and sorts the grid by description, with no error box.
        ''' </summary>
        <Fact>
        Public Sub ProdutoIncluidoPelaDescricao()
            Dim sLinhas As String = Nothing
            Using oProg As New Programa(oBanco, "231")
                ' Product 2300002 is seeded at 231 with stock 0 and minimum 0 and no supplier
                ' link. Its description "AVULSO CPA" lies outside the selection range, so it only
                ' reaches the grid when typed in. It also sorts before "COMPRA PRODUTO", which
                ' sets the order expected at the end.
                oProg.Executar("DELETE FROM TB_PRODUTO_ESTOQUE WHERE COD_PRODUTO = '2300002' DELETE FROM TB_PRODUTO_BASICO WHERE COD_PRODUTO = '2300002' " &
                               "INSERT INTO TB_PRODUTO_BASICO (COD_PRODUTO, DSC_PRODUTO, COD_UNIDADE, COD_FABRICANTE) VALUES ('2300002', 'AVULSO CPA', 'UN', '2301') " &
                               "INSERT INTO TB_PRODUTO_ESTOQUE (COD_LOJA, COD_PRODUTO, QTA_ESTOQUE, QTA_ESTOQUE_MINIMO, QTA_DEMANDA_CALCULADA, QTA_DEMANDA_INFORMADA, QTA_EMBALAGEM, VALOR_COMPRA, VALOR_PMU, VALOR_VENDA, STATUS_PRODUTO) " &
                               "VALUES ('231', '2300002', 0, 0, 0, 0, 1, 3, 3, 6, 'A')")
            End Using
            ' From the quantity cell, F8 moves to the product box, the description is typed there,
            ' and Return adds the product.
            Abrir(Selecao(), Tela(Sub(f)
                                      Teclado.Tecla(f, "F8")
                                      Teclado.Digita(f, "AVULSO CPA")
                                      Teclado.Envia(f, "Return")
                                  End Sub),
                  New Roteiro.Passo With {.Quando = Function(f) TypeOf f Is CpaAut001.FormCpa002 AndAlso Grade(f).Rows.Count = 2 AndAlso Grade(f).Focused,
                                          .Faz = Sub(f)
                                                     ' This step waits for the second row and for the
                                                     ' grid to hold the keyboard again. The codes are
                                                     ' then joined in grid order, so the sort by
                                                     ' description gives "2300002|2300001".
                                                     sLinhas = String.Join("|", Grade(f).Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells("CODIGO").Value))
                                                     ' F9 abandons the order screen; the confirmation is
                                                     ' answered Yes by the next step, so nothing is
                                                     ' saved.
                                                     Roteiro.Tecla(f, Keys.F9)
                                                 End Sub},
                  Roteiro.Aviso("Confirma Abandono da Manutenção de Pedido ?", "Yes"))
            ' The added product comes first because the grid is sorted by description.
            Assert.Equal("2300002|" & Produto, sLinhas)
        End Sub

        ''' <summary>
        ''' Ctrl+M on the quantity opens the product's minimum stock: 20 saved there makes the suggestion 18 (20 less
        ''' the 2 in stock), and the store's minimum is written.
        ''' </summary>
        <Fact>
        Public Sub MinimoAlteradoRefazASugestao()
            ' Ctrl+M opens FormMin001 and returns only after that screen and its confirmation are
            ' answered. The grid values read right after the key already show the new suggestion.
            Dim sLinha As String = Nothing
            Abrir(Selecao(), Tela(Sub(f)
                                      Teclado.Tecla(f, "ctrl+m")
                                      ' New suggestion from the 20 saved: 20 − 2 = 18, and Total =
                                      ' 18 × the 5 purchase price = 90.
                                      sLinha = String.Join("|", CDbl(Grade(f).Rows(0).Cells("Compra").Value), CDbl(Grade(f).Rows(0).Cells("Total").Value))
                                      ' F9 then abandons the order, so only the minimum stock
                                      ' change is written.
                                      Roteiro.Tecla(f, Keys.F9)
                                  End Sub),
                  Roteiro.Na(Of FormMin001)(Sub(f)
                                                ' The new minimum is typed on FormMin001 and F12
                                                ' saves it after the "Confirma Alterações ?" box.
                                                Teclado.Digita(f, "20")
                                                Teclado.Tecla(f, "F12")
                                            End Sub),
                  Roteiro.Aviso("Confirma Alterações ?", "Yes"),
                  Roteiro.Aviso("Confirma Abandono da Manutenção de Pedido ?", "Yes"))
            Assert.Equal("18|90", sLinha)
            Using oProg As New Programa(oBanco, "231")
                ' The minimum in TB_PRODUTO_ESTOQUE itself changed from 10 to 20, not just the
                ' figure on the screen.
                Assert.Equal(20.0, CDbl(oProg.Executar("SELECT QTA_ESTOQUE_MINIMO FROM TB_PRODUTO_ESTOQUE WHERE COD_LOJA = '231' AND COD_PRODUTO = @PROD", "@PROD", Produto).Rows(0)(0)))
            End Using
        End Sub

        ''' <summary>Alt+S, confirmed, takes the products whose quantity was typed down to 0 out of the order.</summary>
        <Fact>
        Public Sub LimpezaTiraOsProdutosZerados()
            ' Starts at −1 so that a step that never ran fails the assertion instead of passing by
            ' chance with 0.
            Dim iLinhas As Integer = -1
            Abrir(Selecao(), Tela(Sub(f)
                                      ' The 0 is typed over the suggested 8 in the quantity cell,
                                      ' leaving the only row with nothing to buy.
                                      Teclado.Digita(f, "0")
                                      ' Alt+S asks for confirmation, which the next step answers
                                      ' Yes. The row count is read after the key returns, so it
                                      ' counts what is left after the cleanup.
                                      Teclado.Tecla(f, "alt+s")
                                      iLinhas = Grade(f).Rows.Count
                                      Roteiro.Tecla(f, Keys.F9)
                                  End Sub),
                  Roteiro.Aviso("Confirma Limpeza dos Produtos com Quantidade para Compra Zerada?", "Yes"),
                  Roteiro.Aviso("Confirma Abandono da Manutenção de Pedido ?", "Yes"))
            ' The single row, typed down to 0, was removed, leaving an empty grid.
            Assert.Equal(0, iLinhas)
        End Sub

        ''' <summary>
        ''' Several stores: the suggestion of each store (8 for 231, 5 for 232) saved as one order a store, each with its
        ''' product line.
        ''' </summary>
        <Fact>
        Public Sub PedidoDeCadaLojaComSeusProdutos()
            ' Runs both stores through to their saved orders with the default selection, so only
            ' product 2300001 is ordered.
            PedidosDasLojas()
            Using oProg As New Programa(oBanco, "231")
                Dim dtItens As DataTable = oProg.Executar("SELECT P.COD_LOJA, I.QTA_PEDIDA FROM TB_PEDIDO P INNER JOIN TB_PEDIDO_PRODUTO I ON I.IDE_PEDIDO = P.IDE_PEDIDO " &
                                                          "WHERE I.COD_PRODUTO = @PROD ORDER BY P.COD_LOJA", "@PROD", Produto)
                ' One line a store, ordered by store: 231 wants 10 − 2 = 8 and 232 wants 6 − 1 =
                ' 5.
                Assert.Equal({"231|8", "232|5"}, dtItens.Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0)).Trim & "|" & CDbl(r(1))))
            End Using
        End Sub

        ''' <summary>Several stores and two products: each store's order numbers its product lines 001 and 002.</summary>
        <Fact>
        Public Sub LinhasDoPedidoDeCadaLojaNumeradas()
            Using oProg As New Programa(oBanco, "231")
                ' Product 2300003 gets stock 0 at both stores, minimum 4 at 231 and 3 at 232, so
                ' both stores have a suggestion for it. Its order lines and supplier link are
                ' deleted first because Abrir only clears rows for the main product.
                oProg.Executar("DELETE FROM TB_PEDIDO_PRODUTO WHERE COD_PRODUTO = '2300003' DELETE FROM TB_PRODUTO_FORNECEDOR WHERE COD_PRODUTO = '2300003' " &
                               "DELETE FROM TB_PRODUTO_ESTOQUE WHERE COD_PRODUTO = '2300003' DELETE FROM TB_PRODUTO_BASICO WHERE COD_PRODUTO = '2300003' " &
                               "INSERT INTO TB_PRODUTO_BASICO (COD_PRODUTO, DSC_PRODUTO, COD_UNIDADE, COD_FABRICANTE) VALUES ('2300003', 'COMPRA PRODUTO 2', 'UN', '2301') " &
                               "INSERT INTO TB_PRODUTO_FORNECEDOR (COD_PRODUTO, COD_FABRICANTE, COD_LOJA, STATUS_PROFAB) VALUES ('2300003', '2301', '231', 'A') " &
                               "INSERT INTO TB_PRODUTO_ESTOQUE (COD_LOJA, COD_PRODUTO, QTA_ESTOQUE, QTA_ESTOQUE_MINIMO, QTA_DEMANDA_CALCULADA, QTA_DEMANDA_INFORMADA, QTA_EMBALAGEM, VALOR_COMPRA, VALOR_PMU, VALOR_VENDA, STATUS_PRODUTO) " &
                               "VALUES ('231', '2300003', 0, 4, 0, 0, 1, 5, 5, 9, 'A') " &
                               "INSERT INTO TB_PRODUTO_ESTOQUE (COD_LOJA, COD_PRODUTO, QTA_ESTOQUE, QTA_ESTOQUE_MINIMO, QTA_DEMANDA_CALCULADA, QTA_DEMANDA_INFORMADA, QTA_EMBALAGEM, VALOR_COMPRA, VALOR_PMU, VALOR_VENDA, STATUS_PRODUTO) " &
                               "VALUES ('232', '2300003', 0, 3, 0, 0, 1, 5, 5, 9, 'A')")
            End Using
            ' The wider selection takes both products into each store's order.
            PedidosDasLojas("COMPRA PRODUTO 2")
            Using oProg As New Programa(oBanco, "231")
                Dim dtItens As DataTable = oProg.Executar("SELECT P.COD_LOJA, I.NRO_LINDT FROM TB_PEDIDO P INNER JOIN TB_PEDIDO_PRODUTO I ON I.IDE_PEDIDO = P.IDE_PEDIDO " &
                                                          "WHERE I.COD_PRODUTO IN (@PROD, '2300003') ORDER BY P.COD_LOJA, I.NRO_LINDT", "@PROD", Produto)
                ' Line numbers start again at 001 in each store's order, not across the two orders
                ' saved in one run.
                Assert.Equal({"231|001", "231|002", "232|001", "232|002"}, dtItens.Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0)).Trim & "|" & CStr(r(1)).Trim))
            End Using
        End Sub

        ''' <summary>
        ''' Several stores, the selection up to sAte: F12 on the order screen, delivery on 30/03/2024 and supplier 2301, and
        ''' an order generated for each store.
        ''' </summary>
        Private Sub PedidosDasLojas(Optional ByVal sAte As String = "COMPRA PRODUTO")
            ' The steps go as an array because this overload's second parameter is not a
            ' ParamArray. They follow the screens in order: store list, selection, order screen,
            ' delivery, supplier, then one "Pedido 1" notice for each of the two stores.
            Abrir(True, {Lojas(),
                         Selecao(sAte),
                         TelaLojas(Sub(f) Roteiro.Tecla(f, Keys.F12)),
                         Roteiro.Na(Of CpaAut001.FormEntrega)(Sub(f)
                                                                 Roteiro.Controle(Of Control)(f, "TEditData").Text = "30/03/2024"
                                                                 Roteiro.Controle(Of Button)(f, "F12Button").PerformClick()
                                                             End Sub),
                         Roteiro.Na(Of FormCpa005)(Sub(f)
                                                       Teclado.Digita(f, "2301")
                                                       Teclado.Tecla(f, "Return")
                                                   End Sub),
                         Roteiro.Aviso("Pedido 1 Gerado Para a Loja"),
                         Roteiro.Aviso("Pedido 1 Gerado Para a Loja")})
        End Sub

        ''' <summary>
        ''' Several stores with a supplier's 10% discount: F12 opens the price comparison, whose F12 writes each store's
        ''' order at the discounted unit price, 4,50 (the 65,00 of both stores' 13 units, less 10%, over those 13 units).
        ''' </summary>
        <Fact>
        Public Sub PrecoComDescontoDoFornecedorEmCadaLoja()
            Using oProg As New Programa(oBanco, "231")
                ' The 10% discount is recorded for supplier 2301 at store 231. The Finally removes
                ' it so no other test gets discounted prices.
                oProg.Executar("DELETE FROM TB_FORNECEDOR_DESCONTO WHERE COD_FORNECEDOR = '2301' " &
                               "INSERT INTO TB_FORNECEDOR_DESCONTO (COD_FORNECEDOR, COD_FABRICANTE, PER_DESCONTO, COD_LOJA) VALUES ('2301', '2301', 10, '231')")
            End Using
            Try
                ' Here F12 on the order screen goes to the supplier comparison, not to the
                ' delivery date screen: the first supplier row is ticked and confirmed, and
                ' FormPreco's F12 writes the orders.
                Abrir(True, {Lojas(),
                             Selecao(),
                             TelaLojas(Sub(f) Roteiro.Tecla(f, Keys.F12)),
                             Roteiro.Na(Of FormFornecedor)(Sub(f)
                                                               Roteiro.Controle(Of DataGridView)(f, "FornecedorDataGridView").Rows(0).Cells("CHECK").Value = True
                                                               Roteiro.Controle(Of Button)(f, "F12Button").PerformClick()
                                                           End Sub),
                             Roteiro.Na(Of CpaAut001.FormPreco)(Sub(f) Roteiro.Tecla(f, Keys.F12)),
                             Roteiro.Aviso("Pedido 1 Gerado Para a Loja"),
                             Roteiro.Aviso("Pedido 1 Gerado Para a Loja")})
            Finally
                Using oProg As New Programa(oBanco, "231")
                    oProg.Executar("DELETE FROM TB_FORNECEDOR_DESCONTO WHERE COD_FORNECEDOR = '2301'")
                End Using
            End Try
            Using oProg As New Programa(oBanco, "231")
                Dim dtItens As DataTable = oProg.Executar("SELECT P.COD_LOJA, I.QTA_PEDIDA, I.VLR_VENDA FROM TB_PEDIDO P INNER JOIN TB_PEDIDO_PRODUTO I ON I.IDE_PEDIDO = P.IDE_PEDIDO " &
                                                          "WHERE I.COD_PRODUTO = @PROD ORDER BY P.COD_LOJA", "@PROD", Produto)
                ' Worked price: 8 + 5 = 13 units at 5 = 65,00; less 10% = 58,50; 58,50 / 13 = 4,50
                ' for each store's line. The expected text uses a comma, as CDbl prints decimals
                ' in the culture the tests run under.
                Assert.Equal({"231|8|4,5", "232|5|4,5"}, dtItens.Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0)).Trim & "|" & CDbl(r(1)) & "|" & CDbl(r(2))))
            End Using
        End Sub

        ''' <summary>Ctrl+M on a store's quantity with several stores: the minimum typed is saved for that store.</summary>
        <Fact>
        Public Sub MinimoDeUmaLojaAlterado()
            ' Ctrl+M is pressed on the order grid's current row, and FormMin001 saves 12 for the
            ' store of that row.
            Abrir(True, {Lojas(),
                         Selecao(),
                         TelaLojas(Sub(f)
                                       Teclado.Tecla(f, "ctrl+m")
                                       Roteiro.Tecla(f, Keys.F9)
                                   End Sub),
                         Roteiro.Na(Of FormMin001)(Sub(f)
                                                       Teclado.Digita(f, "12")
                                                       Teclado.Tecla(f, "F12")
                                                   End Sub),
                         Roteiro.Aviso("Confirma Alterações ?", "Yes"),
                         Roteiro.Aviso("Confirma Abandono da Manutenção de Pedido ?", "Yes")})
            Using oProg As New Programa(oBanco, "231")
                ' Exactly one stock row has minimum 12: the store edited changes while the other
                ' keeps its own minimum.
                Assert.Equal(1, oProg.Executar("SELECT COD_LOJA FROM TB_PRODUTO_ESTOQUE WHERE COD_PRODUTO = @PROD AND QTA_ESTOQUE_MINIMO = 12", "@PROD", Produto).Rows.Count)
            End Using
        End Sub

        ''' <summary>The store list: stores 231 and 232 ticked.</summary>
        Private Shared Function Lojas() As Roteiro.Passo
            ' Ticks 231 and 232 and unticks every other store the list shows. Codes are trimmed
            ' before comparing so padded values still match.
            Return Roteiro.Na(Of FormLoja)(Sub(f)
                                               For Each oLinha As DataGridViewRow In Roteiro.Controle(Of DataGridView)(f, "LojasDataGridView").Rows
                                                   oLinha.Cells("check").Value = {"231", "232"}.Contains(oLinha.Cells("cod_loja").Value.ToString.Trim)
                                               Next
                                               ' Confirming the store list leads to the purchase
                                               ' selection, which is answered by Selecao.
                                               Roteiro.Controle(Of Button)(f, "F12Button").PerformClick()
                                           End Sub)
        End Function

        ''' <summary>A step on the several stores' order screen once its grid holds the suggestion and has the keyboard.</summary>
        Private Shared Function TelaLojas(ByVal acao As Action(Of Form)) As Roteiro.Passo
            ' Same wait as Tela but without the column test; which cell holds the keyboard on the
            ' several-stores screen is not checked.
            Return New Roteiro.Passo With {.Quando = Function(f) TypeOf f Is CpaAut001.FormCpa002 AndAlso Grade(f).Rows.Count > 0 AndAlso Grade(f).Focused AndAlso
                                               Roteiro.Controle(Of Control)(f, "F8Button").Enabled, .Faz = acao}
        End Function

        ''' <summary>
        ''' The delivery date is checked: an empty one is refused ("Data Inválida !"); the order left
        ''' without a supplier is not written ("Selecione Fábricante !"), and the screen is abandoned.
        ''' </summary>
        <Fact>
        Public Sub SemDataNemFornecedorNadaGrava()
            ' The flow backs out at each screen. The empty date is refused and F9 leaves
            ' FormEntrega, F9 on FormCpa005 leaves without a supplier, and the order screen is
            ' then abandoned.
            Abrir(Selecao(), Tela(Sub(f) Roteiro.Tecla(f, Keys.F12)),
                  Roteiro.Na(Of CpaAut001.FormEntrega)(Sub(f)
                                                          ' String.Empty is the case FormEntrega refuses with
                                                          ' "Data Inválida !".
                                                          Roteiro.Controle(Of Control)(f, "TEditData").Text = String.Empty
                                                          Roteiro.Controle(Of Button)(f, "F12Button").PerformClick()
                                                      End Sub),
                  Roteiro.Aviso("Data Inválida !"),
                  Roteiro.Na(Of CpaAut001.FormEntrega)(Sub(f) Roteiro.Controle(Of Button)(f, "F9Button").PerformClick()),
                  Roteiro.Na(Of FormCpa005)(Sub(f) Roteiro.Tecla(f, Keys.F9)),
                  Roteiro.Aviso("Selecione Fábricante !"),
                  Roteiro.Na(Of CpaAut001.FormCpa002)(Sub(f) Roteiro.Tecla(f, Keys.F9)),
                  Roteiro.Aviso("Confirma Abandono da Manutenção de Pedido ?", "Yes"))
            Using oProg As New Programa(oBanco, "231")
                ' Abrir removed every order of store 231 before the run, so zero rows means none
                ' was written.
                Assert.Equal(0, oProg.Executar("SELECT NRO_PEDIDO FROM TB_PEDIDO WHERE COD_LOJA = '231'").Rows.Count)
            End Using
        End Sub

    End Class

End Namespace
