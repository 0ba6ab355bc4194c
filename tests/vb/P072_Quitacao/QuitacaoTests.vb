' Drives the settlement path: FormSl003 finds a customer and a period, and FormQui001 settles that
' customer's credit sales. The steps follow the dialogs FormQui001 opens for due dates,
' instalments, payments, duplicates and reports; FormInicial's first note number is also covered.
' The constructor switches to pt-BR and empties the sales and title tables. It recreates the
' customer and user Q1 with a discount limit of 10, then writes two open credit sales. Fechamento
' is the shared route every settlement test takes: search, period April 2024, F12, then the
' caller's steps on FormQui001. Titulo checks the single title a full settlement must leave.
Imports System.Globalization
Imports System.Threading
Imports Tests.P043
Imports TorneRia
Imports Xunit

Namespace P072

    ''' <summary>
    ''' The settlement as the back-office menu opens it (060 FormCliente, Fechamento): FormSl003
    ''' picks customer 000072 of store 0001, then FormQui001 settles its credit sales, against the
    ''' SQL Server stand-in. The customer has two sales on credit: 000701 of 30,00 and 000702 of
    ''' 20,00.
    ''' </summary>
    Public Class QuitacaoTests
        Implements IClassFixture(Of P021Banco.StandIn), IDisposable

        Private Const Cliente As String = "000072"
        ''' <summary>
        ''' Wraps the fixture's database; Executa and Ler take SQL followed by name/value parameter
        ''' pairs.
        ''' </summary>
        Private ReadOnly oLoja As P042.Loja
        Private ReadOnly oCultura As CultureInfo = Thread.CurrentThread.CurrentCulture
        Private ReadOnly oCulturaUI As CultureInfo = Thread.CurrentThread.CurrentUICulture

        Public Sub New(ByVal oFixture As P021Banco.StandIn)
            oLoja = New P042.Loja(oFixture)
            ' The screen reads typed amounts by the interface culture's digit grouping, as on a Brazilian machine.
            Thread.CurrentThread.CurrentCulture = New CultureInfo("pt-BR")
            Thread.CurrentThread.CurrentUICulture = New CultureInfo("pt-BR")
            ' The payment-means script runs before any sale refers to means 4.
            oLoja.Executa(Auxiliares.Script.Alimenta_MeioPagto)
            ' Every row of the settlement, title, payment, item, sales and secondary consumer
            ' tables goes, not only this customer's. Counts such as Titulo's two sales with status
            ' T are therefore exact. The customer and user Q1 are deleted and reinserted, so each
            ' test sees the same limits and access to module 601 in store 0001.
            oLoja.Executa("DELETE FROM TB_QUITACAO DELETE FROM TB_TITULO_VENDA DELETE FROM TB_TITULO_FINANCEIRO DELETE FROM TB_PAGAMENTOS DELETE FROM TB_ITENS_MOVIMENTACAO DELETE FROM TB_DADOS_VENDAS DELETE FROM TB_VENDAS " &
                          "DELETE FROM TB_CONSUMIDOR_SEC DELETE FROM TB_CLIENTE WHERE COD_CLIENTE = @C " &
                          "INSERT INTO TB_CLIENTE (COD_CLIENTE, NOME_FANTASIA, RAZAO_SOCIAL, VLR_LIMITE_CREDITO, PERCT_FATURA, COD_TIPO_CLIENTE, DTA_INCLUSAO, FLAG_GERA_COD_DEPENDENTE, SENHA, STATUS_CLIENTE) " &
                          "VALUES (@C, 'PADARIA SOL', 'PADARIA SOL LTDA', 500, 0, 2, '20240101', 'N', '', 'A') " &
                          "DELETE FROM TB_ACESSOS WHERE COD_USUARIO_SISTEMA = 'Q1' DELETE FROM TB_USUARIO_SISTEMA WHERE COD_USUARIO_SISTEMA = 'Q1' " &
                          "INSERT INTO TB_USUARIO_SISTEMA (COD_USUARIO_SISTEMA, DSC_USUARIO_SISTEMA, ST_REG, MASTER, LIM_DESC_DIGITADO) VALUES ('Q1', 'QUITA', 'A', 'N', 10) " &
                          "INSERT INTO TB_ACESSOS (COD_LOJA, COD_USUARIO_SISTEMA, ID_MODULO) VALUES ('0001', 'Q1', 601)",
                          "@C", Cliente)
            ' The screens read the current user from here, so Q1's discount limit governs the
            ' settlement.
            Almevik.ProPublicas.sUser = "Q1"
            ' Both sales fall inside April 2024, the period Fechamento types; together they come
            ' to 50,00.
            Venda("000701", "20240410 10:00:00", 30D)
            Venda("000702", "20240420 11:00:00", 20D)
        End Sub

        ''' <summary>A sale on credit (means 4) of one item, status open, as the point of sale writes it.</summary>
        Private Sub Venda(ByVal sNro As String, ByVal sData As String, ByVal dValor As Decimal)
            ' Header, customer data, a payment of means 4 and one item all share number, date and
            ' value, so the screens see one consistent sale. Calling it again with the same number
            ' and another time makes the duplicate VendaDuplicadaEliminadaSaiDaTela needs.
            oLoja.Executa("INSERT INTO TB_VENDAS (NRO_VENDA, DTA_HRA_VENDA, COD_LOJA, STS_VENDA, VLR_VENDA, COD_CAIXA) VALUES (@N, @D, '0001', 'A', @V, 'ADMIN') " &
                          "INSERT INTO TB_DADOS_VENDAS (NRO_VENDA, DTA_HRA_VENDA, COD_LOJA, STS_VENDA, FLG_DADOS_VENDAS, COD_CLIENTE, COD_CONSUMIDOR) VALUES (@N, @D, '0001', 'A', 'I', @C, '') " &
                          "INSERT INTO TB_PAGAMENTOS (NRO_PAGAMENTO, COD_LOJA, DTA_HRA_MOVIMENTACAO, IDE_SEQFIS, COD_MEIO_PAGAMENTO, VLR_PAGAMENTO, COD_CLIENTE, COD_CONSUMIDOR) VALUES (@N, '0001', @D, 1, 4, @V, @C, '') " &
                          "INSERT INTO TB_ITENS_MOVIMENTACAO (FLG_MOVIMENTACAO, NRO_MOVIMENTACAO, DTA_MOVIMENTACAO, COD_LOJA, IDE_SEQFIS, COD_PRODUTO, QTD_PEDIDO, VLR_ITEM, VLR_DESC_TOTAL, VLR_LIQUIDO, STS_ITEM_MOVIMENTACAO) " &
                          "VALUES ('V', @N, @D, '0001', 1, '1', 1, @V, 0, @V, 'A')",
                          "@N", sNro, "@D", sData, "@V", dValor, "@C", Cliente)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Both cultures are restored before the database wrapper is disposed.
            Thread.CurrentThread.CurrentCulture = oCultura
            Thread.CurrentThread.CurrentUICulture = oCulturaUI
            oLoja.Dispose()
        End Sub

        ''' <summary>
        ''' 060's Fechamento: FormSl003 first, the settlement screen only after its OK, with the
        ''' store typed there. The customer is searched by code and confirmed with F12 in aPassos'
        ''' place; then aPassos play FormQui001 and its dialogs.
        ''' </summary>
        Private Function Fechamento(ByVal ParamArray aPassos() As Func(Of Form, Boolean)) As Quitacao.FormQui001
            ' Both forms are built up front so the callback can pass the store from FormSl003 to
            ' FormQui001.
            Dim FormQui001 As New Quitacao.FormQui001
            Dim FormSl003 As New Quitacao.FormSl003
            Dim lPassos As New List(Of Func(Of Form, Boolean)) From {
                Passos.Em(Of Quitacao.FormSl003)(Sub(f)
                                                      Passos.Controle(Of TextBox)(f, "clienteTextBox").Text = Cliente
                                                      ' Enter in the customer box runs the search.
                                                      Passos.Tecla(Passos.Controle(Of TextBox)(f, "clienteTextBox"), Keys.Enter)
                                                  End Sub),
                Passos.Em(Of Quitacao.FormSl003)(Sub(f)
                                                      ' F12 is enabled only once a search has found a
                                                      ' customer, as
                                                      ' BuscaSemClienteEPeriodoInvertidoNaoConfirmam shows
                                                      ' for a failed one.
                                                      Assert.True(Passos.Controle(Of Button)(f, "F12Button").Enabled, "cliente não achado")
                                                      ' A period holding both sales, dd/MM/yyyy as the
                                                      ' masked boxes expect.
                                                      Passos.Controle(Of MaskedTextBox)(f, "medtDe").Text = "01/04/2024"
                                                      Passos.Controle(Of MaskedTextBox)(f, "medtAte").Text = "30/04/2024"
                                                      Passos.Clica(f, "F12Button")
                                                  End Sub)}
            lPassos.AddRange(aPassos)
            Passos.Executar(Sub()
                                ' As the menu does, FormQui001 opens only after FormSl003 closes
                                ' with OK, and takes its store from FormSl003's trimmed
                                ' LojaTextBox.
                                If FormSl003.ShowDialog() = DialogResult.OK Then
                                    FormQui001.sLoja = Trim(FormSl003.LojaTextBox.Text)
                                    FormQui001.ShowDialog()
                                End If
                            End Sub, lPassos.ToArray)
            Return FormQui001
        End Function

        ''' <summary>With both sales marked, as the screen opens, types sCampo's percentage with Enter, pays the total with F12 and dates the titles 31/05/2024.</summary>
        Private Sub Quita(ByVal sCampo As String, ByVal sPct As String)
            ' The percentage and Enter, then F12 and Yes to the confirmation. After that comes the
            ' title due date with Enter, and finally Enter on the closing-date box, which keeps
            ' the date it shows.
            Fechamento(Passos.Em(Of Quitacao.FormQui001)(Sub(f)
                                                             Passos.Controle(Of TextBox)(f, sCampo).Text = sPct
                                                             Passos.Tecla(Passos.Controle(Of TextBox)(f, sCampo), Keys.Enter)
                                                         End Sub),
                       Passos.Em(Of Quitacao.FormQui001)(Sub(f) Passos.Clica(f, "f12Button")),
                       Passos.Responde("Confirma Fechamento de Conta ?", "Yes"),
                       Passos.Em(Of Quitacao.FormDatPgt)(Sub(f)
                                                             Passos.Controle(Of MaskedTextBox)(f, "maskVencTit").Text = "31/05/2024"
                                                             Passos.Tecla(Passos.Controle(Of MaskedTextBox)(f, "maskVencTit"), Keys.Enter)
                                                         End Sub),
                       Passos.Em(Of Quitacao.FormDatPgt)(Sub(f) Passos.Tecla(Passos.Controle(Of MaskedTextBox)(f, "maskProFec"), Keys.Enter)))
        End Sub

        ''' <summary>The title the settlement wrote for both sales, after checking that both sales passed to it.</summary>
        Private Function Titulo() As DataRow
            ' One title for the customer means both sales were settled together.
            Dim dt As DataTable = oLoja.Ler("SELECT * FROM TB_TITULO_FINANCEIRO WHERE COD_RELACIONADO = @C", "@C", Cliente)
            Assert.Equal(1, dt.Rows.Count)
            ' With TB_VENDAS emptied by the constructor, exactly two rows with status T are the
            ' two sales of this test.
            Assert.Equal(2, oLoja.Ler("SELECT NRO_VENDA FROM TB_VENDAS WHERE STS_VENDA = 'T'").Rows.Count)
            ' The link table must tie both sales to that very title number.
            Assert.Equal(2, oLoja.Ler("SELECT NRO_VENDA FROM TB_TITULO_VENDA WHERE COD_CLIENTE = @C AND NRO_TITULO = @T", "@C", Cliente, "@T", dt.Rows(0)("NRO_TITULO_FINANCEIRO")).Rows.Count)
            Assert.Equal(New Date(2024, 5, 31), CDate(dt.Rows(0)("DTA_VENCIMENTO")))
            Assert.Equal("T", dt.Rows(0)("COD_ESTADO_TITULO").ToString)
            Return dt.Rows(0)
        End Function

        <Fact>
        Public Sub TitulosQuitadosComDesconto()
            ' A 10% discount on 50,00 is 5,00, leaving 45,00 paid and on the title.
            Quita("DescontoTextBox", "10,00")
            Dim dr As DataRow = Titulo()
            Assert.Equal(5D, CDec(dr("VLR_DESCONTO")))
            Assert.Equal(45D, CDec(dr("VLR_PAGAMENTO")))
            Assert.Equal(45D, CDec(dr("VLR_TITULO")))
        End Sub

        <Fact>
        Public Sub TitulosQuitadosComAcrescimo()
            Quita("AcrescimoTextBox", "10,00")
            Dim dr As DataRow = Titulo()
            ' The surcharge is kept beside the title and added to the amount paid, as the discount is taken from it.
            Assert.Equal(5D, CDec(dr("VLR_ACRESCIMO")))
            ' A surcharge leaves the discount at zero: 50,00 + 10% = 55,00 paid.
            Assert.Equal(0D, CDec(dr("VLR_DESCONTO")))
            Assert.Equal(55D, CDec(dr("VLR_PAGAMENTO")))
        End Sub

        <Fact>
        Public Sub DataDeFechamentoApagadaSemAvisoDeDataMenor()
            ' The customer's closing date, 10/04/2024, is before the store's billing date, 29/04/2024.
            oLoja.Executa("UPDATE TB_CLIENTE SET DTA_VENCIMENTO = '20240410' WHERE COD_CLIENTE = @C", "@C", Cliente)
            ' Holds the closing date as the dialog showed it, before it is emptied.
            Dim sMostrada As String = Nothing
            ' From the Enter on, any message box is noted and answered Yes, so the settlement goes on.
            Dim lsAvisos As New List(Of String)
            ' A Windows Forms timer ticks on the UI thread inside the modal loop. Every 100 ms it
            ' records each open form Passos.Mensagem reads a message from, then closes that form
            ' with Yes.
            Dim oVigia As New System.Windows.Forms.Timer With {.Interval = 100}
            AddHandler oVigia.Tick, Sub()
                                        ' ToList takes a snapshot, since closing a box changes
                                        ' Application.OpenForms while it is enumerated.
                                        For Each oAviso As Form In Application.OpenForms.Cast(Of Form).Where(Function(f) Passos.Mensagem(f) IsNot Nothing).ToList
                                            lsAvisos.Add(Passos.Mensagem(oAviso))
                                            oAviso.DialogResult = DialogResult.Yes
                                        Next
                                    End Sub
            ' The user empties the closing date that the dialog shows and confirms with Enter.
            Fechamento(Passos.Em(Of Quitacao.FormQui001)(Sub(f) Passos.Clica(f, "f12Button")),
                       Passos.Responde("Confirma Fechamento de Conta ?", "Yes"),
                       Passos.Em(Of Quitacao.FormDatPgt)(Sub(f)
                                                             Passos.Controle(Of MaskedTextBox)(f, "maskVencTit").Text = "31/05/2024"
                                                             Passos.Tecla(Passos.Controle(Of MaskedTextBox)(f, "maskVencTit"), Keys.Enter)
                                                         End Sub),
                       Passos.Em(Of Quitacao.FormDatPgt)(Sub(f)
                                                             Dim oFechamento As MaskedTextBox = Passos.Controle(Of MaskedTextBox)(f, "maskProFec")
                                                             sMostrada = oFechamento.Text
                                                             oFechamento.Text = String.Empty
                                                             ' Started only here, so the confirmation answered
                                                             ' earlier by Passos.Responde is not counted.
                                                             oVigia.Start()
                                                             Passos.Tecla(oFechamento, Keys.Enter)
                                                         End Sub))
            ' Disposed once Fechamento returns, so no tick can answer anything during the
            ' assertions.
            oVigia.Dispose()
            Assert.Equal("10/04/2024", sMostrada)
            ' No box at all appeared after the emptied date was confirmed.
            Assert.Empty(lsAvisos)
            ' Titulo still finds one title for both sales: emptying the date doesn't stop the
            ' settlement.
            Titulo()
            ' The emptied date is written to the customer as NULL.
            Assert.Equal(DBNull.Value, oLoja.Ler("SELECT DTA_VENCIMENTO FROM TB_CLIENTE WHERE COD_CLIENTE = @C", "@C", Cliente).Rows(0)(0))
        End Sub

        <Fact>
        Public Sub RelatorioDeComprasDoClienteMostraAsVendas()
            Dim sTexto As String = Nothing
            Fechamento(Passos.Em(Of Quitacao.FormQui001)(Sub(f) Passos.Clica(f, "F7Button")),
                       Passos.Em(Of Quitacao.formRelatorio)(Sub(f)
                                                                Dim dg As DataGridView = Passos.Controle(Of DataGridView)(f, "relatorioDataGrid")
                                                                dg.ClearSelection()
                                                                ' Row 2 of the report grid is selected before F5 and
                                                                ' Return.
                                                                dg.Rows(2).Selected = True
                                                                P003.Tela.Tecla(f, Keys.F5)
                                                                Passos.Tecla(f, Keys.Return)
                                                            End Sub),
                       Passos.Em(Of Auxiliares.FormMessage)(Sub(f) f.Controls.OfType(Of FlowLayoutPanel).First.Controls.OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = "Código").PerformClick()),
                       Function(f)
                           ' The report viewer is matched by its Name, not its type; any other
                           ' form makes the step return False untouched.
                           If f.Name <> "FormRelatorio" Then Return False
                           sTexto = Passos.Controle(Of TextBox)(f, "RelatorioTextBox").Text
                           f.Close()
                           Return True
                       End Function,
                       Passos.Em(Of Quitacao.FormQui001)(Sub(f) Passos.Clica(f, "F9Button")))
            ' Removes the report file the run wrote beside the program, so runs don't leave it
            ' behind.
            IO.File.Delete(IO.Path.Combine(Application.StartupPath, "PRA101Q1.TXT"))
            ' The report file goes beside the program; the screen shows its lines.
            Dim lsLinhas As String() = sTexto.Split({vbCrLf}, StringSplitOptions.None)
            Assert.Contains("PRA101 - Compras do Cliente", lsLinhas(1))
            Assert.Contains("Empresa : PADARIA SOL", lsLinhas(3))
            ' Splitting on spaces and dropping empties yields the store, sale, date and amount
            ' columns: 30,00 with 0,00 discount.
            Assert.Equal({"0001", "000701", "10/04/2024", "30,00", "0,00", "30,00", "30,00"}, lsLinhas.First(Function(l) l.Contains("000701")).Split({" "c}, StringSplitOptions.RemoveEmptyEntries))
            Assert.Equal({"0001", "000702", "20/04/2024", "20,00", "0,00", "20,00", "20,00"}, lsLinhas.First(Function(l) l.Contains("000702")).Split({" "c}, StringSplitOptions.RemoveEmptyEntries))
            ' The grand total is 30,00 + 20,00 = 50,00.
            Assert.EndsWith("50,00", lsLinhas.First(Function(l) l.StartsWith("Total Geral:")))
        End Sub

        ''' <summary>Types sValor in the screen's box and presses Enter there.</summary>
        Private Shared Function Digita(ByVal sCampo As String, ByVal sValor As String) As Func(Of Form, Boolean)
            Return Passos.Em(Of Quitacao.FormQui001)(Sub(f)
                                                         Passos.Controle(Of TextBox)(f, sCampo).Text = sValor
                                                         Passos.Tecla(Passos.Controle(Of TextBox)(f, sCampo), Keys.Enter)
                                                     End Sub)
        End Function

        <Fact>
        Public Sub DescontoAcimaDoLimiteDoUsuarioEPagamentoDiferenteDoTotalSaoRecusados()
            Dim sDesconto As String = Nothing
            ' A discount of 20,00 exceeds Q1's limit of 10. A payment of 60,00 exceeds the 50,00
            ' due, and one of 40,00 falls short, which this customer is not allowed. F9 then
            ' leaves.
            Fechamento(Digita("DescontoTextBox", "20,00"),
                       Passos.Responde("Desconto Maior Que o Configurado !", "OK"),
                       Passos.Em(Of Quitacao.FormQui001)(Sub(f) sDesconto = Passos.Controle(Of TextBox)(f, "DescontoTextBox").Text),
                       Digita("PagamentoTextBox", "60,00"),
                       Passos.Responde("Valor de Pagamento Supera Valor a Receber !", "OK"),
                       Digita("PagamentoTextBox", "40,00"),
                       Passos.Responde("Valor de PAGAMENTO Diferente do Valor a Receber Não é Permitido Para Clientes Tipo CONVÊNIO e CREDIÁRIO !", "OK"),
                       Passos.Em(Of Quitacao.FormQui001)(Sub(f) Passos.Clica(f, "F9Button")))
            ' The refused discount is put back to 0,00 in the box.
            Assert.Equal("0,00", sDesconto)
            ' None of the refused inputs wrote a title.
            Assert.Equal(0, oLoja.Ler("SELECT NRO_TITULO_FINANCEIRO FROM TB_TITULO_FINANCEIRO WHERE COD_RELACIONADO = @C", "@C", Cliente).Rows.Count)
        End Sub

        <Fact>
        Public Sub BuscaSemClienteEPeriodoInvertidoNaoConfirmam()
            Dim FormSl003 As New Quitacao.FormSl003
            Dim eResultado As DialogResult
            Passos.Executar(Sub() eResultado = FormSl003.ShowDialog(),
                            Passos.Em(Of Quitacao.FormSl003)(Sub(f)
                                                                 ' A code with no customer gives the message and
                                                                 ' leaves F12 disabled.
                                                                 Passos.Controle(Of TextBox)(f, "clienteTextBox").Text = "999999"
                                                                 Passos.Tecla(Passos.Controle(Of TextBox)(f, "clienteTextBox"), Keys.Enter)
                                                             End Sub),
                            Passos.Responde("Não Foi Possível Encontrar Cliente Para Essa Pesquisa.", "OK"),
                            Passos.Em(Of Quitacao.FormSl003)(Sub(f)
                                                                 Assert.False(Passos.Controle(Of Button)(f, "F12Button").Enabled)
                                                                 Passos.Controle(Of TextBox)(f, "clienteTextBox").Text = Cliente
                                                                 Passos.Tecla(Passos.Controle(Of TextBox)(f, "clienteTextBox"), Keys.Enter)
                                                             End Sub),
                            Passos.Em(Of Quitacao.FormSl003)(Sub(f)
                                                                 ' A period whose start is after its end is refused
                                                                 ' on F12.
                                                                 Passos.Controle(Of MaskedTextBox)(f, "medtDe").Text = "30/04/2024"
                                                                 Passos.Controle(Of MaskedTextBox)(f, "medtAte").Text = "01/04/2024"
                                                                 Passos.Clica(f, "F12Button")
                                                             End Sub),
                            Passos.Responde("Dados Inválidos !", "OK"),
                            Passos.Em(Of Quitacao.FormSl003)(Sub(f) Passos.Clica(f, "F9Button")))
            ' F9 cancels FormSl003, so under Fechamento FormQui001 would not open.
            Assert.Equal(DialogResult.Cancel, eResultado)
        End Sub

        ''' <summary>The user's click on the MARCAR box of the sale on row i; gives the sales' marks after it.</summary>
        Private Shared Function Marca(ByVal f As Form, ByVal i As Integer) As Boolean()
            Dim dg As DataGridView = Passos.Controle(Of DataGridView)(f, "vendaDataGridView")
            ' Clicks the MARCAR cell of row i as a mouse would; with cutOverflow False the
            ' rectangle is the whole cell.
            Teclado.Clica(dg, dg.GetCellDisplayRectangle(dg.Columns("MARCAR").Index, i, False))
            Return dg.Rows.Cast(Of DataGridViewRow).Select(Function(r) CBool(r.Cells("MARCAR").Value)).ToArray
        End Function

        <Fact>
        Public Sub NotaFiscalSemVendaMarcadaNaoEGerada()
            Fechamento(Passos.Em(Of Quitacao.FormQui001)(Sub(f)
                                                             ' Both sales come marked; each click, the second's after the first's, takes off the sale clicked.
                                                             Assert.Equal({False, True}, Marca(f, 0))
                                                             Assert.Equal({False, False}, Marca(f, 1))
                                                             ' With no sale marked, F7 opens the report menu for
                                                             ' the note.
                                                             Passos.Clica(f, "F7Button")
                                                         End Sub),
                       Passos.Em(Of Quitacao.formRelatorio)(Sub(f)
                                                                Dim dg As DataGridView = Passos.Controle(Of DataGridView)(f, "relatorioDataGrid")
                                                                dg.ClearSelection()
                                                                ' Row 11 of the menu is chosen before F5 and Return.
                                                                dg.Rows(11).Selected = True
                                                                P003.Tela.Tecla(f, Keys.F5)
                                                                Passos.Tecla(f, Keys.Return)
                                                            End Sub),
                       Passos.Responde("Não Existe Venda Selecionada Para Geração de Nota Fiscal.", "OK"),
                       Passos.Em(Of Quitacao.FormQui001)(Sub(f) Passos.Clica(f, "F9Button")))
        End Sub

        <Fact>
        Public Sub F1MostraOsPagamentosDaVenda()
            Dim dt As DataTable = Nothing
            Fechamento(Passos.Em(Of Quitacao.FormQui001)(Sub(f)
                                                             Dim dg As DataGridView = Passos.Controle(Of DataGridView)(f, "vendaDataGridView")
                                                             ' Row 1 is sale 000702, so F1 shows its payments.
                                                             dg.CurrentCell = dg.Rows(1).Cells("coluna1")
                                                             Passos.Tecla(dg, Keys.F1)
                                                         End Sub),
                       Passos.Em(Of Quitacao.FormPagto)(Sub(f)
                                                            ' The payments dialog's grid is bound to a
                                                            ' DataTable, read directly.
                                                            dt = CType(Passos.Controle(Of DataGridView)(f, "PagamentosDataGridView").DataSource, DataTable)
                                                            f.Close()
                                                        End Sub),
                       Passos.Em(Of Quitacao.FormQui001)(Sub(f) Passos.Clica(f, "F9Button")))
            Assert.Equal(1, dt.Rows.Count)
            ' The single payment is the 20,00 credit written for 000702.
            Assert.Equal(20D, CDec(dt.Rows(0)("VLR_PAGAMENTO")))
        End Sub

        <Fact>
        Public Sub VendasDoClienteAparecemNaTelaDeQuitacao()
            ' −1 means the step never ran, so a silent skip fails the assertion.
            Dim iLinhas As Integer = -1
            Fechamento(Passos.Em(Of Quitacao.FormQui001)(Sub(f)
                                                             iLinhas = Passos.Controle(Of DataGridView)(f, "vendaDataGridView").RowCount
                                                             Passos.Clica(f, "F9Button")
                                                         End Sub))
            Assert.Equal(2, iLinhas)
        End Sub

        <Fact>
        Public Sub VendaDuplicadaEliminadaSaiDaTela()
            ' Sale 000701 stands twice on 10/04/2024; the user deletes the second, of 25,00 at 15:00.
            Venda("000701", "20240410 15:00:00", 25D)
            Dim aValores As Decimal() = Nothing
            ' The expected text is centred with the same PadC width of 54, so it matches the
            ' screen character for character.
            Fechamento(Passos.Responde("Existem vendas duplicadas. Venda 000701 - 10/04/2024" & vbCrLf & Auxiliares.Publicas.objSTR.PadC("Deseja eliminar uma delas?", 54, " "c), "Yes"),
                       Passos.Em(Of Auxiliares.browseForm)(Sub(f)
                                                               Dim dg As DataGridView = f.Controls.OfType(Of DataGridView).First
                                                               ' The second row of the duplicates lookup is made
                                                               ' current and Enter deletes it.
                                                               dg.CurrentCell = dg.Rows(1).Cells(0)
                                                               Passos.Tecla(f, Keys.Enter)
                                                           End Sub),
                       Passos.Em(Of Quitacao.FormQui001)(Sub(f)
                                                             aValores = Passos.Controle(Of DataGridView)(f, "vendaDataGridView").Rows.Cast(Of DataGridViewRow).Select(Function(r) CDec(r.Cells("coluna2").Value)).ToArray
                                                             Passos.Clica(f, "F9Button")
                                                         End Sub))
            ' The sale kept, of 30,00, stays on the screen beside 000702.
            Assert.Equal({30D, 20D}, aValores)
            ' The deleted duplicate, of 25,00, is gone from TB_VENDAS itself.
            Assert.Equal(0, oLoja.Ler("SELECT NRO_VENDA FROM TB_VENDAS WHERE VLR_VENDA = 25").Rows.Count)
        End Sub

        <Fact>
        Public Sub VendaDivididaEmTitulosSaiDasVendasAbertas()
            Dim asLinhas As String() = Nothing
            ' Kept so a later step can wait until this dialog has been disposed.
            Dim oAltVct As Quitacao.FormAltVct = Nothing
            ' Alt+P on sale 000702, of 20,00, splits it into two titles of 10,00.
            Fechamento(Passos.Em(Of Quitacao.FormQui001)(Sub(f)
                                                             Dim dg As DataGridView = Passos.Controle(Of DataGridView)(f, "vendaDataGridView")
                                                             ' Clicking column coluna1 of row 1 makes 000702 the
                                                             ' current sale before Alt+P.
                                                             Teclado.Clica(dg, dg.GetCellDisplayRectangle(dg.Columns("coluna1").Index, 1, False))
                                                             Teclado.Envia(f, "alt+p")
                                                         End Sub),
                       Passos.Em(Of Quitacao.FormAltVct)(Sub(f)
                                                             oAltVct = f
                                                             ' Two instalments of 20,00 give 10,00 each, as the
                                                             ' confirmation below repeats.
                                                             Passos.Controle(Of TextBox)(f, "ParcelaTextBox").Text = "2"
                                                             Passos.Clica(f, "F12Button")
                                                         End Sub),
                       Passos.Responde("Confirma Alteração da Venda 000702 Para 2 Parcelas De  R$ 10,00?", "Yes"),
                       Function(f)
                           ' The screen once Parcela has reloaded it and disposed of the dialog (Mono may tick a timer
                           ' between the dialog's end and the reload).
                           If Not TypeOf f Is Quitacao.FormQui001 OrElse Not oAltVct.IsDisposed Then Return False
                           ' Convert.ToString turns an empty cell into an empty string instead of
                           ' throwing.
                           asLinhas = Passos.Controle(Of DataGridView)(f, "vendaDataGridView").Rows.Cast(Of DataGridViewRow).Select(Function(r) Convert.ToString(r.Cells("coluna1").Value)).ToArray
                           Passos.Clica(f, "F9Button")
                           Return True
                       End Function)
            ' The sale passes to its titles and leaves the open sales, so its amount is not counted twice.
            Assert.Equal("T", oLoja.Ler("SELECT STS_VENDA FROM TB_VENDAS WHERE NRO_VENDA = '000702'").Rows(0)(0).ToString)
            ' Exactly two titles of 10,00 for the customer.
            Assert.Equal(2, oLoja.Ler("SELECT NRO_TITULO_FINANCEIRO FROM TB_TITULO_FINANCEIRO WHERE COD_RELACIONADO = @C AND VLR_TITULO = 10", "@C", Cliente).Rows.Count)
            Assert.DoesNotContain("000702", asLinhas)
        End Sub

        <Fact>
        Public Sub DescontoComCentavosDigitadoNaTelaEQuitado()
            ' A 15% limit lets 10,50 through, where Q1's usual 10 would refuse it.
            oLoja.Executa("UPDATE TB_USUARIO_SISTEMA SET LIM_DESC_DIGITADO = 15 WHERE COD_USUARIO_SISTEMA = 'Q1'")
            Dim sDigitado As String = Nothing
            ' The discount box shows 0,00; the user clicks it and types 1050, the amount entering from the right.
            Fechamento(Passos.Em(Of Quitacao.FormQui001)(Sub(f)
                                                             Dim oDesconto As TextBox = Passos.Controle(Of TextBox)(f, "DescontoTextBox")
                                                             ' The click gives the box focus so the typed digits
                                                             ' reach it.
                                                             Teclado.Clica(oDesconto, oDesconto.ClientRectangle)
                                                             Teclado.Digita(f, "1050")
                                                         End Sub),
                       Passos.Em(Of Quitacao.FormQui001)(Sub(f)
                                                             sDigitado = Passos.Controle(Of TextBox)(f, "DescontoTextBox").Text
                                                             Teclado.Tecla(f, "Return")
                                                         End Sub),
                       Passos.Em(Of Quitacao.FormQui001)(Sub(f) Passos.Clica(f, "f12Button")),
                       Passos.Responde("Confirma Fechamento de Conta ?", "Yes"),
                       Passos.Em(Of Quitacao.FormDatPgt)(Sub(f)
                                                             Passos.Controle(Of MaskedTextBox)(f, "maskVencTit").Text = "31/05/2024"
                                                             Passos.Tecla(Passos.Controle(Of MaskedTextBox)(f, "maskVencTit"), Keys.Enter)
                                                         End Sub),
                       Passos.Em(Of Quitacao.FormDatPgt)(Sub(f) Passos.Tecla(Passos.Controle(Of MaskedTextBox)(f, "maskProFec"), Keys.Enter)))
            ' Digits fill from the cents: 1, 10, 105, 1050 becomes 10,50.
            Assert.Equal("10,50", sDigitado)
            Dim dr As DataRow = Titulo()
            ' 10,50% of 50,00 is 5,25, leaving 44,75 to pay.
            Assert.Equal(5.25D, CDec(dr("VLR_DESCONTO")))
            Assert.Equal(44.75D, CDec(dr("VLR_PAGAMENTO")))
        End Sub

        ''' <summary>
        ''' The note's first number, asked (003's FormInicial, as the note from the settlement opens it) where the store
        ''' has no NF-e of that series yet: a number not on record, typed and confirmed with F12, is taken as used.
        ''' </summary>
        <Fact>
        Public Sub PrimeiroNumeroDaNotaIniciadoComF12()
            ' With no note of series 7 left, FormInicial must ask for the first number.
            oLoja.Executa("DELETE FROM TB_NFE WHERE COD_LOJA = '0001' AND NRO_SERIE = '7'")
            Dim oInicial As New Almevik.FormInicial With {._sNroSerie = "7", ._sNroModelo = "55", ._sTerminal = String.Empty}
            Passos.Executar(Sub() oInicial.ShowDialog(),
                            Passos.Em(Of Almevik.FormInicial)(Sub(f)
                                                                  ' Selecting all makes the typed digits replace what
                                                                  ' the box holds.
                                                                  Passos.Controle(Of TextBox)(f, "NotaTextBox").SelectAll()
                                                                  Teclado.Digita(f, "125")
                                                                  Teclado.Envia(f, "F12")
                                                              End Sub),
                            Passos.Responde("Número de Nota Inicializada!", "OK"))
            ' The typed number is recorded with status Q for store 0001, series 7, model 55.
            Assert.Equal("Q", oLoja.Ler("SELECT STS_NFE FROM TB_NFE WHERE COD_LOJA = '0001' AND NRO_SERIE = '7' AND NRO_MODELO = '55' AND NRO_NFE = '125'").Rows(0)(0).ToString)
        End Sub

    End Class

End Namespace
