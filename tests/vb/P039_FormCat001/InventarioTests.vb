' Exercises stock-taking through FormCat001, opened as the Estoque menu opens it, with or without
' the inventory right. It checks the database rows, files and report texts that the screens leave
' behind. The constructor switches the thread culture to pt-BR and reseeds store 0001 with two
' products; Dispose restores the culture and disposes the P042.Loja. Each test builds an ordered
' array of steps, each a function that acts on the form on top and returns True once it has
' handled it, and AbrirCom runs the dialog with them. Step builders (Escolhe, Selecao, Lista,
' Pagina, Contagem) chain the same screens, and Catalogo writes catalogue 1 directly for tests
' that start after generation.
Imports System.Globalization
Imports System.Threading
Imports System.Windows.Forms
Imports FormCat001
Imports Xunit

Namespace P039

    ''' <summary>
    ''' Stock-taking as the Estoque menu opens it (060 FormEstoque, Inventário): FormCat001 with the
    ''' inventory right, its choice of Catálogo, Imprimir or Inventário, and the screens behind them.
    ''' </summary>
    Public Class InventarioTests
        Implements IClassFixture(Of P021Banco.StandIn), IDisposable

        ''' <summary>
        ''' Produto sorts before Outro, which fixes the row order in queries that use ORDER BY
        ''' COD_PRODUTO.
        ''' </summary>
        Private Const Produto As String = "7891000039011"
        Private Const Outro As String = "7891000039028"
        Private ReadOnly oLoja As P042.Loja
        ''' <summary>
        ''' Captured before the constructor changes the culture, so Dispose can restore the runner's
        ''' own culture.
        ''' </summary>
        Private ReadOnly oCultura As CultureInfo = Thread.CurrentThread.CurrentCulture

        Public Sub New(ByVal oFixture As P021Banco.StandIn)
            oLoja = New P042.Loja(oFixture)
            ' pt-BR makes the screens format money with a decimal comma, which the "32,00" and
            ' "35,00" asserts depend on.
            Thread.CurrentThread.CurrentCulture = New CultureInfo("pt-BR")
            ' Rows that point at a header or product are deleted before it: inventory items, then
            ' inventory, then movement items, movements, stock and product. Both products are then
            ' reinserted, Produto with stock 10, minimum 2, purchase 2 and sale 4, and Outro with
            ' stock 5, minimum 1, purchase 3 and sale 6. Every total asserted below comes from
            ' these figures.
            oLoja.Executa("DELETE FROM TB_INVENTARIO_PRODUTO WHERE COD_LOJA = '0001' " &
                          "DELETE FROM TB_INVENTARIO WHERE COD_LOJA = '0001' " &
                          "DELETE FROM TB_ITENS_MOVIMENTACAO WHERE COD_LOJA = '0001' " &
                          "DELETE FROM TB_MOVIMENTACAO WHERE COD_LOJA = '0001' " &
                          "DELETE FROM TB_PRODUTO_ESTOQUE WHERE COD_PRODUTO IN (@P1, @P2) " &
                          "DELETE FROM TB_PRODUTO_BASICO WHERE COD_PRODUTO IN (@P1, @P2) " &
                          "INSERT INTO TB_PRODUTO_BASICO (COD_PRODUTO, DSC_PRODUTO) VALUES (@P1, 'DIPIRONA 500MG 10 CP') " &
                          "INSERT INTO TB_PRODUTO_BASICO (COD_PRODUTO, DSC_PRODUTO) VALUES (@P2, 'DIPIRONA GOTAS 20ML') " &
                          "INSERT INTO TB_PRODUTO_ESTOQUE (COD_PRODUTO, COD_LOJA, QTA_ESTOQUE, QTA_ESTOQUE_MINIMO, VALOR_COMPRA, VALOR_VENDA, QTA_EMBALAGEM, STATUS_PRODUTO) VALUES (@P1, '0001', 10, 2, 2, 4, 1, 'A') " &
                          "INSERT INTO TB_PRODUTO_ESTOQUE (COD_PRODUTO, COD_LOJA, QTA_ESTOQUE, QTA_ESTOQUE_MINIMO, VALOR_COMPRA, VALOR_VENDA, QTA_EMBALAGEM, STATUS_PRODUTO) VALUES (@P2, '0001', 5, 1, 3, 6, 1, 'A')",
                          "@P1", Produto, "@P2", Outro)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Thread.CurrentThread.CurrentCulture = oCultura
            oLoja.Dispose()
        End Sub

        ''' <summary>The menu's call: FormCat001 with the inventory right, shown as a dialog.</summary>
        Private Shared Sub Abrir(ByVal ParamArray aPassos() As Func(Of Form, Boolean))
            ' True grants the inventory right; only SemDireitoDeInventarioAContagemSoFicaGravada
            ' calls AbrirCom with False.
            AbrirCom(True, aPassos)
        End Sub

        Private Shared Sub AbrirCom(ByVal bFechaInv As Boolean, ByVal ParamArray aPassos() As Func(Of Form, Boolean))
            ' The right is set on the instance before it is shown.
            Dim oForm As New FormCat001.FormCat001 With {._bFechaInv = bFechaInv}
            ' Executar shows the modal form and feeds it the steps in order.
            P043.Passos.Executar(Sub() oForm.ShowDialog(), aPassos)
        End Sub

        ''' <summary>The program's own choice box (SMessages.SvMsgBox): the button captioned sBotao.</summary>
        Private Shared Function Escolhe(ByVal sBotao As String) As Func(Of Form, Boolean)
            Return Function(f)
                       ' Looks only at buttons that are children of the form's direct child
                       ' controls. Captions are compared with the "&" mnemonic marker removed, so
                       ' "&Catálogo" matches "Catálogo".
                       Dim oBotao = f.Controls.Cast(Of Control).SelectMany(Function(c) c.Controls.OfType(Of Button)).
                                    FirstOrDefault(Function(b) b.Text.Replace("&", "") = sBotao)
                       ' False marks this form as not the choice box, so this step does not act on
                       ' it.
                       If oBotao Is Nothing Then Return False
                       oBotao.PerformClick()
                       Return True
                   End Function
        End Function

        <Fact>
        Public Sub CatalogoGeraOInventarioDosProdutosSelecionados()
            Abrir(Escolhe("Catálogo"),
                  P043.Passos.Em(Of Sel001.FrmSel001)(Sub(f)
                                                          P043.Passos.Controle(Of Control)(f, "DescricaodeTextBox").Text = "DIPIRONA"
                                                          P043.Passos.Tecla(f, Keys.F12)
                                                      End Sub),
                  P043.Passos.Em(Of FormCat001.FormCat001)(Sub(f) P043.Passos.Tecla(P043.Passos.Controle(Of DataGridView)(f, "ListaDataGridView"), Keys.Enter)),
                  P043.Passos.Em(Of FormCat002)(Sub(f) P043.Passos.Tecla(f, Keys.F12)),
                  P043.Passos.Responde("Geração do Catálogo 1 Realizada Com Sucesso !" & vbNewLine & "Imprime ?", "No"))

            Dim dtCab As DataTable = oLoja.Ler("SELECT NRO_INVENTARIO, STATUS_INVENTARIO, TIP_INVENTARIO, COD_TIPO_DIGITACAO, VLR_ESTOQUE FROM TB_INVENTARIO WHERE COD_LOJA = '0001'")
            Assert.Equal(1, dtCab.Rows.Count)
            Assert.Equal("1", dtCab.Rows(0)("NRO_INVENTARIO").ToString)
            Assert.Equal("A", dtCab.Rows(0)("STATUS_INVENTARIO").ToString)
            Assert.Equal("E", dtCab.Rows(0)("TIP_INVENTARIO").ToString)
            ' 35 is the seeded stock valued at purchase price: 10 × 2 + 5 × 3.
            Assert.Equal(35D, CDec(dtCab.Rows(0)("VLR_ESTOQUE")))
            Dim dtItens As DataTable = oLoja.Ler("SELECT COD_PRODUTO, QTD_ESTOQUE, NRO_SEQ, NRO_PAGINA, STATUS_INVENTARIO_PRODUTO FROM TB_INVENTARIO_PRODUTO WHERE COD_LOJA = '0001' ORDER BY NRO_SEQ")
            ' Sequence numbers follow the selection order, with Produto first, and QTD_ESTOQUE
            ' copies each product's stock at generation (10 and 5).
            Assert.Equal({Produto, Outro}, dtItens.Rows.Cast(Of DataRow).Select(Function(r) r("COD_PRODUTO").ToString))
            Assert.Equal({10D, 5D}, dtItens.Rows.Cast(Of DataRow).Select(Function(r) CDec(r("QTD_ESTOQUE"))))
            Assert.All(dtItens.Rows.Cast(Of DataRow), Sub(r) Assert.Equal("1", r("NRO_PAGINA").ToString))
        End Sub

        ''' <summary>Catalogue 1 of store 0001 with both products on page 1, as FormCat002 writes it.</summary>
        Private Sub Catalogo()
            ' Inserts what generation produced in the test above, so later tests start from an
            ' open catalogue without driving FormCat002. This gives header 1, open, valued at 35,
            ' with both products on page 1, nothing counted yet (QTD_INFORMADO 0), and Produto at
            ' sequence 1.
            oLoja.Executa("INSERT INTO TB_INVENTARIO (NRO_INVENTARIO, COD_LOJA, STATUS_INVENTARIO, TIP_INVENTARIO, DTA_MOVIMENTACAO, COD_USUARIO, VLR_ESTOQUE, VLR_INFORMADO, COD_TIPO_DIGITACAO, DTA_ULT_ALTERACAO) " &
                          "VALUES ('1', '0001', 'A', 'E', '20240429', 'ADMIN', 35, 0, '1', GETDATE()) " &
                          "INSERT INTO TB_INVENTARIO_PRODUTO (NRO_INVENTARIO, COD_LOJA, STATUS_INVENTARIO_PRODUTO, QTD_INFORMADO, COD_PRODUTO, DSC_PRODUTO, QTD_ESTOQUE, NRO_SEQ, QTA_ESTOQUE_MINIMO, NRO_PAGINA, DTA_ULT_ALTERACAO) " &
                          "VALUES ('1', '0001', 'A', 0, @P1, 'DIPIRONA 500MG 10 CP', 10, 1, 2, 1, GETDATE()), ('1', '0001', 'A', 0, @P2, 'DIPIRONA GOTAS 20ML', 5, 2, 1, 1, GETDATE())",
                          "@P1", Produto, "@P2", Outro)
        End Sub

        Private Function Estoque(ByVal sProduto As String) As Decimal
            ' Reads store 0001's current stock for one product; Rows(0) throws if that product has
            ' no stock row.
            Return CDec(oLoja.Ler("SELECT QTA_ESTOQUE FROM TB_PRODUTO_ESTOQUE WHERE COD_PRODUTO = @P AND COD_LOJA = '0001'", "@P", sProduto).Rows(0)(0))
        End Function

        ''' <summary>A step on the count screen.</summary>
        Private Shared Function Contagem(ByVal acao As Action(Of FormInv001)) As Func(Of Form, Boolean)
            ' The target form type is inferred from acao's parameter, so every step made here acts
            ' only on FormInv001.
            Return P043.Passos.Em(acao)
        End Function

        <Fact>
        Public Sub ContagemDigitadaEFechadaAcertaOEstoque()
            Catalogo()
            Dim sTotal As String = Nothing
            ' Pagina("1") opens the count screen on catalogue 1, page 1. The steps after it count
            ' Produto, close with F12, confirm the adjustment, accept zeroing Outro because it was
            ' never typed, acknowledge the success message and leave with F9.
            Abrir(Pagina("1").Concat({
                  Contagem(Sub(f)
                               ' Both catalogue items are on page 1, so the grid shows two rows.
                               Assert.Equal(2, P043.Passos.Controle(Of DataGridView)(f, "ProdutoDataGridView").RowCount)
                               Dim oQtd As Control = P043.Passos.Controle(Of Control)(f, "QtdTextBox")
                               ' The quantity is entered through Teclado as real mouse and
                               ' keyboard input, unlike the direct Text assignment in the no-right
                               ' test.
                               Teclado.Clica(oQtd, oQtd.ClientRectangle)
                               Teclado.Digita(f, "8")
                               Teclado.Tecla(f, "Return")
                               ' Read while the screen is still open, after Return has accepted
                               ' the count and before F12 closes the inventory.
                               sTotal = P043.Passos.Controle(Of Control)(f, "VlrInformadoLabel").Text
                           End Sub),
                  Contagem(Sub(f) P043.Passos.Tecla(f, Keys.F12)),
                  P043.Passos.Responde("Confirma Acerto de Estoque ?", "Yes"),
                  P043.Passos.Responde("Os Produtos não Digitados terão seus Estoques Zerados !" & vbCrLf & "Confirma mesmo Assim ?", "Yes"),
                  P043.Passos.Responde("Inventário 1 Atualizado com Sucesso !", "OK"),
                  P043.Passos.Em(Of FormInv001)(Sub(f) P043.Passos.Tecla(f, Keys.F9))}).ToArray)

            ' Counted 8 at the sale price 4.
            Assert.Equal("32,00", sTotal)
            ' The counted quantity replaces the stock, so 10 becomes 8; Outro, never counted, goes
            ' to 0.
            Assert.Equal(8D, Estoque(Produto))
            Assert.Equal(0D, Estoque(Outro))
            Dim dtCab As DataTable = oLoja.Ler("SELECT STATUS_INVENTARIO, VLR_ESTOQUE, VLR_INFORMADO FROM TB_INVENTARIO WHERE COD_LOJA = '0001'")
            Assert.Equal("F", dtCab.Rows(0)("STATUS_INVENTARIO").ToString)
            ' Both totals at the sale price: stock 10 x 4 + 5 x 6, counted 8 x 4.
            Assert.Equal({70D, 32D}, {CDec(dtCab.Rows(0)("VLR_ESTOQUE")), CDec(dtCab.Rows(0)("VLR_INFORMADO"))})
            ' Both items are exits ('S'). Produto goes from 10 to 8, moving 2 valued at 2 × 4 = 8;
            ' Outro goes from 5 to 0, moving 5 valued at 5 × 6 = 30.
            Dim dtMov As DataTable = oLoja.Ler("SELECT COD_PRODUTO, FLG_OPERACAO, QTD_PEDIDO, QTD_ESTOQUE_ANTERIOR, VLR_ITEM, VLR_LIQUIDO FROM TB_ITENS_MOVIMENTACAO WHERE COD_LOJA = '0001' AND NRO_MOVIMENTACAO = '1' ORDER BY COD_PRODUTO")
            ' Quantity moved, previous stock, unit sale price and its value for the quantity moved.
            Assert.Equal({Produto & " S 2 10 4 8", Outro & " S 5 5 6 30"},
                         dtMov.Rows.Cast(Of DataRow).Select(Function(r) String.Join(" ", r("COD_PRODUTO"), r("FLG_OPERACAO"), CInt(r("QTD_PEDIDO")), CInt(r("QTD_ESTOQUE_ANTERIOR")), CInt(r("VLR_ITEM")), CInt(r("VLR_LIQUIDO")))))
        End Sub

        <Fact>
        Public Sub ImprimirMostraAFolhaDeContagemDoCatalogo()
            Catalogo()
            Dim sFolha As String = Nothing
            Abrir(Escolhe("Imprimir"),
                  P043.Passos.Em(Of FormImprimi)(Sub(f) P043.Passos.Tecla(P043.Passos.Controle(Of DataGridView)(f, "ImprimirDataGridView"), Keys.Enter)),
                  Function(f)
                      ' Matched by Name; any other form makes this step decline with False.
                      If f.Name <> "FormRelatorio" Then Return False
                      ' The count sheet is read as plain text from RelatorioTextBox before Close
                      ' returns to FormImprimi.
                      sFolha = P043.Passos.Controle(Of TextBox)(f, "RelatorioTextBox").Text
                      f.Close()
                      Return True
                  End Function,
                  P043.Passos.Em(Of FormImprimi)(Sub(f) P043.Passos.Tecla(f, Keys.F9)))

            ' Splits on CRLF only and keeps empty lines, so each element is one printed line.
            Dim lsLinhas = sFolha.Split({vbCrLf}, StringSplitOptions.None)
            ' One line carries the code, the description and the stock of 10 together, so the
            ' sheet is built from the catalogue rows.
            Assert.Contains(lsLinhas, Function(s) s.Contains(Produto) AndAlso s.Contains("DIPIRONA 500MG 10 CP") AndAlso s.Contains("10"))
            Assert.Contains(lsLinhas, Function(s) s.Contains(Outro) AndAlso s.Contains("DIPIRONA GOTAS 20ML"))
            ' The header's rule is a full line of underscores.
            Assert.Contains(lsLinhas, Function(s) s.Contains(New String("_"c, 100)))
        End Sub

        ''' <summary>The catalogue's product selection (description from DIPIRONA on) and the list of catalogue types.</summary>
        Private Shared Function Selecao() As Func(Of Form, Boolean)()
            ' Common opening for the catalogue-type tests: choose Catálogo, then filter products
            ' by description with F12.
            Return {Escolhe("Catálogo"),
                    P043.Passos.Em(Of Sel001.FrmSel001)(Sub(f)
                                                            P043.Passos.Controle(Of Control)(f, "DescricaodeTextBox").Text = "DIPIRONA"
                                                            P043.Passos.Tecla(f, Keys.F12)
                                                        End Sub)}
        End Function

        ''' <summary>Enter on row iLinha of the catalogue types.</summary>
        Private Shared Function Lista(ByVal iLinha As Integer) As Func(Of Form, Boolean)
            Return P043.Passos.Em(Of FormCat001.FormCat001)(Sub(f)
                                                                Dim oGrade = P043.Passos.Controle(Of DataGridView)(f, "ListaDataGridView")
                                                                ' CurrentCell moves the selection to row iLinha so
                                                                ' that Enter is pressed on that row.
                                                                oGrade.CurrentCell = oGrade.Rows(iLinha).Cells(0)
                                                                P043.Passos.Tecla(oGrade, Keys.Enter)
                                                            End Sub)
        End Function

        <Fact>
        Public Sub ArquivoTextoGravaOsProdutosParaOColetor()
            Dim sAviso As String = Nothing
            ' The row chosen here is the one whose result, checked below, is the INVENT.dat text
            ' file.
            Abrir(Selecao().Concat({Lista(7),
                  Function(f)
                      ' Mensagem returns Nothing for a form that is not a message, so the step
                      ' declines it; otherwise the text is kept and the first button dismisses the
                      ' message.
                      sAviso = P043.Passos.Mensagem(f)
                      If sAviso Is Nothing Then Return False
                      f.Controls.OfType(Of Button).First.PerformClick()
                      Return True
                  End Function}).ToArray)

            ' The message ends with the generated file's name, and the file is read from
            ' oLoja.Pasta. As a worked example, purchase 2 becomes 00000200 and sale 4 becomes
            ' 00000400, with two implied decimals, while stock 10 becomes 00000010 unscaled. Empty
            ' lines are filtered out before comparing.
            Assert.EndsWith("INVENT.dat Gerado .", sAviso)
            ' Layout 0: code twice (13 each), description (30), purchase, sale and stock (8 each, no comma).
            Assert.Equal({Produto & Produto & "DIPIRONA 500MG 10 CP".PadRight(30) & "00000200" & "00000400" & "00000010",
                          Outro & Outro & "DIPIRONA GOTAS 20ML".PadRight(30) & "00000300" & "00000600" & "00000005"},
                         IO.File.ReadAllLines(IO.Path.Combine(oLoja.Pasta, "INVENT.dat")).Where(Function(l) l <> String.Empty))
        End Sub


        <Fact>
        Public Sub RegistroDeInventarioMostraOsProdutosComEstoqueNoMes()
            Dim sRelatorio As String = Nothing
            ' After Lista(4), F12 accepts the typed month and FormCat002, and F7 on
            ' FormRegInventario brings up the choice box, answered with Inventário. The report
            ' text is the first TextBox inside the viewer control. Setting DialogResult on the
            ' modal FormCat001 closes it and so ends the test's dialog.
            Abrir(Selecao().Concat({Lista(4),
                  P043.Passos.Em(Of FormMesAno)(Sub(f)
                                                    P043.Passos.Controle(Of Control)(f, "DataMaskedTextBox").Text = "04/2024"
                                                    P043.Passos.Tecla(f, Keys.F12)
                                                End Sub),
                  P043.Passos.Em(Of FormCat002)(Sub(f) P043.Passos.Tecla(f, Keys.F12)),
                  P043.Passos.Em(Of FormRegInventario)(Sub(f) P043.Passos.Tecla(f, Keys.F7)),
                  Escolhe("Inventário"),
                  P043.Passos.Em(Of FormReportViewer)(Sub(f)
                                                          sRelatorio = P043.Passos.Controle(Of Control)(f, "TermoReportViewer").Controls.OfType(Of TextBox).First.Text
                                                          f.Close()
                                                      End Sub),
                  P043.Passos.Em(Of FormRegInventario)(Sub(f) P043.Passos.Tecla(f, Keys.F9)),
                  P043.Passos.Em(Of FormCat001.FormCat001)(Sub(f) f.DialogResult = DialogResult.Cancel)}).ToArray)

            Assert.Contains(Produto, sRelatorio)
            Assert.Contains(Outro, sRelatorio)
        End Sub

        ''' <summary>With the "Registro com Valor Venda" setting on, the cost register values the stock at the month's value (VALOR_MES), not at the average cost.</summary>
        <Fact>
        Public Sub RegistroDeCustoComValorVendaUsaOValorDoMes()
            ' Delete-then-insert leaves exactly one 'S' value for the setting in store 0001. The
            ' Finally removes it even when a step fails, so later tests run with the setting
            ' absent.
            oLoja.Executa("DELETE FROM TB_CONFIGURACAO WHERE COD_LOJA = '0001' AND DSC_CHAVE = 'REGISTRO COM VALOR VENDA' " &
                          "INSERT INTO TB_CONFIGURACAO (COD_LOJA, DSC_SECAO, DSC_CHAVE, FLG_TIPO, COD_USUARIO_SISTEMA, DSC_VALOR, COD_TERMINAL) VALUES ('0001', 'ESTOQUE', 'REGISTRO COM VALOR VENDA', 1, 'ADMIN', 'S', '')")
            Dim sTotal As String = Nothing
            Try
                ' The same selection and month as the inventory register, through Lista(5), the
                ' cost register this test names.
                Abrir(Selecao().Concat({Lista(5),
                      P043.Passos.Em(Of FormMesAno)(Sub(f)
                                                        P043.Passos.Controle(Of Control)(f, "DataMaskedTextBox").Text = "04/2024"
                                                        P043.Passos.Tecla(f, Keys.F12)
                                                    End Sub),
                      P043.Passos.Em(Of FormCat002)(Sub(f) P043.Passos.Tecla(f, Keys.F12)),
                      P043.Passos.Em(Of FormRegInventario)(Sub(f)
                                                               ' The total is read from the register before F9
                                                               ' leaves it.
                                                               sTotal = P043.Passos.Controle(Of Control)(f, "VlrTotalLabel").Text
                                                               P043.Passos.Tecla(f, Keys.F9)
                                                           End Sub),
                      P043.Passos.Em(Of FormCat001.FormCat001)(Sub(f) f.DialogResult = DialogResult.Cancel)}).ToArray)
            Finally
                oLoja.Executa("DELETE FROM TB_CONFIGURACAO WHERE COD_LOJA = '0001' AND DSC_CHAVE = 'REGISTRO COM VALOR VENDA'")
            End Try

            ' 10 at 2,00 and 5 at 3,00; the average cost is 0.
            Assert.Equal("35,00", sTotal)
        End Sub

        ''' <summary>The count screen opened from the menu (automatic, not manual) on catalogue 1, page sPagina.</summary>
        Private Shared Function Pagina(ByVal sPagina As String) As Func(Of Form, Boolean)()
            ' Answering No to "Inventário Manual?" opens the automatic count. The catalogue box
            ' and the page combo are then each confirmed with Enter, the catalogue first.
            Return {Escolhe("Inventário"),
                    P043.Passos.Responde("Inventário Manual?", "No"),
                    Contagem(Sub(f)
                                 P043.Passos.Controle(Of Control)(f, "CatalogoTextBox").Text = "1"
                                 P043.Passos.Tecla(P043.Passos.Controle(Of Control)(f, "CatalogoTextBox"), Keys.Enter)
                             End Sub),
                    Contagem(Sub(f)
                                 P043.Passos.Controle(Of Control)(f, "PaginaComboBox").Text = sPagina
                                 P043.Passos.Tecla(P043.Passos.Controle(Of Control)(f, "PaginaComboBox"), Keys.Enter)
                             End Sub)}
        End Function

        ''' <summary>Without the inventory right the counts are kept on the catalogue and the stock stays as it was.</summary>
        <Fact>
        Public Sub SemDireitoDeInventarioAContagemSoFicaGravada()
            Catalogo()
            ' False withholds the inventory right, so F12 only stores the typed counts and shows
            ' the warning answered below.
            AbrirCom(False, Pagina("1").Concat({
                     Contagem(Sub(f)
                                  ' Typing is simulated by setting Text and then pressing Enter on
                                  ' the box.
                                  P043.Passos.Controle(Of Control)(f, "QtdTextBox").Text = "8"
                                  P043.Passos.Tecla(P043.Passos.Controle(Of Control)(f, "QtdTextBox"), Keys.Enter)
                              End Sub),
                     Contagem(Sub(f) P043.Passos.Tecla(f, Keys.F12)),
                     P043.Passos.Responde("As Digitações Realizadas Serão Gravadas Somente pelo " & Chr(13) & "Usuário com Acesso Especial !", "OK")}).ToArray)

            ' Stock stays at 10 and the header stays open ('A'), while the typed 8 is kept in the
            ' catalogue item's QTD_INFORMADO.
            Assert.Equal(10D, Estoque(Produto))
            Assert.Equal("A", oLoja.Ler("SELECT STATUS_INVENTARIO FROM TB_INVENTARIO WHERE COD_LOJA = '0001'").Rows(0)(0).ToString)
            Assert.Equal(8D, CDec(oLoja.Ler("SELECT QTD_INFORMADO FROM TB_INVENTARIO_PRODUTO WHERE COD_LOJA = '0001' AND COD_PRODUTO = @P", "@P", Produto).Rows(0)(0)))
        End Sub

        <Fact>
        Public Sub PaginaInexistenteNaoAbreContagem()
            Catalogo()
            ' Catalogo puts every item on page 1, so page 2 has no rows and the screen answers
            ' with the message.
            Abrir(Pagina("2").Concat({
                  P043.Passos.Responde("Não Existe Inventário para Essa Seleção", "OK"),
                  Contagem(Sub(f)
                               ' The count screen stays open with an empty grid; F9 leaves it, and
                               ' the stock is left as it was.
                               Assert.Equal(0, P043.Passos.Controle(Of DataGridView)(f, "ProdutoDataGridView").RowCount)
                               P043.Passos.Tecla(f, Keys.F9)
                           End Sub)}).ToArray)

            Assert.Equal(10D, Estoque(Produto))
        End Sub

        ''' <summary>The term (Registro → F7 → Termo): it asks for each field before the report, and for the store's data, then shows them.</summary>
        <Fact>
        Public Sub TermoPedeOsCamposEMostraOsDadosDaLoja()
            ' Gives store 0001 the company data the term must print.
            oLoja.Executa("UPDATE TB_EMPRESAS SET DSC_RAZAO_SOCIAL = 'DROGARIA CENTRO LTDA', NRO_CNPJ = '11222333000181', DSC_MUNICIPIO = 'CAMPINAS' WHERE COD_LOJA = '0001'")
            Dim sRelatorio As String = Nothing
            ' The month dialog is accepted as it opens, without a typed month. The first F7 on
            ' FormTermo, with every field empty, stops at the order number.
            Abrir(Selecao().Concat({Lista(4),
                  P043.Passos.Em(Of FormMesAno)(Sub(f) P043.Passos.Tecla(f, Keys.F12)),
                  P043.Passos.Em(Of FormCat002)(Sub(f) P043.Passos.Tecla(f, Keys.F12)),
                  P043.Passos.Em(Of FormRegInventario)(Sub(f) P043.Passos.Tecla(f, Keys.F7)),
                  Escolhe("Termo"),
                  P043.Passos.Em(Of FormTermo)(Sub(f) P043.Passos.Tecla(f, Keys.F7)),
                  P043.Passos.Responde("Nº de Ordem Inválido.", "OK"),
                  P043.Passos.Em(Of FormTermo)(Sub(f)
                                                   ' Each pair names a field and its value, and all are
                                                   ' filled before the next F7.
                                                   For Each aCampo As String() In {({"nOrdemTextBox", "1"}), ({"QtdeFolhasTextBox", "12"}), ({"InicialMaskedTextBox", "01/01/2024"}),
                                                                                   ({"FinalMaskedTextBox", "31/12/2024"}), ({"nRegistroTextBox", "3500"}), ({"OrgaoRegisComercialTextBox", "JUCESP"}),
                                                                                   ({"InicioMaskedTextBox", "01/02/2010"}), ({"ResponsavelTextBox", "MARIA"}), ({"CpfTextBox", "52998224725"}),
                                                                                   ({"ContadorTextBox", "JOSE"}), ({"CrcTextBox", "SP123"})}
                                                       P043.Passos.Controle(Of Control)(f, aCampo(0)).Text = aCampo(1)
                                                   Next
                                                   ' Renumbering the store row makes the lookup of
                                                   ' store 0001 fail, which produces the message below;
                                                   ' the next step renames the row back.
                                                   oLoja.Executa("UPDATE TB_EMPRESAS SET COD_LOJA = '0009' WHERE COD_LOJA = '0001'")
                                                   P043.Passos.Tecla(f, Keys.F7)
                                               End Sub),
                  P043.Passos.Responde("Não Foi Possível Carregar os Dados da Loja 0001." & vbCrLf & "Por Favor Entre em Contato Com Seu Suporte", "OK"),
                  P043.Passos.Em(Of FormTermo)(Sub(f)
                                                   ' With the store's data found again, F7 goes on to the report.
                                                   oLoja.Executa("UPDATE TB_EMPRESAS SET COD_LOJA = '0001' WHERE COD_LOJA = '0009'")
                                                   ' The failed load leaves F7 enabled, so the term can
                                                   ' be tried again.
                                                   Assert.True(P043.Passos.Controle(Of Button)(f, "F7Button").Enabled)
                                                   P043.Passos.Tecla(f, Keys.F7)
                                               End Sub),
                  P043.Passos.Em(Of FormReportViewer)(Sub(f)
                                                          sRelatorio = P043.Passos.Controle(Of Control)(f, "TermoReportViewer").Controls.OfType(Of TextBox).First.Text
                                                          f.Close()
                                                      End Sub),
                  P043.Passos.Em(Of FormTermo)(Sub(f) P043.Passos.Tecla(f, Keys.F9)),
                  P043.Passos.Em(Of FormRegInventario)(Sub(f) P043.Passos.Tecla(f, Keys.F9)),
                  P043.Passos.Em(Of FormCat001.FormCat001)(Sub(f) f.DialogResult = DialogResult.Cancel)}).ToArray)

            ' The company name, its registration number and the registry body typed into the form
            ' all reach the report.
            Assert.Contains("DROGARIA CENTRO LTDA", sRelatorio)
            Assert.Contains("11222333000181", sRelatorio)
            Assert.Contains("JUCESP", sRelatorio)
        End Sub

    End Class

End Namespace
