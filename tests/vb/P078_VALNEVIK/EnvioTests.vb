Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports Almevik
Imports Auxiliares.Publicas
Imports Conexao
Imports Tests.P074
Imports VALNEVIK
Imports Xunit

Namespace P078

    ''' <summary>
    ''' The upload program as it starts (FormVALNEVIK, its send timer and threads): the store's day on
    ''' the local database (LOJA) goes up to the online one (WEB, named by Dados.cfg [Online]), both on
    ''' the stand-in; and an online database that can't be reached.
    ''' </summary>
    Partial Public Class EnvioTests
        Implements IClassFixture(Of P021Banco.StandIn)

        Private ReadOnly oBanco As P021Banco.StandIn
        Private Const Web As String = "WEB"

        Public Sub New(ByVal oFixture As P021Banco.StandIn)
            oBanco = oFixture
        End Sub

        Private Shared Function Cifra(ByVal sTexto As String) As String
            Return objAUX.Cript(sTexto, "X"c)
        End Function

        Private Sub Executa(ByVal sBanco As String, ByVal sTexto As String)
            Using oCn = oBanco.Conectar(sBanco)
                Assert.True(New ADOSeven.GenericSql().GenericExecSqlNonQuery(New GenericCommand(sTexto, oCn), False, False, True, False), sTexto)
            End Using
        End Sub

        Private Function Ler(ByVal sBanco As String, ByVal sTexto As String) As DataTable
            Dim dt As New DataTable
            Using oCn = oBanco.Conectar(sBanco)
                Assert.True(New ADOSeven.GenericSql().GenericReadSql(dt, New GenericCommand(sTexto, oCn), "Tabela"), sTexto)
            End Using
            Return dt
        End Function

        ''' <summary>
        ''' Runs the program from a working folder whose Dados.cfg names LOJA as the store's database and
        ''' sOnline (host,port and database) as the online one, playing aPassos on its screens, until bFim holds for its messages
        ''' or they hold the send's error; then stops its timers and threads as closing does, and puts the shared state back.
        ''' </summary>
        Private Function Rodar(ByVal sIpOnline As String, ByVal sBancoOnline As String, ByVal bFim As Func(Of String, Boolean), ParamArray aPassos() As Roteiro.Passo) As String
            Dim sAnterior As String = CurDir()
            Dim oCultura As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
            Dim sPasta As String = Path.Combine(Path.GetTempPath(), "valnevik_" & Guid.NewGuid.ToString("N"))
            Dim sMensagens As String = String.Empty
            Directory.CreateDirectory(sPasta)
            Dim aLocal = {"IP=" & Cifra("127.0.0.1," & oBanco.Porta), "Porta=" & Cifra(CStr(oBanco.Porta)), "Banco=" & Cifra(P021Banco.StandIn.Loja), "User=" & Cifra("sa"), "Senha=" & Cifra("senha")}
            Dim aOnline = {"IP=" & Cifra(sIpOnline), "Porta=" & Cifra(sIpOnline.Split(","c)(1)), "Banco=" & Cifra(sBancoOnline), "User=" & Cifra("sa"), "Senha=" & Cifra("senha")}
            File.WriteAllLines(Path.Combine(sPasta, "Dados.cfg"), {"[IXROVEL]"}.Concat(aLocal).Concat({"[Online]"}).Concat(aOnline).Concat({"[Contrato]", "Loja=0001"}))
            File.WriteAllLines(Path.Combine(sPasta, "online.ini"), {"[PING]", "Verifica=N"})
            ChDir(sPasta)
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("pt-BR")
            Try
                Using oForm As New FormVALNEVIK
                    Dim oTexto As RichTextBox = Roteiro.Controle(Of RichTextBox)(oForm, "InfoRichTextBox")
                    Roteiro.Durante(Function() oForm.ShowDialog(), aPassos.Concat({
                                    New Roteiro.Passo With {.Quando = Function(f) f Is oForm AndAlso (bFim(oTexto.Text) OrElse oTexto.Text.Contains("Erro EnviaArquivo")),
                                                            .Faz = Sub(f)
                                                                       sMensagens = oTexto.Text
                                                                       GetType(FormVALNEVIK).GetMethod("StopThreads", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {True})
                                                                       GetType(FormVALNEVIK).GetMethod("PauseResumeStopOutrasTH", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {"S"})
                                                                       f.DialogResult = DialogResult.Cancel
                                                                   End Sub}}).ToArray)
                End Using
            Finally
                Call New ADOSeven.GenericSql().GenericDisconnect(GenericCommand.GenericConnection)
                GenericCommand.GenericConnection = Nothing
                ProPublicas.sCodLoja = String.Empty
                drEmpresa = Nothing
                ChDir(sAnterior)
                Threading.Thread.CurrentThread.CurrentCulture = oCultura
                Try
                    Directory.Delete(sPasta, True)
                Catch ex As IOException
                End Try
            End Try
            Return sMensagens
        End Function

        ''' <summary>The online database (WEB) built by the program's own scripts, and store 0001 billing 29/04/2024 on both sides.</summary>
        Private Sub DiaNosDoisBancos()
            Assert.True(oBanco.Estruturar())
            ' Built once: on a built database with no store given, the scripts' check asks for the store's code.
            If IsDBNull(Ler(P021Banco.StandIn.Loja, "SELECT DB_ID('" & Web & "')").Rows(0)(0)) Then
                Dim drAnterior As DataRow = drEmpresa
                drEmpresa = Nothing
                Assert.True(Util.VerificaBanco(Nothing, New Util.Server With {.sIP = "127.0.0.1," & oBanco.Porta, .sPorta = CStr(oBanco.Porta), .sUser = "sa", .sPWD = "senha", .sBD = Web, .iTimer = 60},
                                               Auxiliares.Auxiliar.TipoConexao.Local, True, "", "N", ""))
                drEmpresa = drAnterior
            End If
            For Each sBanco As String In {P021Banco.StandIn.Loja, Web}
                Executa(sBanco, "IF NOT EXISTS (SELECT COD_LOJA FROM TB_EMPRESAS WHERE COD_LOJA = '0001') " &
                                "INSERT INTO TB_EMPRESAS (COD_LOJA, DSC_LOJA, FLAG_EMPRESA, UF) VALUES ('0001', 'CENTRO', 'M', 'SP') " &
                                "UPDATE TB_EMPRESAS SET DTA_FATURAMENTO = '20240429', DTA_FATURAMENTO_ANTERIOR = '20240428' WHERE COD_LOJA = '0001'")
            Next
        End Sub

        ''' <summary>
        ''' A day of store 0001 (29/04/2024): a sale of two items paid in cash and a title settled that
        ''' day. The program waits for the first sale, runs the demand and the monthly curves, then
        ''' sends the day: the online database holds the sale, its items, its payment and the title.
        ''' </summary>
        <Fact>
        Public Sub DiaEnviadoAoBancoOnline()
            DiaNosDoisBancos()
            Executa(P021Banco.StandIn.Loja,
                    "INSERT INTO TB_VENDAS (NRO_VENDA, DTA_HRA_VENDA, COD_LOJA, STS_VENDA, VLR_VENDA, COD_CAIXA, COD_TERMINAL, PER_FATURA, PER_DSC_CAIXA) VALUES ('000501', '20240429 10:15:00', '0001', 'A', 30, '01', '01', 0, 0) " &
                    "INSERT INTO TB_ITENS_MOVIMENTACAO (NRO_MOVIMENTACAO, DTA_MOVIMENTACAO, COD_LOJA, COD_PRODUTO, IDE_SEQFIS, QTD_PEDIDO, VLR_ITEM, STS_ITEM_MOVIMENTACAO, FLG_MOVIMENTACAO, QTD_EMBALAGEM, DIA_DURACAO) VALUES " &
                    "('000501', '20240429 10:15:00', '0001', '7890000000011', 1, 1, 10, 'A', 'V', 1, 0), ('000501', '20240429 10:15:00', '0001', '7890000000028', 2, 2, 10, 'A', 'V', 1, 0) " &
                    "INSERT INTO TB_PAGAMENTOS (NRO_PAGAMENTO, DTA_HRA_MOVIMENTACAO, COD_LOJA, COD_MEIO_PAGAMENTO, VLR_PAGAMENTO, STS_PAGAMENTO, IDE_SEQFIS) VALUES ('000501', '20240429 10:15:00', '0001', '01', 30, 'Q', 1) " &
                    "INSERT INTO TB_TITULO_FINANCEIRO (NRO_TITULO_FINANCEIRO, DTA_TITULO_FINANCEIRO, COD_RELACIONADO, VLR_TITULO, VLR_PAGAMENTO, VLR_DESCONTO, VLR_ACRESCIMO, VLR_JUROS, STS_TITULO_FINANCEIRO, FLG_TITULO_FINANCEIRO, COD_LOJA, NRO_PARCELA_ATUAL, DTA_PAGAMENTO) " &
                    "VALUES ('77', '20240401', '000123', 50, 50, 0, 0, 0, 'Q', 'C', '0001', 1, '20240429 11:00:00')")
            Dim sMensagens As String = Rodar("127.0.0.1," & oBanco.Porta, Web, Function(s) s.Contains("Envio de Venda Finalizado."))
            Assert.Contains("Envio de Venda Finalizado.", sMensagens)
            With Ler(Web, "SELECT NRO_VENDA, VLR_VENDA FROM TB_VENDAS WHERE COD_LOJA = '0001'")
                Assert.Equal(1, .Rows.Count)
                Assert.Equal("000501", .Rows(0)("NRO_VENDA").ToString.Trim)
                Assert.Equal(30D, CDec(.Rows(0)("VLR_VENDA")))
            End With
            Assert.Equal(2, Ler(Web, "SELECT COD_PRODUTO FROM TB_ITENS_MOVIMENTACAO WHERE NRO_MOVIMENTACAO = '000501'").Rows.Count)
            Assert.Equal(30D, CDec(Ler(Web, "SELECT VLR_PAGAMENTO FROM TB_PAGAMENTOS WHERE NRO_PAGAMENTO = '000501'").Rows(0)(0)))
            Assert.Equal("Q", Ler(Web, "SELECT STS_TITULO_FINANCEIRO FROM TB_TITULO_FINANCEIRO WHERE NRO_TITULO_FINANCEIRO = '77'").Rows(0)(0).ToString)
        End Sub

        ''' <summary>
        ''' A day whose sale takes one unit of lot L78, which the online database holds for this store and for store 0002, the
        ''' other store's row altered last, whose settled title carries an observation with an apostrophe and whose withdrawal paid
        ''' to a supplier carries a title number with one: this store's lot goes down by the unit, the other store's stays, and
        ''' both titles go up with their texts.
        ''' </summary>
        <Fact>
        Public Sub LoteDaLojaETituloComApostrofoEnviados()
            DiaNosDoisBancos()
            Executa(P021Banco.StandIn.Loja,
                    "INSERT INTO TB_VENDAS (NRO_VENDA, DTA_HRA_VENDA, COD_LOJA, STS_VENDA, VLR_VENDA, COD_CAIXA, COD_TERMINAL, PER_FATURA, PER_DSC_CAIXA) VALUES ('000579', '20240429 16:40:00', '0001', 'A', 8, '01', '01', 0, 0) " &
                    "INSERT INTO TB_ITENS_MOVIMENTACAO (NRO_MOVIMENTACAO, DTA_MOVIMENTACAO, COD_LOJA, COD_PRODUTO, IDE_SEQFIS, QTD_PEDIDO, VLR_ITEM, STS_ITEM_MOVIMENTACAO, FLG_MOVIMENTACAO, QTD_EMBALAGEM, DIA_DURACAO, NRO_LOTE, DTA_VENCIMENTO, DTA_FABRICACAO) " &
                    "VALUES ('000579', '20240429 16:40:00', '0001', '7890000000579', 1, 1, 8, 'A', 'V', 1, 0, 'L78', '20250131', '20240105') " &
                    "INSERT INTO TB_PAGAMENTOS (NRO_PAGAMENTO, DTA_HRA_MOVIMENTACAO, COD_LOJA, COD_MEIO_PAGAMENTO, VLR_PAGAMENTO, STS_PAGAMENTO, IDE_SEQFIS) VALUES ('000579', '20240429 16:40:00', '0001', '01', 8, 'Q', 1) " &
                    "INSERT INTO TB_TITULO_FINANCEIRO (NRO_TITULO_FINANCEIRO, DTA_TITULO_FINANCEIRO, COD_RELACIONADO, VLR_TITULO, VLR_PAGAMENTO, VLR_DESCONTO, VLR_ACRESCIMO, VLR_JUROS, STS_TITULO_FINANCEIRO, FLG_TITULO_FINANCEIRO, COD_LOJA, NRO_PARCELA_ATUAL, DTA_PAGAMENTO, DSC_OBSERVACAO) " &
                    "VALUES ('79', '20240401', '000124', 20, 20, 0, 0, 0, 'Q', 'C', '0001', 1, '20240429 16:50:00', 'PAGO NA D''AJUDA') " &
                    "INSERT INTO TB_TITULO_FINANCEIRO (NRO_TITULO_FINANCEIRO, DTA_TITULO_FINANCEIRO, COD_RELACIONADO, VLR_TITULO, VLR_PAGAMENTO, VLR_DESCONTO, VLR_JUROS, STS_TITULO_FINANCEIRO, FLG_TITULO_FINANCEIRO, COD_LOJA, NRO_PARCELA, NRO_PARCELA_ATUAL, DTA_PAGAMENTO, " &
                    "NRO_TITULO_BANCARIO, DTA_VENCIMENTO, DTA_EMISSAO, NRO_DOCUMENTO, COD_PLANO_CONTAS, NRO_CGCPF, FLG_CTA, FLG_SERVICO, COD_CAIXA) " &
                    "VALUES ('80', '20240429', 'F01', 15, 15, 0, 0, 'Q', 'F', '0001', 1, 1, '20240429 17:00:00', 'NF D''OESTE', '20240429', '20240429', '80', '001', '', 'S', 'SG', '01')")
            Executa(Web, "INSERT INTO TB_LOTE (NRO_LOTE, COD_PRODUTO, COD_LOJA, STATUS_LOTE, QTA_LOTE, DTA_VENCIMENTO, DTA_FABRICACAO, NRO_MOVIMENTACAO, DTA_ULT_ALTERACAO) VALUES " &
                         "('L78', '7890000000579', '0001', 'A', 10, '20250131', '20240105', '000100', '20240401'), ('L78', '7890000000579', '0002', 'A', 10, '20250131', '20240105', '000200', '20240420')")
            Try
                Dim sMensagens As String = Rodar("127.0.0.1," & oBanco.Porta, Web, Function(s) s.Contains("Envio de Venda Finalizado."))
                With Ler(Web, "SELECT COD_LOJA, QTA_LOTE FROM TB_LOTE WHERE NRO_LOTE = 'L78' ORDER BY COD_LOJA")
                    Assert.Equal({"0001 9", "0002 10"}, .Rows.Cast(Of DataRow).Select(Function(r) r(0).ToString.Trim & " " & CDec(r(1)).ToString("0")).ToArray)
                End With
                With Ler(Web, "SELECT DSC_OBSERVACAO FROM TB_TITULO_FINANCEIRO WHERE NRO_TITULO_FINANCEIRO = '79'")
                    Assert.True(.Rows.Count = 1, sMensagens)
                    Assert.StartsWith("PAGO NA D'AJUDA", .Rows(0)(0).ToString)
                End With
                Assert.Equal(1, Ler(Web, "SELECT NRO_TITULO_BANCARIO FROM TB_TITULO_FINANCEIRO WHERE NRO_TITULO_BANCARIO = 'NF D''OESTE'").Rows.Count)
            Finally
                For Each sBanco As String In {P021Banco.StandIn.Loja, Web}
                    Executa(sBanco, "DELETE FROM TB_VENDAS WHERE NRO_VENDA = '000579' DELETE FROM TB_ITENS_MOVIMENTACAO WHERE NRO_MOVIMENTACAO = '000579' " &
                                    "DELETE FROM TB_PAGAMENTOS WHERE NRO_PAGAMENTO = '000579' DELETE FROM TB_TITULO_FINANCEIRO WHERE NRO_TITULO_FINANCEIRO IN ('79', '80') DELETE FROM TB_LOTE WHERE NRO_LOTE = 'L78'")
                Next
            End Try
        End Sub

        ''' <summary>
        ''' The online database can't be reached (nothing listens on its port, held bound for the test so that no server
        ''' started beside it takes it): the cycle ends in its error, naming the connection, and sends nothing.
        ''' </summary>
        <Fact>
        Public Sub BancoOnlineInacessivel()
            Assert.True(oBanco.Estruturar())
            Using oReservada As New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
                oReservada.Bind(New IPEndPoint(IPAddress.Loopback, 0))
                Dim sMensagens As String = Rodar("127.0.0.1," & CType(oReservada.LocalEndPoint, IPEndPoint).Port, Web, Function(s) False)
                Assert.Contains("VerDadosInicial(Online)", sMensagens)
                Assert.DoesNotContain("Iniciando Envio de Venda", sMensagens)
            End Using
        End Sub

        ''' <summary>
        ''' LocAPP active in the store's settings (the same database on both sides): the program's integrations
        ''' thread sends the store's customer up to the LocAPP service (stubs/LocApp).
        ''' </summary>
        <Fact>
        Public Sub ClienteEnviadoAoLocApp()
            Assert.True(oBanco.Estruturar())
            Using oApi As New P057.LocApp
                Dim sCpf As String = (Environment.TickCount And &H7FFFFFFF).ToString("00000000000").Substring(0, 11)
                Executa(P021Banco.StandIn.Loja,
                        "IF NOT EXISTS (SELECT COD_LOJA FROM TB_EMPRESAS WHERE COD_LOJA = '0001') " &
                        "INSERT INTO TB_EMPRESAS (COD_LOJA, DSC_LOJA, FLAG_EMPRESA, UF) VALUES ('0001', 'CENTRO', 'M', 'SP') " &
                        "UPDATE TB_EMPRESAS SET DTA_FATURAMENTO = '20240429', NRO_CNPJ = '" & P057.LocAppTests.Cnpj & "' WHERE COD_LOJA = '0001' " &
                        "INSERT INTO TB_CONFIGURACAO (COD_LOJA, DSC_SECAO, FLG_TIPO, COD_TERMINAL, DSC_CHAVE, DSC_VALOR) VALUES ('0001', 'INTEGRACOESOUTRAS_LOCAPP', '1', '', 'URL', '" & oApi.sEndereco & "'), " &
                        "('0001', 'INTEGRACOESOUTRAS_LOCAPP', '1', '', 'CHAVE', 'segredo'), ('0001', 'INTEGRACOESOUTRAS_LOCAPP', '1', '', 'STATUS', 'A'), ('0001', 'INTEGRACOESOUTRAS_LOCAPP', '1', '', 'TIMEOUTUP', '60') " &
                        "INSERT INTO TB_CLIENTE (COD_CLIENTE, RAZAO_SOCIAL, NOME_FANTASIA, STATUS_CLIENTE, CNPJ_CPF, NOME_LOGRADOURO, NRO_IMOVEL, COMPLEMENTO, BAIRRO, NRO_CEP, MUNICIPIO, UF, " &
                        "VLR_LIMITE_CREDITO, NRO_DDD, NRO_FONE, NRO_CELULAR, DTA_ALTERACAO, DTA_INCLUSAO, COD_TIPO_CLIENTE, SENHA, FLAG_GERA_COD_DEPENDENTE) VALUES " &
                        "('V" & sCpf.Substring(5) & "', 'JOSE DA SILVA', 'JOSE', 'A', '" & sCpf & "', 'RUA DAS FLORES', '10', 'CASA 2', 'CENTRO', '1310100', 'SAO PAULO', 'SP', 0, '11', '33334444', '', GETDATE(), GETDATE(), 1, '', 'N')")
                Try
                    Dim fEnviado As Func(Of String, Boolean) = Function(s) oApi.Chamar("GET", "ApiPessoa/Get", Nothing, "cpfcnpj", sCpf).Contains("""Nome"":""JOSE DA SILVA""")
                    Dim sMensagens As String = Rodar("127.0.0.1," & oBanco.Porta, P021Banco.StandIn.Loja, fEnviado)
                    Assert.True(fEnviado(""), sMensagens)
                Finally
                    Executa(P021Banco.StandIn.Loja, "DELETE FROM TB_CONFIGURACAO WHERE DSC_SECAO = 'INTEGRACOESOUTRAS_LOCAPP'")
                End Try
            End Using
        End Sub

        ''' <summary>The menu's item sItem (under sMenu where given) clicked through the display, once the window is shown.</summary>
        Private Shared Function Menu(ByVal sMenu As String, ByVal sItem As String) As Roteiro.Passo
            Return New Roteiro.Passo With {.Quando = Function(f) TypeOf f Is FormVALNEVIK AndAlso Roteiro.Mostrada(f),
                                           .Faz = Sub(f)
                                                      Dim oBarra As MenuStrip = Roteiro.Controle(Of MenuStrip)(f, "MenuStrip1")
                                                      Dim oItem As ToolStripItem = oBarra.Items.Cast(Of ToolStripItem).First(Function(i) i.Text = If(sMenu, sItem))
                                                      Teclado.Clica(oBarra, oItem.Bounds)
                                                      If sMenu IsNot Nothing Then
                                                          oItem = CType(oItem, ToolStripMenuItem).DropDownItems.Cast(Of ToolStripItem).First(Function(i) i.Text = sItem)
                                                          Teclado.Clica(oItem.Owner, oItem.Bounds)
                                                      End If
                                                  End Sub}
        End Function

        ''' <summary>
        ''' Configuração → Banco de Dados clicked on the window, master user T78 logged in on the display; faz plays the settings
        ''' screen (FormConfig) and leaves it. The window's messages.
        ''' </summary>
        Private Function Configuracao(ByVal faz As Action(Of Form)) As String
            Assert.True(oBanco.Estruturar())
            Executa(P021Banco.StandIn.Loja,
                    "IF NOT EXISTS (SELECT COD_LOJA FROM TB_EMPRESAS WHERE COD_LOJA = '0001') " &
                    "INSERT INTO TB_EMPRESAS (COD_LOJA, DSC_LOJA, FLAG_EMPRESA, UF) VALUES ('0001', 'CENTRO', 'M', 'SP') " &
                    "IF NOT EXISTS (SELECT COD_USUARIO_SISTEMA FROM TB_USUARIO_SISTEMA WHERE COD_USUARIO_SISTEMA = 'T78') " &
                    "INSERT INTO TB_USUARIO_SISTEMA (COD_USUARIO_SISTEMA, DSC_USUARIO_SISTEMA, CD_SENHA, ST_REG, MASTER) VALUES ('T78', 'TESTE', '" &
                    objSTR.PadL(Trim(Cifra(objSTR.PadL("78787", 5, " "c))), 5, " "c) & "', 'A', 'S')")
            Return Rodar("127.0.0.1," & oBanco.Porta, P021Banco.StandIn.Loja, Function(s) s.Contains("Configuração de Banco Finalizada."),
                  Menu("Configuração", "Banco de Dados"),
                  New Roteiro.Passo With {.Quando = Function(f) TypeOf f Is FormLogSql AndAlso Roteiro.Mostrada(f),
                                          .Faz = Sub(f)
                                                     Teclado.Digita(f, "T78")
                                                     Teclado.Tecla(f, "Return")
                                                     Teclado.Digita(f, "78787")
                                                     Teclado.Tecla(f, "Return", "F12")
                                                 End Sub},
                  New Roteiro.Passo With {.Quando = Function(f) TypeOf f Is FormConfig AndAlso Roteiro.Mostrada(f), .Faz = faz})
        End Function

        ''' <summary>
        ''' Configuração → Banco de Dados clicked on the window: the login of a master user typed on the display opens the
        ''' settings screen (FormConfig, its buttons' images from its resources); F4 adds a server, its cells clicked and
        ''' typed through the display (the password shown as asterisks), F12 writes it to WEB.CFG, password whole, and F9 leaves.
        ''' </summary>
        <Fact>
        Public Sub ConfiguracaoAbertaPeloMenu()
            Dim bAberta As Boolean = False
            Dim sSenha As String = Nothing, sGravada As String = String.Empty
            Dim sMensagens As String = Configuracao(Sub(f)
                                                        bAberta = Roteiro.Controle(Of Button)(f, "F12Button").Image IsNot Nothing
                                                        Teclado.Tecla(f, "F4")
                                                        Dim oGrade As DataGridView = Roteiro.Controle(Of DataGridView)(f, "DadosDataGridView")
                                                        Dim iLinha As Integer = oGrade.Rows.Count - 1
                                                        For Each aCelula As String() In {({"IP", "10.0.0.9"}), ({"Banco", "WEB2"}), ({"Usuario", "web"}), ({"Senha", "web2pw"})}
                                                            Teclado.Clica(oGrade, oGrade.GetCellDisplayRectangle(oGrade.Columns(aCelula(0)).Index, iLinha, True))
                                                            Teclado.Digita(f, aCelula(1))
                                                        Next
                                                        sSenha = CStr(oGrade.Rows(iLinha).Cells("Senha").Value)
                                                        Teclado.Tecla(f, "F12")
                                                        objINI.VarIni("CON", "SENHA1", sGravada, CurDir() & "\WEB.CFG", "R")
                                                        Teclado.Tecla(f, "F9")
                                                    End Sub)
            Assert.True(bAberta, sMensagens)
            Assert.Equal("******", sSenha)
            Assert.Equal("web2pw", Cifra(objSTR.RetQuotedStr(sGravada, False)))
        End Sub

        ''' <summary>
        ''' Three servers added with F4 on the settings screen and typed through the display (Right to the next cell, Home back to the first): one with its port, one with no
        ''' login or password, one with no port. F12 writes the complete ones to WEB.CFG in slots 1 and 2, the last with no
        ''' port, and the screen reads both back.
        ''' </summary>
        <Fact>
        Public Sub ConfiguracaoGravaOsServidoresCompletos()
            Dim aGravados(3) As String, iLidos As Integer = -1
            Dim sMensagens As String = Configuracao(Sub(f)
                                                        Dim oGrade As DataGridView = Roteiro.Controle(Of DataGridView)(f, "DadosDataGridView")
                                                        For Each aServidor As String() In {({"10.0.0.1", "WEBA", "a", "pa", "1444"}), ({"10.0.0.2", "WEBB", "", "", ""}), ({"10.0.0.3", "WEBC", "c", "pc", ""})}
                                                            Teclado.Tecla(f, "F4")
                                                            Teclado.Clica(oGrade, oGrade.GetCellDisplayRectangle(0, oGrade.Rows.Count - 1, True))
                                                            For iColuna As Integer = 0 To 4
                                                                If iColuna > 0 Then Teclado.Tecla(f, "Right")
                                                                If aServidor(iColuna) <> "" Then Teclado.Digita(f, aServidor(iColuna))
                                                            Next
                                                            Teclado.Tecla(f, "Home")
                                                        Next
                                                        Teclado.Tecla(f, "F12")
                                                        For i As Integer = 0 To 3
                                                            objINI.VarIni("CON", {"IP2", "BANCO2", "PORTA1", "PORTA2"}(i), aGravados(i), CurDir() & "\WEB.CFG", "R")
                                                        Next
                                                        iLidos = oGrade.Rows.Cast(Of DataGridViewRow).Count(Function(r) CStr(r.Cells("Padrao").Value) = "N")
                                                        Teclado.Tecla(f, "F9")
                                                    End Sub)
            Assert.True(iLidos >= 0, sMensagens)
            Assert.Equal({"10.0.0.3", "WEBC", "1444", ""}, aGravados)
            Assert.Equal(2, iLidos)
        End Sub

        ''' <summary>
        ''' A server added with F4 on the settings screen, its IP cell clicked and End pressed through the display (Mono moves the
        ''' current cell onto the hidden columns, so the grid has none): the key typed then shows no box, and the IP typed after a
        ''' click on its cell is kept.
        ''' </summary>
        <Fact>
        Public Sub ConfiguracaoTeclaSemCelulaAtual()
            Dim sIp As String = Nothing
            Dim sMensagens As String = Configuracao(Sub(f)
                                                        Dim oGrade As DataGridView = Roteiro.Controle(Of DataGridView)(f, "DadosDataGridView")
                                                        Teclado.Tecla(f, "F4")
                                                        Teclado.Clica(oGrade, oGrade.GetCellDisplayRectangle(0, oGrade.Rows.Count - 1, True))
                                                        Teclado.Tecla(f, "End")
                                                        Teclado.Digita(f, "9")
                                                        Teclado.Clica(oGrade, oGrade.GetCellDisplayRectangle(0, oGrade.Rows.Count - 1, True))
                                                        Teclado.Digita(f, "10.0.0.7")
                                                        sIp = CStr(oGrade.Rows(oGrade.Rows.Count - 1).Cells("IP").Value)
                                                        Teclado.Tecla(f, "F9")
                                                    End Sub)
            Assert.True(sIp IsNot Nothing, sMensagens)
            Assert.Equal("10.0.0.7", sIp)
        End Sub

        ''' <summary>
        ''' Relatório clicked on the window: the report screen (FormImp001) asks for the period, the store's billing day taken
        ''' with Enter on both dates, and shows that day's sales of the store (Comparativo) with the office's mark.
        ''' </summary>
        <Fact>
        Public Sub RelatorioAbertoPeloMenu()
            Assert.True(oBanco.Estruturar())
            Executa(P021Banco.StandIn.Loja,
                    "IF NOT EXISTS (SELECT COD_LOJA FROM TB_EMPRESAS WHERE COD_LOJA = '0001') " &
                    "INSERT INTO TB_EMPRESAS (COD_LOJA, DSC_LOJA, FLAG_EMPRESA, UF) VALUES ('0001', 'CENTRO', 'M', 'SP') " &
                    "UPDATE TB_EMPRESAS SET DTA_FATURAMENTO = '20240502' WHERE COD_LOJA = '0001' " &
                    "DELETE FROM TB_VENDAS WHERE NRO_VENDA = '000781' " &
                    "INSERT INTO TB_VENDAS (NRO_VENDA, DTA_HRA_VENDA, COD_LOJA, STS_VENDA, VLR_VENDA, COD_CAIXA, COD_TERMINAL, PER_FATURA, PER_DSC_CAIXA) VALUES ('000781', '20240502 09:30:00', '0001', 'A', 42.5, '01', '01', 0, 0)")
            Dim sRelatorio As String = Nothing
            Dim sMensagens As String = Rodar("127.0.0.1," & oBanco.Porta, P021Banco.StandIn.Loja, Function(s) sRelatorio IsNot Nothing,
                  Menu(Nothing, "Relatório"),
                  New Roteiro.Passo With {.Quando = Function(f) TypeOf f Is FormDat002 AndAlso Roteiro.Mostrada(f),
                                          .Faz = Sub(f) Teclado.Tecla(f, "Return", "Return")},
                  New Roteiro.Passo With {.Quando = Function(f) TypeOf f Is FormImp001 AndAlso Roteiro.Mostrada(f) AndAlso Roteiro.Controles(f).OfType(Of TextBox).Any(Function(t) t.Text <> ""),
                                          .Faz = Sub(f)
                                                     sRelatorio = Roteiro.Controles(f).OfType(Of TextBox).First(Function(t) t.Text <> "").Text
                                                     f.Close()
                                                 End Sub})
            Assert.True(sRelatorio IsNot Nothing, sMensagens)
            Assert.Contains("Relatório de Vendas 02/05/2024 até 02/05/2024", sRelatorio)
            Assert.Contains("000781 | 02/05/2024 09:30:00 | 0001", sRelatorio)
        End Sub

    End Class

End Namespace
