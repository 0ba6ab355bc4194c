' Drives the collector import end to end against store '0001'. Each test writes the collector
' layout setting and a text file, then opens FormColetor through Importar and answers whatever
' dialogs appear. Afterwards it checks the grid FormVisualiza showed, the messages seen, and the
' stock and movement rows left in the database. The constructor clears the store's movements,
' reseeds two products (10 and 5 in stock) and switches the thread culture to pt-BR; Dispose
' restores the culture and disposes the store helper. The callbacks only record into locals
' captured by the lambdas, and the asserts run after ShowDialog has returned.
Imports System.Globalization
Imports System.IO
Imports System.Threading
Imports System.Windows.Forms
Imports Almevik
Imports CColetor
Imports Xunit

Namespace P007

    ''' <summary>
    ''' The collector import as the inventory screen opens it (048 FormInv006.Botoes F6): FormColetor
    ''' with the store handed in, the file path typed and F12 pressed; FormVisualiza then shows
    ''' the products and F12 posts the movement.
    ''' </summary>
    Public Class ColetorTests
        Implements IClassFixture(Of P021Banco.StandIn), IDisposable

        ''' <summary>
        ''' Both codes are seeded by the constructor: Produto starts with 10 in stock and Outro with
        ''' 5, the figures the assertions below measure against.
        ''' </summary>
        Private Const Produto As String = "7891000000011"
        Private Const Outro As String = "7891000000028"
        Private ReadOnly oLoja As P042.Loja
        ''' <summary>
        ''' Field initializers run before the constructor body, so this holds the runner's culture
        ''' before it is switched to pt-BR, and Dispose can put it back.
        ''' </summary>
        Private ReadOnly oCultura As CultureInfo = Thread.CurrentThread.CurrentCulture

        Public Sub New(ByVal oFixture As P021Banco.StandIn)
            oLoja = New P042.Loja(oFixture)
            ' Set for every test so the forms read quantities and dates the same way whatever the
            ' machine's culture; Dispose restores it.
            Thread.CurrentThread.CurrentCulture = New CultureInfo("pt-BR")
            ' Deletes child rows before parents (items before movements, stock before the basic
            ' product) and reinserts both products, so rows left by an earlier test cannot change
            ' counts or stock; the codes go in as @P1 and @P2 parameters.
            oLoja.Executa("DELETE FROM TB_ITENS_MOVIMENTACAO WHERE COD_LOJA = '0001' " &
                          "DELETE FROM TB_MOVIMENTACAO WHERE COD_LOJA = '0001' " &
                          "DELETE FROM TB_PRODUTO_ESTOQUE WHERE COD_PRODUTO IN (@P1, @P2) " &
                          "DELETE FROM TB_PRODUTO_BASICO WHERE COD_PRODUTO IN (@P1, @P2) " &
                          "INSERT INTO TB_PRODUTO_BASICO (COD_PRODUTO, DSC_PRODUTO) VALUES (@P1, 'DIPIRONA 500MG 10 CP') " &
                          "INSERT INTO TB_PRODUTO_BASICO (COD_PRODUTO, DSC_PRODUTO) VALUES (@P2, 'SORO FISIOLOGICO 250ML') " &
                          "INSERT INTO TB_PRODUTO_ESTOQUE (COD_PRODUTO, COD_LOJA, QTA_ESTOQUE, VALOR_COMPRA, QTA_EMBALAGEM) VALUES (@P1, '0001', 10, 2, 1) " &
                          "INSERT INTO TB_PRODUTO_ESTOQUE (COD_PRODUTO, COD_LOJA, QTA_ESTOQUE, VALOR_COMPRA, QTA_EMBALAGEM) VALUES (@P2, '0001', 5, 3, 1)",
                          "@P1", Produto, "@P2", Outro)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Thread.CurrentThread.CurrentCulture = oCultura
            oLoja.Dispose()
        End Sub

        ''' <summary>The store's collector layout, written as FormColetor itself writes it.</summary>
        Private Shared Sub Layout(ByVal sLayout As String)
            ' Mode "W" writes the key to the local ini for store 0001; the last test reads the
            ' same section, key, store and connection type with "R", so both calls must keep them
            ' identical.
            ProPublicas.Configuracao(Nothing, "COLETOR", "LayOut Entrada", sLayout, ProPublicas.ConfiguracaoEnum.ConfiguraçãoLocal,
                                     String.Empty, "0001", Auxiliares.Auxiliar.TipoConexao.ViaArquivoIni, "W")
        End Sub

        Private Function Arquivo(ParamArray aLinhas() As String) As String
            ' Always the same file name in the store folder, so each call overwrites the previous
            ' file; each argument becomes one line.
            Dim sArquivo As String = Path.Combine(oLoja.Pasta, "coletor.txt")
            File.WriteAllLines(sArquivo, aLinhas)
            Return sArquivo
        End Function

        ''' <summary>
        ''' Opens FormColetor on the file and presses F12. FormVisualiza is handed to visualiza
        ''' each time it is on top; message boxes go to mensagem (their answer is its result);
        ''' FormColetor is closed once it shows again.
        ''' </summary>
        Private Shared Sub Importar(ByVal sArquivo As String, ByVal visualiza As Action(Of FormVisualiza), ByVal mensagem As Func(Of Form, DialogResult))
            ' The store code must match the '0001' rows seeded by the constructor, and it is set
            ' before ShowDialog runs the form.
            Dim oForm As New FormColetor With {._sLoja = "0001"}
            ' Tells the first time FormColetor is on top (fill the path, click F12) from its
            ' return after the import, when it is closed so ShowDialog can return.
            Dim bIniciado As Boolean = False
            P003.Tela.Durante(Function() oForm.ShowDialog(),
                              Sub(f)
                                  If f Is oForm Then
                                      If bIniciado Then
                                          f.Close()
                                      Else
                                          bIniciado = True
                                          P003.Tela.Controle(Of TextBox)(f, "PesquisaTextBox").Text = sArquivo
                                          ' The click is posted with BeginInvoke so it runs on the
                                          ' form's message loop after this handler returns, not
                                          ' inside it.
                                          f.BeginInvoke(New Action(Sub() P003.Tela.Controle(Of Button)(f, "F12Button").PerformClick()))
                                      End If
                                  ElseIf TypeOf f Is FormVisualiza Then
                                      visualiza(CType(f, FormVisualiza))
                                  ElseIf TypeOf f Is Auxiliares.FrmShowAlert Then
                                  Else
                                      ' FrmShowAlert windows are left alone; any other form is
                                      ' treated as a message box, and setting its DialogResult
                                      ' from the test's answer closes it.
                                      f.DialogResult = mensagem(f)
                                  End If
                              End Sub)
        End Sub

        ''' <summary>
        ''' ToDictionary throws on a repeated code, so comparing this result also proves each
        ''' product appears in only one row.
        ''' </summary>
        Private Shared Function Grade(ByVal f As Form) As Dictionary(Of String, Decimal)
            Return P003.Tela.Controle(Of DataGridView)(f, "ProdutosDataGridView").Rows.Cast(Of DataGridViewRow) _
                .ToDictionary(Function(r) CStr(r.Cells("COD_PRODUTO").Value), Function(r) CDec(r.Cells("QTD_CONTADA").Value))
        End Function

        Private Function Estoque(ByVal sProduto As String) As Decimal
            ' Rows(0) relies on the product having a stock row for store 0001, which the
            ' constructor guarantees.
            Return CDec(oLoja.Ler("SELECT QTA_ESTOQUE FROM TB_PRODUTO_ESTOQUE WHERE COD_PRODUTO = @P AND COD_LOJA = '0001'", "@P", sProduto).Rows(0)(0))
        End Function

        <Fact>
        Public Sub ArquivoDoColetorAcertaOEstoquePelaContagem()
            ' With layout 2 a line is the 13-digit code followed by a 7-digit quantity, so the
            ' line below reads as 7 of Produto.
            Layout("2")
            Dim sArquivo As String = Arquivo(Produto & "0000007")
            Dim lGrade As Dictionary(Of String, Decimal) = Nothing
            Dim lMensagens As New List(Of String)
            Importar(sArquivo,
                     Sub(f)
                         ' FormVisualiza can come on top more than once; only the first time is
                         ' the grid captured and F12 sent, so the movement is posted once.
                         If lGrade Is Nothing Then
                             lGrade = Grade(f)
                             f.BeginInvoke(New Action(Sub() P003.Tela.Tecla(f, Keys.F12)))
                         End If
                     End Sub,
                     Function(f)
                         lMensagens.Add(f.Text)
                         ' The first message is answered Yes and every later one OK; the test then
                         ' expects exactly two messages.
                         Return If(lMensagens.Count = 1, DialogResult.Yes, DialogResult.OK)
                     End Function)

            Assert.Equal(New Dictionary(Of String, Decimal) From {{Produto, 7D}}, lGrade)
            Assert.Equal(2, lMensagens.Count)
            ' Layout 2 records a count: stock goes from 10 to the counted 7, not 10 + 7, and the
            ' movement below is an adjustment (A / ACE) of 7.
            Assert.Equal(7D, Estoque(Produto))
            Dim dtMov As DataTable = oLoja.Ler("SELECT M.FLG_OPERACAO, M.COD_OCORRENCIA_ESTOQUE, M.DSC_MOVIMENTACAO, I.COD_PRODUTO, I.QTD_PEDIDO " &
                                               "FROM TB_MOVIMENTACAO M INNER JOIN TB_ITENS_MOVIMENTACAO I ON I.NRO_MOVIMENTACAO = M.NRO_MOVIMENTACAO AND I.COD_LOJA = M.COD_LOJA " &
                                               "WHERE M.COD_LOJA = '0001'")
            Assert.Equal(1, dtMov.Rows.Count)
            With dtMov.Rows(0)
                Assert.Equal("A", .Item("FLG_OPERACAO").ToString)
                Assert.Equal("ACE", .Item("COD_OCORRENCIA_ESTOQUE").ToString)
                Assert.Equal("COLETOR", .Item("DSC_MOVIMENTACAO").ToString)
                Assert.Equal(Produto, .Item("COD_PRODUTO").ToString)
                Assert.Equal(7D, CDec(.Item("QTD_PEDIDO")))
            End With
        End Sub

        <Fact>
        Public Sub Layout10SomaAsLeiturasEListaOsCodigosSemProdutoNaCritica()
            Layout("10")
            ' A bare code counts as one reading, and a code padded to 20 with a quantity after it
            ' counts that quantity. Readings of the same code add up, so Produto shows 1 + 4 = 5
            ' and Outro 3. The last code has no product.
            Dim sArquivo As String = Arquivo(Produto, Produto.PadRight(20) & "4", Outro.PadRight(20) & "3", "9999999999999")
            Dim lGrade As Dictionary(Of String, Decimal) = Nothing
            Dim lMensagens As New List(Of String)
            Importar(sArquivo,
                     Sub(f)
                         If lGrade Is Nothing Then
                             lGrade = Grade(f)
                             ' Escape leaves the screen without posting, which is why stock stays
                             ' at 10.
                             f.BeginInvoke(New Action(Sub() P003.Tela.Tecla(f, Keys.Escape)))
                         End If
                     End Sub,
                     Function(f)
                         lMensagens.Add(f.Text)
                         Return DialogResult.OK
                     End Function)

            Assert.Equal(New Dictionary(Of String, Decimal) From {{Produto, 5D}, {Outro, 3D}}, lGrade)
            ' The code without a product raises a single "Atenção" and is written to Critica.txt
            ' in the store folder; blank lines are dropped before comparing.
            Assert.Equal({"Atenção"}, lMensagens)
            Assert.Equal({"9999999999999"}, File.ReadAllLines(Path.Combine(oLoja.Pasta, "Critica.txt")).Where(Function(s) s <> String.Empty))
            Assert.Equal(10D, Estoque(Produto))
        End Sub

        <Fact>
        Public Sub LayoutPadraoDeEntradaSomaAContagemAoEstoque()
            Layout("0")
            ' Code (13), date (5), history (10), quantity (11), inventory (8), flag A at 47.
            Dim sArquivo As String = Arquivo(Produto & "01/05" & "BALANCO".PadRight(10) & "00000000004" & Space(8) & "A")
            Dim lGrade As Dictionary(Of String, Decimal) = Nothing
            Dim iMensagens As Integer = 0
            Importar(sArquivo,
                     Sub(f)
                         If lGrade Is Nothing Then
                             lGrade = Grade(f)
                             f.BeginInvoke(New Action(Sub() P003.Tela.Tecla(f, Keys.F12)))
                         End If
                     End Sub,
                     Function(f)
                         iMensagens += 1
                         Return If(iMensagens = 1, DialogResult.Yes, DialogResult.OK)
                     End Function)

            Assert.Equal(New Dictionary(Of String, Decimal) From {{Produto, 4D}}, lGrade)
            ' Flag A makes the line an entry: the 4 read is added to the 10 in stock, giving 14,
            ' and is recorded as E / ENT with the history text BALANCO as the description.
            Assert.Equal(14D, Estoque(Produto))
            Dim dtMov As DataTable = oLoja.Ler("SELECT FLG_OPERACAO, COD_OCORRENCIA_ESTOQUE, DSC_MOVIMENTACAO FROM TB_MOVIMENTACAO WHERE COD_LOJA = '0001'")
            Assert.Equal("E", dtMov.Rows(0)("FLG_OPERACAO").ToString)
            Assert.Equal("ENT", dtMov.Rows(0)("COD_OCORRENCIA_ESTOQUE").ToString)
            Assert.Equal("BALANCO", dtMov.Rows(0)("DSC_MOVIMENTACAO").ToString)
        End Sub

        <Fact>
        Public Sub ContagemDoInventarioGuardaOEstoqueDoFechamento()
            ' The inventory was opened with 12 in stock, 2 were sold since, and 7 are counted; the
            ' product's classification has an apostrophe.
            oLoja.Executa("DELETE FROM TB_INVENTARIO_PRODUTO WHERE NRO_INVENTARIO = '707' " &
                          "DELETE FROM TB_INVENTARIO WHERE NRO_INVENTARIO = '707' " &
                          "DELETE FROM TB_CLASSIFICACAO WHERE COD_CLASSIFICACAO = '07' " &
                          "INSERT INTO TB_CLASSIFICACAO (COD_CLASSIFICACAO, DSC_CLASSIFICACAO) VALUES ('07', 'PERFUMARIA D''ORO') " &
                          "UPDATE TB_PRODUTO_BASICO SET COD_CLASSIFICACAO = '07' WHERE COD_PRODUTO = @P " &
                          "INSERT INTO TB_INVENTARIO (NRO_INVENTARIO, COD_LOJA, STATUS_INVENTARIO) VALUES ('707', '0001', 'A') " &
                          "INSERT INTO TB_INVENTARIO_PRODUTO (NRO_INVENTARIO, COD_LOJA, COD_PRODUTO, QTD_ESTOQUE, STATUS_INVENTARIO_PRODUTO) VALUES ('707', '0001', @P, 12, 'A')",
                          "@P", Produto)
            Layout("0")
            ' Flag O (count) at 47 and the inventory number at 48.
            Dim sArquivo As String = Arquivo(Produto & "01/05" & "INVENTARIO" & "00000000007" & Space(8) & "O" & "000707")
            Dim bGravou As Boolean = False
            Dim lMensagens As New List(Of String)
            Importar(sArquivo,
                     Sub(f)
                         ' The grid is not checked here; the flag only makes sure F12 is sent
                         ' once.
                         If Not bGravou Then
                             bGravou = True
                             f.BeginInvoke(New Action(Sub() P003.Tela.Tecla(f, Keys.F12)))
                         End If
                     End Sub,
                     Function(f)
                         lMensagens.Add(f.Text)
                         ' The first two messages are answered Yes and the third OK; exactly three
                         ' are expected.
                         Return If(lMensagens.Count < 3, DialogResult.Yes, DialogResult.OK)
                     End Function)

            Assert.Equal(3, lMensagens.Count)
            ' The count replaces the stock: the current 10 becomes 7.
            Assert.Equal(7D, Estoque(Produto))
            Dim dtInv As DataTable = oLoja.Ler("SELECT QTD_ESTOQUE, QTD_INFORMADO FROM TB_INVENTARIO_PRODUTO WHERE NRO_INVENTARIO = '707'")
            ' QTD_ESTOQUE was 12 when the inventory opened and now holds the current 10, so the
            ' stock at closing is kept beside the counted 7.
            Assert.Equal(10D, CDec(dtInv.Rows(0)("QTD_ESTOQUE")))
            Assert.Equal(7D, CDec(dtInv.Rows(0)("QTD_INFORMADO")))
            ' The movement takes the inventory number '707'. The doubled quote in the seed is one
            ' apostrophe in the data, so this checks that the description reaches the item row
            ' intact.
            Assert.Equal("PERFUMARIA D'ORO", oLoja.Ler("SELECT DSC_CLASSIFICACAO FROM TB_ITENS_MOVIMENTACAO WHERE NRO_MOVIMENTACAO = '707'").Rows(0)(0).ToString)
        End Sub

        <Fact>
        Public Sub ArquivoInexistenteOuLayoutDesconhecidoNaoImportam()
            Dim iVisualiza As Integer = 0
            Dim lMensagens As New List(Of String)
            ' No layout is written before this first import, so it runs with whatever the key
            ' already holds; the missing file alone must stop it.
            Importar(Path.Combine(oLoja.Pasta, "nao_existe.txt"), Sub(f) iVisualiza += 1,
                     Function(f)
                         lMensagens.Add(f.Text)
                         Return DialogResult.OK
                     End Function)
            ' Layout 7 is not one the import accepts, so it too must end in a warning without
            ' reaching FormVisualiza.
            Layout("7")
            Importar(Arquivo(Produto & "0000007"), Sub(f) iVisualiza += 1,
                     Function(f)
                         lMensagens.Add(f.Text)
                         Return DialogResult.OK
                     End Function)

            Assert.Equal(0, iVisualiza)
            Assert.Equal({"Atenção", "Atenção"}, lMensagens)
            Dim sLayout As String = "X"
            ProPublicas.Configuracao(Nothing, "COLETOR", "LayOut Entrada", sLayout, ProPublicas.ConfiguracaoEnum.ConfiguraçãoLocal,
                                     String.Empty, "0001", Auxiliares.Auxiliar.TipoConexao.ViaArquivoIni, "R")
            ' Read back with mode "R", the "X" placed in sLayout is replaced, and after the
            ' unknown 7 the key now yields "0".
            Assert.Equal("0", sLayout)
            ' Neither failed import touched the stock, which keeps the 10 seeded by the
            ' constructor.
            Assert.Equal(10D, Estoque(Produto))
        End Sub

    End Class

End Namespace
