Imports System.Globalization
Imports System.IO
Imports System.Threading
Imports Auxiliares.Publicas
Imports Tests.P074.Roteiro
Imports Xunit

Namespace P004

    ''' <summary>
    ''' The point of sale as 059's FormCaixa opens it (Atendimento.Inicio): store 0001 in the SQL
    ''' Server stand-in, billing today, salesperson and cashier V1 with an open till on terminal 01,
    ''' a SAT terminal whose integrator folders (7shop.ini [SAT]) the test plays, and product 400
    ''' (10,00, 5 in stock, ICMS 18%).
    ''' </summary>
    Public Class AtendimentoTests
        Implements IClassFixture(Of P021Banco.StandIn), IDisposable

        Private ReadOnly oLoja As P042.Loja
        Private ReadOnly oCultura As CultureInfo = Thread.CurrentThread.CurrentCulture
        Private ReadOnly sWindirAnterior As String = Environment.GetEnvironmentVariable("WINDIR")
        Private ReadOnly sUsuarioAnterior As String = Almevik.ProPublicas.sUser
        Private ReadOnly sEnvio As String
        Private ReadOnly sResposta As String
        Private ReadOnly oLatin As Text.Encoding = Text.Encoding.GetEncoding("ISO-8859-1")

        Public Sub New(ByVal oFixture As P021Banco.StandIn)
            Thread.CurrentThread.CurrentCulture = New CultureInfo("pt-BR")
            oLoja = New P042.Loja(oFixture)
            oLoja.Executa(Auxiliares.Script.Alimenta_Tabelas(False), "@CODLOJA", "0001")
            oLoja.Executa(Auxiliares.Script.Alimenta_MeioPagto)
            oLoja.Executa("DELETE FROM TB_VENDAS DELETE FROM TB_ITENS_MOVIMENTACAO DELETE FROM TB_PAGAMENTOS DELETE FROM TB_CFEC DELETE FROM TB_CAIXA " &
                          "DELETE FROM TB_ORCAMENTOS DELETE FROM TB_ITENS_ORCAMENTO DELETE FROM TB_TEF DELETE FROM TB_TERMINAL DELETE FROM TB_DADOS_CAIXA " &
                          "DELETE FROM TB_ACESSOS WHERE COD_USUARIO_SISTEMA = 'V1' DELETE FROM TB_USUARIO_SISTEMA WHERE COD_USUARIO_SISTEMA = 'V1' " &
                          "INSERT INTO TB_USUARIO_SISTEMA (COD_USUARIO_SISTEMA, DSC_USUARIO_SISTEMA, ST_REG, MASTER, LIM_DESC_DIGITADO) VALUES ('V1', 'VENDEDOR UM', 'A', 'S', 10) " &
                          "UPDATE TB_EMPRESAS SET COD_USUARIO = 'V1', COD_RAMO = 'M', FLG_CODIGO_ORCAMENTO = 'S', FLG_SOBRE_DESCONTO = 'N', DTA_FATURAMENTO = @D WHERE COD_LOJA = '0001' " &
                          "DELETE FROM TB_PRODUTO_ESTOQUE WHERE COD_PRODUTO = '400' DELETE FROM TB_PRODUTO_BASICO WHERE COD_PRODUTO = '400' " &
                          "INSERT INTO TB_PRODUTO_BASICO (COD_PRODUTO, DSC_PRODUTO, COD_UNIDADE, COD_CLASSIFICACAO) VALUES ('400', 'DIPIRONA 500MG', 'UN', '40') " &
                          "INSERT INTO TB_PRODUTO_ESTOQUE (COD_PRODUTO, COD_LOJA, VALOR_VENDA, QTA_ESTOQUE, STATUS_PRODUTO, PORCENTO_DESCONTO, VALOR_DESCONTO_1) VALUES ('400', '0001', 10, 5, 'A', 0, 0) " &
                          "DELETE FROM TB_OPERACAO_FISCAL DELETE FROM TB_CLASSIFICACAO WHERE COD_CLASSIFICACAO = '40' " &
                          "INSERT INTO TB_CLASSIFICACAO (COD_CLASSIFICACAO, DSC_CLASSIFICACAO, DTA_ULT_ALTERACAO) VALUES ('40', '30049099', GETDATE()) " &
                          "INSERT INTO TB_OPERACAO_FISCAL (COD_CLASSIFICACAO, IDE_CFOP, COD_TRIBUTACAO, PER_TRIBUTACAO, COD_SITUACAO, PER_SITUACAO, FLG_TIPO_OPERACAO, FLG_OPERACAO, FLG_CGCPF, FLG_ESTADO, " &
                          "COD_LOJA, VLR_IPI, DSC_OPERACAO, FLG_DEFAULT, FLG_PRINCIPAL, PER_DESONERADO, FLG_DESONERADO, DTA_ULT_ALTERACAO) " &
                          "SELECT '40', IDE_CFOP, 'T', 18, '000', 0, 'V', 'S', 'N', 'D', '0001', 0, 'VENDA CONSUMIDOR', 'N', 'N', 0, '0', GETDATE() FROM TB_CFOP WHERE COD_CFOP = '5102' " &
                          "INSERT INTO TB_TERMINAL (COD_LOJA, COD_TERMINAL, DSC_TERMINAL, COD_IMPRESSORA_FISCAL, FLG_TIPO_TERMINAL, NRO_SERIE, NRO_MODELO, IDE_PORTA, QTD_VIAS_CUPOM) " &
                          "VALUES ('0001', '01', 'CAIXA 1', '0', 'S', '001', '59', '1', 1) " &
                          "INSERT INTO TB_DADOS_CAIXA (COD_LOJA, COD_USUARIO_SISTEMA, COD_TERMINAL, STS_CAIXA, DTA_ABERTURA, FLG_DINHEIRO, FLG_DESCONTO, FLG_IMPRIME, FLG_ALTERA_VENDEDOR, PER_DESCONTO_MAXIMO, VLR_SALDO, VLR_DINHEIRO_VENDAS, VLR_DINHEIRO_ENTRADA, VLR_DINHEIRO_SAIDA, VLR_DINHEIRO_DEVOLUCAO) " &
                          "VALUES ('0001', 'V1', '01', 'A', @D, 'S', 'S', 'N', 'N', 10, 50, 50, 0, 0, 0)", "@D", Date.Today)
            Faturamento(Date.Today)
            ' The shared settings (7shop.ini, ellevan.ini) sit in the Windows folder: here the test's own.
            Environment.SetEnvironmentVariable("WINDIR", oLoja.Pasta)
            sWinDir = String.Empty
            sEnvio = Path.Combine(oLoja.Pasta, "Req")
            sResposta = Path.Combine(oLoja.Pasta, "Resp")
            objINI.VarIni("SAT", "ENVIO", sEnvio, Path.Combine(oLoja.Pasta, "7shop.ini"), "W")
            objINI.VarIni("SAT", "RESPOSTA", sResposta, Path.Combine(oLoja.Pasta, "7shop.ini"), "W")
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Environment.SetEnvironmentVariable("WINDIR", sWindirAnterior)
            sWinDir = String.Empty
            sINISHP = String.Empty
            drEmpresa = Nothing
            TorneRia.publica.oCliDataRow = Nothing
            TorneRia.publica.oDepDataRow = Nothing
            TorneRia.publica.oDepDepDataRow = Nothing
            Atendimento.FormCheckOut._lstTEFRET = Nothing
            ' The sale screen makes its salesperson the program's user.
            Almevik.ProPublicas.sUser = sUsuarioAnterior
            Thread.CurrentThread.CurrentCulture = oCultura
            ' The programmes a test turned on are off again (as seeded), so FormPBM's choice is the next test's own.
            oLoja.Executa("UPDATE TB_PBM SET STATUS_PBM = 'I'")
            oLoja.Dispose()
        End Sub

        ''' <summary>Sets the store's billing date and reads the store's row back as the program's start does.</summary>
        Private Sub Faturamento(ByVal dData As Date)
            oLoja.Executa("UPDATE TB_EMPRESAS SET DTA_FATURAMENTO = @D WHERE COD_LOJA = '0001'", "@D", dData)
            Almevik.ProPublicas.sCodLoja = String.Empty
            Assert.True(Almevik.ProPublicas.VerDadosInicial(Nothing, New Conexao.Util.Server, Conexao.GenericCommand.GenericConnection, False, False, Almevik.ProPublicas.sCodLoja, True))
        End Sub

        ''' <summary>Opens the point of sale as FormCaixa does: "A" the counter sale, "C" the checkout of cashier V1.</summary>
        Private Sub Abre(ByVal sTipo As String, ByVal ParamArray aPassos() As Passo)
            Dim oInicio As New Atendimento.Inicio With {._sTipo = sTipo, ._bTotal = True,
                                                        ._drUsuario = oLoja.Ler("SELECT * FROM TB_USUARIO_SISTEMA WHERE COD_USUARIO_SISTEMA = 'V1'").Rows(0)}
            Durante(Function()
                        oInicio.AbreTela(Nothing)
                        Return True
                    End Function, aPassos)
        End Sub

        ''' <summary>A step on form TForm once condicao holds for it and no screen holds the keys (_bPopKeyAll).</summary>
        Private Shared Function Quando(Of TForm As Form)(ByVal condicao As Func(Of Form, Boolean), ByVal acao As Action(Of Form)) As Passo
            Return New Passo With {.Quando = Function(f) TypeOf f Is TForm AndAlso Not _bPopKeyAll AndAlso condicao(f), .Faz = acao}
        End Function

        Private Shared Function Linhas(ByVal f As Form) As Integer
            Return Controle(Of DataGridView)(f, "ProdutoDataGridView").Rows.Count
        End Function

        Private Shared Function Ativo(ByVal f As Form, ByVal sNome As String) As Boolean
            Return f.ActiveControl IsNot Nothing AndAlso f.ActiveControl.Name = sNome
        End Function

        ''' <summary>
        ''' The sale screen once its start (FormInfo, the salesperson, a new quote number) is over and it is on the display:
        ''' the salesperson's check pumps messages inside Load, before the window is mapped and the focus is on the product.
        ''' </summary>
        Private Shared Function Pronta(ByVal f As Form) As Boolean
            Return Mostrada(f) AndAlso Controle(Of Control)(f, "NroVendaTextBox").Text <> String.Empty AndAlso Controle(Of Control)(f, "DscVendedorLabel").Text <> String.Empty
        End Function

        ''' <summary>Product 400 typed on TForm, its code and Enter, once condicao holds.</summary>
        Private Shared Function Produto400(Of TForm As Form)(ByVal condicao As Func(Of Form, Boolean)) As Passo
            Return Quando(Of TForm)(condicao, Sub(f)
                                                  Controle(Of TextBox)(f, "ProdutoTextBox").Text = "400"
                                                  Tecla(Controle(Of Control)(f, "ProdutoTextBox"), Keys.Enter)
                                              End Sub)
        End Function

        ''' <summary>
        ''' The SAT integrator: waits for the terminal's request (intpos.001) and answers that the
        ''' receipt was issued; gives the request's lines.
        ''' </summary>
        Private Function Integrador(Optional ByVal iPedidos As Integer = 1) As Task(Of String())
            Return Task.Run(Function()
                                Dim sPedido As String = Path.Combine(sEnvio, "intpos.001")
                                Dim lsLinhas As New List(Of String)
                                Dim sAnterior As String = String.Empty
                                ' Past the driver's 90 s a screen: an answer given before the request comes is deleted by
                                ' the terminal, which then waits for one without end.
                                Dim dFim As Date = Now.AddSeconds(180)
                                For i As Integer = 1 To iPedidos
                                    ' The next request is the one whose text differs from the one answered.
                                    Dim sTexto As String = sAnterior
                                    Do Until (sTexto.Contains("91|") AndAlso sTexto <> sAnterior) OrElse Now > dFim
                                        Thread.Sleep(100)
                                        If File.Exists(sPedido) Then sTexto = File.ReadAllText(sPedido, oLatin)
                                    Loop
                                    sAnterior = sTexto
                                    Dim aLinhas As String() = sTexto.Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
                                    Dim sTemp As String = Path.Combine(oLoja.Pasta, "resposta.tmp")
                                    File.WriteAllText(sTemp, If(aLinhas.Length = 0, "09|0|" & vbCrLf & "30|sem pedido|",
                                                                aLinhas(0) & vbCrLf & "09|1|" & vbCrLf & "30|Emitido com sucesso|" & vbCrLf & "71|12345678909|" & vbCrLf &
                                                                "72|000123|" & vbCrLf & "73|CFe35241212345678000195590000012340001234567890|" & vbCrLf & "79|59|" & vbCrLf & "80|1|" & vbCrLf), oLatin)
                                    Directory.CreateDirectory(sResposta)
                                    File.Move(sTemp, Path.Combine(sResposta, "intpos.001"))
                                    lsLinhas.AddRange(aLinhas)
                                Next
                                Return lsLinhas.ToArray
                            End Function)
        End Function

        <Fact>
        Public Sub VendaNoBalcaoPagaEmDinheiroNoCheckOut()
            ' The counter: product 400 typed, F12 and Enter on the total discount save the quote.
            Abre("A", Na(Of Atendimento.FormInfo)(Sub(f) Tecla(f, Keys.F12)),
                 Produto400(Of Atendimento.FormAtendimento)(AddressOf Pronta),
                 Quando(Of Atendimento.FormAtendimento)(Function(f) Linhas(f) = 1, Sub(f) Tecla(f, Keys.F12)),
                 Quando(Of Atendimento.FormAtendimento)(Function(f) Ativo(f, "PerDescTotTextBox"), Sub(f) Tecla(f.ActiveControl, Keys.Enter)),
                 Aviso("Gerada com Sucesso!"),
                 Quando(Of Atendimento.FormAtendimento)(Function(f) Linhas(f) = 0, Sub(f) Tecla(f, Keys.F9)),
                 Aviso("Confirma Abandono Do Módulo Atendimento ?", "Yes"))
            Dim dtOrcamento As DataTable = oLoja.Ler("SELECT O.NRO_ORCAMENTO, O.VLR_ORCAMENTO, I.COD_PRODUTO, I.QTD_PEDIDO FROM TB_ORCAMENTOS O JOIN TB_ITENS_ORCAMENTO I ON I.NRO_ORCAMENTO = O.NRO_ORCAMENTO AND I.COD_LOJA = O.COD_LOJA")
            Assert.Equal(1, dtOrcamento.Rows.Count)
            Assert.Equal(10D, CDec(dtOrcamento.Rows(0)("VLR_ORCAMENTO")))
            Dim sOrcamento As String = dtOrcamento.Rows(0)("NRO_ORCAMENTO").ToString

            ' The checkout: the till's position (F9), the quote through F3, F12 and the discounts, then cash.
            Dim oSat = Integrador()
            Abre("C", Na(Of Atendimento.FormPosicaoPix)(Sub(f) Tecla(f, Keys.F9)),
                 Quando(Of Atendimento.FormCheckOut)(AddressOf Pronta, Sub(f) Tecla(f, Keys.F3)),
                 Na(Of Almevik.Formbrowser)(Sub(f) Tecla(Controle(Of Control)(f, "DataGrid"), Keys.Enter)),
                 Quando(Of Atendimento.FormCheckOut)(Function(f) Linhas(f) = 1, Sub(f) Tecla(f, Keys.F12)),
                 Quando(Of Atendimento.FormCheckOut)(Function(f) Ativo(f, "PerDescTotTextBox"), Sub(f) Tecla(f.ActiveControl, Keys.Enter)),
                 Quando(Of Atendimento.FormCheckOut)(Function(f) Ativo(f, "VlrDescCxTextBox"), Sub(f) Tecla(f.ActiveControl, Keys.Enter)),
                 Quando(Of Atendimento.FormPagamentoPix)(Function(f) True, Sub(f) Tecla(Controle(Of Control)(f, "DinheiroTextBox"), Keys.Enter)),
                 Aviso("Confirma Pagamento ?", "Yes"),
                 Quando(Of Atendimento.FormCheckOut)(Function(f) Linhas(f) = 0, Sub(f) Tecla(f, Keys.F9)),
                 Aviso("Confirma Abandono do Check-Out ?", "Yes"))

            ' The receipt went through the SAT: one item at 18% and the cash payment.
            Dim aPedido As String() = oSat.Result
            Assert.StartsWith("10|1|T1800|1.0000|10.000|D$|0.00|400|30049099|5102|UN|DIPIRONA 500MG|", aPedido.First(Function(l) l.StartsWith("10|")))
            Assert.Equal("14|01|10.00|", aPedido.First(Function(l) l.StartsWith("14|")))
            Dim drVenda As DataRow = oLoja.Ler("SELECT * FROM TB_VENDAS").Rows(0)
            Assert.Equal(sOrcamento, drVenda("NRO_ORCAMENTO").ToString)
            Assert.Equal(10D, CDec(drVenda("VLR_VENDA")))
            Dim sVenda As String = drVenda("NRO_VENDA").ToString
            Dim drItem As DataRow = oLoja.Ler("SELECT * FROM TB_ITENS_MOVIMENTACAO WHERE NRO_MOVIMENTACAO = @V AND FLG_MOVIMENTACAO = 'V'", "@V", sVenda).Rows(0)
            Assert.Equal("400", drItem("COD_PRODUTO").ToString.Trim)
            Assert.Equal(1D, CDec(drItem("QTD_PEDIDO")))
            Dim drPagamento As DataRow = oLoja.Ler("SELECT * FROM TB_PAGAMENTOS WHERE NRO_PAGAMENTO = @V", "@V", sVenda).Rows(0)
            Assert.Equal(1, CInt(drPagamento("COD_MEIO_PAGAMENTO")))
            Assert.Equal(10D, CDec(drPagamento("VLR_PAGAMENTO")))
            Assert.Equal("000123", oLoja.Ler("SELECT NRO_CONTROLE FROM TB_CFEC WHERE NRO_VENDA = @V", "@V", sVenda).Rows(0)(0).ToString.Trim)
            Assert.Equal(4D, CDec(oLoja.Ler("SELECT QTA_ESTOQUE FROM TB_PRODUTO_ESTOQUE WHERE COD_PRODUTO = '400'").Rows(0)(0)))
        End Sub

        ''' <summary>The store's TEF as 060 FormConfigTEF sets it: DIAL, exchanging files with the TEF client stand-in in the test's folder.</summary>
        Private Function ClienteTef(ByVal lLimite As Long) As TefCliente.Cliente
            oLoja.Executa("INSERT INTO TB_TEF (COD_LOJA, COD_TEF, DSC_TEF, STATUS_TEF, DSC_DESCRICAO, DTA_ULT_ALTERACAO) VALUES ('0001', 'D', 'DIAL', 'A', 'REDE TESTE', GETDATE())")
            Dim sReq As String = Path.Combine(oLoja.Pasta, "tefreq"), sResp As String = Path.Combine(oLoja.Pasta, "tefresp")
            For Each aChave As String() In {({"REQ", sReq & Path.DirectorySeparatorChar}), ({"RESP", sResp & Path.DirectorySeparatorChar}), ({"ARQUIVO", "intpos.001"}), ({"TIMER", "10"})}
                Almevik.ProPublicas.Configuracao(Nothing, "TEF DIAL", aChave(0), aChave(1), Almevik.ProPublicas.ConfiguracaoEnum.SeteShop, "", "0001", Auxiliares.Auxiliar.TipoConexao.Local, "W")
            Next
            Return New TefCliente.Cliente(sReq, sResp, lLimite)
        End Function

        ''' <summary>The checkout of product 400 typed at the till, up to its payment screen.</summary>
        Private Shared Function AtePagamento() As Passo()
            Return {Na(Of Atendimento.FormPosicaoPix)(Sub(f) Tecla(f, Keys.F9)),
                    Produto400(Of Atendimento.FormCheckOut)(AddressOf Pronta),
                    Quando(Of Atendimento.FormCheckOut)(Function(f) Linhas(f) = 1, Sub(f) Tecla(f, Keys.F12)),
                    Quando(Of Atendimento.FormCheckOut)(Function(f) Ativo(f, "PerDescTotTextBox"), Sub(f) Tecla(f.ActiveControl, Keys.Enter)),
                    Quando(Of Atendimento.FormCheckOut)(Function(f) Ativo(f, "VlrDescCxTextBox"), Sub(f) Tecla(f.ActiveControl, Keys.Enter))}
        End Function

        ''' <summary>
        ''' The card paid through the TEF: the client approves 10,00, the CF-e goes to the SAT with the
        ''' card, the card slip is printed on the SAT as free text and the transaction is confirmed.
        ''' </summary>
        <Fact>
        Public Sub CartaoAprovadoPeloTefNoCheckOut()
            Using oTef As TefCliente.Cliente = ClienteTef(100000)
                Dim oSat = Integrador(2)
                VendaNoCartaoDoTef()
                Assert.Equal({"000001"}, oTef.Confirmadas)
                Dim sPedidos As String = String.Join(vbLf, oSat.Result)
                Assert.Contains(vbLf & "14|03|10.00|", sPedidos)
                Assert.Contains("NSU 000001", sPedidos)
                Dim drPagamento As DataRow = oLoja.Ler("SELECT * FROM TB_PAGAMENTOS").Rows(0)
                Assert.Equal(10D, CDec(drPagamento("VLR_PAGAMENTO")))
            End Using
        End Sub

        ''' <summary>The TEF client refuses a card above its limit: the operator sees why, no card payment is kept and the sale is paid in cash.</summary>
        <Fact>
        Public Sub CartaoRecusadoPeloTefFicaForaDoPagamento()
            Dim sMensagem As String = String.Empty
            Using oTef As TefCliente.Cliente = ClienteTef(500)
                Dim oSat = Integrador()
                Abre("C", AtePagamento.Concat({
                     Quando(Of Atendimento.FormPagamentoPix)(Function(f) True, Sub(f)
                                                                                  Controle(Of TextBox)(f, "CartaoOnTextBox").Text = "10,00"
                                                                                  Tecla(Controle(Of Control)(f, "CartaoOnTextBox"), Keys.Enter)
                                                                              End Sub),
                     Na(Of wfrmMsgRetorno.frmMsgDisplay)(Sub(f)
                                                             sMensagem = Controle(Of Control)(f, "rtbMsg").Text
                                                             Tecla(f, Keys.Escape)
                                                         End Sub),
                     Quando(Of Atendimento.FormPagamentoPix)(Function(f) True, Sub(f) Tecla(Controle(Of Control)(f, "DinheiroTextBox"), Keys.Enter)),
                     Aviso("Confirma Pagamento ?", "Yes"),
                     Quando(Of Atendimento.FormCheckOut)(Function(f) Linhas(f) = 0, Sub(f) Tecla(f, Keys.F9)),
                     Aviso("Confirma Abandono do Check-Out ?", "Yes")}).ToArray)
                Assert.Empty(oTef.Confirmadas)
                Assert.Contains("14|01|10.00|", oSat.Result)
            End Using
            Assert.Contains("TRANSACAO NEGADA - SALDO INSUFICIENTE", sMensagem)
            Dim dtPagamentos As DataTable = oLoja.Ler("SELECT COD_MEIO_PAGAMENTO FROM TB_PAGAMENTOS")
            Assert.Equal(1, CInt(Assert.Single(dtPagamentos.Rows.Cast(Of DataRow))(0)))
        End Sub

        ''' <summary>
        ''' The partial closing (F3) at the cash position: the 50,00 the till holds is swept out (its slip
        ''' on the SAT), cashier V1's till is closed with its closing move, and the checkout does not open.
        ''' </summary>
        <Fact>
        Public Sub FechamentoParcialFechaOCaixa()
            Dim oSat = Integrador()
            Abre("C", Na(Of Atendimento.FormPosicaoPix)(Sub(f) Tecla(f, Keys.F3)),
                 Aviso("Confirma Fechamento de Caixa ?", "Yes"),
                 Quando(Of ClassSAT.FormSat)(Function(f) Controle(Of Control)(f, "OkButton").Visible, Sub(f) Controle(Of Button)(f, "OkButton").PerformClick()))
            Assert.Equal("F", oLoja.Ler("SELECT STS_CAIXA FROM TB_DADOS_CAIXA WHERE COD_USUARIO_SISTEMA = 'V1'").Rows(0)(0).ToString)
            Dim dtMov As DataTable = oLoja.Ler("SELECT DSC_MOVCAIXA, TIPO_MOVCAIXA, VLR_MOVCAIXA, COD_MEIO_PAGAMENTO FROM TB_CAIXA WHERE COD_CAIXA = 'V1' ORDER BY VLR_MOVCAIXA DESC")
            Assert.Equal({"DINHEIRO|S|50|1", "FECHAMENTO|S|0|1"}, dtMov.Rows.Cast(Of DataRow).Select(Function(r) r(0).ToString & "|" & r(1).ToString & "|" & CDec(r(2)).ToString("0.##") & "|" & CInt(r(3))))
            Assert.Contains(oSat.Result, Function(l) l.StartsWith("82|""Valor      : 50,00"))
        End Sub

        ''' <summary>A product code that no product has, typed at the counter: the operator is told and no item enters the sale.</summary>
        <Fact>
        Public Sub ProdutoDesconhecidoNaoEntraNaVenda()
            Dim iLinhas As Integer = -1
            Abre("A", Na(Of Atendimento.FormInfo)(Sub(f) Tecla(f, Keys.F12)),
                 Quando(Of Atendimento.FormAtendimento)(AddressOf Pronta, Sub(f)
                                                                              Controle(Of TextBox)(f, "ProdutoTextBox").Text = "987654"
                                                                              Tecla(Controle(Of Control)(f, "ProdutoTextBox"), Keys.Enter)
                                                                          End Sub),
                 Aviso("Produto Não Localizado No Cadastro Ativo."),
                 Quando(Of Atendimento.FormAtendimento)(Function(f) True, Sub(f)
                                                                              iLinhas = Linhas(f)
                                                                              Tecla(f, Keys.F9)
                                                                          End Sub),
                 Aviso("Confirma Abandono Do Módulo Atendimento ?", "Yes"))
            Assert.Equal(0, iLinhas)
        End Sub

        ''' <summary>Enter on the salesperson's box at the counter hands the keys to the product box, where product 400 goes onto the sale.</summary>
        <Fact>
        Public Sub EnterNoVendedorPassaAoProduto()
            Dim iLinhas As Integer = -1
            Abre("A", Na(Of Atendimento.FormInfo)(Sub(f) Tecla(f, Keys.F12)),
                 Quando(Of Atendimento.FormAtendimento)(AddressOf Pronta, Sub(f)
                                                                              Controle(Of Control)(f, "VendedorTextBox").Select()
                                                                              Tecla(Controle(Of Control)(f, "VendedorTextBox"), Keys.Enter)
                                                                          End Sub),
                 Produto400(Of Atendimento.FormAtendimento)(Function(f) Ativo(f, "ProdutoTextBox") AndAlso Controle(Of Control)(f, "ProdutoTextBox").Enabled),
                 Quando(Of Atendimento.FormAtendimento)(Function(f) Linhas(f) = 1, Sub(f)
                                                                                    iLinhas = Linhas(f)
                                                                                    Tecla(f, Keys.F9)
                                                                                End Sub),
                 Aviso("Abandona Orçamento ?", "Yes"),
                 Quando(Of Atendimento.FormAtendimento)(Function(f) Linhas(f) = 0, Sub(f) Tecla(f, Keys.F9)),
                 Aviso("Confirma Abandono Do Módulo Atendimento ?", "Yes"))
            Assert.Equal(1, iLinhas)
        End Sub

        ''' <summary>
        ''' A pre-sale saved at the counter, picked up again through F3 and confirmed with F12: "Não" on "Confirma Venda ?"
        ''' leaves it unsaved (no "Atualizada com Sucesso!") and the quote on the screen.
        ''' </summary>
        <Fact>
        Public Sub PreVendaRecarregadaNaoConfirmadaNaoEGravada()
            ' With no mail server (another test may have left one) the confirmation is the Sim / Não box.
            oLoja.Executa("UPDATE TB_EMPRESAS SET SMTP_EMAIL = NULL WHERE COD_LOJA = '0001'")
            Faturamento(Date.Today)
            Abre("A", Na(Of Atendimento.FormInfo)(Sub(f) Tecla(f, Keys.F12)),
                 Produto400(Of Atendimento.FormAtendimento)(AddressOf Pronta),
                 Quando(Of Atendimento.FormAtendimento)(Function(f) Linhas(f) = 1, Sub(f) Tecla(f, Keys.F12)),
                 Quando(Of Atendimento.FormAtendimento)(Function(f) Ativo(f, "PerDescTotTextBox"), Sub(f) Tecla(f.ActiveControl, Keys.Enter)),
                 Aviso("Gerada com Sucesso!"),
                 Quando(Of Atendimento.FormAtendimento)(Function(f) Linhas(f) = 0, Sub(f) Tecla(f, Keys.F3)),
                 Na(Of Almevik.Formbrowser)(Sub(f) Tecla(Controle(Of Control)(f, "DataGrid"), Keys.Enter)),
                 Quando(Of Atendimento.FormAtendimento)(Function(f) Linhas(f) = 1, Sub(f) Tecla(f, Keys.F12)),
                 Quando(Of Atendimento.FormAtendimento)(Function(f) Ativo(f, "PerDescTotTextBox"), Sub(f) Tecla(f.ActiveControl, Keys.Enter)),
                 Aviso("Confirma Venda ?", "Não"),
                 Quando(Of Atendimento.FormAtendimento)(Function(f) Controle(Of Control)(f, "F12Button").Enabled, Sub(f) Tecla(f, Keys.F9)),
                 Aviso("Abandona Orçamento ?", "Yes"),
                 Quando(Of Atendimento.FormAtendimento)(Function(f) Linhas(f) = 0, Sub(f) Tecla(f, Keys.F9)),
                 Aviso("Confirma Abandono Do Módulo Atendimento ?", "Yes"))
        End Sub

        ''' <summary>
        ''' Cash below the total at the checkout: 5,00 of the 10,00 leaves the payment open, with nothing to
        ''' confirm; the second 5,00 completes it and the sale closes on one cash payment of 10,00.
        ''' </summary>
        <Fact>
        Public Sub PagamentoAbaixoDoTotalNaoFechaAVenda()
            Dim lsRecebido As New List(Of String)
            Dim oSat = Integrador()
            Abre("C", AtePagamento.Concat({
                 Quando(Of Atendimento.FormPagamentoPix)(Function(f) True, Sub(f)
                                                                              Controle(Of TextBox)(f, "DinheiroTextBox").Text = "5,00"
                                                                              Tecla(Controle(Of Control)(f, "DinheiroTextBox"), Keys.Enter)
                                                                          End Sub),
                 Quando(Of Atendimento.FormPagamentoPix)(Function(f) True, Sub(f)
                                                                              lsRecebido.Add(Controle(Of Control)(f, "RecebidoLabel").Text)
                                                                              lsRecebido.Add(CStr(oLoja.Ler("SELECT COUNT(*) FROM TB_VENDAS").Rows(0)(0)))
                                                                              Controle(Of TextBox)(f, "DinheiroTextBox").Text = "5,00"
                                                                              Tecla(Controle(Of Control)(f, "DinheiroTextBox"), Keys.Enter)
                                                                          End Sub),
                 Aviso("Confirma Pagamento ?", "Yes"),
                 Quando(Of Atendimento.FormCheckOut)(Function(f) Linhas(f) = 0, Sub(f) Tecla(f, Keys.F9)),
                 Aviso("Confirma Abandono do Check-Out ?", "Yes")}).ToArray)
            Assert.Equal({"5,00", "0"}, lsRecebido)
            Assert.Contains("14|01|10.00|", oSat.Result)
            Dim drPagamento As DataRow = Assert.Single(oLoja.Ler("SELECT COD_MEIO_PAGAMENTO, VLR_PAGAMENTO FROM TB_PAGAMENTOS").Rows.Cast(Of DataRow))
            Assert.Equal(10D, CDec(drPagamento("VLR_PAGAMENTO")))
        End Sub

        ''' <summary>The customer identification that the credit field opens: the code typed in sCampo once it is enabled, and Enter.</summary>
        Private Shared Function Identifica(ByVal sCampo As String, ByVal sCodigo As String) As Passo
            Return New Passo With {.Quando = Function(f) TypeOf f Is Identificacao.rtCli001 AndAlso Controle(Of Control)(f, sCampo).Enabled,
                                   .Faz = Sub(f)
                                              Controle(Of Control)(f, sCampo).Text = sCodigo
                                              GetType(Control).GetMethod("OnKeyPress", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Controle(Of Control)(f, sCampo), {New KeyPressEventArgs(Chr(13))})
                                          End Sub}
        End Function

        ''' <summary>Customer 4001, a crediário account with dependant 1, and the store's plan of two monthly instalments.</summary>
        Private Sub ClienteCrediario()
            oLoja.Executa("DELETE FROM TB_CLIENTE WHERE COD_CLIENTE = '4001' DELETE FROM TB_CONSUMIDOR_PRINC WHERE COD_CLIENTE = '4001' DELETE FROM TB_CONSUMIDOR_SEC WHERE COD_CLIENTE = '4001' " &
                          "DELETE FROM TB_CREDIARIO DELETE FROM TB_TITULO_FINANCEIRO DELETE FROM TB_TITULO_VENDA " &
                          "INSERT INTO TB_CONSUMIDOR_PRINC (COD_CLIENTE, COD_CONSUMIDOR) VALUES ('4001', '1') " &
                          "INSERT INTO TB_CONSUMIDOR_SEC (COD_CLIENTE, COD_CONSUMIDOR, COD_CONSUMIDOR_RELAC, NOME_CONSUMIDOR, COD_TIPO_CONSUMIDOR, VLR_LIMITE, FLAG_BLOQUEIO, COD_DEPENDENTE) " &
                          "VALUES ('4001', '1', '1', 'ANA CREDIARIO', 'T', 100, 'A', '1') " &
                          "INSERT INTO TB_CLIENTE (COD_CLIENTE, NOME_FANTASIA, RAZAO_SOCIAL, COD_TIPO_CLIENTE, DTA_INCLUSAO, STATUS_CLIENTE, FLAG_LIMITE_CREDITO, FLAG_MILHAGEM, FLAG_GERA_COD_DEPENDENTE, FLAG_DEBITO_CUPOM, SENHA) " &
                          "VALUES ('4001', 'ANA CREDIARIO', 'ANA CREDIARIO', 2, '20240101', 'A', 'N', 'N', 'N', 'N', '') " &
                          "INSERT INTO TB_CREDIARIO (COD_CREDIARIO, COD_LOJA, COD_USUARIO, QTD_PARCELAS, QTD_PERIODO, NRO_INICIAL, PER_JUROS, VLR_MINIMO) VALUES (1, '0001', 'V1', 2, 30, 30, 0, 0)")
        End Sub

        ''' <summary>
        ''' A store-credit sale: the credit field identifies customer 4001 (a crediário account) and its
        ''' dependant 1, the plan
        ''' of two monthly instalments is picked (FormCrediario) and its instalments confirmed (FormFatura);
        ''' the sale records the credit payment and one receivable title an instalment.
        ''' </summary>
        <Fact>
        Public Sub VendaNoCrediarioGeraAsParcelasDoCliente()
            ClienteCrediario()
            Dim oSat = Integrador()
            Abre("C", AtePagamento.Concat({
                 Quando(Of Atendimento.FormPagamentoPix)(Function(f) True, Sub(f)
                                                                              Controle(Of TextBox)(f, "PrazoTextBox").Text = "10,00"
                                                                              Tecla(Controle(Of Control)(f, "PrazoTextBox"), Keys.Enter)
                                                                          End Sub),
                 Identifica("cliTextBox", "4001"),
                 Identifica("depTextBox", "1"),
                 New Passo With {.Quando = Function(f) TypeOf f Is Identificacao.rtCli001 AndAlso Controle(Of Control)(f, "f12Button").Enabled,
                                 .Faz = Sub(f) Controle(Of Button)(f, "f12Button").PerformClick()},
                 Na(Of Atendimento.FormCrediario)(Sub(f) Tecla(f, Keys.F12)),
                 Na(Of Atendimento.FormFatura)(Sub(f) Tecla(f, Keys.F12)),
                 Aviso("Confirma Parcelas ?", "Yes"),
                 Aviso("Confirma Geração de Títulos ?", "Yes"),
                 Aviso("Confirma Pagamento ?", "Yes"),
                 Quando(Of Atendimento.FormCheckOut)(Function(f) Linhas(f) = 0, Sub(f) Tecla(f, Keys.F9)),
                 Aviso("Confirma Abandono do Check-Out ?", "Yes")}).ToArray)
            Dim drPagamento As DataRow = oLoja.Ler("SELECT * FROM TB_PAGAMENTOS").Rows(0)
            Assert.Equal(Atendimento.FormPagamentoPix.MeioPagamento.Crediario, CType(CInt(drPagamento("COD_MEIO_PAGAMENTO")), Atendimento.FormPagamentoPix.MeioPagamento))
            Dim dtTitulos As DataTable = oLoja.Ler("SELECT VLR_TITULO, DTA_VENCIMENTO FROM TB_TITULO_FINANCEIRO WHERE COD_RELACIONADO = '4001' ORDER BY DTA_VENCIMENTO")
            Assert.Equal({5D, 5D}, dtTitulos.Rows.Cast(Of DataRow).Select(Function(r) CDec(r(0))))
            Assert.Equal(Date.Today.AddDays(30), CDate(dtTitulos.Rows(0)(1)).Date)
            Assert.Contains(oSat.Result, Function(l) l.StartsWith("14|05|10.00|"))
        End Sub

        ''' <summary>
        ''' The store-credit sale of one 400 to customer 4001 while two of its orders for 400, of one each, wait: the sale
        ''' delivers one order and leaves the other open with nothing delivered.
        ''' </summary>
        <Fact>
        Public Sub VendaDoClienteEntregaSoAsEncomendasQueAtende()
            oLoja.Executa("DELETE FROM TB_ENCOMENDAS " &
                          "INSERT INTO TB_ENCOMENDAS (COD_PRODUTO, COD_CLIENTE, COD_LOJA, DTA_ENCOMENDA, QTD_ENCOMENDA, STS_ENCOMENDA, QTD_ATENDIDO, QTD_ENTREGA) " &
                          "VALUES ('400', '4001', '0001', '20240101', 1, 'A', 0, 0) " &
                          "INSERT INTO TB_ENCOMENDAS (COD_PRODUTO, COD_CLIENTE, COD_LOJA, DTA_ENCOMENDA, QTD_ENCOMENDA, STS_ENCOMENDA, QTD_ATENDIDO, QTD_ENTREGA) " &
                          "VALUES ('400', '4001', '0001', '20240102', 1, 'A', 0, 0)")
            VendaNoCrediarioGeraAsParcelasDoCliente()
            Dim dtEncomendas As DataTable = oLoja.Ler("SELECT STS_ENCOMENDA, QTD_ENTREGA FROM TB_ENCOMENDAS")
            Assert.Equal({"A|0", "E|1"}, dtEncomendas.Rows.Cast(Of DataRow).Select(Function(r) r(0).ToString & "|" & CDec(r(1)).ToString("0.##")).OrderBy(Function(s) s))
        End Sub

        ''' <summary>
        ''' A billing date other than the server's day blocks the checkout: the cash position refuses
        ''' F12, puts the till back as it found it, and the checkout does not open.
        ''' </summary>
        <Fact>
        Public Sub DataDeFaturamentoDiferenteBloqueiaOCheckOut()
            Faturamento(Date.Today.AddDays(-1))
            Abre("C", Na(Of Atendimento.FormPosicaoPix)(Sub(f) Tecla(f, Keys.F12)),
                 Aviso("Utilização do Check-Out Bloqueada, Verifique Fechamento !"))
            Dim drCaixa As DataRow = oLoja.Ler("SELECT STS_CAIXA FROM TB_DADOS_CAIXA WHERE COD_USUARIO_SISTEMA = 'V1'").Rows(0)
            Assert.Equal("A", drCaixa("STS_CAIXA").ToString)
        End Sub

        ''' <summary>
        ''' The cash position that opens the checkout: a cash withdrawal (F8) of 20,00 from the 50,00 the
        ''' till holds is recorded, its slip goes to the SAT as free text (the operator confirms the SAT's
        ''' screen) and the position shows what is left.
        ''' </summary>
        <Fact>
        Public Sub PosicaoDoCaixaRegistraSangria()
            Dim lsSaldo As New List(Of String)
            Dim oSat = Integrador()
            Abre("C", Na(Of Atendimento.FormPosicaoPix)(Sub(f)
                                                            lsSaldo.Add(Controle(Of Control)(f, "SaldoDinheiroLabel").Text)
                                                            Tecla(f, Keys.F8)
                                                        End Sub),
                 Na(Of Atendimento.FormSangriaFornecedor)(Sub(f)
                                                              Controle(Of RadioButton)(f, "rbSaida").PerformClick()
                                                              Controle(Of Control)(f, "ValorTextBox").Text = "20,00"
                                                              Tecla(Controle(Of Control)(f, "VencimentoMaskedTextBox"), Keys.Enter)
                                                          End Sub),
                 Aviso("DN - DINHEIRO ?", "Yes"),
                 Quando(Of ClassSAT.FormSat)(Function(f) Controle(Of Control)(f, "OkButton").Visible, Sub(f) Controle(Of Button)(f, "OkButton").PerformClick()),
                 Na(Of Atendimento.FormPosicaoPix)(Sub(f)
                                                       lsSaldo.Add(Controle(Of Control)(f, "SaldoDinheiroLabel").Text)
                                                       Tecla(f, Keys.F9)
                                                   End Sub),
                 Quando(Of Atendimento.FormCheckOut)(AddressOf Pronta, Sub(f) Tecla(f, Keys.F9)),
                 Aviso("Confirma Abandono do Check-Out ?", "Yes"))
            Assert.Equal({"50,00", "30,00"}, lsSaldo)
            Dim drMov As DataRow = oLoja.Ler("SELECT * FROM TB_CAIXA WHERE COD_CAIXA = 'V1'").Rows(0)
            Assert.Equal("S", drMov("TIPO_MOVCAIXA").ToString)
            Assert.Equal(1, CInt(drMov("COD_MEIO_PAGAMENTO")))
            Assert.Equal(20D, CDec(drMov("VLR_MOVCAIXA")))
            Assert.Equal(20D, CDec(oLoja.Ler("SELECT VLR_DINHEIRO_SAIDA FROM TB_DADOS_CAIXA WHERE COD_USUARIO_SISTEMA = 'V1'").Rows(0)(0)))
            Assert.Contains("** NAO E DOCUMENTO FISCAL **", String.Join(vbLf, oSat.Result))
            Assert.Contains(oSat.Result, Function(l) l.StartsWith("82|""Valor      : 20,00"))
        End Sub

    End Class

End Namespace
