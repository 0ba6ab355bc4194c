Imports System.Globalization
Imports System.Threading
Imports Tests.P043
Imports Xunit

Namespace P056

    ''' <summary>
    ''' Customer identification at the point of sale: FormCli010 as the sale (004) opens it, against
    ''' the SQL Server stand-in.
    ''' </summary>
    Public Class IdentificacaoTests
        Implements IClassFixture(Of P021Banco.StandIn), IDisposable

        ''' <summary>
        ''' The store wrapper over the class fixture, used for every SQL statement and for the
        ''' folder that holds Clien.ini.
        ''' </summary>
        Private ReadOnly oLoja As P042.Loja
        ''' <summary>
        ''' Captured as the field initializer runs, before the constructor switches to pt-BR, so
        ''' Dispose restores the culture the test runner had.
        ''' </summary>
        Private ReadOnly oCultura As CultureInfo = Thread.CurrentThread.CurrentCulture
        ''' <summary>
        ''' Collects one line per form seen while a screen runs; every assertion passes it as its
        ''' message, so a failure shows which dialogs appeared.
        ''' </summary>
        Private ReadOnly oLog As New Text.StringBuilder

        Public Sub New(ByVal oFixture As P021Banco.StandIn)
            oLoja = New P042.Loja(oFixture)
            ' Set before any screen is created, so the screens format and parse under pt-BR for
            ' the whole test.
            Thread.CurrentThread.CurrentCulture = New CultureInfo("pt-BR")
            oLoja.Executa(Auxiliares.Script.Alimenta_Tabelas(False), "@CODLOJA", "0001")
            ' Every customer this class inserts has a code starting with 56, so removing those
            ' rows lets each test's INSERT run again without a duplicate. The dependant rows go
            ' first, then the customers.
            oLoja.Executa("DELETE FROM TB_CONSUMIDOR_SEC WHERE COD_CLIENTE LIKE '56%' DELETE FROM TB_CLIENTE WHERE COD_CLIENTE LIKE '56%'")
            ' The store's server only: Clien.ini OnLine "N" connects the screen to the local database.
            Auxiliares.Publicas.objINI.VarIni("Geral", "OnLine", "N", IO.Path.Combine(oLoja.Pasta, "Clien.ini"), "W")
            ' Cleared before the test, so an identified customer left by earlier code cannot
            ' satisfy the asserts on oCliDataRow.
            TorneRia.publica.oCliDataRow = Nothing
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Thread.CurrentThread.CurrentCulture = oCultura
            ' The identified customer is the program's shared state: later screens would take it up.
            TorneRia.publica.oCliDataRow = Nothing
            TorneRia.publica.oDepDataRow = Nothing
            TorneRia.publica.oDepDepDataRow = Nothing
            ' The store wrapper is disposed last, after the shared rows are cleared.
            oLoja.Dispose()
        End Sub

        ''' <summary>
        ''' Both names get sNome. The tests pass status "A", or "B" for the blocked case. Credit
        ''' limit, mileage and dependant-code flags all start as "N", and a test that needs mileage
        ''' updates the row afterwards.
        ''' </summary>
        Private Sub Cliente(ByVal sCodigo As String, ByVal sNome As String, ByVal iTipo As Integer, ByVal sStatus As String)
            oLoja.Executa("INSERT INTO TB_CLIENTE (COD_CLIENTE, NOME_FANTASIA, RAZAO_SOCIAL, COD_TIPO_CLIENTE, DTA_INCLUSAO, STATUS_CLIENTE, FLAG_LIMITE_CREDITO, FLAG_MILHAGEM, FLAG_GERA_COD_DEPENDENTE, SENHA) " &
                          "VALUES (@C, @N, @N, @T, '20240101', @S, 'N', 'N', 'N', '')", "@C", sCodigo, "@N", sNome, "@T", iTipo, "@S", sStatus)
        End Sub

        ''' <summary>
        ''' Opens FormCli010 as 004 FormAtendimento.Cliente does ("I" call, _sOnline handed in) and plays
        ''' aPassos on it; message boxes and other dialogs go to naTela (else closed, a message box
        ''' answered with its first button).
        ''' </summary>
        Private Function Identifica(ByVal naTela As Func(Of Form, Boolean), ByVal ParamArray aPassos() As Func(Of FormWrap, Boolean)) As Identificacao.FormCli010
            Dim oTela As New Identificacao.FormCli010
            Dim iPasso As Integer = 0
            ' The "I" call and an _sOnline of "0" are the two values the sale hands the screen
            ' before showing it.
            oTela._sChamada = "I"
            oTela._sOnline = "0"
            ' Durante runs ShowDialog and calls the Sub with forms while the dialog is open. The
            ' Sub may be called many times for the same screen, which is what lets a step wait.
            P003.Tela.Durante(Function() oTela.ShowDialog(),
                              Sub(f)
                                  oLog.AppendLine(f.GetType().Name & " | " & f.Text & " | " & Passos.Mensagem(f))
                                  If f Is oTela Then
                                      ' With every step done the screen is closed, which ends
                                      ' ShowDialog and returns control to the test.
                                      If iPasso >= aPassos.Length Then
                                          f.Close()
                                      ElseIf aPassos(iPasso)(New FormWrap(f)) Then
                                          iPasso += 1
                                      End If
                                  ElseIf naTela Is Nothing OrElse Not naTela(f) Then
                                      If Passos.Mensagem(f) IsNot Nothing Then f.Controls.OfType(Of Button).First.PerformClick() Else f.Close()
                                  End If
                              End Sub)
            ' Fails, with the log, when the screen closed before every step had run.
            Assert.True(iPasso = aPassos.Length, oLog.ToString)
            Return oTela
        End Function

        ''' <summary>The screen a step acts on.</summary>
        Public NotInheritable Class FormWrap
            Public ReadOnly Tela As Form
            Public Sub New(ByVal f As Form)
                Tela = f
            End Sub
            ''' <summary>
            ''' Looks a control up by name on the wrapped form through Passos.Controle.
            ''' </summary>
            Public Function Campo(ByVal sNome As String) As Control
                Return Passos.Controle(Of Control)(Tela, sNome)
            End Function
        End Class

        ''' <summary>Types sCodigo in the customer field and presses Enter.</summary>
        Private Shared Function Digita(ByVal sCodigo As String) As Func(Of FormWrap, Boolean)
            Return Function(w)
                       ' While the field is disabled the step reports not done, so Identifica
                       ' retries it instead of typing into a busy screen.
                       If Not w.Campo("clienteTextBox").Enabled Then Return False
                       w.Campo("clienteTextBox").Text = sCodigo
                       ' Enter in the customer field is what starts the lookup of the typed code.
                       Passos.Tecla(w.Campo("clienteTextBox"), Keys.Enter)
                       Return True
                   End Function
        End Function

        Private Shared Function Clica(ByVal sBotao As String) As Func(Of FormWrap, Boolean)
            Return Function(w)
                       ' Same wait as Digita: the button is clicked only once enabled.
                       If Not w.Campo(sBotao).Enabled Then Return False
                       Passos.Clica(w.Tela, sBotao)
                       Return True
                   End Function
        End Function

        <Fact>
        Public Sub ClienteIdentificadoParaAVenda()
            Cliente("5601", "MARIA IDENTIFICADA", 1, "A")
            ' Types the code, waits for F12 to be enabled, then confirms the identification.
            Dim oTela = Identifica(Nothing, Digita("5601"), Clica("f12Button"))
            ' What 004 reads back: the customer row, and no "leave" (F9).
            Assert.False(oTela._bSair, oLog.ToString)
            Assert.True(TorneRia.publica.oCliDataRow IsNot Nothing, oLog.ToString)
            Assert.Equal("5601", TorneRia.publica.oCliDataRow("COD_CLIENTE").ToString.Trim)
        End Sub

        <Fact>
        Public Sub ClienteBloqueadoRecusadoNaoEIdentificado()
            Cliente("5602", "JOAO BLOQUEADO", 2, "B")
            Dim sPergunta As String = Nothing
            Dim bLiberado As Boolean = True
            ' Only the blocked-customer question is answered here, with No. Any other message
            ' returns False and gets the default first-button answer.
            Identifica(Function(f)
                           ' The operator refuses the blocked customer.
                           If Passos.Mensagem(f) <> "Cliente Bloqueado, Autoriza?" Then Return False
                           sPergunta = Passos.Mensagem(f)
                           P003.Tela.Botao(f, DialogResult.No).PerformClick()
                           Return True
                       End Function,
                       Digita("5602"),
                       Function(w)
                           ' Waits until the question has been asked and the customer field is
                           ' editable again, which is when the refusal has been applied.
                           If sPergunta Is Nothing OrElse Not w.Campo("clienteTextBox").Enabled Then Return False
                           ' Counts as released only if a customer row was kept, the dependant
                           ' field stayed disabled and F7 is enabled. The assert expects that not
                           ' to hold.
                           bLiberado = TorneRia.publica.oCliDataRow IsNot Nothing AndAlso Not w.Campo("dependTextBox").Enabled AndAlso w.Campo("f7Button").Enabled
                           Return True
                       End Function)
            Assert.Equal("Cliente Bloqueado, Autoriza?", sPergunta)
            Assert.False(bLiberado, oLog.ToString)
        End Sub

        <Fact>
        Public Sub CpfInvalidoAvisadoNaIdentificacao()
            Cliente("5603", "ANA CPF", 1, "A")
            Dim lsAvisos As New List(Of String)
            ' Records every message box and answers it with its first button. The assert then
            ' expects exactly one warning, so the second CPF must pass without a message.
            Identifica(Function(f)
                           If Passos.Mensagem(f) Is Nothing Then Return False
                           lsAvisos.Add(Passos.Mensagem(f))
                           f.Controls.OfType(Of Button).First.PerformClick()
                           Return True
                       End Function,
                       Digita("5603"),
                       Function(w)
                           If Not w.Campo("nr_cfcpfTextBox").Enabled Then Return False
                           ' A CPF whose check digits fail, then one that passes.
                           For Each sCpf As String In {"12345678900", "52998224725"}
                               w.Campo("nr_cfcpfTextBox").Text = sCpf
                               ' OnValidated is protected, so it is reached through reflection. It
                               ' raises Validated as leaving the field would, once per CPF in the
                               ' order given.
                               GetType(Control).GetMethod("OnValidated", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(w.Campo("nr_cfcpfTextBox"), {EventArgs.Empty})
                           Next
                           Return True
                       End Function)
            Assert.Equal({"CPF\CNPJ Inválido."}, lsAvisos.ToArray)
        End Sub

        <Fact>
        Public Sub ClienteDoHistoricoDeVendas()
            ' FormCli005 as 059 FormOperacao (Histórico de Vendas) opens it: _sOnline = False, then
            ' it reads _bSair and the customer row back for the sale's NF-e.
            Cliente("5604", "CARLOS HISTORICO", 1, "A")
            Dim oTela As New Identificacao.FormCli005
            Dim iPasso As Integer = 0
            Dim aPassos() As Func(Of FormWrap, Boolean) = {Digita("5604"), Clica("f12Button")}
            ' This screen takes _sOnline as a Boolean, where FormCli010 takes the string "0".
            oTela._sOnline = False
            P003.Tela.Durante(Function() oTela.ShowDialog(),
                              Sub(f)
                                  oLog.AppendLine(f.GetType().Name & " | " & f.Text & " | " & Passos.Mensagem(f))
                                  ' No dialog handler here: any form other than the screen is
                                  ' closed unanswered.
                                  If f IsNot oTela Then
                                      f.Close()
                                  ElseIf iPasso >= aPassos.Length Then
                                      f.Close()
                                  ElseIf aPassos(iPasso)(New FormWrap(f)) Then
                                      iPasso += 1
                                  End If
                              End Sub)
            Assert.False(oTela._bSair, oLog.ToString)
            Assert.True(TorneRia.publica.oCliDataRow IsNot Nothing, oLog.ToString)
            Assert.Equal("5604", TorneRia.publica.oCliDataRow("COD_CLIENTE").ToString.Trim)
        End Sub

        <Fact>
        Public Sub ClienteDaVendaAPrazoNoPagamento()
            ' rtCli001 as 004 FormPagamentoPix opens it for a credit sale: the connection, the sale's
            ' value and the cashier handed in; the customer row read back once it closes.
            Cliente("5605", "PAULA PRAZO", 1, "A")
            Dim oTela As New Identificacao.rtCli001
            Dim iPasso As Integer = 0
            Dim aPassos() As Func(Of FormWrap, Boolean) = {
                Function(w)
                    If Not w.Campo("cliTextBox").Enabled Then Return False
                    w.Campo("cliTextBox").Text = "5605"
                    ' The Enter key press is queued with BeginInvoke, so the KeyPress handler runs
                    ' on the form's message loop after this step has returned.
                    w.Tela.BeginInvoke(New Action(Sub() GetType(Control).GetMethod("OnKeyPress", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(w.Campo("cliTextBox"), {New KeyPressEventArgs(Chr(13))})))
                    Return True
                End Function,
                Clica("f12Button")}
            ' The remote connection type, a sale value of 10 and the cashier are set before
            ' ShowDialog, as the payment screen hands them in.
            oTela._tpConexao = Auxiliares.Auxiliar.TipoConexao.Remoto
            oTela._oDadosVda.valorVendaPRZ = 10D
            oTela._sCaixa = "ADMIN"
            P003.Tela.Durante(Function() oTela.ShowDialog(),
                              Sub(f)
                                  oLog.AppendLine(f.GetType().Name & " | " & f.Text & " | " & Passos.Mensagem(f))
                                  If f IsNot oTela Then
                                      f.Close()
                                  ElseIf iPasso >= aPassos.Length Then
                                      f.Close()
                                  ElseIf aPassos(iPasso)(New FormWrap(f)) Then
                                      iPasso += 1
                                  End If
                              End Sub)
            Assert.True(iPasso = aPassos.Length, oLog.ToString)
            Assert.True(TorneRia.publica.oCliDataRow IsNot Nothing, oLog.ToString)
            Assert.Equal("5605", TorneRia.publica.oCliDataRow("COD_CLIENTE").ToString.Trim)
        End Sub

        <Fact>
        Public Sub TelefoneECpfAlteradosGravadosNoF12()
            Cliente("5606", "RITA ALTERA", 1, "A")
            Identifica(Nothing, Digita("5606"),
                       Function(w)
                           If Not w.Campo("nr_foneTextBox").Enabled Then Return False
                           w.Campo("nr_foneTextBox").Text = "33334444"
                           w.Campo("nr_cfcpfTextBox").Text = "52998224725"
                           Return True
                       End Function,
                       Clica("f12Button"))
            ' Reads back the stored row to show that F12 wrote both changed fields.
            Dim dr As DataRow = oLoja.Ler("SELECT NRO_FONE, CNPJ_CPF FROM TB_CLIENTE WHERE COD_CLIENTE = '5606'").Rows(0)
            Assert.True("33334444" = dr("NRO_FONE").ToString.Trim, oLog.ToString)
            Assert.Equal("52998224725", dr("CNPJ_CPF").ToString.Trim)
        End Sub

        <Fact>
        Public Sub BuscaVaziaPerguntaAntesEDesistindoNaoPesquisa()
            Cliente("5607", "NAO ACHADO", 1, "A")
            Dim sPergunta As String = Nothing
            ' An empty code makes the screen ask before searching everything. Answering No must
            ' leave the search undone.
            Identifica(Function(f)
                           If Passos.Mensagem(f) Is Nothing Then Return False
                           sPergunta = Passos.Mensagem(f)
                           P003.Tela.Botao(f, DialogResult.No).PerformClick()
                           Return True
                       End Function,
                       Digita(""),
                       Function(w) sPergunta IsNot Nothing AndAlso w.Campo("clienteTextBox").Enabled)
            Assert.Equal("ESTA OPERAÇÃO PODE DEMORAR ALGUNS MINUTOS. DESEJA EXECUTA-LÁ ASSIM MESMO ?", sPergunta)
            Assert.True(TorneRia.publica.oCliDataRow Is Nothing, oLog.ToString)
        End Sub

        ''' <summary>
        ''' Identifica Dependente typed "S" on the Sistema screen (tab Terminais): the dependant identified for the sale
        ''' opens his register (044 FormDep001) to be brought up to date, which F12 saves and leaves.
        ''' </summary>
        <Fact>
        Public Sub DependenteIdentificadoAbreSeuCadastroPeloSistema()
            Cliente("5609", "PEDRO TITULAR", 16, "A")
            ' Registers the principal consumer and one dependant with code 1 under customer 5609,
            ' so typing 1 in the dependant field finds him.
            oLoja.Executa("DELETE FROM TB_CONSUMIDOR_PRINC WHERE COD_CLIENTE = '5609' INSERT INTO TB_CONSUMIDOR_PRINC (COD_CLIENTE, COD_CONSUMIDOR) VALUES ('5609', '1') " &
                          "INSERT INTO TB_CONSUMIDOR_SEC (COD_CLIENTE, COD_CONSUMIDOR, COD_CONSUMIDOR_RELAC, NOME_CONSUMIDOR, COD_TIPO_CONSUMIDOR, VLR_LIMITE, FLAG_BLOQUEIO, COD_DEPENDENTE) " &
                          "VALUES ('5609', '1', '1', 'LUCAS DEPENDENTE', 'T', 0, 'A', '1')")
            Dim sCadastro As String = Nothing
            Try
                ' Sets the Identifica Dependente setting to "S" through the Sistema screen. The
                ' Finally block deletes that configuration row so later tests run without it.
                P004.AtendimentoTests.NoSistema({"GeralIdentificaTextBox", "S"})
                Identifica(Function(f)
                               If f.GetType().Name <> "FormDep001" Then Return False
                               ' The register as FormHandle opened it (its code, before F12 leaves it).
                               If sCadastro Is Nothing Then sCadastro = f.GetType().GetField("sModo").GetValue(f) & " " & f.GetType().GetField("sCodDep").GetValue(f)
                               Teclado.Tecla(f, "F12")
                               Return True
                           End Function,
                           Digita("5609"),
                           Function(w)
                               If Not w.Campo("dependTextBox").Enabled Then Return False
                               w.Campo("dependTextBox").Focus()
                               CType(w.Campo("dependTextBox"), TextBox).SelectAll()
                               ' The field's text is selected first, so typing replaces it with
                               ' the dependant code before Return submits it.
                               Teclado.Digita(w.Tela, "1")
                               Teclado.Tecla(w.Tela, "Return")
                               Return True
                           End Function,
                           Function(w) sCadastro IsNot Nothing)
            Finally
                oLoja.Executa("DELETE FROM TB_CONFIGURACAO WHERE DSC_CHAVE = 'Identifica Dependente'")
            End Try
            Assert.Equal("WRITE 1", sCadastro)
        End Sub

        <Fact>
        Public Sub ClienteComMilhagemVeOsPontosNosPremios()
            Cliente("5608", "LUIZA PONTOS", 1, "A")
            ' Turns mileage on for the customer and gives him 150 points in TB_BRINDE, the figure
            ' the prizes screen must show.
            oLoja.Executa("UPDATE TB_CLIENTE SET FLAG_MILHAGEM = 'S' WHERE COD_CLIENTE = '5608' DELETE FROM TB_BRINDE WHERE COD_CLIENTE = '5608' " &
                          "INSERT INTO TB_BRINDE (COD_CLIENTE, COD_CONSUMIDOR, QTD_PONTO) VALUES ('5608', '', 150)")
            Dim sPontos As String = Nothing
            Identifica(Function(f)
                           If f.GetType().Name <> "FormPremio" Then Return False
                           ' The prizes screen (milhagem) shows the customer's points from TB_BRINDE.
                           sPontos = Passos.Controle(Of Label)(f, "LabelMsg").Text
                           f.Close()
                           Return True
                       End Function,
                       Digita("5608"),
                       Function(w) sPontos IsNot Nothing)
            Assert.True(sPontos IsNot Nothing, oLog.ToString)
            Assert.StartsWith("Você Possui 150", sPontos)
        End Sub

        ''' <summary>
        ''' On the prizes screen the arrow keys only move along the rewards and the space bar ticks the current one: F12
        ''' redeems that reward alone and saves the points left.
        ''' </summary>
        <Fact>
        Public Sub SoOPremioMarcadoComEspacoEResgatado()
            Cliente("5610", "JOSE PREMIOS", 1, "A")
            ' Clears earlier redemptions before the customer's TB_BRINDE rows they point at, then
            ' leaves exactly two prizes: 561 at 50 points and 562 at 100.
            oLoja.Executa("UPDATE TB_CLIENTE SET FLAG_MILHAGEM = 'S' WHERE COD_CLIENTE = '5610' DELETE FROM TB_BRINDE_PREMIO WHERE IDE_BRINDE IN (SELECT IDE_BRINDE FROM TB_BRINDE WHERE COD_CLIENTE = '5610') " &
                          "DELETE FROM TB_BRINDE WHERE COD_CLIENTE = '5610' " &
                          "INSERT INTO TB_BRINDE (COD_CLIENTE, COD_CONSUMIDOR, QTD_PONTO) VALUES ('5610', '', 150) DELETE FROM TB_MILHAGEM_PREMIO " &
                          "INSERT INTO TB_MILHAGEM_PREMIO (COD_MILHAGEM_PREMIO, DSC_MILHAGEM_PREMIO, QTD_MILHAGEM_PREMIO) VALUES ('561', 'CANETA', 50) " &
                          "INSERT INTO TB_MILHAGEM_PREMIO (COD_MILHAGEM_PREMIO, DSC_MILHAGEM_PREMIO, QTD_MILHAGEM_PREMIO) VALUES ('562', 'CANECA', 100)")
            Dim bResgatou As Boolean = False
            Identifica(Function(f)
                           ' The flag stops a second prizes screen, if one opens, from being
                           ' driven again.
                           If f.GetType().Name <> "FormPremio" OrElse bResgatou Then Return False
                           ' The rewards grid holds the focus as the screen opens.
                           Teclado.Tecla(f, "Down", "space", "F12")
                           bResgatou = True
                           Return True
                       End Function,
                       Digita("5610"),
                       Function(w) bResgatou)
            Dim dtResgates As DataTable = oLoja.Ler("SELECT COD_BRINDE_PREMIO FROM TB_BRINDE_PREMIO WHERE IDE_BRINDE IN (SELECT IDE_BRINDE FROM TB_BRINDE WHERE COD_CLIENTE = '5610')")
            Assert.Equal({"562"}, dtResgates.Rows.Cast(Of DataRow).Select(Function(dr) dr("COD_BRINDE_PREMIO").ToString).ToArray)
            ' 150 points less the 100 that prize 562 costs leaves 50.
            Assert.Equal(50D, CDec(oLoja.Ler("SELECT QTD_PONTO FROM TB_BRINDE WHERE COD_CLIENTE = '5610'").Rows(0)(0)))
        End Sub

    End Class

End Namespace
