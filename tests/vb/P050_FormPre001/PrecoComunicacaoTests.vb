Imports System.Globalization
Imports System.IO
Imports System.Threading
Imports System.Windows.Forms
Imports Tests.P043
Imports Xunit

Namespace P050

    ''' <summary>
    ''' The supplier price communication as the product menu opens it (060 FormProduto
    ''' PrecoButton_Click): the supplier picked in FormPre001, its file read by its layout, the
    ''' products picked in FormVisualiza, their new prices or promotion saved.
    ''' </summary>
    Public Class PrecoComunicacaoTests
        Implements IClassFixture(Of P021Banco.StandIn), IClassFixture(Of ServidorFornecedor), IDisposable

        Private Const Produto As String = "7891000000011"
        Private ReadOnly oLoja As P042.Loja
        Private ReadOnly sArquivos As String
        Private ReadOnly oCultura As CultureInfo = Thread.CurrentThread.CurrentCulture

        Private ReadOnly oServidor As ServidorFornecedor

        Public Sub New(ByVal oFixture As P021Banco.StandIn, ByVal oFornecedor As ServidorFornecedor)
            oServidor = oFornecedor
            oLoja = New P042.Loja(oFixture)
            Thread.CurrentThread.CurrentCulture = New CultureInfo("pt-BR")
            sArquivos = Path.Combine(oLoja.Pasta, "fornecedor") & "\"
            Directory.CreateDirectory(sArquivos)
            oLoja.Executa("DELETE FROM TB_ARQUIVO_LAYOUT DELETE FROM TB_ARQUIVO_FTP DELETE FROM TB_CAMPOS WHERE FLAG_CAMPO IN ('PP', 'MC', 'MP') DELETE FROM TB_PROMO_LOJA DELETE FROM TB_PROMO_PRODUTO DELETE FROM TB_PROMOCAO " &
                          "DELETE FROM TB_FABRICANTE WHERE COD_FABRICANTE = '50' " &
                          "DELETE FROM TB_PRODUTO_FORNECEDOR DELETE FROM TB_PRODUTO_ESTOQUE WHERE COD_PRODUTO LIKE '789100000%' DELETE FROM TB_PRODUTO_BASICO WHERE COD_PRODUTO LIKE '789100000%' " &
                          "INSERT INTO TB_FABRICANTE (COD_FABRICANTE, DSC_FANTASIA, FLAG_PRECO, FLAG_SISTEMA_PRECO, FLAG_CADASTRO, STATUS_FABRICANTE) VALUES ('50', 'FORNECEDOR', 'S', 'N', 'A', 'A') " &
                          "INSERT INTO TB_PRODUTO_BASICO (COD_PRODUTO, DSC_PRODUTO) VALUES (@PROD, 'DIPIRONA 500MG') " &
                          "INSERT INTO TB_PRODUTO_ESTOQUE (COD_LOJA, COD_PRODUTO, VALOR_COMPRA, PER_MARGEM, VALOR_VENDA, QTA_EMBALAGEM, FLG_MARGEM, STATUS_PRODUTO) " &
                          "VALUES ('0001', @PROD, 6, 66.6667, 10, 1, 'N', 'A')", "@PROD", Produto)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Thread.CurrentThread.CurrentCulture = oCultura
            oLoja.Dispose()
        End Sub

        ''' <summary>
        ''' The supplier's price file (FLAG_ARQUIVO_FTP 'P') with its FTP or web settings, and its
        ''' item layout: product code, sale and purchase price with 2 implied decimals.
        ''' </summary>
        Private Sub Fornecedor(ByVal sComunicacao As String, ByVal sHost As String, ByVal sUsuario As String, ByVal sSenha As String)
            Layout(Arquivo("P", "PRECO.TXT", sArquivos, sComunicacao, sHost, sUsuario, sSenha), "P",
                   New Object() {"P", 1, "CÓDIGO DO PRODUTO", "S", "TB_PRODUTO_BASICO", "COD_PRODUTO", 0, 13},
                   New Object() {"P", 1, "VALOR DE VENDA", "D", "TB_PRODUTO_ESTOQUE", "VALOR_VENDA", 13, 10},
                   New Object() {"P", 1, "VALOR DE COMPRA", "D", "TB_PRODUTO_ESTOQUE", "VALOR_COMPRA", 23, 10})
        End Sub

        ''' <summary>The supplier's file of kind sFlag ('P' prices, 'M' promotion) and where it is fetched from; gives its IDE_ARQUIVO_FTP.</summary>
        Private Function Arquivo(ByVal sFlag As String, ByVal sArquivo As String, ByVal sCaminho As String, ByVal sComunicacao As String,
                                 ByVal sHost As String, ByVal sUsuario As String, ByVal sSenha As String) As Integer
            oLoja.Executa("INSERT INTO TB_ARQUIVO_FTP (COD_FABRICANTE, FLAG_ARQUIVO_FTP, DSC_ARQUIVO, DSC_CAMINHO, DSC_ARQUIVO_FTP, DSC_USUARIO, PWD_ARQUIVO_FTP, FLG_PASSIVE, FLG_COMUNICACAO) " &
                          "VALUES ('50', @FLAG, @ARQ, @CAMINHO, @HOST, @USER, CONVERT(VARBINARY(50), CONVERT(VARCHAR(50), @SENHA)), 'S', @COM)",
                          "@FLAG", sFlag, "@ARQ", sArquivo, "@CAMINHO", sCaminho, "@HOST", sHost, "@USER", sUsuario, "@SENHA", sSenha, "@COM", sComunicacao)
            Return CInt(oLoja.Ler("SELECT IDE_ARQUIVO_FTP FROM TB_ARQUIVO_FTP WHERE COD_FABRICANTE = '50' AND FLAG_ARQUIVO_FTP = @FLAG", "@FLAG", sFlag).Rows(0)(0))
        End Function

        ''' <summary>Layout fields of the file: record, its first line, field name, type, table and column it fills, start and size (2 implied decimals).</summary>
        Private Sub Layout(ByVal iFtp As Integer, ByVal sFlag As String, ByVal ParamArray aCampos()() As Object)
            For iCampo As Integer = 0 To aCampos.Length - 1
                Dim aCampo() As Object = aCampos(iCampo)
                oLoja.Executa("INSERT INTO TB_CAMPOS (DSC_CAMPO, FLAG_CAMPO, FLAG_TIPO, IDE_CAMPO, DSC_TABELA, DSC_CAMPO_TABELA) VALUES (@DSC, @FLG, @TIPO, @IDE, @TAB, @COL) " &
                              "INSERT INTO TB_ARQUIVO_LAYOUT (COD_ARQUIVO_FTP, COD_CAMPO, DSC_DESCRICAO, NUM_INICIO, NUM_FINAL, NUM_TAMANHO, QTA_CASAS, FLAG_DECIMAL, FLAG_ARQUIVO_LAYOUT, FLAG_REGISTRO, QTA_REGISTRO, NUM_SEQ) " &
                              "SELECT @FTP, COD_CAMPO, @DSC, @INI, @FIM, @TAM, 2, 'N', @ARQ, @REG, @QTA, @IDE FROM TB_CAMPOS WHERE FLAG_CAMPO = @FLG AND IDE_CAMPO = @IDE",
                              "@FTP", iFtp, "@ARQ", sFlag, "@FLG", sFlag & CStr(aCampo(0)), "@REG", aCampo(0), "@QTA", aCampo(1), "@IDE", iCampo + 1,
                              "@DSC", aCampo(2), "@TIPO", aCampo(3), "@TAB", aCampo(4), "@COL", aCampo(5),
                              "@INI", CStr(aCampo(6)), "@FIM", CStr(CInt(aCampo(6)) + CInt(aCampo(7)) - 1), "@TAM", CStr(aCampo(7)))
            Next
        End Sub

        ''' <summary>Answers the program's own message window (SMessages) showing sTexto with the button captioned sBotao.</summary>
        Private Shared Function Escolhe(ByVal sTexto As String, ByVal sBotao As String) As Func(Of Form, Boolean)
            Return Passos.Em(Of Auxiliares.FormMessage)(
                Sub(oForm)
                    Assert.Contains(sTexto, oForm.Controls.OfType(Of Label).First.Text)
                    oForm.Controls.OfType(Of FlowLayoutPanel).First.Controls.OfType(Of Button).First(Function(b) b.Text = sBotao).PerformClick()
                End Sub)
        End Function

        ''' <summary>Closes the message box whatever it says (the time the update took).</summary>
        Private Shared Function Fecha() As Func(Of Form, Boolean)
            Return Function(oTopo)
                       If Passos.Mensagem(oTopo) Is Nothing Then Return False
                       oTopo.Controls.OfType(Of Button).First.PerformClick()
                       Return True
                   End Function
        End Function

        ''' <summary>Opens the screen as the menu does and plays the user through aPassos, then leaves with Esc.</summary>
        Private Shared Sub Comunicar(ByVal ParamArray aPassos() As Func(Of Form, Boolean))
            Using oForm As New FormPre001.FormPre001
                Dim lsPassos As New List(Of Func(Of Form, Boolean)) From {
                    Passos.Em(Of FormPre001.FormPre001)(Sub(f) Passos.Tecla(Passos.Controle(Of DataGridView)(f, "FornecedorDataGridView"), Keys.Enter))}
                lsPassos.AddRange(aPassos)
                lsPassos.Add(Passos.Em(Of FormPre001.FormPre001)(Sub(f) Passos.Tecla(f, Keys.Escape)))
                Passos.Executar(Sub() oForm.ShowDialog(), lsPassos.ToArray)
            End Using
        End Sub

        ''' <summary>The supplier's row clicked and Enter typed through the display, once the list is on it, opens the supplier: the update's choice is asked; once it is cancelled, the list holds the keyboard again and Escape typed leaves it.</summary>
        <Fact>
        Public Sub FornecedorAbertoComCliqueEEnter()
            Fornecedor("F", "", "", "senha")
            Using oForm As New FormPre001.FormPre001
                Passos.Executar(Sub() oForm.ShowDialog(),
                                Function(f)
                                    If Not TypeOf f Is FormPre001.FormPre001 OrElse Not P074.Roteiro.Mostrada(f) Then Return False
                                    Dim oGrade = Passos.Controle(Of DataGridView)(f, "FornecedorDataGridView")
                                    Teclado.Clica(oGrade, oGrade.GetCellDisplayRectangle(oGrade.Columns("Descricao").Index, 0, False))
                                    Teclado.Envia(f, "Return")
                                    Return True
                                End Function,
                                Escolhe("Selecione uma Opção", "Cancelar"),
                                Passos.Em(Of FormPre001.FormPre001)(Sub(f)
                                                                        Assert.True(Passos.Controle(Of DataGridView)(f, "FornecedorDataGridView").Focused)
                                                                        Teclado.Tecla(f, "Escape")
                                                                    End Sub))
            End Using
        End Sub

        ''' <summary>Prices from the supplier's web server, with sSenha as the supplier's password and sCnpj as the store's: the update asked for, then aPassos.</summary>
        Private Sub PrecoDaWeb(ByVal sSenha As String, ByVal sCnpj As String, ByVal ParamArray aPassos() As Func(Of Form, Boolean))
            Fornecedor("W", "http://127.0.0.1:" & oServidor.PortaHttp & "/", "", sSenha)
            Auxiliares.Publicas.drEmpresa("NRO_CNPJ") = sCnpj
            Comunicar({Escolhe("Selecione uma Opção", "Preço"),
                       Escolhe("Fixa Margem", "Não"),
                       Passos.Responde("Confirma  Comunicação Com WebServer ?", "Yes")}.Concat(aPassos).ToArray)
        End Sub

        ''' <summary>The iProdutos products of the file, all picked with F6, saved with F12.</summary>
        Private Shared Function Seleciona(Optional ByVal iProdutos As Integer = 1) As Func(Of Form, Boolean)
            Return Passos.Em(Of FormPre001.FormVisualiza)(
                Sub(f)
                    Assert.Equal(iProdutos, Passos.Controle(Of DataGridView)(f, "DadosDataGridView").RowCount)
                    Passos.Tecla(f, Keys.F6)
                    Passos.Tecla(f, Keys.F12)
                End Sub)
        End Function

        Private Function Preco() As DataRow
            Return oLoja.Ler("SELECT VALOR_VENDA, VALOR_COMPRA FROM TB_PRODUTO_ESTOQUE WHERE COD_LOJA = '0001' AND COD_PRODUTO = @PROD", "@PROD", Produto).Rows(0)
        End Function

        ''' <summary>A price file left in the supplier's folder, with no FTP settings: its prices replace the product's.</summary>
        <Fact>
        Public Sub ArquivoLocalAtualizaPrecos()
            Fornecedor("F", "", "", "senha")
            File.WriteAllText(sArquivos & "PRECO.TXT", Produto & "0000001250" & "0000000800" & vbCrLf)
            Comunicar(Escolhe("Selecione uma Opção", "Preço"),
                      Escolhe("Fixa Margem", "Não"),
                      Escolhe("PRECO.TXT", "Atualizar"),
                      Seleciona(),
                      Passos.Responde("Imprime Etiqueta ?", "No"),
                      Fecha())
            Assert.Equal(12.5D, CDec(Preco()("VALOR_VENDA")))
            Assert.Equal(8D, CDec(Preco()("VALOR_COMPRA")))
        End Sub

        ''' <summary>The supplier's FTP server holds the file: it is downloaded with the supplier's host, user and password, then applied.</summary>
        <Fact>
        Public Sub ArquivoDoFtpAtualizaPrecos()
            Fornecedor("F", "127.0.0.1:" & oServidor.PortaFtp, ServidorFornecedor.Usuario, ServidorFornecedor.Senha)
            File.WriteAllText(Path.Combine(oServidor.Pasta, "PRECO.TXT"), Produto & "0000001390" & "0000000910" & vbCrLf)
            Comunicar(Escolhe("Selecione uma Opção", "Preço"),
                      Escolhe("Fixa Margem", "Não"),
                      Passos.Responde("Confirma  Download do Arquivo ?", "Yes"),
                      Escolhe("PRECO.TXT", "Atualizar"),
                      Seleciona(),
                      Passos.Responde("Imprime Etiqueta ?", "No"),
                      Fecha())
            Assert.Equal(13.9D, CDec(Preco()("VALOR_VENDA")))
            Assert.Equal(9.1D, CDec(Preco()("VALOR_COMPRA")))
        End Sub

        ''' <summary>
        ''' The supplier's web server answers the store's CNPJ and the supplier's password with its
        ''' price list in pages; the prices at the ICMS rate typed (18%) are laid out as the file.
        ''' </summary>
        <Fact>
        Public Sub ServidorWebAtualizaPrecos()
            PrecoDaWeb(ServidorFornecedor.Senha, "12345678000190",
                      Passos.Em(Of FormPre001.FormAliq)(Sub(f)
                                                            Passos.Controle(Of TextBox)(f, "AliquotaTextBox").Text = "18"
                                                            Passos.Tecla(f, Keys.Enter)
                                                        End Sub),
                      Escolhe("PRECO.TXT", "Atualizar"),
                      Seleciona(3),
                      Passos.Responde("Imprime Etiqueta ?", "No"),
                      Fecha())
            Assert.Equal(14.75D, CDec(Preco()("VALOR_VENDA")))
            Assert.Equal(8.5D, CDec(Preco()("VALOR_COMPRA")))
        End Sub

        ''' <summary>
        ''' A file with the new cost only: answering "Sim" to "Fixa Margem" keeps the product's margin
        ''' and raises the sale price to it; "Não" keeps the sale price and the margin follows.
        ''' </summary>
        <Theory>
        <InlineData("Sim", 15, 66.67)>
        <InlineData("Não", 10, 11.11)>
        Public Sub CustoNovoComOuSemMargemFixa(ByVal sFixa As String, ByVal dVenda As Decimal, ByVal dMargem As Decimal)
            Layout(Arquivo("P", "PRECO.TXT", sArquivos, "F", "", "", "senha"), "P",
                   New Object() {"P", 1, "CÓDIGO DO PRODUTO", "S", "TB_PRODUTO_BASICO", "COD_PRODUTO", 0, 13},
                   New Object() {"P", 1, "VALOR DE COMPRA", "D", "TB_PRODUTO_ESTOQUE", "VALOR_COMPRA", 13, 10})
            File.WriteAllText(sArquivos & "PRECO.TXT", Produto & "0000000900" & vbCrLf)
            Comunicar(Escolhe("Selecione uma Opção", "Preço"),
                      Escolhe("Fixa Margem", sFixa),
                      Escolhe("PRECO.TXT", "Atualizar"),
                      Seleciona(),
                      Passos.Responde("Imprime Etiqueta ?", "No"),
                      Fecha())
            Dim drPreco As DataRow = oLoja.Ler("SELECT VALOR_VENDA, VALOR_COMPRA, PER_MARGEM FROM TB_PRODUTO_ESTOQUE WHERE COD_LOJA = '0001' AND COD_PRODUTO = @PROD", "@PROD", Produto).Rows(0)
            Assert.Equal(9D, CDec(drPreco("VALOR_COMPRA")))
            Assert.Equal(dVenda, Math.Round(CDec(drPreco("VALOR_VENDA")), 2))
            Assert.Equal(dMargem, Math.Round(CDec(drPreco("PER_MARGEM")), 2))
        End Sub

        ''' <summary>A supplier set to register products ("T"): a product of the file the store lacks is created with the file's prices, in the store.</summary>
        <Fact>
        Public Sub FornecedorQueCadastraCriaOProdutoNovo()
            oLoja.Executa("UPDATE TB_FABRICANTE SET FLAG_CADASTRO = 'T' WHERE COD_FABRICANTE = '50'")
            Fornecedor("F", "", "", "senha")
            File.WriteAllText(sArquivos & "PRECO.TXT", "7891000000028" & "0000000520" & "0000000310" & vbCrLf)
            Comunicar(Escolhe("Selecione uma Opção", "Preço"),
                      Escolhe("Fixa Margem", "Não"),
                      Escolhe("PRECO.TXT", "Atualizar"),
                      Seleciona(),
                      Passos.Responde("Imprime Etiqueta ?", "No"),
                      Fecha())
            Dim dtNovo As DataTable = oLoja.Ler("SELECT VALOR_VENDA, VALOR_COMPRA, STATUS_PRODUTO FROM TB_PRODUTO_ESTOQUE WHERE COD_LOJA = '0001' AND COD_PRODUTO = '7891000000028'")
            Assert.Equal(1, dtNovo.Rows.Count)
            Assert.Equal(5.2D, CDec(dtNovo.Rows(0)("VALOR_VENDA")))
            Assert.Equal(3.1D, CDec(dtNovo.Rows(0)("VALOR_COMPRA")))
            Assert.Equal("A", dtNovo.Rows(0)("STATUS_PRODUTO").ToString)
        End Sub

        ''' <summary>
        ''' After the update the offer labels are printed (071's FormEtq001): the screen lists the products whose
        ''' price changed on the store's day; 5 typed in the quantity through the display and a PPLA layout of one
        ''' label a batch picked (FormEtq002), each label goes in turn to the printer port, a device that exists
        ''' (here a pipe, read as the printer reads it).
        ''' </summary>
        <Fact>
        Public Sub EtiquetasDosPrecosAlterados()
            Fornecedor("F", "", "", "senha")
            File.WriteAllText(sArquivos & "PRECO.TXT", Produto & "0000001250" & "0000000800" & vbCrLf)
            Auxiliares.Publicas.drEmpresa("DTA_FATURAMENTO") = Date.Today
            Dim sPorta As String = Path.Combine(oLoja.Pasta, "porta")
            Dim sLido As String = Path.Combine(oLoja.Pasta, "lido")
            Diagnostics.Process.Start("mkfifo", sPorta).WaitForExit()
            ' The printer reads the port from outside the program, as long as the port stands open.
            Dim oImpressora As Diagnostics.Process = Diagnostics.Process.Start(New Diagnostics.ProcessStartInfo("sh", "-c ""exec cat 0<> '" & sPorta & "' > '" & sLido & "'""") With {.UseShellExecute = False})
            Dim iEtiquetas As Func(Of Integer) = Function() File.ReadAllText(sLido).Split({"1911A1200500020DIPIRONA 500MG"}, StringSplitOptions.None).Length - 1
            oLoja.Executa("DELETE FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '097' INSERT INTO TB_ETIQUETAS (NRO_ETIQUETA, DSC_TAMANHO, DSC_IMPRESSORA, FLG_ETIQUETA, QTD_ETIQUETAS, FLG_BARRA) VALUES ('097', '30X20', 'ARGOX', 1, 1, 'N')")
            Almevik.ProPublicas.Configuracao(Nothing, "Etiqueta", "Saida da Impressora", sPorta, Almevik.ProPublicas.ConfiguracaoEnum.SeteShop, String.Empty, Almevik.ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.Local, "W")
            File.WriteAllLines(Path.Combine(oLoja.Pasta, "Etiqueta.ini"), {"[097]", "Columns=1", "CMDIMPRESSORA1=T=L;", "[097_RP]", "CMDIMPRESSORA1=T=E;", "[097_01]", "Campo1=C=DSC_PRODUTO;X=1911A1200500020;"})
            Dim lsEtiquetas As New List(Of String)
            Try
                Comunicar(Escolhe("Selecione uma Opção", "Preço"),
                          Escolhe("Fixa Margem", "Não"),
                          Escolhe("PRECO.TXT", "Atualizar"),
                          Seleciona(),
                          Passos.Responde("Imprime Etiqueta ?", "Yes"),
                          Passos.Em(Of Produto_Etiqueta.FormEtq001)(
                              Sub(f)
                                  Dim dg As DataGridView = Passos.Controle(Of DataGridView)(f, "ProdutoDataGridView")
                                  For Each oLinha As DataGridViewRow In dg.Rows
                                      lsEtiquetas.Add(oLinha.Cells(0).Value.ToString & " " & CDec(oLinha.Cells(2).Value).ToString("0.00", CultureInfo.InvariantCulture))
                                  Next
                                  Teclado.Clica(dg, dg.GetCellDisplayRectangle(dg.Columns("QTD").Index, 0, False))
                                  Teclado.Tecla(f, "5")
                                  Assert.Equal("5", dg.Rows(0).Cells("QTD").Value.ToString)
                                  Assert.True(CBool(dg.Rows(0).Cells("SEL").Value))
                                  Passos.Clica(f, "F12Button")
                              End Sub),
                          Passos.Em(Of Produto_Etiqueta.FormEtq002)(
                              Sub(f)
                                  Dim cb As ComboBox = Passos.Controle(Of ComboBox)(f, "EtiquetaComboBox")
                                  cb.SelectedItem = cb.Items.Cast(Of String).First(Function(s) s.StartsWith("097-"))
                                  ' F12 typed on the picker, whose window the user focuses as it opens.
                                  Teclado.Envia(f, "F12")
                              End Sub),
                          Passos.Em(Of Produto_Etiqueta.FormEtq001)(Sub(f) f.DialogResult = DialogResult.Cancel),
                          Fecha())
                Dim oFim As Date = Now.AddSeconds(10)
                While iEtiquetas() < 5 AndAlso Now < oFim
                    Thread.Sleep(50)
                End While
                Assert.Equal({Produto & " 12.50"}, lsEtiquetas)
                Assert.Equal(5, iEtiquetas())
            Finally
                oImpressora.Kill()
                oImpressora.Dispose()
                oLoja.Executa("DELETE FROM TB_ETIQUETAS WHERE NRO_ETIQUETA = '097' DELETE FROM TB_CONFIGURACAO WHERE DSC_SECAO = 'ETIQUETA'")
            End Try
        End Sub

        ''' <summary>
        ''' The supplier's promotion file: its header names the promotion, each item a product at a
        ''' fixed offer price; the picked products enter the promotion for the store at the discount
        ''' that price gives on the registered one.
        ''' </summary>
        <Fact>
        Public Sub ArquivoDePromocaoCriaAPromocao()
            Promocao()
            File.WriteAllText(Path.Combine(oLoja.Pasta, "promocao", "PROMO.TXT"),
                              "PRM050 OFERTA DO FORNECEDOR" & vbCrLf & Produto & "0000000850" & vbCrLf)
            Comunicar(Escolhe("Selecione uma Opção", "Promoção"),
                      Escolhe("PROMO.TXT", "Atualizar"),
                      Seleciona(),
                      Passos.Responde("Identifica Promoção?", "No"),
                      Fecha())
            Dim drPromo As DataRow = oLoja.Ler("SELECT DSC_PROMOCAO, FLAG_PROMOCAO, STATUS_PROMOCAO, FLAG_SHARE, FLAG_IDENTIFICA FROM TB_PROMOCAO WHERE COD_PROMOCAO = 'PRM050'").Rows(0)
            Assert.Equal({"OFERTA DO FORNECEDOR", "F", "A", "L", "N"}, drPromo.ItemArray.Select(Function(o) o.ToString.Trim).ToArray)
            Dim drProd As DataRow = oLoja.Ler("SELECT NRO_DESCONTO, VLR_FINAL FROM TB_PROMO_PRODUTO WHERE COD_PROMOCAO = 'PRM050' AND COD_PRODUTO = @PROD", "@PROD", Produto).Rows(0)
            Assert.Equal(15D, CDec(drProd("NRO_DESCONTO")))
            Assert.Equal(8.5D, CDec(drProd("VLR_FINAL")))
            Assert.Equal("0001", oLoja.Ler("SELECT COD_LOJA FROM TB_PROMO_LOJA WHERE COD_PROMOCAO = 'PRM050'").Rows(0)(0).ToString)
        End Sub

        ''' <summary>An offer price above the product's registered price is refused with a warning, and the product stays out of the promotion.</summary>
        <Fact>
        Public Sub PromocaoAcimaDoPrecoNaoEntra()
            Promocao()
            File.WriteAllText(Path.Combine(oLoja.Pasta, "promocao", "PROMO.TXT"),
                              "PRM050 OFERTA DO FORNECEDOR" & vbCrLf & Produto & "0000001200" & vbCrLf)
            Comunicar(Escolhe("Selecione uma Opção", "Promoção"),
                      Escolhe("PROMO.TXT", "Atualizar"),
                      Passos.Responde("DIPIRONA 500MG Valor de Cadastro R$ 10,00 Inferior a Promoção R$ 12,00", "OK"),
                      Seleciona(0))
            Assert.Equal(0, oLoja.Ler("SELECT COD_PRODUTO FROM TB_PROMO_PRODUTO").Rows.Count)
        End Sub

        ''' <summary>The supplier's promotion file, kept in its folder with no FTP settings: header line with code and name, items with product and offer price.</summary>
        Private Sub Promocao()
            Directory.CreateDirectory(Path.Combine(oLoja.Pasta, "promocao"))
            Layout(Arquivo("M", "PROMO.TXT", Path.Combine(oLoja.Pasta, "promocao", "PROMO.TXT"), "F", "", "", "senha"), "M",
                   New Object() {"C", 1, "CÓDIGO DA PROMOÇÃO", "S", "TB_PROMOCAO", "COD_PROMOCAO", 0, 7},
                   New Object() {"C", 1, "DESCRIÇÃO DA PROMOÇÃO", "S", "TB_PROMOCAO", "DSC_PROMOCAO", 7, 20},
                   New Object() {"P", 2, "CÓDIGO DO PRODUTO", "S", "TB_PROMO_PRODUTO", "COD_PRODUTO", 0, 13},
                   New Object() {"P", 2, "PREÇO DE OFERTA", "D", "TB_PROMO_PRODUTO", "NRO_DESCONTO", 13, 10})
        End Sub

        ''' <summary>The web server refuses the supplier's password: its message is shown and no price changes.</summary>
        <Fact>
        Public Sub ServidorWebRecusaASenha()
            PrecoDaWeb("outra", "12345678000190",
                      Passos.Em(Of FormPre001.FormAliq)(Sub(f) Passos.Tecla(f, Keys.Enter)),
                      Passos.Responde("Código de Erro: " & vbNewLine & "401" & vbNewLine & vbNewLine & "Menssagem: " & vbNewLine & "Senha inválida" & vbNewLine, "OK"))
            Assert.Equal(10D, CDec(Preco()("VALOR_VENDA")))
        End Sub

        ''' <summary>The store's CNPJ, which the web server identifies it by, is blank: nothing is asked of the server.</summary>
        <Fact>
        Public Sub ServidorWebSemCnpjNaoComunica()
            PrecoDaWeb(ServidorFornecedor.Senha, "",
                      Passos.Responde("CNPJ em Branco. Verifique!", "OK"))
            Assert.Equal(10D, CDec(Preco()("VALOR_VENDA")))
        End Sub

        ''' <summary>With FTP settings but no file name, nothing is downloaded.</summary>
        <Fact>
        Public Sub FtpSemNomeDeArquivoNaoBaixa()
            Layout(Arquivo("P", "", sArquivos, "F", "127.0.0.1:" & oServidor.PortaFtp, ServidorFornecedor.Usuario, ServidorFornecedor.Senha), "P",
                   New Object() {"P", 1, "CÓDIGO DO PRODUTO", "S", "TB_PRODUTO_BASICO", "COD_PRODUTO", 0, 13})
            Comunicar(Escolhe("Selecione uma Opção", "Preço"),
                      Escolhe("Fixa Margem", "Não"),
                      Passos.Responde("Confirma  Download do Arquivo ?", "Yes"),
                      Passos.Responde("Não Existe Nome de Arquivo Configurado !", "OK"))
            Assert.Empty(Directory.GetFiles(sArquivos.TrimEnd("\"c)))
        End Sub

        ''' <summary>A supplier whose price file has no layout fields: the screen says so and reads nothing.</summary>
        <Fact>
        Public Sub SemLayoutDePrecoAvisa()
            Arquivo("P", "PRECO.TXT", sArquivos, "F", "", "", "senha")
            Comunicar(Escolhe("Selecione uma Opção", "Preço"),
                      Escolhe("Fixa Margem", "Não"),
                      Passos.Responde("Não Existe Layout De Preço Configurado Para FORNECEDOR.", "OK"))
        End Sub

    End Class

    ''' <summary>
    ''' The supplier's FTP and web servers (stubs/Fornecedor) on free loopback ports, serving a folder
    ''' of its own that holds the web server's price list.
    ''' </summary>
    Public Class ServidorFornecedor
        Implements IDisposable

        Public Const Usuario As String = "loja"
        Public Const Senha As String = "preco50"
        Public ReadOnly PortaFtp As Integer = P021Banco.StandIn.PortaLivre()
        Public ReadOnly PortaHttp As Integer = P021Banco.StandIn.PortaLivre()
        Public ReadOnly Pasta As String = Path.Combine(Path.GetTempPath(), "fornecedor_" & Guid.NewGuid.ToString("N"))
        Private ReadOnly oProcesso As Diagnostics.Process

        Public Sub New()
            Directory.CreateDirectory(Pasta)
            File.WriteAllText(Path.Combine(Pasta, "precos.json"),
                              "[{""EAN"":""7891000000011"",""NOME"":""DIPIRONA"",""PF_18"":8.5,""PMC_18"":14.75}," &
                              "{""EAN"":""7891000000028"",""NOME"":""PARACETAMOL"",""PF_18"":3.1,""PMC_18"":5.2}," &
                              "{""EAN"":""7891000000035"",""NOME"":""IBUPROFENO"",""PF_18"":4,""PMC_18"":7}]")
            oProcesso = P021Banco.StandIn.Iniciar("Fornecedor", PortaFtp & " " & PortaHttp & " " & Usuario & " " & Senha & " """ & Pasta & """")
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            oProcesso.Kill()
            oProcesso.WaitForExit(5000)
            Directory.Delete(Pasta, True)
        End Sub

    End Class

End Namespace
