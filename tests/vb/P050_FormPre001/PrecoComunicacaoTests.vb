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
            oLoja.Executa("DELETE FROM TB_ARQUIVO_LAYOUT DELETE FROM TB_ARQUIVO_FTP DELETE FROM TB_CAMPOS WHERE FLAG_CAMPO = 'PP' " &
                          "DELETE FROM TB_FABRICANTE WHERE COD_FABRICANTE = '50' " &
                          "DELETE FROM TB_PRODUTO_ESTOQUE WHERE COD_PRODUTO = @PROD DELETE FROM TB_PRODUTO_BASICO WHERE COD_PRODUTO = @PROD " &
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
            oLoja.Executa("INSERT INTO TB_ARQUIVO_FTP (COD_FABRICANTE, FLAG_ARQUIVO_FTP, DSC_ARQUIVO, DSC_CAMINHO, DSC_ARQUIVO_FTP, DSC_USUARIO, PWD_ARQUIVO_FTP, FLG_PASSIVE, FLG_COMUNICACAO) " &
                          "VALUES ('50', 'P', 'PRECO.TXT', @CAMINHO, @HOST, @USER, CONVERT(VARBINARY(50), CONVERT(VARCHAR(50), @SENHA)), 'S', @COM)",
                          "@CAMINHO", sArquivos, "@HOST", sHost, "@USER", sUsuario, "@SENHA", sSenha, "@COM", sComunicacao)
            Dim iFtp As Integer = CInt(oLoja.Ler("SELECT IDE_ARQUIVO_FTP FROM TB_ARQUIVO_FTP WHERE COD_FABRICANTE = '50'").Rows(0)(0))
            For Each aCampo As Object() In {New Object() {1, "CÓDIGO DO PRODUTO", "S", "TB_PRODUTO_BASICO", "COD_PRODUTO", 0, 13},
                                           New Object() {2, "VALOR DE VENDA", "D", "TB_PRODUTO_ESTOQUE", "VALOR_VENDA", 13, 10},
                                           New Object() {3, "VALOR DE COMPRA", "D", "TB_PRODUTO_ESTOQUE", "VALOR_COMPRA", 23, 10}}
                oLoja.Executa("INSERT INTO TB_CAMPOS (DSC_CAMPO, FLAG_CAMPO, FLAG_TIPO, IDE_CAMPO, DSC_TABELA, DSC_CAMPO_TABELA) VALUES (@DSC, 'PP', @TIPO, @IDE, @TAB, @COL) " &
                              "INSERT INTO TB_ARQUIVO_LAYOUT (COD_ARQUIVO_FTP, COD_CAMPO, DSC_DESCRICAO, NUM_INICIO, NUM_FINAL, NUM_TAMANHO, QTA_CASAS, FLAG_DECIMAL, FLAG_ARQUIVO_LAYOUT, FLAG_REGISTRO, QTA_REGISTRO, NUM_SEQ) " &
                              "SELECT @FTP, COD_CAMPO, @DSC, @INI, @FIM, @TAM, 2, 'N', 'P', 'P', 1, @IDE FROM TB_CAMPOS WHERE FLAG_CAMPO = 'PP' AND IDE_CAMPO = @IDE",
                              "@FTP", iFtp, "@IDE", aCampo(0), "@DSC", aCampo(1), "@TIPO", aCampo(2), "@TAB", aCampo(3), "@COL", aCampo(4),
                              "@INI", CStr(aCampo(5)), "@FIM", CStr(CInt(aCampo(5)) + CInt(aCampo(6)) - 1), "@TAM", CStr(aCampo(6)))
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
            Fornecedor("W", "http://127.0.0.1:" & oServidor.PortaHttp & "/", "", ServidorFornecedor.Senha)
            Auxiliares.Publicas.drEmpresa("NRO_CNPJ") = "12345678000190"
            Comunicar(Escolhe("Selecione uma Opção", "Preço"),
                      Escolhe("Fixa Margem", "Não"),
                      Passos.Responde("Confirma  Comunicação Com WebServer ?", "Yes"),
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

    End Class

    ''' <summary>
    ''' The supplier's FTP and web servers (stubs/Fornecedor) on free loopback ports, serving a folder
    ''' of its own that holds the web server's price list.
    ''' </summary>
    Public Class ServidorFornecedor
        Implements IDisposable

        Public Const Usuario As String = "loja"
        Public Const Senha As String = "preco50"
        Public ReadOnly PortaFtp As Integer = PortaLivre()
        Public ReadOnly PortaHttp As Integer = PortaLivre()
        Public ReadOnly Pasta As String = Path.Combine(Path.GetTempPath(), "fornecedor_" & Guid.NewGuid.ToString("N"))
        Private ReadOnly oProcesso As Diagnostics.Process

        Public Sub New()
            Directory.CreateDirectory(Pasta)
            File.WriteAllText(Path.Combine(Pasta, "precos.json"),
                              "[{""EAN"":""7891000000011"",""NOME"":""DIPIRONA"",""PF_18"":8.5,""PMC_18"":14.75}," &
                              "{""EAN"":""7891000000028"",""NOME"":""PARACETAMOL"",""PF_18"":3.1,""PMC_18"":5.2}," &
                              "{""EAN"":""7891000000035"",""NOME"":""IBUPROFENO"",""PF_18"":4,""PMC_18"":7}]")
            Dim sDir As String = AppDomain.CurrentDomain.BaseDirectory
            While Not File.Exists(Path.Combine(sDir, "stubs", "Fornecedor", "bin", "Fornecedor.dll"))
                sDir = Path.GetDirectoryName(sDir.TrimEnd(Path.DirectorySeparatorChar))
            End While
            oProcesso = Diagnostics.Process.Start(New Diagnostics.ProcessStartInfo("dotnet", """" & Path.Combine(sDir, "stubs", "Fornecedor", "bin", "Fornecedor.dll") & """ " &
                                                  PortaFtp & " " & PortaHttp & " " & Usuario & " " & Senha & " """ & Pasta & """") With {
                                                  .UseShellExecute = False, .RedirectStandardOutput = True})
            Assert.Contains("listening", oProcesso.StandardOutput.ReadLine())
        End Sub

        Private Shared Function PortaLivre() As Integer
            Dim oLivre As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
            oLivre.Start()
            PortaLivre = CType(oLivre.LocalEndpoint, Net.IPEndPoint).Port
            oLivre.Stop()
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            oProcesso.Kill()
            oProcesso.WaitForExit(5000)
            Directory.Delete(Pasta, True)
        End Sub

    End Class

End Namespace
