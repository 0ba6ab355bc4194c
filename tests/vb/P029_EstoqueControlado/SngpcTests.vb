' Drives Gerar_XML end to end against a seeded store and the local SNGPC service, checking the
' dialogs it shows, the zip it leaves in the store's SNGPC folder and the send log enviados.json.
' Before each test the constructor switches to pt-BR and rebuilds the seed: one controlled product
' with its MS registration, one supplier, one pharmacist user holding the service login with
' access to store 0001, and one April 2024 entry on invoice 5501. Dispose restores the culture.
' Gerar runs an option over April 2024 and returns the dialog texts in order, answering each
' through Transmite.
Imports System.Globalization
Imports System.IO
Imports System.IO.Compression
Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms
Imports System.Xml.Linq
Imports Estoque_Controlado
Imports Xunit

Namespace P029

    ''' <summary>
    ''' The SNGPC file as the report menu (FormBrowse, SNGPC) asks Gerar_XML for it: the period's
    ''' controlled movements read from the store's database, written as XML, zipped, hashed and sent
    ''' with the pharmacist's login to the service, the send kept in SNGPC\enviados.json.
    ''' </summary>
    Public Class SngpcTests
        Implements IClassFixture(Of P021Banco.StandIn), IClassFixture(Of Sngpc), IDisposable

        ''' <summary>
        ''' Shared by the seed and the XML assertions. The registration has 13 digits, and one test
        ''' swaps in a 12-digit value to get the invalid-registration reply.
        ''' </summary>
        Private Const Produto As String = "7891000000035"
        Private Const RegistroMS As String = "1008501230041"
        Private ReadOnly oLoja As P042.Loja
        ''' <summary>
        ''' Captured by the field initializer before the constructor body switches to pt-BR, so
        ''' Dispose can restore the runner's culture.
        ''' </summary>
        Private ReadOnly oCultura As CultureInfo = Thread.CurrentThread.CurrentCulture

        Public Sub New(ByVal oFixture As P021Banco.StandIn, ByVal oSngpc As Sngpc)
            oLoja = New P042.Loja(oFixture)
            Thread.CurrentThread.CurrentCulture = New CultureInfo("pt-BR")
            ' One batch deletes and then reinserts the seed rows, so each test starts from the
            ' same rows whatever the previous test changed. The movement is a received entry ('R',
            ' 'E') of 2 with a pack of 6 and lot L2404. It is dated 10 April, which puts it inside
            ' the period Gerar asks for. Parameters follow the SQL as name/value pairs.
            oLoja.Executa("DELETE FROM TB_ITENS_MOVIMENTACAO WHERE COD_LOJA = '0001' " &
                          "DELETE FROM TB_NOTA WHERE COD_LOJA = '0001' " &
                          "DELETE FROM TB_CONTROLADO WHERE COD_PRODUTO = @P " &
                          "DELETE FROM TB_PRODUTO_ESTOQUE WHERE COD_PRODUTO = @P " &
                          "DELETE FROM TB_PRODUTO_BASICO WHERE COD_PRODUTO = @P " &
                          "DELETE FROM TB_FABRICANTE WHERE COD_FABRICANTE = '901' " &
                          "DELETE FROM TB_ACESSOS WHERE COD_USUARIO_SISTEMA = '901' " &
                          "DELETE FROM TB_USUARIO_SISTEMA WHERE COD_USUARIO_SISTEMA = '901' " &
                          "UPDATE TB_EMPRESAS SET NRO_CNPJ = '12345678000195' WHERE COD_LOJA = '0001' " &
                          "INSERT INTO TB_PRODUTO_BASICO (COD_PRODUTO, DSC_PRODUTO, COD_UNIDADE) VALUES (@P, 'ALPRAZOLAM 1MG 30 CP', 'CX') " &
                          "INSERT INTO TB_PRODUTO_ESTOQUE (COD_PRODUTO, COD_LOJA, FLAG_CONTROLE, QTA_ESTOQUE) VALUES (@P, '0001', 'S', 12) " &
                          "INSERT INTO TB_CONTROLADO (COD_PRODUTO, COD_MS, COD_LOJA, COD_RECEITUARIO, FLG_SNGPC) VALUES (@P, @MS, '0001', '03', 'S') " &
                          "INSERT INTO TB_FABRICANTE (COD_FABRICANTE, DSC_FANTASIA, CNPJCPF) VALUES ('901', 'DISTRIBUIDORA', '98765432000198') " &
                          "INSERT INTO TB_USUARIO_SISTEMA (COD_USUARIO_SISTEMA, DSC_USUARIO_SISTEMA, NRO_CGCPF, EMAIL, PWD_SNGPC, DSC_LOJAS) VALUES ('901', 'FARMACEUTICA', '12345678909', @EMAIL, @SENHA, '0001;') " &
                          "INSERT INTO TB_ACESSOS (COD_USUARIO_SISTEMA, ID_MODULO, COD_LOJA) VALUES ('901', 487, '0001') " &
                          "INSERT INTO TB_NOTA (NRO_NOTA, COD_LOJA, DTA_HRA_NOTA, COD_RELACIONA, NRO_CNPJ) VALUES ('5501', '0001', @DATA, '901', '98765432000198') " &
                          "INSERT INTO TB_ITENS_MOVIMENTACAO (COD_LOJA, NRO_MOVIMENTACAO, DTA_MOVIMENTACAO, COD_PRODUTO, IDE_SEQFIS, FLG_MOVIMENTACAO, FLG_OPERACAO, QTD_PEDIDO, QTD_EMBALAGEM, NRO_LOTE, FLG_CONTROLE) " &
                          "VALUES ('0001', '5501', @DATA, @P, 1, 'R', 'E', 2, 6, 'L2404', 'S')",
                          "@P", Produto, "@MS", RegistroMS, "@EMAIL", Sngpc.Email, "@SENHA", Sngpc.Senha, "@DATA", New Date(2024, 4, 10))
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Thread.CurrentThread.CurrentCulture = oCultura
            oLoja.Dispose()
        End Sub

        ''' <summary>The text of a message box (Mono keeps it in the form), else the form's title.</summary>
        Private Shared Function Texto(ByVal f As Form) As String
            ' The message-box form keeps its text in the private field msgbox_text, so that field
            ' is read by reflection. Any form that lacks the field falls back to its title.
            Dim oCampo As FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
            Return If(oCampo Is Nothing, f.Text, CStr(oCampo.GetValue(f)))
        End Function

        ''' <summary>Runs Gerar_XML.Main for the option as FormBrowse does; resposta answers each dialog by its text.</summary>
        Private Shared Function Gerar(ByVal sOpcao As String, ByVal resposta As Func(Of String, DialogResult)) As List(Of String)
            Dim lTextos As New List(Of String)
            Using oTela As New Form
                ' A throwaway form serves as owner. The period is fixed as yyyyMMdd strings,
                ' matching the 20240401_20240430 in the zip name the tests expect.
                Dim oXml As New Gerar_XML(oTela) With {._opcao = sOpcao, ._sDataInicio = "20240401", ._sDataFim = "20240430"}
                P003.Tela.Durante(Function()
                                      oXml.Main()
                                      Return True
                                  End Function,
                                  Sub(f)
                                      ' These alerts are neither recorded nor answered, so they
                                      ' never appear in the returned list.
                                      If TypeOf f Is Auxiliares.FrmShowAlert Then Return
                                      Dim sTexto As String = If(TypeOf f Is FormMsg, CType(f, FormMsg).rtMensagem.Text, Texto(f))
                                      lTextos.Add(sTexto)
                                      ' Setting DialogResult ends a modal dialog. FormMsg is also
                                      ' closed explicitly.
                                      f.DialogResult = resposta(sTexto)
                                      If TypeOf f Is FormMsg Then f.Close()
                                  End Sub)
            End Using
            Return lTextos
        End Function

        Private Shared Function Transmite(ByVal sTexto As String) As DialogResult
            ' Declines only a prompt whose text mentions Insumo and confirms every other one, so
            ' sends, warnings and questions go ahead.
            Return If(sTexto.Contains("Insumo"), DialogResult.No, DialogResult.Yes)
        End Function

        Private Function Pasta() As String
            Return Path.Combine(oLoja.Pasta, "SNGPC")
        End Function

        <Fact>
        Public Sub MovimentacaoDoPeriodoViraXmlSNGPCEnviadoAAnvisa()
            ' Option S generates and sends the file. The seeded entry must surface as 12, both in
            ' the counts dialog and in quantidadeMedicamento.
            Dim lTextos As List(Of String) = Gerar("S", AddressOf Transmite)

            Assert.Contains(lTextos, Function(s) s.Contains("Entradas : 12"))
            Assert.Contains(lTextos, Function(s) s.ToLower.Contains("arquivo recebido com sucesso"))
            Dim sZip As String = Path.Combine(Pasta(), "SNGPC_MV_20240401_20240430.zip")
            Assert.True(File.Exists(sZip))
            ' Only the zip may remain: no loose .xml of the same name is allowed once packing is
            ' done.
            Assert.False(File.Exists(Path.ChangeExtension(sZip, ".xml")))
            Dim oXml As XDocument
            ' Single throws unless the archive holds exactly one entry; that entry's text is
            ' parsed as the SNGPC document.
            Using oZip As ZipArchive = ZipFile.OpenRead(sZip), oLeitor As New StreamReader(oZip.Entries.Single.Open)
                oXml = XDocument.Parse(oLeitor.ReadToEnd)
            End Using
            Dim ns As XNamespace = "urn:sngpc-schema"
            ' The header carries the store CNPJ set in the constructor. The period start arrives
            ' as 20240401 and must come out as 2024-04-01.
            Assert.Equal("12345678000195", oXml.Root.Element(ns + "cabecalho").Element(ns + "cnpjEmissor").Value)
            Assert.Equal("2024-04-01", oXml.Root.Element(ns + "cabecalho").Element(ns + "dataInicio").Value)
            ' Exactly one entry element is expected. Its invoice, origin CNPJ, registration, lot
            ' and quantity must match the seeded rows.
            Dim oEntrada As XElement = oXml.Descendants(ns + "entradaMedicamentos").Single
            Assert.Equal("5501", oEntrada.Descendants(ns + "numeroNotaFiscal").Single.Value)
            Assert.Equal("98765432000198", oEntrada.Descendants(ns + "cnpjOrigem").Single.Value)
            Assert.Equal(RegistroMS, oEntrada.Descendants(ns + "registroMSMedicamento").Single.Value)
            Assert.Equal("L2404", oEntrada.Descendants(ns + "numeroLoteMedicamento").Single.Value)
            Assert.Equal("12", oEntrada.Descendants(ns + "quantidadeMedicamento").Single.Value)
            Dim sEnviados As String = File.ReadAllText(Path.Combine(Pasta(), "enviados.json"))
            ' The log is matched as raw JSON text, so these asserts depend on there being no
            ' whitespace between key and value.
            Assert.Contains("""Enviado"":""S""", sEnviados)
            Assert.Contains("""Tipo"":""MV""", sEnviados)

            ' The query (Alt+C) of the accepted file: the service has no validation message for it,
            ' the file is shown with its period and marked valid.
            Dim lConsulta As List(Of String) = Gerar("C", AddressOf Transmite)
            ' The hash is pulled from the log with a regex. The query must show exactly one dialog
            ' naming that hash and the period start as 01/04/2024, after which the log's Enviado
            ' flag reads V instead of S.
            Dim sHash As String = Text.RegularExpressions.Regex.Match(sEnviados, """Hash"":""(\w+)""").Groups(1).Value
            Assert.True(lConsulta.Count = 1 AndAlso sHash <> "" AndAlso lConsulta(0).Contains(sHash) AndAlso lConsulta(0).Contains("01/04/2024"), String.Join(vbLf, lConsulta))
            Assert.Contains("""Enviado"":""V""", File.ReadAllText(Path.Combine(Pasta(), "enviados.json")))
        End Sub

        <Fact>
        Public Sub RegistroMSForaDoPadraoAvisaEAConsultaTrazARecusaDaAnvisa()
            ' Dropping the last digit leaves a 12-digit registration. The send only warns about
            ' it, and the service's refusal arrives later through the query.
            oLoja.Executa("UPDATE TB_CONTROLADO SET COD_MS = '100850123004' WHERE COD_PRODUTO = @P", "@P", Produto)
            Dim lEnvio As List(Of String) = Gerar("S", AddressOf Transmite)
            ' The MS-code warning (answered Continuar) comes before the counts.
            Assert.Equal("Atenção", lEnvio(1))
            Assert.Contains(lEnvio, Function(s) s.ToLower.Contains("arquivo recebido com sucesso"))

            Dim lConsulta As List(Of String) = Gerar("C", AddressOf Transmite)

            Assert.Contains(lConsulta, Function(s) s.Contains("Registro MS inválido: '100850123004'"))
            Dim sEnviados As String = File.ReadAllText(Path.Combine(Pasta(), "enviados.json"))
            Assert.Contains("""Enviado"":""I""", sEnviados)
            Assert.Contains("Registro MS inválido", sEnviados)
        End Sub

        ''' <summary>A lot holding an ampersand is written escaped: the file is accepted and gives the lot back as stored.</summary>
        <Fact>
        Public Sub LoteComEComercialViraXmlValido()
            ' A raw ampersand is invalid in XML text, so the parse below succeeds only if the
            ' writer escaped it. Value then unescapes it back to L&2404.
            oLoja.Executa("UPDATE TB_ITENS_MOVIMENTACAO SET NRO_LOTE = 'L&2404' WHERE COD_PRODUTO = @P", "@P", Produto)

            Dim lTextos As List(Of String) = Gerar("S", AddressOf Transmite)

            Assert.Contains(lTextos, Function(s) s.ToLower.Contains("arquivo recebido com sucesso"))
            Using oZip As ZipArchive = ZipFile.OpenRead(Path.Combine(Pasta(), "SNGPC_MV_20240401_20240430.zip")), oLeitor As New StreamReader(oZip.Entries.Single.Open)
                Dim ns As XNamespace = "urn:sngpc-schema"
                Assert.Equal("L&2404", XDocument.Parse(oLeitor.ReadToEnd).Descendants(ns + "numeroLoteMedicamento").Single.Value)
            End Using
        End Sub

        <Fact>
        Public Sub SemFarmaceuticoDaLojaOuComSenhaErradaNadaSeEnvia()
            ' Moving the pharmacist's store list to 0002 leaves store 0001 without one. The only
            ' dialog is then the request to pick a responsible technician, and no zip is written.
            oLoja.Executa("UPDATE TB_USUARIO_SISTEMA SET DSC_LOJAS = '0002;' WHERE COD_USUARIO_SISTEMA = '901'")
            Assert.Equal({"Selecione o Técnico Responsável para essa Loja !"}, Gerar("S", AddressOf Transmite))
            Assert.False(Directory.EnumerateFiles(Pasta(), "*.zip").Any)

            ' With the store restored but a wrong service password, option U gets a single dialog
            ' with the login rejection, and nothing is logged.
            oLoja.Executa("UPDATE TB_USUARIO_SISTEMA SET DSC_LOJAS = '0001;', PWD_SNGPC = 'errada' WHERE COD_USUARIO_SISTEMA = '901'")
            Dim lTextos As List(Of String) = Gerar("U", AddressOf Transmite)
            Assert.Single(lTextos)
            Assert.StartsWith("Usuário ou senha inválidos.", lTextos(0))
            Assert.False(File.Exists(Path.Combine(Pasta(), "enviados.json")))
        End Sub

    End Class

End Namespace
