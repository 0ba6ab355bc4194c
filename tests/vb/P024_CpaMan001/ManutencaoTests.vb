' Drives the order maintenance list and the screens it opens, then compares the store's orders
' before and after. Abrir rebuilds store 241, suppliers 2401 and 2402 and two products, inserts
' the orders described by "number|supplier|product:quantity" strings, optionally runs extra SQL,
' and shows the list under Roteiro.Durante with the test's steps. Lista, Sair and Pedido build
' those steps, and Pedidos reads the orders back in the same text shape so a test compares a
' single array. The static user, store flag, store code and store row are captured when each test
' instance is built and put back in Dispose. Correio runs a mail server process whose received
' messages the e-mail test reads.
Imports Almevik
Imports Microsoft.Reporting.WinForms
Imports Tests.P021Banco
Imports Tests.P074
Imports Xunit

Namespace P024

    ''' <summary>
    ''' The order maintenance as 060's formCompras opens it (New CpaMan001.FormCpa010, ShowDialog):
    ''' the store's orders listed, merged, deleted, edited in FormCpa011 and printed or e-mailed
    ''' through FormManure.
    ''' </summary>
    Public Class ManutencaoTests
        Implements IClassFixture(Of StandIn), IDisposable

        ''' <summary>
        ''' Every seed, query and Programa here works on this one store.
        ''' </summary>
        Private Const Loja As String = "241"
        Private ReadOnly oBanco As StandIn
        ' The user, store and store row the tests set, put back when each ends.
        Private ReadOnly sUser As String = ProPublicas.sUser
        Private ReadOnly bMultiloja As Boolean = ProPublicas.bMultiloja
        Private ReadOnly sCodLoja As String = ProPublicas.sCodLoja
        ''' <summary>
        ''' Abrir replaces drEmpresa with store 241's row, so the value saved here is what Dispose
        ''' restores.
        ''' </summary>
        Private ReadOnly drEmpresa As DataRow = Auxiliares.Publicas.drEmpresa

        ''' <summary>
        ''' xUnit builds a new instance for every test, so the field initializers capture the
        ''' statics just before each test and Dispose restores them just after it.
        ''' </summary>
        Public Sub New(ByVal oFixture As StandIn)
            oBanco = oFixture
        End Sub

        ''' <summary>
        ''' Restores what the field initializers captured, whatever the test changed.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            ProPublicas.sUser = sUser
            ProPublicas.bMultiloja = bMultiloja
            ProPublicas.sCodLoja = sCodLoja
            Auxiliares.Publicas.drEmpresa = drEmpresa
        End Sub

        ''' <summary>
        ''' Store 241 with supplier 2401 (and 2402) and two products; each order given as
        ''' "number|supplier|product:quantity,...", generated (G) on 15/03/2024 at the products' cost.
        ''' </summary>
        Private Sub Abrir(ByVal aPedidos As String(), ParamArray aPassos() As Roteiro.Passo)
            ' An empty string means no extra SQL; the other overload checks for exactly
            ' String.Empty.
            Abrir(aPedidos, String.Empty, aPassos)
        End Sub

        ''' <summary>The same, with sLoja run on the store's database once the orders stand.</summary>
        Private Sub Abrir(ByVal aPedidos As String(), ByVal sLoja As String, ParamArray aPassos() As Roteiro.Passo)
            ' The list here is always single store; the flag is reset here, and Dispose later
            ' restores whatever the flag held before the test.
            ProPublicas.bMultiloja = False
            ProPublicas.sUser = "00024"
            Using oProg As New Programa(oBanco, Loja)
                ' Order lines are deleted before orders, and configuration rows are cleared too,
                ' so a setting written by one test's extra SQL is gone for the next. Product
                ' 2400001 costs 5 and 2400002 costs 2,5, the prices the order lines take.
                oProg.Executar("DELETE FROM TB_PEDIDO_PRODUTO WHERE COD_LOJA = @LOJA DELETE FROM TB_PEDIDO WHERE COD_LOJA = @LOJA " &
                               "DELETE FROM TB_EMPRESAS WHERE COD_LOJA = @LOJA DELETE FROM TB_CONFIGURACAO WHERE COD_LOJA = @LOJA " &
                               "INSERT INTO TB_EMPRESAS (COD_LOJA, DSC_LOJA, DSC_FANTASIA, FLAG_EMPRESA, UF, DTA_FATURAMENTO) VALUES (@LOJA, 'CENTRO', 'LOJA CENTRO', 'M', 'SP', '20240320') " &
                               "DELETE FROM TB_FABRICANTE WHERE COD_FABRICANTE IN ('2401', '2402') " &
                               "INSERT INTO TB_FABRICANTE (COD_FABRICANTE, DSC_FANTASIA, DSC_RAZAO, STATUS_FABRICANTE, COD_TIPO_FABRICANTE, DSC_EMAIL) VALUES ('2401', 'FORNECEDOR MAN', 'FORNECEDOR MAN LTDA', 'A', 'F', 'vendas@fornecedor.test') " &
                               "INSERT INTO TB_FABRICANTE (COD_FABRICANTE, DSC_FANTASIA, DSC_RAZAO, STATUS_FABRICANTE, COD_TIPO_FABRICANTE) VALUES ('2402', 'OUTRO FORNECEDOR', 'OUTRO LTDA', 'A', 'F') " &
                               "DELETE FROM TB_PRODUTO_ESTOQUE WHERE COD_LOJA = @LOJA DELETE FROM TB_PRODUTO_BASICO WHERE COD_PRODUTO IN ('2400001', '2400002') " &
                               "INSERT INTO TB_PRODUTO_BASICO (COD_PRODUTO, DSC_PRODUTO, COD_UNIDADE, COD_FABRICANTE) VALUES ('2400001', 'PRODUTO UM', 'UN', '2401') " &
                               "INSERT INTO TB_PRODUTO_BASICO (COD_PRODUTO, DSC_PRODUTO, COD_UNIDADE, COD_FABRICANTE) VALUES ('2400002', 'PRODUTO DOIS', 'UN', '2401') " &
                               "INSERT INTO TB_PRODUTO_ESTOQUE (COD_LOJA, COD_PRODUTO, QTA_ESTOQUE, QTA_EMBALAGEM, QTA_PENDENTE, VALOR_COMPRA, VALOR_PMU, VALOR_VENDA, STATUS_PRODUTO) VALUES (@LOJA, '2400001', 4, 1, 0, 5, 5, 9, 'A') " &
                               "INSERT INTO TB_PRODUTO_ESTOQUE (COD_LOJA, COD_PRODUTO, QTA_ESTOQUE, QTA_EMBALAGEM, QTA_PENDENTE, VALOR_COMPRA, VALOR_PMU, VALOR_VENDA, STATUS_PRODUTO) VALUES (@LOJA, '2400002', 1, 1, 0, 2.5, 2.5, 4, 'A')",
                               "@LOJA", Loja)
                For Each sPedido As String In aPedidos
                    ' Fields are number, supplier and item list; a string without two "|" would
                    ' fail on the index below.
                    Dim aCampos As String() = sPedido.Split("|"c)
                    ' The header starts with status G and zero totals; each item below adds its
                    ' value to both totals.
                    oProg.Executar("INSERT INTO TB_PEDIDO (COD_LOJA, COD_RELACIONA, COD_USER, DTA_EMISSAO, DSC_CABECARIO, FLAG_TAB, STATUS_PEDIDO, FLAG_PEDIDO, FLAG_RELACIONA, NRO_PEDIDO, VLR_BRUTO, VLR_LIQUIDO) " &
                                   "VALUES (@LOJA, @FAB, '00024', '20240315', 'COMPRAS', 'G', 'G', 'G', 'F', @NRO, 0, 0)",
                                   "@LOJA", Loja, "@FAB", aCampos(1), "@NRO", aCampos(0))
                    ' Items are comma-separated "product:quantity" pairs.
                    For Each sItem As String In aCampos(2).Split(","c)
                        Dim aItem As String() = sItem.Split(":"c)
                        ' The INSERT…SELECT finds the header by store, number and supplier and
                        ' takes the description and purchase price from the product rows. Every
                        ' line gets NRO_LINDT 001. The UPDATE then adds quantity × price to both
                        ' totals; for "11|2401|2400001:3,2400002:2" that is 3 × 5 + 2 × 2,5 = 20.
                        oProg.Executar("INSERT INTO TB_PEDIDO_PRODUTO (COD_PRODUTO, DSC_PRODUTO, NRO_LINDT, IDE_PEDIDO, QTA_ATENDIDA, QTA_EMBALAGEM, QTA_PEDIDA, QTA_PENDENTE, STATUS_PEDIDO_PRODUTO, VLR_DESC1, VLR_DESC2, VLR_DESC3, VLR_VENDA, NRO_PEDIDO, COD_LOJA, NRO_CFOP) " &
                                       "SELECT @PROD, B.DSC_PRODUTO, '001', P.IDE_PEDIDO, 0, 1, @QTD, @QTD, 'G', 0, 0, 0, E.VALOR_COMPRA, @NRO, @LOJA, '1102' " &
                                       "FROM TB_PEDIDO P, TB_PRODUTO_BASICO B, TB_PRODUTO_ESTOQUE E WHERE P.COD_LOJA = @LOJA AND P.NRO_PEDIDO = @NRO AND P.COD_RELACIONA = @FAB " &
                                       "AND B.COD_PRODUTO = @PROD AND E.COD_PRODUTO = @PROD AND E.COD_LOJA = @LOJA " &
                                       "UPDATE TB_PEDIDO SET VLR_BRUTO = VLR_BRUTO + @QTD * (SELECT VALOR_COMPRA FROM TB_PRODUTO_ESTOQUE WHERE COD_LOJA = @LOJA AND COD_PRODUTO = @PROD), " &
                                       "VLR_LIQUIDO = VLR_LIQUIDO + @QTD * (SELECT VALOR_COMPRA FROM TB_PRODUTO_ESTOQUE WHERE COD_LOJA = @LOJA AND COD_PRODUTO = @PROD) " &
                                       "WHERE COD_LOJA = @LOJA AND NRO_PEDIDO = @NRO AND COD_RELACIONA = @FAB",
                                       "@LOJA", Loja, "@FAB", aCampos(1), "@NRO", aCampos(0), "@PROD", aItem(0), "@QTD", CDec(aItem(1)))
                    Next
                Next
                ' Runs after the orders exist, so the extra SQL can change their status or attach
                ' an invoice to them.
                If sLoja <> String.Empty Then oProg.Executar(sLoja, "@LOJA", Loja)
                ' The store's row, as the program's start reads it.
                Auxiliares.Publicas.drEmpresa = oProg.Executar("SELECT * FROM TB_EMPRESAS WHERE COD_LOJA = @LOJA", "@LOJA", Loja).Rows(0)
                ' ShowDialog blocks until the list closes, so Abrir returns only after every step,
                ' normally ending with Sair.
                Roteiro.Durante(Function() New CpaMan001.FormCpa010().ShowDialog(), aPassos)
            End Using
        End Sub

        ''' <summary>The store's orders now: "number|supplier|status|product:quantity,..." by number.</summary>
        Private Function Pedidos() As String()
            Using oProg As New Programa(oBanco, Loja)
                Dim dt As DataTable = oProg.Executar("SELECT P.NRO_PEDIDO, P.COD_RELACIONA, P.STATUS_PEDIDO, I.COD_PRODUTO, I.QTA_PEDIDA FROM TB_PEDIDO P " &
                                                     "LEFT OUTER JOIN TB_PEDIDO_PRODUTO I ON I.IDE_PEDIDO = P.IDE_PEDIDO WHERE P.COD_LOJA = @LOJA ORDER BY P.NRO_PEDIDO, I.COD_PRODUTO", "@LOJA", Loja)
                ' The LEFT OUTER JOIN keeps orders without lines, and the Where drops the null
                ' product that join gives them. An order with no lines becomes
                ' "number|supplier|status|". GroupBy keeps the SQL's order by number, and CDbl
                ' turns 7.000 into "7".
                Return dt.Rows.Cast(Of DataRow).GroupBy(Function(r) String.Join("|", CStr(r("NRO_PEDIDO")).Trim, r("COD_RELACIONA"), r("STATUS_PEDIDO"))).
                    Select(Function(g) g.Key & "|" & String.Join(",", g.Where(Function(r) Not IsDBNull(r("COD_PRODUTO"))).Select(Function(r) r("COD_PRODUTO") & ":" & CDbl(r("QTA_PEDIDA"))))).ToArray
            End Using
        End Function

        Private Shared Function Grade(ByVal oForm As Form) As DataGridView
            ' The list screen's grid, found by name on whichever form the step holds.
            Return Roteiro.Controle(Of DataGridView)(oForm, "NotaDataGridView")
        End Function

        ''' <summary>A step on the list: the row of that order made current, then the key pressed on the grid.</summary>
        Private Shared Function Lista(ByVal sPedido As String, ByVal eTecla As Keys) As Roteiro.Passo
            ' The list is filled while the screen loads: the step waits for its rows.
            Return New Roteiro.Passo With {
                .Quando = Function(f) TypeOf f Is CpaMan001.FormCpa010 AndAlso Grade(f).Rows.Count > 0,
                .Faz = Sub(f)
                    ' With sPedido Nothing the current row is left as it is, so the key acts on
                    ' whatever the grid has current.
                    Dim oGrade As DataGridView = Grade(f)
                    If sPedido IsNot Nothing Then
                        ' Rows are matched on the trimmed order number. First throws when the
                        ' order is not listed, which fails the test at this step.
                        oGrade.CurrentCell = oGrade.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells("pedido").Value).Trim = sPedido).Cells(0)
                    End If
                    ' The key goes to the grid itself rather than the form.
                    Roteiro.Tecla(oGrade, eTecla)
                End Sub}
        End Function

        Private Shared Function Sair() As Roteiro.Passo
            ' Escape on the list closes it, which lets ShowDialog in Abrir return.
            Return Lista(Nothing, Keys.Escape)
        End Function

        ''' <summary>
        ''' Two generated orders of one supplier merge into one new order that holds both orders'
        ''' products.
        ''' </summary>
        <Fact>
        Public Sub PedidosDoFornecedorUnificadosNumNovo()
            ' F6 and then F2 on the list lead to the merge confirmation.
            Abrir({"11|2401|2400001:3,2400002:2", "12|2401|2400001:4"},
                  Lista(Nothing, Keys.F6),
                  Lista(Nothing, Keys.F2),
                  Roteiro.Aviso("Confirma Unificação dos Pedidos Selecionados ?", "Yes"),
                  Roteiro.Aviso("Pedido Número: 13 Gerado."),
                  Sair())
            ' Orders 11 and 12 are gone, and new order 13 holds 3 + 4 = 7 of 2400001 and the 2 of
            ' 2400002.
            Assert.Equal({"13|2401|G|2400001:7,2400002:2"}, Pedidos())
        End Sub

        ''' <summary>
        ''' An order with no invoice is removed entirely, lines included, rather than marked.
        ''' </summary>
        <Fact>
        Public Sub PedidoSemNotaExcluido()
            ' F8 acts on the current row, made order 21 by Lista.
            Abrir({"21|2401|2400001:3", "22|2401|2400002:1"},
                  Lista("21", Keys.F8),
                  Roteiro.Aviso("Confirma Exclusão do Pedido 21", "Yes"),
                  Sair())
            ' Only order 22 is left, unchanged.
            Assert.Equal({"22|2401|G|2400002:1"}, Pedidos())
        End Sub

        ''' <summary>F3's search (FormPsqNota) by supplier lists only that supplier's orders.</summary>
        <Fact>
        Public Sub PesquisaPorFornecedorListaSoOsSeusPedidos()
            Dim aLista As String() = Nothing
            ' The two orders belong to different suppliers, so the search result shows whether the
            ' filter works.
            Abrir({"31|2401|2400001:3", "32|2402|2400002:1"},
                  Lista(Nothing, Keys.F3),
                  Roteiro.Na(Of CpaMan001.FormPsqNota)(Sub(f)
                                                           Dim oFornecedor As Control = Roteiro.Controle(Of Control)(f, "FornecedorTextBox")
                                                           oFornecedor.Text = "OUTRO FORNECEDOR"
                                                           ' Enter in the supplier box accepts the name before
                                                           ' F12 runs the search.
                                                           Roteiro.Tecla(oFornecedor, Keys.Enter)
                                                           Roteiro.Tecla(f, Keys.F12)
                                                       End Sub),
                  Roteiro.Na(Of CpaMan001.FormCpa010)(Sub(f) aLista = Grade(f).Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells("pedido").Value).Trim & "|" & CStr(r.Cells("fornecedor").Value)).ToArray),
                  Sair())
            ' Only 2402's order is listed, shown by supplier name.
            Assert.Equal({"32|OUTRO FORNECEDOR"}, aLista)
        End Sub

        ''' <summary>
        ''' Only generated orders of one supplier merge: orders of two suppliers are refused, and so is
        ''' a single marked order; nothing changes.
        ''' </summary>
        <Fact>
        Public Sub UnificacaoRecusadaComOutroFornecedorOuUmSoPedido()
            ' The first attempt marks orders of both suppliers. The second, after F6 again and F5
            ' on order 61, leaves a single order, which gets a different refusal.
            Abrir({"61|2401|2400001:3", "62|2402|2400002:1"},
                  Lista(Nothing, Keys.F6),
                  Lista(Nothing, Keys.F2),
                  Roteiro.Aviso("Confirma Unificação dos Pedidos Selecionados ?", "Yes"),
                  Roteiro.Aviso("Somente de um Unico Fornecedor"),
                  Lista(Nothing, Keys.F6),
                  Lista("61", Keys.F5),
                  Lista(Nothing, Keys.F2),
                  Roteiro.Aviso("Confirma Unificação dos Pedidos Selecionados ?", "Yes"),
                  Roteiro.Aviso("Mais Que Um Pedido Gerado"),
                  Sair())
            ' Both refusals left the orders exactly as seeded.
            Assert.Equal({"61|2401|G|2400001:3", "62|2402|G|2400002:1"}, Pedidos())
        End Sub

        ''' <summary>
        ''' F3's search lists deleted (E) orders after the generated ones; a deleted order shows no
        ''' status of its own, so it is neither marked nor merged: one generated order is refused.
        ''' </summary>
        <Fact>
        Public Sub PedidoExcluidoNaoEntraNaUnificacao()
            ' Order 82 is marked deleted before the list opens, and the search by 2401's name
            ' lists both orders.
            Abrir({"81|2401|2400001:3", "82|2401|2400002:1"},
                  "UPDATE TB_PEDIDO SET STATUS_PEDIDO = 'E' WHERE COD_LOJA = @LOJA AND NRO_PEDIDO = '82'",
                  Lista(Nothing, Keys.F3),
                  Roteiro.Na(Of CpaMan001.FormPsqNota)(Sub(f)
                                                           Dim oFornecedor As Control = Roteiro.Controle(Of Control)(f, "FornecedorTextBox")
                                                           oFornecedor.Text = "FORNECEDOR MAN"
                                                           Roteiro.Tecla(oFornecedor, Keys.Enter)
                                                           Roteiro.Tecla(f, Keys.F12)
                                                       End Sub),
                  Lista(Nothing, Keys.F6),
                  Lista(Nothing, Keys.F2),
                  Roteiro.Aviso("Confirma Unificação dos Pedidos Selecionados ?", "Yes"),
                  Roteiro.Aviso("Mais Que Um Pedido Gerado"),
                  Sair())
            ' Order 82 keeps status E and its line, and order 81 is untouched.
            Assert.Equal({"81|2401|G|2400001:3", "82|2401|E|2400002:1"}, Pedidos())
        End Sub

        ''' <summary>
        ''' A user who is not an administrator deletes, on the order screen (F6), an order that has
        ''' an invoice: the invoice stays and the order is marked deleted (E).
        ''' </summary>
        <Fact>
        Public Sub PedidoComNotaExcluidoSoNoStatus()
            Dim aPedidos As String()
            Try
                ' Order 101 is set to F and gets invoice 5501 with one movement row, so its
                ' deletion keeps the invoice. Order 102 stays G as a control.
                Abrir({"101|2401|2400001:3", "102|2401|2400002:1"},
                      "UPDATE TB_PEDIDO SET STATUS_PEDIDO = 'F' WHERE COD_LOJA = @LOJA AND NRO_PEDIDO = '101' " &
                      "DELETE FROM TB_NOTA WHERE COD_LOJA = @LOJA DELETE FROM TB_ITENS_MOVIMENTACAO WHERE COD_LOJA = @LOJA " &
                      "INSERT INTO TB_ITENS_MOVIMENTACAO (COD_LOJA, COD_PRODUTO, NRO_MOVIMENTACAO, FLG_MOVIMENTACAO, DTA_MOVIMENTACAO, IDE_SEQFIS, QTD_PEDIDO, VLR_ITEM) " &
                      "VALUES (@LOJA, '2400001', '5501', 'R', '20240316 10:00:00', 1, 3, 5) " &
                      "INSERT INTO TB_NOTA (COD_LOJA, IDE_PEDIDO, FLAG_RELACIONA, COD_RELACIONA, NRO_NOTA, NRO_CNPJ, DTA_HRA_NOTA, VLR_NOTA) " &
                      "SELECT COD_LOJA, IDE_PEDIDO, 'F', COD_RELACIONA, '5501', '', '20240316 10:00:00', 15 FROM TB_PEDIDO WHERE COD_LOJA = @LOJA AND NRO_PEDIDO = '101'",
                      Lista("101", Keys.Enter),
                      Pedido(Sub(f) Roteiro.Controle(Of Button)(f, "F6Button").PerformClick()),
                      Roteiro.Aviso("Confirma Exclusão do Pedido 101", "Yes"),
                      Sair())
                ' Read inside the Try, while the invoice rows still exist; the Finally then
                ' removes them.
                aPedidos = Pedidos()
            Finally
                ' Abrir never clears TB_NOTA or TB_ITENS_MOVIMENTACAO, so the invoice rows are
                ' removed here, even after a failure.
                Using oProg As New Programa(oBanco, Loja)
                    oProg.Executar("DELETE FROM TB_NOTA WHERE COD_LOJA = @LOJA DELETE FROM TB_ITENS_MOVIMENTACAO WHERE COD_LOJA = @LOJA", "@LOJA", Loja)
                End Using
            End Try
            ' 101 is only marked E and keeps its line; 102 is unchanged.
            Assert.Equal({"101|2401|E|2400001:3", "102|2401|G|2400002:1"}, aPedidos)
        End Sub

        ''' <summary>A step on the open order (FormCpa011) once its products are listed.</summary>
        Private Shared Function Pedido(ByVal acao As Action(Of Form)) As Roteiro.Passo
            ' Waits until FormCpa011 has listed the order's products, so the action never sees an
            ' empty grid.
            Return New Roteiro.Passo With {
                .Quando = Function(f) TypeOf f Is CpaMan001.FormCpa011 AndAlso Roteiro.Controle(Of DataGridView)(f, "ProdutosDataGridView").Rows.Count > 0,
                .Faz = acao}
        End Function

        ''' <summary>
        ''' Editing a quantity on the open order and saving keeps the order's number.
        ''' </summary>
        <Fact>
        Public Sub PedidoEditadoGuardaAQuantidadeNova()
            Abrir({"41|2401|2400001:3,2400002:2"},
                  Lista("41", Keys.Enter),
                  Pedido(Sub(f)
                             ' F8 on FormCpa011 comes before editing the grid.
                             Roteiro.Tecla(f, Keys.F8)
                             Dim oGrade As DataGridView = Roteiro.Controle(Of DataGridView)(f, "ProdutosDataGridView")
                             Dim oLinha As DataGridViewRow = oGrade.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells("CODIGO").Value).Trim = "2400001")
                             oGrade.CurrentCell = oLinha.Cells("Compra")
                             ' The cell is made current before its value is set. Moving the
                             ' current cell to Unitario afterwards ends the edit, so the 5 is in
                             ' the row when F12 runs.
                             oLinha.Cells("Compra").Value = "5"
                             oGrade.CurrentCell = oLinha.Cells("Unitario")
                             Roteiro.Tecla(f, Keys.F12)
                         End Sub),
                  Roteiro.Na(Of FormCpa005)(Sub(f)
                                                Dim oFab As Control = Roteiro.Controle(Of Control)(f, "FabricanteTextBox")
                                                ' The supplier code is typed and Enter accepts it in
                                                ' FormCpa005, which leads to the notice that the
                                                ' number stays 41.
                                                oFab.Text = "2401"
                                                Roteiro.Tecla(oFab, Keys.Enter)
                                            End Sub),
                  Roteiro.Aviso("O Número do Novo Pedido é 41"),
                  Sair())
            ' 2400001 went from 3 to 5; 2400002 kept its 2.
            Assert.Equal({"41|2401|G|2400001:5,2400002:2"}, Pedidos())
        End Sub

        ''' <summary>
        ''' On the Nota tab of a finished order (F8 opens its items), the taxation box opened and left
        ''' with no choice keeps the item's taxation; substitution chosen there for an item that has it
        ''' already keeps the item's values, and chosen for a taxed item, it clears the ICMS and takes
        ''' the unit cost.
        ''' </summary>
        <Fact>
        Public Sub TributacaoDaNotaRecalculadaSoQuandoMuda()
            Dim aLinhas As Decimal() = Nothing
            Dim sTributado As String = Nothing
            Try
                ' Order 71 is set to F with invoice 7101. Item 2400001 is substitution (F) with
                ' 1,35 substitution, and item 2400002 is taxed (T) at 18% with 0,90 ICMS. User
                ' 00024 is recreated as non-master with one access row, so this flow runs as an
                ' ordinary user.
                Abrir({"71|2401|2400001:3,2400002:2"},
                      Auxiliares.Script.Alimenta_Tributacao() & "UPDATE TB_PEDIDO SET STATUS_PEDIDO = 'F' WHERE COD_LOJA = @LOJA AND NRO_PEDIDO = '71' " &
                      "DELETE FROM TB_NOTA WHERE COD_LOJA = @LOJA DELETE FROM TB_ITENS_MOVIMENTACAO WHERE COD_LOJA = @LOJA " &
                      "INSERT INTO TB_ITENS_MOVIMENTACAO (COD_LOJA, COD_PRODUTO, NRO_MOVIMENTACAO, FLG_MOVIMENTACAO, DTA_MOVIMENTACAO, IDE_SEQFIS, QTD_PEDIDO, VLR_ITEM, VLR_LIQUIDO, COD_TRIBUTACAO, PER_TRIBUTACAO, VLR_ICMS, VLR_SUBSTITUICAO) " &
                      "VALUES (@LOJA, '2400001', '7101', 'R', '20240316 10:00:00', 1, 3, 5, 15, 'F', 0, 0, 1.35), (@LOJA, '2400002', '7101', 'R', '20240316 10:00:00', 2, 2, 2.5, 5, 'T', 18, 0.9, 0) " &
                      "INSERT INTO TB_NOTA (COD_LOJA, IDE_PEDIDO, FLAG_RELACIONA, COD_RELACIONA, NRO_NOTA, NRO_CNPJ, DTA_HRA_NOTA, DTA_EMISSAO, VLR_NOTA) " &
                      "SELECT COD_LOJA, IDE_PEDIDO, 'F', COD_RELACIONA, '7101', '', '20240316 10:00:00', '20240315', 20 FROM TB_PEDIDO WHERE COD_LOJA = @LOJA AND NRO_PEDIDO = '71' " &
                      "DELETE FROM TB_ACESSOS WHERE COD_USUARIO_SISTEMA = '00024' DELETE FROM TB_USUARIO_SISTEMA WHERE COD_USUARIO_SISTEMA = '00024' " &
                      "INSERT INTO TB_USUARIO_SISTEMA (COD_USUARIO_SISTEMA, DSC_USUARIO_SISTEMA, ST_REG, MASTER) VALUES ('00024', 'COMPRADOR', 'A', 'N') " &
                      "INSERT INTO TB_ACESSOS (COD_USUARIO_SISTEMA, ID_MODULO, COD_LOJA, DTA_ULT_ALTERACAO) VALUES ('00024', 463, @LOJA, GETDATE())",
                      Lista("71", Keys.Enter),
                      New Roteiro.Passo With {
                      .Quando = Function(f) TypeOf f Is CpaMan001.FormCpa011 AndAlso Roteiro.Controle(Of DataGridView)(f, "ProdutoNotaDataGridView").Rows.Count > 0,
                      .Faz = Sub(f)
                                 ' Index 1 is the Nota tab, and F8 opens its items for editing.
                                 Roteiro.Controle(Of TabControl)(f, "CpaTabControl").SelectedIndex = 1
                                 Roteiro.Tecla(f, Keys.F8)
                                 Dim oGrade As DataGridView = Roteiro.Controle(Of DataGridView)(f, "ProdutoNotaDataGridView")
                                 ' The box opened and left with no choice keeps the taxation.
                                 oGrade.CurrentCell = oGrade.Rows(1).Cells("TRIBUTADO")
                                 ' Begins an edit on row 1's taxation and moves the current cell
                                 ' away without choosing, which is the case sTributado records.
                                 oGrade.BeginEdit(True)
                                 oGrade.CurrentCell = oGrade.Rows(1).Cells("CFOP")
                                 sTributado = CStr(oGrade.Rows(1).Cells("TRIBUTADO").Value)
                                 ' For each row the combo's item is set to substitution, and
                                 ' moving to CFOP ends that edit.
                                 For Each oLinha As DataGridViewRow In oGrade.Rows
                                     oGrade.CurrentCell = oLinha.Cells("TRIBUTADO")
                                     oGrade.BeginEdit(True)
                                     ' The combo is the grid's editing control only while
                                     ' BeginEdit is active on the TRIBUTADO cell.
                                     CType(oGrade.EditingControl, ComboBox).SelectedItem = "SUBSTITUIÇÃO - FONTE"
                                     oGrade.CurrentCell = oLinha.Cells("CFOP")
                                 Next
                                 ' Collects ICMS and substitution row by row, so the array reads
                                 ' row 0 ICMS, row 0 substitution, row 1 ICMS, row 1 substitution.
                                 aLinhas = oGrade.Rows.Cast(Of DataGridViewRow).SelectMany(Function(r) {CDec(r.Cells("ICMS").Value), CDec(r.Cells("SUBSTITUICAO").Value)}).ToArray
                                 Roteiro.Tecla(f, Keys.F8)
                                 ' F9 cancels, and the next step answers the "Cancela Operação?"
                                 ' box Yes, so none of this edit is saved.
                                 Roteiro.Tecla(f, Keys.F9)
                             End Sub},
                      Roteiro.Aviso("Cancela Operação?", "Yes"),
                      Sair())
            Finally
                ' Removes the invoice rows this test added, whatever the outcome.
                Using oProg As New Programa(oBanco, Loja)
                    oProg.Executar("DELETE FROM TB_NOTA WHERE COD_LOJA = @LOJA DELETE FROM TB_ITENS_MOVIMENTACAO WHERE COD_LOJA = @LOJA", "@LOJA", Loja)
                End Using
            End Try
            ' Row 0 was already substitution and keeps 0 ICMS and 1,35. Row 1 loses its 0,90 ICMS
            ' and takes its 2,50 unit cost as substitution.
            Assert.Equal({0D, 1.35D, 0D, 2.5D}, aLinhas)
            ' Leaving the box without a choice left row 1 as TRIBUTADO.
            Assert.Equal("TRIBUTADO", sTributado)
        End Sub

        ''' <summary>
        ''' On the Nota tab of a finished order, one more unit received of a taxed item recomputes its ICMS
        ''' (18% of 3 × 2.50) and its IPI from the product's IPI rate (10%), and that IPI stays on the line.
        ''' </summary>
        <Fact>
        Public Sub RecebidoDeItemTributadoRecalculaOIpiPelaAliquota()
            Dim sIpi As String = Nothing
            Try
                ' Product 2400002 gets an IPI rate of 10 at the store. The invoice line holds 2 at
                ' 2,50 with ICMS 0,90 (18% of 5) and IPI 0,50 (10% of 5).
                Abrir({"72|2401|2400002:2"},
                      Auxiliares.Script.Alimenta_Tributacao() & "UPDATE TB_PEDIDO SET STATUS_PEDIDO = 'F' WHERE COD_LOJA = @LOJA AND NRO_PEDIDO = '72' " &
                      "UPDATE TB_PRODUTO_ESTOQUE SET VALOR_IPI = 10, FLAG_CONTROLE = 'N' WHERE COD_LOJA = @LOJA AND COD_PRODUTO = '2400002' " &
                      "DELETE FROM TB_NOTA WHERE COD_LOJA = @LOJA DELETE FROM TB_ITENS_MOVIMENTACAO WHERE COD_LOJA = @LOJA " &
                      "INSERT INTO TB_ITENS_MOVIMENTACAO (COD_LOJA, COD_PRODUTO, NRO_MOVIMENTACAO, FLG_MOVIMENTACAO, DTA_MOVIMENTACAO, IDE_SEQFIS, QTD_PEDIDO, VLR_ITEM, VLR_LIQUIDO, COD_TRIBUTACAO, PER_TRIBUTACAO, VLR_ICMS, VLR_IPI, VLR_SUBSTITUICAO) " &
                      "VALUES (@LOJA, '2400002', '7201', 'R', '20240316 10:00:00', 1, 2, 2.5, 5, 'T', 18, 0.9, 0.5, 0) " &
                      "INSERT INTO TB_NOTA (COD_LOJA, IDE_PEDIDO, FLAG_RELACIONA, COD_RELACIONA, NRO_NOTA, NRO_CNPJ, DTA_HRA_NOTA, DTA_EMISSAO, VLR_NOTA) " &
                      "SELECT COD_LOJA, IDE_PEDIDO, 'F', COD_RELACIONA, '7201', '', '20240316 10:00:00', '20240315', 5 FROM TB_PEDIDO WHERE COD_LOJA = @LOJA AND NRO_PEDIDO = '72' " &
                      "DELETE FROM TB_ACESSOS WHERE COD_USUARIO_SISTEMA = '00024' DELETE FROM TB_USUARIO_SISTEMA WHERE COD_USUARIO_SISTEMA = '00024' " &
                      "INSERT INTO TB_USUARIO_SISTEMA (COD_USUARIO_SISTEMA, DSC_USUARIO_SISTEMA, ST_REG, MASTER) VALUES ('00024', 'COMPRADOR', 'A', 'N') " &
                      "INSERT INTO TB_ACESSOS (COD_USUARIO_SISTEMA, ID_MODULO, COD_LOJA, DTA_ULT_ALTERACAO) VALUES ('00024', 463, @LOJA, GETDATE())",
                      Lista("72", Keys.Enter),
                      New Roteiro.Passo With {
                      .Quando = Function(f) TypeOf f Is CpaMan001.FormCpa011 AndAlso Roteiro.Controle(Of DataGridView)(f, "ProdutoNotaDataGridView").Rows.Count > 0,
                      .Faz = Sub(f)
                                 Roteiro.Controle(Of TabControl)(f, "CpaTabControl").SelectedIndex = 1
                                 Dim oCampo As TextBox = Roteiro.Controle(Of TextBox)(f, "DscProdutoTextBox")
                                 oCampo.Text = "2400002"
                                 ' Entering the product code, which is already on the invoice,
                                 ' raises "Produto já Informado."; answering No keeps the existing
                                 ' line, and the received unit is added to it.
                                 Roteiro.Tecla(oCampo, Keys.Enter)
                                 oCampo = Roteiro.Controle(Of TextBox)(f, "RecebidoTextBox")
                                 oCampo.Text = "1"
                                 ' One more unit received makes 2 + 1 = 3 on the line.
                                 Roteiro.Tecla(oCampo, Keys.Enter)
                                 Dim oLinha As DataGridViewRow = Roteiro.Controle(Of DataGridView)(f, "ProdutoNotaDataGridView").Rows(0)
                                 ' Values after the change: 3 × 2,50 = 7,50, ICMS 18% = 1,35, IPI
                                 ' 10% = 0,75. The cell values are turned to text in the running
                                 ' culture, which gives the comma-decimal strings expected.
                                 sIpi = CDec(oLinha.Cells("RECEBIDO").Value).ToString("0.00") & "|" & oLinha.Cells("ICMS").Value & "|" & oLinha.Cells("IPI").Value
                                 ' F9 and the Yes to "Cancela Operação?" leave the invoice as
                                 ' seeded.
                                 Roteiro.Tecla(f, Keys.F9)
                             End Sub},
                      Roteiro.Aviso("Produto já Informado.", "No"),
                      Roteiro.Aviso("Cancela Operação?", "Yes"),
                      Sair())
            Finally
                Using oProg As New Programa(oBanco, Loja)
                    oProg.Executar("DELETE FROM TB_NOTA WHERE COD_LOJA = @LOJA DELETE FROM TB_ITENS_MOVIMENTACAO WHERE COD_LOJA = @LOJA", "@LOJA", Loja)
                End Using
            End Try
            ' Checks the received quantity and that the recomputed ICMS and the IPI taken from the
            ' product rate both stay on the line.
            Assert.Equal("3,00|1,350|0,750", sIpi)
        End Sub

        ''' <summary>
        ''' The order's text file (FormManure's ARQUIVO TEXTO) previewed in ReportPedido.rdlc, as the
        ''' store's setting asks, then e-mailed to the supplier through the mail server the store names
        ''' (stubs/Smtp, which keeps what it receives), the message typed as plain text.
        ''' </summary>
        <Fact>
        Public Sub PedidoImpressoEEnviadoPorEmail()
            Dim sRelatorio As String = Nothing
            ' The mail server is started first so its port can go into the store's SMTP settings
            ' in the extra SQL. Using stops it even when an assertion fails.
            Using oCorreio As New Correio
                ' The configuration row turns on the report preview for user 00024. The store row
                ' points its mail server at loopback on Correio's port, with a sender address and
                ' a stored password.
                Abrir({"51|2401|2400001:3,2400002:2"},
                      "INSERT INTO TB_CONFIGURACAO (COD_LOJA, DSC_SECAO, DSC_CHAVE, FLG_TIPO, COD_USUARIO_SISTEMA, DSC_VALOR, COD_TERMINAL) VALUES (@LOJA, 'COMPRA', 'RELATORIO ARQUIVO TEXTO', 1, '00024', 'S', '') " &
                      "UPDATE TB_EMPRESAS SET SMTP_EMAIL = '127.0.0.1', NRO_PORTA = " & oCorreio.Porta & ", DSC_EMAIL = 'compras@loja.test', PWD_EMAIL = CONVERT(VARBINARY(50), 'segredo') WHERE COD_LOJA = @LOJA",
                      Lista("51", Keys.Enter),
                      Pedido(Sub(f) Roteiro.Tecla(f, Keys.F7)),
                      Roteiro.Na(Of CpaMan001.FormManure)(Sub(f)
                                                              Dim oGrade As DataGridView = Roteiro.Controle(Of DataGridView)(f, "RelDataGridView")
                                                              ' The report row is chosen by FormManure's own
                                                              ' ARQUIVO_TEXTO value used as a row index, so the
                                                              ' test follows that enum rather than a fixed
                                                              ' position.
                                                              oGrade.CurrentCell = oGrade.Rows(CpaMan001.FormManure.Relatorios.ARQUIVO_TEXTO).Cells(0)
                                                              Roteiro.Tecla(f, Keys.F12)
                                                          End Sub),
                      Roteiro.Na(Of CpaMan001.FormReport)(Sub(f)
                                                              ' The viewer's first child control supplies the
                                                              ' preview text, and closing the form lets the
                                                              ' program go on to ask about e-mail.
                                                              sRelatorio = Roteiro.Controle(Of ReportViewer)(f, "RelatorioReportViewer").Controls(0).Text
                                                              f.Close()
                                                          End Sub),
                      Roteiro.Aviso("Confirma Envio Por Email ?", "Yes"),
                      Roteiro.Na(Of FormEmail)(Sub(f)
                                                   Roteiro.Controle(Of Control)(f, "AssuntoTextBox").Text = "Pedido 51"
                                                   Roteiro.Controle(Of Control)(f, "MsgTextBox").Text = "Segue o pedido."
                                                   ' Subject and message are typed, and F12 sends them
                                                   ' to the server Correio started.
                                                   Roteiro.Controle(Of Button)(f, "F12Button").PerformClick()
                                               End Sub),
                      Roteiro.Aviso("Enviado Com Sucesso !"),
                      Pedido(Sub(f) Roteiro.Tecla(f, Keys.F9)),
                      Roteiro.Aviso("Deseja Sair da Manutenção do Pedido?", "Yes"),
                      Sair())
                ' The preview holds the product's description, so the report was filled from order
                ' 51.
                Assert.Contains("PRODUTO UM", sRelatorio)
                Dim aRecebidos As String() = oCorreio.Recebidos()
                ' Exactly one message reached the server.
                Assert.Equal(1, aRecebidos.Length)
                ' The envelope names both the supplier's and the store's addresses.
                Assert.Contains("X-Envelope-To: vendas@fornecedor.test, compras@loja.test", aRecebidos(0))
                Assert.Contains("Subject: Pedido 51", aRecebidos(0))
                ' The attachment is named from the order number, 51.
                Assert.Contains("filename=P51.TXT", aRecebidos(0))
                ' Case-insensitive: a text/plain part with any charset, then any further headers,
                ' then a blank line, then the typed message as its body.
                Assert.Matches("(?i)content-type: text/plain; charset=[^\r\n]*\r\n([^\r\n]+\r\n)*\r\nSegue o pedido\.\r\n", aRecebidos(0))
            End Using
        End Sub

    End Class

    ''' <summary>Starts the mail server stand-in (stubs/Smtp) on a free loopback port, keeping its messages in a folder of its own.</summary>
    Friend NotInheritable Class Correio
        Implements IDisposable

        ''' <summary>
        ''' The loopback port the mail server listens on; the test puts it into the store's
        ''' settings.
        ''' </summary>
        Public ReadOnly Porta As Integer
        ''' <summary>
        ''' A GUID folder name, so each Correio writes its messages to a folder no other run shares.
        ''' </summary>
        Private ReadOnly sPasta As String = IO.Path.Combine(IO.Path.GetTempPath(), "correio_" & Guid.NewGuid.ToString("N"))
        Private ReadOnly oProcesso As Process

        Public Sub New()
            Porta = StandIn.PortaLivre()
            ' The server gets the port and the quoted folder as its arguments.
            oProcesso = StandIn.Iniciar("Smtp", Porta & " """ & sPasta & """")
        End Sub

        ''' <summary>The messages received, in order.</summary>
        Public Function Recebidos() As String()
            ' Files are sorted by their numeric names, so 10 comes after 9. A name that is not a
            ' number would make CInt throw.
            Return IO.Directory.GetFiles(sPasta, "*.eml").OrderBy(Function(s) CInt(IO.Path.GetFileNameWithoutExtension(s))).Select(Function(s) IO.File.ReadAllText(s)).ToArray
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            Try
                ' Kill throws InvalidOperationException when the process has already exited; that
                ' case is ignored.
                oProcesso.Kill()
                ' Waits up to 5 seconds, so the process lets go of the folder before it is
                ' deleted.
                oProcesso.WaitForExit(5000)
            Catch ex As InvalidOperationException
            End Try
            Try
                ' A folder still in use or never created (DirectoryNotFoundException is an
                ' IOException) does not fail the test.
                IO.Directory.Delete(sPasta, True)
            Catch ex As IO.IOException
            End Try
        End Sub

    End Class

End Namespace
