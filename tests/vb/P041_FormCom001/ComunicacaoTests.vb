' Drives the purchase communication screens end to end against a seeded database, then checks the
' file, FTP upload, supplier program and answer file they produce. The constructor empties the
' order and file-setting tables, seeds supplier 41 with an output folder and output layout through
' Layout, and switches to pt-BR culture, which Dispose restores. Each test adds order 123 with
' Pedido, then Comunicar opens FormCom001 and answers every window by its type until the dialog
' closes. Comunicar returns the captions of the message boxes, Arquivos lists the output folder,
' and FtpPassivo serves one upload on a background thread.
Imports System.Globalization
Imports System.IO
Imports System.Threading
Imports System.Windows.Forms
Imports Xunit

Namespace P041

    ''' <summary>
    ''' The purchase communication as the purchase menu opens it (060 formCompras
    ''' ComunicacaoButton_Click): the supplier chosen in FormCom001, its pending orders in
    ''' FormCom002, F12 builds each ticked order in the supplier's layout and hands the file on.
    ''' </summary>
    Public Class ComunicacaoTests
        Implements IClassFixture(Of P021Banco.StandIn), IDisposable

        ''' <summary>
        ''' Shared database helper for every step; created per test from the class fixture and
        ''' disposed in Dispose.
        ''' </summary>
        Private ReadOnly oLoja As P042.Loja
        Private ReadOnly sSaida As String
        ''' <summary>
        ''' Captured before the constructor changes it, so Dispose can put the thread's culture
        ''' back.
        ''' </summary>
        Private ReadOnly oCultura As CultureInfo = Thread.CurrentThread.CurrentCulture

        Public Sub New(ByVal oFixture As P021Banco.StandIn)
            oLoja = New P042.Loja(oFixture)
            ' The forms run on this thread, so the pt-BR culture applies to the values they format
            ' and parse.
            Thread.CurrentThread.CurrentCulture = New CultureInfo("pt-BR")
            ' The supplier's output folder, stored as DSC_CAMINHO below; Arquivos and the file
            ' assertions read from it.
            sSaida = Path.Combine(oLoja.Pasta, "pedidos")
            ' The whole batch runs as one command, so each test starts with no orders, no file
            ' settings and only the rows inserted here; the CNPJ set on store 0001 is what the
            ' header line must carry.
            oLoja.Executa("DELETE FROM TB_ARQUIVO_LAYOUT " &
                          "DELETE FROM TB_ARQUIVO_FTP " &
                          "DELETE FROM TB_PEDIDO_PRODUTO " &
                          "DELETE FROM TB_PEDIDO " &
                          "DELETE FROM TB_FABRICANTE WHERE COD_FABRICANTE = '41' " &
                          "DELETE FROM TB_CONFIGURACAO WHERE DSC_SECAO = 'LOJA0001' " &
                          "UPDATE TB_EMPRESAS SET NRO_CNPJ = '12345678000190' WHERE COD_LOJA = '0001' " &
                          "INSERT INTO TB_FABRICANTE (COD_FABRICANTE, DSC_FANTASIA, FLAG_PEDIDO, STATUS_FABRICANTE, FLAG_SISTEMA_PEDIDO) VALUES ('41', 'DISTRIBUIDORA', 'S', 'A', 'N') " &
                          "INSERT INTO TB_ARQUIVO_FTP (COD_FABRICANTE, FLAG_ARQUIVO_FTP, DSC_CAMINHO) VALUES ('41', 'S', @CAMINHO)",
                          "@CAMINHO", sSaida)
            ' The layout fields, as the program's start with a store seeds them.
            oLoja.Executa(Auxiliares.Script.Alimenta_Campos())
            ' The supplier's output layout: header, one line per product, footer.
            Layout(CInt(oLoja.Ler("SELECT IDE_ARQUIVO_FTP FROM TB_ARQUIVO_FTP WHERE COD_FABRICANTE = '41'").Rows(0)(0)), "S",
                   New Object() {"C", 1, "F", 0, "1", 1, 1, "", ""},
                   New Object() {"C", 1, "SC", 2, "", 2, 14, "", ""},
                   New Object() {"C", 1, "SC", 5, "", 16, 8, "0", "E"},
                   New Object() {"C", 1, "SC", 6, "", 24, 6, " ", "D"},
                   New Object() {"P", 2, "F", 0, "2", 1, 1, "", ""},
                   New Object() {"P", 2, "SP", 2, "", 2, 13, "", ""},
                   New Object() {"P", 2, "SP", 4, "", 15, 4, "0", "E"},
                   New Object() {"R", 3, "F", 0, "9", 1, 1, "", ""},
                   New Object() {"R", 3, "SR", 2, "", 2, 2, "0", "E"},
                   New Object() {"R", 3, "SR", 3, "", 4, 4, "0", "E"},
                   New Object() {"R", 3, "SR", 5, "", 8, 6, "0", "E"})
        End Sub

        ''' <summary>Layout fields of a file: record, line, field kind and number, fixed text, start, size, fill, alignment.</summary>
        Private Sub Layout(ByVal iFtp As Integer, ByVal sSentido As String, ParamArray aCampos()() As Object)
            ' Each array becomes one TB_ARQUIVO_LAYOUT row copied from the TB_CAMPOS entry picked
            ' by field kind and number; if no such field exists the SELECT inserts nothing and
            ' that column is silently absent from the file.
            For Each aCampo As Object() In aCampos
                ' NUM_FINAL is derived as start + size − 1; for start 2 and size 14 it is 15, so
                ' the CNPJ fills positions 2 to 15 and the order number begins at 16.
                oLoja.Executa("INSERT INTO TB_ARQUIVO_LAYOUT (COD_ARQUIVO_FTP, COD_CAMPO, DSC_DESCRICAO, NUM_INICIO, NUM_FINAL, NUM_TAMANHO, FLAG_COMPLETAR, FLAG_ALINHAR, QTA_CASAS, FLAG_DECIMAL, FLAG_ARQUIVO_LAYOUT, FLAG_REGISTRO, QTA_REGISTRO) " &
                              "SELECT @FTP, COD_CAMPO, @DSC, @INI, @FIM, @TAM, @COMP, @ALI, 0, 'N', @SENT, @REG, @QTA FROM TB_CAMPOS WHERE FLAG_CAMPO = @FLG AND IDE_CAMPO = @IDE",
                              "@FTP", iFtp, "@SENT", sSentido, "@REG", aCampo(0), "@QTA", aCampo(1), "@FLG", aCampo(2), "@IDE", aCampo(3), "@DSC", aCampo(4),
                              "@INI", CStr(aCampo(5)), "@FIM", CStr(CInt(aCampo(5)) + CInt(aCampo(6)) - 1), "@TAM", CStr(aCampo(6)), "@COMP", aCampo(7), "@ALI", aCampo(8))
            Next
        End Sub

        ''' <summary>
        ''' Culture is restored first so it comes back even if disposing the helper throws.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            Thread.CurrentThread.CurrentCulture = oCultura
            oLoja.Dispose()
        End Sub

        ''' <summary>Order 123 of the store to supplier 41, generated ('G') unless told, with two products.</summary>
        Private Sub Pedido(Optional ByVal sFlag As String = "G")
            ' The order total is 33, which equals 2 × 10.5 + 3 × 4 from the two product rows
            ' below; the footer's value field must carry it.
            oLoja.Executa("INSERT INTO TB_PEDIDO (COD_LOJA, COD_RELACIONA, FLAG_RELACIONA, NRO_PEDIDO, STATUS_PEDIDO, FLAG_PEDIDO, DTA_EMISSAO, VLR_BRUTO, VLR_LIQUIDO) " &
                          "VALUES ('0001', '41', 'F', '123', 'G', @FLAG, '20240429', 33, 33)", "@FLAG", sFlag)
            ' The identity is read back so the product rows can point at the order; NRO_PEDIDO
            ' '123' is unique because the constructor emptied TB_PEDIDO.
            Dim iPedido As Integer = CInt(oLoja.Ler("SELECT IDE_PEDIDO FROM TB_PEDIDO WHERE NRO_PEDIDO = '123'").Rows(0)(0))
            ' Quantities 2 and 3 are what the product lines and the footer total (0005) must show.
            oLoja.Executa("INSERT INTO TB_PEDIDO_PRODUTO (COD_PRODUTO, DSC_PRODUTO, IDE_PEDIDO, NRO_PEDIDO, COD_LOJA, NRO_CFOP, QTA_PEDIDA, VLR_VENDA) VALUES ('7891000000011', 'DIPIRONA 500MG', @IDE, '123', '0001', '1102', 2, 10.5) " &
                          "INSERT INTO TB_PEDIDO_PRODUTO (COD_PRODUTO, DSC_PRODUTO, IDE_PEDIDO, NRO_PEDIDO, COD_LOJA, NRO_CFOP, QTA_PEDIDA, VLR_VENDA) VALUES ('7891000000028', 'PARACETAMOL 750MG', @IDE, '123', '0001', '1102', 3, 4)",
                          "@IDE", iPedido)
        End Sub

        ''' <summary>
        ''' Opens the supplier list as the menu does and plays the user: clicks the supplier and presses Enter, ticks
        ''' every order and presses F12, names the file PEDIDO.TXT with supplier code 12345, and
        ''' answers the yes/no boxes with aRespostas in turn (Yes once they run out); naTabela sees
        ''' the file window first. Gives the captions of the boxes.
        ''' </summary>
        Private Function Comunicar(ByVal naTabela As Action(Of Form), ParamArray aRespostas() As DialogResult) As List(Of String)
            ' Captions of every box other than the known windows and FrmShowAlert, in the order
            ' they appeared.
            Dim lAvisos As New List(Of String)
            ' Answers are consumed in turn, one per box that has a Yes button; boxes without one
            ' get OK and take nothing from the queue.
            Dim oRespostas As New Queue(Of DialogResult)(aRespostas)
            ' HashSet.Add returns False for a window already handled, so each window is acted on
            ' once however often the callback sees it.
            Dim lVistos As New HashSet(Of Form)
            Dim oForm As New FormCom001.FormCom001
            ' The callback runs for the windows open while the dialog is up, and the call returns
            ' when FormCom001 closes.
            P003.Tela.Durante(Function() oForm.ShowDialog(),
                              Sub(f)
                                  If TypeOf f Is FormCom001.FormCom001 Then
                                      ' The supplier's row clicked and Enter, through the display once the list is on it.
                                      If P074.Roteiro.Mostrada(f) AndAlso lVistos.Add(f) Then
                                          Dim oGrade = P003.Tela.Controle(Of DataGridView)(f, "FornecedorDataGridView")
                                          ' The click lands inside the first row's Descricao cell,
                                          ' which is the only supplier row the constructor leaves
                                          ' active.
                                          Teclado.Clica(oGrade, oGrade.GetCellDisplayRectangle(oGrade.Columns("Descricao").Index, 0, False))
                                          Teclado.Tecla(f, "Return")
                                      End If
                                  ElseIf TypeOf f Is FormCom001.FormCom002 Then
                                      If lVistos.Add(f) Then
                                          ' Every pending order is ticked, so a run with no order
                                          ' simply finds no rows.
                                          For Each oLinha As DataGridViewRow In P003.Tela.Controle(Of DataGridView)(f, "PedidosDataGridView").Rows
                                              oLinha.Cells("SEL").Value = True
                                          Next
                                          ' F12 is posted rather than pressed, so it fires after
                                          ' this callback returns and any box it opens is answered
                                          ' on a later pass.
                                          f.BeginInvoke(New Action(Sub() P003.Tela.Tecla(f, Keys.F12)))
                                      End If
                                  ElseIf TypeOf f Is FormCom001.FormTabela Then
                                      If lVistos.Add(f) Then
                                          ' Runs before the file name and code are typed, so a
                                          ' caller sees what the window showed when it opened.
                                          If naTabela IsNot Nothing Then naTabela(f)
                                          P003.Tela.Controle(Of TextBox)(f, "ArquivoTextBox").Text = "PEDIDO.TXT"
                                          P003.Tela.Controle(Of TextBox)(f, "CodigoTextBox").Text = "12345"
                                          f.BeginInvoke(New Action(Sub() P003.Tela.Tecla(f, Keys.F12)))
                                      End If
                                  ElseIf Not TypeOf f Is Auxiliares.FrmShowAlert Then
                                      lAvisos.Add(f.Text)
                                      ' A box without a Yes button is closed with OK; otherwise
                                      ' the next queued answer is used, and Yes once the queue is
                                      ' empty.
                                      f.DialogResult = If(P003.Tela.Botao(f, DialogResult.Yes) Is Nothing, DialogResult.OK, If(oRespostas.Count > 0, oRespostas.Dequeue(), DialogResult.Yes))
                                  End If
                              End Sub)
            Return lAvisos
        End Function

        Private Function Arquivos() As String()
            ' A folder never created counts as empty, so tests expecting no file pass without it.
            If Not Directory.Exists(sSaida) Then Return New String() {}
            Return Directory.GetFiles(sSaida).Select(Function(s) Path.GetFileName(s)).ToArray
        End Function

        <Fact>
        Public Sub PedidoMontadoNoLayoutDoFornecedor()
            Pedido()

            ' No FTP is set for the supplier: when the user goes on, the order is marked
            ' transmitted and the file is kept in its folder.
            Dim lAvisos = Comunicar(Nothing)

            ' One box is expected, the notice shown when the supplier has no FTP host and the user
            ' goes on.
            Assert.Equal({"Atenção"}, lAvisos)
            Assert.Equal("T", oLoja.Ler("SELECT FLAG_PEDIDO FROM TB_PEDIDO WHERE NRO_PEDIDO = '123'").Rows(0)(0).ToString)
            Assert.Equal({"PEDIDO.TXT"}, Arquivos())
            ' Header: "1", the 14-digit CNPJ, order 123 zero-filled left to 8, code 12345
            ' space-filled right to 6. Each product: "2", the 13-digit code, quantity zero-filled
            ' to 4. Footer: "9", 02 product lines, 0005 units (2 + 3) and value 000033.
            Assert.Equal("1" & "12345678000190" & "00000123" & "12345 " & vbCrLf &
                         "2" & "7891000000011" & "0002" & vbCrLf &
                         "2" & "7891000000028" & "0003" & vbCrLf &
                         "9" & "02" & "0005" & "000033",
                         Text.Encoding.ASCII.GetString(File.ReadAllBytes(Path.Combine(sSaida, "PEDIDO.TXT"))))
        End Sub

        ''' <summary>
        ''' The supplier's FTP is set for passive transfers (FLG_PASSIVE S): the order goes up in
        ''' passive mode, the only one its server takes, and is marked transmitted.
        ''' </summary>
        <Fact>
        Public Sub PedidoEnviadoPorFtpNoModoPassivoDoFornecedor()
            Pedido()
            ' Port 0 lets the system pick a free port, which is then written into the supplier's
            ' FTP host.
            Dim oServidor As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
            oServidor.Start()
            Dim sRecebido As String = Nothing
            ' The server blocks on accept, so it runs on its own thread; IsBackground keeps a
            ' stuck server from holding the process open.
            Dim oFtp As New Thread(Sub() sRecebido = FtpPassivo(oServidor)) With {.IsBackground = True}
            oFtp.Start()
            oLoja.Executa("UPDATE TB_ARQUIVO_FTP SET DSC_ARQUIVO_FTP = @HOST, DSC_USUARIO = 'loja', PWD_ARQUIVO_FTP = CONVERT(VARBINARY(50), CONVERT(VARCHAR(50), 'senha')), FLG_PASSIVE = 'S'",
                          "@HOST", "127.0.0.1:" & CType(oServidor.LocalEndpoint, Net.IPEndPoint).Port)

            Dim lAvisos = Comunicar(Nothing)
            ' Waits at most 10 seconds, so a server that never got QUIT cannot hang the test.
            oFtp.Join(10000)
            oServidor.Stop()

            ' An upload error would show as a box with this caption.
            Assert.DoesNotContain("Erro FtpFile", lAvisos)
            ' Only the start is compared, since the server decodes with Encoding.Default and line
            ' endings are checked in the file test.
            Assert.StartsWith("1" & "12345678000190" & "00000123", sRecebido)
            Assert.Equal("T", oLoja.Ler("SELECT FLAG_PEDIDO FROM TB_PEDIDO WHERE NRO_PEDIDO = '123'").Rows(0)(0).ToString)
        End Sub

        ''' <summary>An FTP server on loopback for one upload that takes passive transfers only (PORT is refused); gives the file's text.</summary>
        Private Shared Function FtpPassivo(ByVal oServidor As Net.Sockets.TcpListener) As String
            Dim sRecebido As String = Nothing
            Dim oDados As Net.Sockets.TcpListener = Nothing
            Using oCliente = oServidor.AcceptTcpClient(), oLeitor As New StreamReader(oCliente.GetStream), oEscritor As New StreamWriter(oCliente.GetStream) With {.AutoFlush = True, .NewLine = vbCrLf}
                oEscritor.WriteLine("220 pronto")
                Do
                    Dim sLinha As String = oLeitor.ReadLine()
                    If sLinha Is Nothing Then Exit Do
                    ' The command is the first word, upper-cased; anything not listed below, such
                    ' as TYPE or CWD, gets a plain 200.
                    Select Case sLinha.Split(" "c)(0).ToUpper
                        Case "USER" : oEscritor.WriteLine("331 senha")
                        Case "PASS" : oEscritor.WriteLine("230 entrou")
                        Case "PWD" : oEscritor.WriteLine("257 ""/""")
                        ' Active-mode and extended commands are refused, so the upload only
                        ' succeeds if the client falls back to or starts with PASV.
                        Case "PORT", "EPRT", "EPSV" : oEscritor.WriteLine("500 somente passivo")
                        Case "PASV"
                            oDados = New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
                            oDados.Start()
                            Dim iPorta As Integer = CType(oDados.LocalEndpoint, Net.IPEndPoint).Port
                            ' The port is split into its high and low bytes as PASV requires; port
                            ' 50000 gives 195 (50000 \ 256) and 80 (50000 mod 256), since 195 ×
                            ' 256 + 80 = 50000.
                            oEscritor.WriteLine("227 Passivo (127,0,0,1," & (iPorta \ 256) & "," & (iPorta Mod 256) & ")")
                        Case "STOR"
                            oEscritor.WriteLine("150 envie")
                            ' Reads until the client closes the data connection, which ends the
                            ' file.
                            Using oConexao = oDados.AcceptTcpClient(), oArquivo As New StreamReader(oConexao.GetStream, Text.Encoding.Default)
                                sRecebido = oArquivo.ReadToEnd()
                            End Using
                            ' One listener serves one transfer; a later PASV opens a new one.
                            oDados.Stop()
                            oEscritor.WriteLine("226 recebido")
                        Case "QUIT"
                            oEscritor.WriteLine("221 fim")
                            Exit Do
                        Case Else : oEscritor.WriteLine("200 ok")
                    End Select
                Loop
            End Using
            ' Nothing when no STOR arrived.
            Return sRecebido
        End Function

        <Fact>
        Public Sub QuantidadeRepetidaNoProdutoERodapeSemCabecalho()
            ' Layout is called again to add a second quantity field at 19 to 22 on product lines,
            ' right after the first one at 15 to 18.
            Pedido()
            ' The quantity is written twice on each product line, and the file has no header.
            Layout(CInt(oLoja.Ler("SELECT IDE_ARQUIVO_FTP FROM TB_ARQUIVO_FTP WHERE COD_FABRICANTE = '41'").Rows(0)(0)), "S",
                   New Object() {"P", 2, "SP", 4, "", 19, 4, "0", "E"})
            ' Dropping the header rows leaves the file starting with the first product line.
            oLoja.Executa("DELETE FROM TB_ARQUIVO_LAYOUT WHERE FLAG_REGISTRO = 'C'")

            Comunicar(Nothing)

            ' Each product counts once in the footer, which starts its own line.
            Assert.EndsWith("2" & "7891000000028" & "0003" & "0003" & vbCrLf & "9" & "02" & "0005" & "000033",
                            File.ReadAllText(Path.Combine(sSaida, "PEDIDO.TXT"), Text.Encoding.Default))
        End Sub

        <Fact>
        Public Sub PedidoGeradoPelaCompraSaiEmArquivoSemEnvio()
            ' The order stays 'G' here, so this path must not mark it transmitted.
            Pedido()
            Dim lAvisos As New List(Of String)
            ' As the purchase screen hands on one order it has just made (023 FormCpa002 GeraTxt).
            Dim oForm As New FormCom001.FormCom002 With {
                ._drFabricante = oLoja.Ler("SELECT * FROM TB_FABRICANTE WHERE COD_FABRICANTE = '41'").Rows(0),
                ._sNroPedido = "123"}
            P003.Tela.Durante(Function() oForm.ShowDialog(),
                              Sub(f)
                                  If TypeOf f Is FormCom001.FormTabela Then
                                      ' No supplier code is typed, so its six positions come out
                                      ' as spaces.
                                      P003.Tela.Controle(Of TextBox)(f, "ArquivoTextBox").Text = "COMPRA.TXT"
                                      f.BeginInvoke(New Action(Sub() P003.Tela.Tecla(f, Keys.F12)))
                                  ElseIf Not TypeOf f Is FormCom001.FormCom002 AndAlso Not TypeOf f Is Auxiliares.FrmShowAlert Then
                                      lAvisos.Add(f.Text)
                                      f.DialogResult = DialogResult.OK
                                  End If
                              End Sub)

            Assert.Equal({"Atenção"}, lAvisos)
            Assert.Equal({"COMPRA.TXT"}, Arquivos())
            ' Six spaces where the code would be: the empty code space-filled to its size.
            Assert.StartsWith("1" & "12345678000190" & "00000123" & "      " & vbCrLf & "2" & "7891000000011" & "0002" & vbCrLf,
                              File.ReadAllText(Path.Combine(sSaida, "COMPRA.TXT"), Text.Encoding.Default))
            ' The order keeps 'G', so a file made from the purchase screen is not taken as sent.
            Assert.Equal("G", oLoja.Ler("SELECT FLAG_PEDIDO FROM TB_PEDIDO WHERE NRO_PEDIDO = '123'").Rows(0)(0).ToString)
        End Sub

        <Fact>
        Public Sub ProgramaDoFornecedorRecebeOArquivoEMarcaOPedidoTransmitido()
            Pedido()
            ' With the supplier's own program set, the file is handed to that program instead of
            ' FTP or the folder.
            oLoja.Executa("UPDATE TB_FABRICANTE SET FLAG_SISTEMA_PEDIDO = 'S', DSC_PEDIDO_PROGRAMA = '/bin/true' WHERE COD_FABRICANTE = '41'")

            Dim lAvisos = Comunicar(Nothing)

            ' No box at all appears when the program runs.
            Assert.Empty(lAvisos)
            Assert.Equal("T", oLoja.Ler("SELECT FLAG_PEDIDO FROM TB_PEDIDO WHERE NRO_PEDIDO = '123'").Rows(0)(0).ToString)
            ' The file handed to the program is removed once the order is marked.
            Assert.Empty(Arquivos())
        End Sub

        <Fact>
        Public Sub ProgramaDoFornecedorAusenteNaoGeraNemMarca()
            Pedido()
            ' A path in the test folder where no such program exists.
            oLoja.Executa("UPDATE TB_FABRICANTE SET FLAG_SISTEMA_PEDIDO = 'S', DSC_PEDIDO_PROGRAMA = @PRG WHERE COD_FABRICANTE = '41'",
                          "@PRG", Path.Combine(oLoja.Pasta, "envia.exe"))

            Dim lAvisos = Comunicar(Nothing)

            ' One notice, the order keeps 'G' and the folder stays empty, so nothing is written or
            ' marked when the program is missing.
            Assert.Equal({"Atenção"}, lAvisos)
            Assert.Equal("G", oLoja.Ler("SELECT FLAG_PEDIDO FROM TB_PEDIDO WHERE NRO_PEDIDO = '123'").Rows(0)(0).ToString)
            Assert.Empty(Arquivos())
        End Sub

        <Fact>
        Public Sub SegundoEnvioOfereceOArquivoEOCodigoGravados()
            Pedido()
            ' The first run sends the order and marks it 'T', so the second run finds it as
            ' already transmitted.
            Comunicar(Nothing)
            Dim sArquivo As String = Nothing, sCodigo As String = Nothing

            ' The order went out the first time, so it is resent; the outgoing file window opens first.
            Comunicar(Sub(f)
                                            ' Only the first file window is read; Comunicar
                                            ' overwrites these boxes right after this callback, so
                                            ' the read must happen here.
                                            If sArquivo Is Nothing Then
                                                sArquivo = P003.Tela.Controle(Of TextBox)(f, "ArquivoTextBox").Text
                                                sCodigo = P003.Tela.Controle(Of TextBox)(f, "CodigoTextBox").Text
                                            End If
                                        End Sub)

            ' Name and code typed in the first run come back as the window's initial values.
            Assert.Equal("PEDIDO.TXT", sArquivo)
            Assert.Equal("12345", sCodigo)
        End Sub

        <Fact>
        Public Sub SemPedidoParaTransmitirAvisaEFecha()
            ' No order is seeded, so the supplier has nothing pending.
            Dim lAvisos = Comunicar(Nothing)

            ' One notice and no file: the screen warns and closes without producing output.
            Assert.Equal({"Atenção"}, lAvisos)
            Assert.Empty(Arquivos())
        End Sub

        <Fact>
        Public Sub RetornoDoFornecedorBaixaOAtendidoEGeraPedidoDasFaltas()
            ' Seeded as 'T' so the order counts as already transmitted and the resend question
            ' comes up.
            Pedido("T")
            ' The answer is read through the supplier's input file setting and layout.
            Dim sEntrada As String = Path.Combine(oLoja.Pasta, "retornos")
            Directory.CreateDirectory(sEntrada)
            ' An 'E' (input) setting sits beside the 'S' one for the same supplier, pointing at
            ' the answers folder.
            oLoja.Executa("INSERT INTO TB_ARQUIVO_FTP (COD_FABRICANTE, FLAG_ARQUIVO_FTP, DSC_CAMINHO) VALUES ('41', 'E', @CAMINHO)", "@CAMINHO", sEntrada)
            ' Input layout: header "1" with the order number at 2 to 9; product lines "2" with the
            ' code at 2 to 14 and the served quantity at 15 to 18.
            Layout(CInt(oLoja.Ler("SELECT IDE_ARQUIVO_FTP FROM TB_ARQUIVO_FTP WHERE FLAG_ARQUIVO_FTP = 'E'").Rows(0)(0)), "E",
                   New Object() {"C", 1, "EC", 12, "1", 1, 1, "", ""},
                   New Object() {"C", 1, "EC", 5, "", 2, 8, "", ""},
                   New Object() {"P", 2, "EP", 7, "2", 1, 1, "", ""},
                   New Object() {"P", 2, "EP", 2, "", 2, 13, "", ""},
                   New Object() {"P", 2, "EP", 6, "", 15, 4, "", ""})
            ' Of 2 and 3 asked, 2 and 1 are served; the lines have a fixed width.
            File.WriteAllText(Path.Combine(sEntrada, "PEDIDO.TXT"), "100000123         " & vbCrLf & "278910000000110002" & vbCrLf & "278910000000280001" & vbCrLf)

            ' No resend; the answer file is processed.
            Dim lAvisos = Comunicar(Nothing, DialogResult.No, DialogResult.Yes)

            ' Three boxes in all: the two answered questions and one closing notice.
            Assert.Equal({"Atenção", "Atenção", "Atenção"}, lAvisos)
            ' 'R' marks the order whose answer was processed.
            Assert.Equal("R", oLoja.Ler("SELECT FLAG_PEDIDO FROM TB_PEDIDO WHERE NRO_PEDIDO = '123'").Rows(0)(0).ToString)
            Dim dt As DataTable = oLoja.Ler("SELECT COD_PRODUTO, QTA_ATENDIDA, QTA_PENDENTE FROM TB_PEDIDO_PRODUTO WHERE NRO_PEDIDO = '123' ORDER BY COD_PRODUTO")
            ' Served quantities come from the file: 2 and 1.
            Assert.Equal({2D, 1D}, dt.Rows.Cast(Of DataRow).Select(Function(r) CDec(r("QTA_ATENDIDA"))))
            ' Pending is asked minus served: 2 − 2 = 0 and 3 − 1 = 2.
            Assert.Equal({0D, 2D}, dt.Rows.Cast(Of DataRow).Select(Function(r) CDec(r("QTA_PENDENTE"))))
            ' The shortage becomes a new generated order to the same supplier.
            Dim dtFalta As DataTable = oLoja.Ler("SELECT P.FLAG_PEDIDO, I.COD_PRODUTO, I.QTA_PEDIDA FROM TB_PEDIDO P INNER JOIN TB_PEDIDO_PRODUTO I ON I.IDE_PEDIDO = P.IDE_PEDIDO WHERE P.NRO_PEDIDO <> '123' AND P.COD_RELACIONA = '41'")
            ' Only the product with a shortage, 7891000000028, goes into the new order, for its
            ' pending 2.
            Assert.Equal(1, dtFalta.Rows.Count)
            Assert.Equal("G", dtFalta.Rows(0)("FLAG_PEDIDO").ToString)
            Assert.Equal("7891000000028", dtFalta.Rows(0)("COD_PRODUTO").ToString)
            Assert.Equal(2D, CDec(dtFalta.Rows(0)("QTA_PEDIDA")))
        End Sub

    End Class

End Namespace
