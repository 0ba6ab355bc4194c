' Drives the customer register form through its screens as a user would, then reads the database
' to check what it saved, refused or logged. The constructor loads the store's tables, clears
' every customer whose code starts with 40, switches to the pt-BR culture and clears the shared
' report filter; Dispose undoes the filter and culture. Each test inserts its own rows, then calls
' Cadastro, whose callback handles every form it is given: it answers message boxes, drives the
' first search, feeds the register its steps in order and passes other dialogs to the test. oLog
' records each form seen and serves both as assertion text and as the failure message.
Imports System.Globalization
Imports System.Threading
Imports Tests.P043
Imports Xunit

Namespace P040

    ''' <summary>
    ''' The customer register as the back-office menu opens it (060 FormCliente, Cliente): the search
    ''' first, then the register's own keys, against the SQL Server stand-in.
    ''' </summary>
    Public Class ClienteTests
        Implements IClassFixture(Of P021Banco.StandIn), IDisposable

        ''' <summary>
        ''' The connection to the test database, built from the class fixture: Executa runs SQL with
        ''' name/value parameter pairs, Ler returns a DataTable, Pasta is the folder where the
        ''' boleto test looks for its file, and Dispose releases it.
        ''' </summary>
        Private ReadOnly oLoja As P042.Loja
        ''' <summary>
        ''' Field initializers run before the constructor body, so this captures the culture in
        ''' effect before the constructor switches to pt-BR, and Dispose puts it back.
        ''' </summary>
        Private ReadOnly oCultura As CultureInfo = Thread.CurrentThread.CurrentCulture
        ''' <summary>
        ''' One line per form the callback sees, as "type | caption | message". Tests search it for
        ''' message texts, for example the refused CPF, and pass it as the failure message so a
        ''' failed run shows the screens it went through.
        ''' </summary>
        Private ReadOnly oLog As New Text.StringBuilder

        Public Sub New(ByVal oFixture As P021Banco.StandIn)
            ' Must come first: every later step of the constructor runs SQL through this
            ' connection.
            oLoja = New P042.Loja(oFixture)
            ' The tests type day-first dates such as 31/12/2024 and comma decimals such as 500,00.
            ' Those are pt-BR formats, so the culture is set before any screen opens.
            Thread.CurrentThread.CurrentCulture = New CultureInfo("pt-BR")
            ' The store's tables as the program's start fills them (customer, document and note types).
            oLoja.Executa(Auxiliares.Script.Alimenta_Tabelas(False), "@CODLOJA", "0001")
            ' Removes notes and addresses before the customers they belong to, all matched by
            ' codes starting with 40, so rows left by an earlier run don't collide with this
            ' test's 40xx inserts or counts.
            oLoja.Executa("DELETE FROM TB_CLI_OBS WHERE COD_CLIENTE LIKE '40%' DELETE FROM TB_ENDERECOS WHERE COD_CLIENTE LIKE '40%' DELETE FROM TB_CLIENTE WHERE COD_CLIENTE LIKE '40%'")
            ' Clears the filter shared by the report screen, so a choice left by another test
            ' doesn't narrow this test's report.
            SemFiltro()
        End Sub

        ''' <summary>
        ''' No customer filter chosen: 002's Formrelcli keeps its last choice (and the reports' flags) shared,
        ''' so each test starts, and leaves, as the menu opens the register.
        ''' </summary>
        Private Shared Sub SemFiltro()
            TorneRia.Formrelcli.sGrupo = String.Empty : TorneRia.Formrelcli.sSetor = String.Empty
            TorneRia.Formrelcli.sTipo = String.Empty : TorneRia.Formrelcli.sSexo = String.Empty
            TorneRia.Formrelcli.F9 = False : TorneRia.Formrelcli.relatorio = False
        End Sub

        ''' <summary>
        ''' The filter fields are shared, so clearing them here, as well as in the constructor,
        ''' keeps a test that set a filter from affecting whatever runs next.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            SemFiltro()
            Thread.CurrentThread.CurrentCulture = oCultura
            oLoja.Dispose()
        End Sub

        ''' <summary>
        ''' Opens the register as 060 does and plays the user: the first search finds customer
        ''' sCodigo by its code (or is left with F9 when it is Nothing), then each of aPassos runs on
        ''' the register in turn (a step returns False to wait); a message box is answered from
        ''' respostas by its text (else No, else OK), other dialogs by naTela. The register closes
        ''' once the steps are done.
        ''' </summary>
        Private Sub Cadastro(ByVal sCodigo As String, ByVal respostas As Dictionary(Of String, DialogResult), ByVal naTela As Func(Of Form, Boolean), ByVal ParamArray aPassos() As Func(Of Form, Boolean))
            ' A fresh form for every call, so no state carries from one walk-through to the next.
            Dim oTela As New Formcli001.FormCli001
            ' Index of the next step in aPassos. It advances only when a step returns True, and
            ' the assertion after the dialog requires it to reach aPassos.Length, so a step that
            ' never succeeds fails the test.
            Dim iPasso As Integer = 0
            ' Set the first time the search (Formsl004) appears, so only that first search is
            ' driven here. In the first test F3 opens the search again; that second Formsl004
            ' falls through to naTela, which searches by name.
            Dim bBusca As Boolean = False
            ' Set by the Shown event, so steps only start once the register is actually on screen,
            ' not while its Load is still running.
            Dim bMostrado As Boolean = False
            ' The boleto test later expects a file named BOLADMIN.txt, whose name ends in this
            ' same user.
            oTela.sCdUser = "ADMIN"
            AddHandler oTela.Shown, Sub() bMostrado = True
            ' The branches are checked in order: message boxes first, then the first search, then
            ' the pick list, then the register itself, then any other dialog. A message box raised
            ' while the register is open is answered before the register's next step runs.
            P003.Tela.Durante(Function() oTela.ShowDialog(),
                              Sub(f)
                                  ' A non-Nothing text marks the form as a message box; every
                                  ' other form gets Nothing and goes to the later branches.
                                  Dim sMsg As String = Passos.Mensagem(f)
                                  ' Produces lines such as "MessageBoxForm | Atenção | Nome ou
                                  ' Código do Cliente Não Informado !", which tests compare
                                  ' exactly.
                                  oLog.AppendLine(f.GetType().Name & " | " & f.Text & " | " & sMsg)
                                  If sMsg IsNot Nothing Then
                                      Dim eResposta As DialogResult
                                      ' Looked up by the exact message text. An unlisted question
                                      ' gets No when the box has a No button, and plain notices
                                      ' get OK. For example, "Gravar Alterações ?" is answered Yes
                                      ' in the first test, while an unlisted "Cnpj/Cpf Inválido"
                                      ' question gets No.
                                      If Not respostas.TryGetValue(sMsg, eResposta) Then eResposta = If(P003.Tela.Botao(f, DialogResult.No) Is Nothing, DialogResult.OK, DialogResult.No)
                                      P003.Tela.Botao(f, eResposta).PerformClick()
                                  ElseIf f.GetType().Name = "Formsl004" AndAlso Not bBusca Then
                                      bBusca = True
                                      If sCodigo Is Nothing Then P003.Tela.Tecla(f, Keys.F9) Else Busca(f, sCodigo)
                                  ElseIf f.GetType().Name = "browseForm" AndAlso sCodigo IsNot Nothing Then
                                      ' Only when a code was given. With Nothing, the pick list
                                      ' goes to naTela instead, as in the first test, which picks
                                      ' the code it captured itself.
                                      Escolhe(f, sCodigo)
                                  ElseIf f Is oTela AndAlso bBusca AndAlso bMostrado Then
                                      ' Once every step has returned True, the next pass closes
                                      ' the register, which ends ShowDialog and lets the assertion
                                      ' below run.
                                      If iPasso >= aPassos.Length Then
                                          f.Close()
                                      ElseIf aPassos(iPasso)(f) Then
                                          iPasso += 1
                                      End If
                                  ElseIf f Is oTela Then
                                      ' Still in its Load, which shows it and pumps messages while it reads
                                      ' its settings: the register is left alone until Load has opened the
                                      ' search and the register is shown.
                                  ElseIf naTela Is Nothing OrElse Not naTela(f) Then
                                      ' A dialog that no branch claims, or that naTela declines by
                                      ' returning False, is closed, so an unexpected screen can't
                                      ' leave the modal loop waiting forever.
                                      f.Close()
                                  End If
                              End Sub)
            ' Fails when a step never returned True, for example a waiting step whose condition
            ' never came true before the register closed.
            Assert.True(iPasso = aPassos.Length, oLog.ToString)
        End Sub

        ''' <summary>Types sTexto in the customer search and presses Enter.</summary>
        Private Shared Sub Busca(ByVal f As Form, ByVal sTexto As String)
            Campo(f, "pesquisaTextBox").Text = sTexto
            ' OnKeyPress is protected on Control, so it is called through reflection to raise
            ' KeyPress with character 13 on the search box, as if Enter had been typed there.
            GetType(Control).GetMethod("OnKeyPress", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Campo(f, "pesquisaTextBox"), {New KeyPressEventArgs(Chr(13))})
        End Sub

        ''' <summary>Chooses customer sCodigo in the search's pick list.</summary>
        Private Shared Sub Escolhe(ByVal f As Form, ByVal sCodigo As String)
            ' Takes the first grid on the form. The row whose trimmed COD_CLIENTE equals sCodigo
            ' becomes current; First throws if no row matches, which fails the test.
            Dim oGrade As DataGridView = f.Controls.OfType(Of DataGridView).First
            oGrade.CurrentCell = oGrade.Rows.Cast(Of DataGridViewRow).First(Function(r) r.Cells("COD_CLIENTE").Value.ToString.Trim = sCodigo).Cells(0)
            P003.Tela.Tecla(f, Keys.Enter)
        End Sub

        ''' <summary>A customer of type 4 (agreement) on file.</summary>
        Private Sub Cliente(ByVal sCodigo As String, ByVal sNome As String)
            ' The customer is dated 20240101, inside the 2024 period the active-customers report
            ' test asks for. NOME_FANTASIA and RAZAO_SOCIAL both get sNome, which the address test
            ' relies on when it expects the name in the address screen's company-name box.
            oLoja.Executa("INSERT INTO TB_CLIENTE (COD_CLIENTE, NOME_FANTASIA, RAZAO_SOCIAL, COD_TIPO_CLIENTE, DTA_INCLUSAO, STATUS_CLIENTE, FLAG_LIMITE_CREDITO, FLAG_MILHAGEM, FLAG_GERA_COD_DEPENDENTE, SENHA) " &
                          "VALUES (@C, @N, @N, 4, '20240101', 'A', 'N', 'N', 'N', '')", "@C", sCodigo, "@N", sNome)
        End Sub

        ''' <summary>
        ''' Finds a control of any type by its name.
        ''' </summary>
        Private Shared Function Campo(ByVal f As Form, ByVal sNome As String) As Control
            Return Passos.Controle(Of Control)(f, sNome)
        End Function

        ''' <summary>
        ''' A step that always returns True, so the next step runs on the following pass.
        ''' </summary>
        Private Shared Function Clica(ByVal sBotao As String) As Func(Of Form, Boolean)
            Return Function(f)
                       Passos.Controle(Of Button)(f, sBotao).PerformClick()
                       Return True
                   End Function
        End Function

        ''' <summary>A step for a dialog of that type name (naTela).</summary>
        Private Shared Function Em(ByVal sTipo As String, ByVal acao As Action(Of Form)) As Func(Of Form, Boolean)
            ' Returns False for any other dialog, so Cadastro closes screens the test didn't ask
            ' for.
            Return Function(f)
                       If f.GetType().Name <> sTipo Then Return False
                       acao(f)
                       Return True
                   End Function
        End Function

        <Fact>
        Public Sub ClienteNovoGravadoComDependenteEAchadoNaBusca()
            Dim sCodigo As String = Nothing
            Dim iDependente As Integer = 0
            Dim bBuscou As Boolean = False
            Dim sAchado As String = Nothing
            ' The flag is set both in the table and in the shared company row held in memory, so
            ' the register sees it whichever one it reads.
            oLoja.Executa("UPDATE TB_EMPRESAS SET FLG_CODIGO_DEPENDENTE = 'A' WHERE COD_LOJA = '0001'")
            Auxiliares.Publicas.drEmpresa("FLG_CODIGO_DEPENDENTE") = "A"
            ' Steps: F4 starts a new customer, the fields are filled, F12 saves it (with "Gravar
            ' Alterações ?" answered Yes), F8 and F4 follow, the new blank customer is cancelled,
            ' F3 reopens the search, and the last step reads what the search brought back.
            Cadastro(Nothing, New Dictionary(Of String, DialogResult) From {{"Gravar Alterações ?", DialogResult.Yes}},
                     Function(f)
                         Select Case f.GetType().Name
                             Case "FormDep001"
                                 ' The dependants' screen (044): one dependant saved, then F9.
                                 iDependente += 1
                                 ' The callback meets the dependants' screen more than once. The
                                 ' first call types the dependant's name and saves it with F12;
                                 ' every later call presses F9 to leave.
                                 If iDependente = 1 Then
                                     Campo(f, "nomeTextBox").Text = "PEDRO PEREIRA"
                                     Passos.Clica(f, "f12Button")
                                 Else
                                     Passos.Clica(f, "f9Button")
                                 End If
                             ' Reached only by the second search, opened with F3 in the sixth
                             ' step, because Cadastro drives the first one itself.
                             Case "Formsl004"
                                 ' The search finds the saved customer by name.
                                 Busca(f, "ANA PEREIRA")
                                 bBuscou = True
                             Case "browseForm"
                                 ' sCodigo was captured in the second step, before the save, so
                                 ' the pick list is matched against the code the new customer was
                                 ' given.
                                 Escolhe(f, sCodigo)
                             Case Else
                                 Return False
                         End Select
                         Return True
                     End Function,
                     Clica("F4Button"),
                     Function(f)
                         ' The code the register proposes for the new customer. It is captured
                         ' before saving, because every later query and the final comparison use
                         ' it.
                         sCodigo = Campo(f, "CodigoTextBox").Text
                         Campo(f, "ClienteTextBox").Text = "ANA PEREIRA"
                         Campo(f, "CnpjCpfTextBox").Text = "52998224725"
                         ' This type is the one the test later expects stored as COD_TIPO_CLIENTE
                         ' 4.
                         CType(Campo(f, "TipoClienteComboBox"), ComboBox).Text = "Convênio"
                         Return True
                     End Function,
                     Clica("F12Button"),
                     Clica("F8Button"),
                     Clica("F4Button"),
                     Function(f)
                         ' A new customer on screen, dropped; then the search brings the saved one back.
                         Campo(f, "ClienteTextBox").Text = String.Empty
                         ' Cancel drops the blank customer that the second F4 opened, so F3
                         ' searches from an empty screen.
                         Passos.Controle(Of Button)(f, "CancelarButton").PerformClick()
                         Passos.Controle(Of Button)(f, "F3Button").PerformClick()
                         Return True
                     End Function,
                     Function(f)
                         ' Code and name as the search left them on screen; the final assertion
                         ' expects them to match the saved customer.
                         sAchado = Campo(f, "CodigoTextBox").Text & " " & Campo(f, "ClienteTextBox").Text
                         Return True
                     End Function)
            Dim dt As DataTable = oLoja.Ler("SELECT NOME_FANTASIA, CNPJ_CPF, COD_TIPO_CLIENTE FROM TB_CLIENTE WHERE COD_CLIENTE = @C", "@C", sCodigo)
            Assert.True(dt.Rows.Count = 1, oLog.ToString)
            Assert.Equal("ANA PEREIRA", dt.Rows(0)("NOME_FANTASIA").ToString.Trim)
            Assert.Equal(4, CInt(dt.Rows(0)("COD_TIPO_CLIENTE")))
            Dim dtDep As DataTable = oLoja.Ler("SELECT NOME_CONSUMIDOR FROM TB_CONSUMIDOR_SEC WHERE COD_CLIENTE = @C", "@C", sCodigo)
            ' The dependant saved on the dependants' screen must be stored under the new
            ' customer's code.
            Assert.Contains("PEDRO PEREIRA", dtDep.Rows.Cast(Of DataRow).Select(Function(r) r(0).ToString.Trim))
            Assert.True(bBuscou, oLog.ToString)
            Assert.Equal(sCodigo & " ANA PEREIRA", sAchado)
        End Sub

        ''' <summary>
        ''' The starting code typed on Manutenção → Sistema (tab Online, customer's starting code): a new customer (F4)
        ''' is given it.
        ''' </summary>
        <Fact>
        Public Sub ClienteNovoComecaNoCodigoInicialDoSistema()
            Dim sCodigo As String = Nothing
            Try
                ' Sets the starting code through the system settings screen before the register
                ' opens. Reading the code here checks that a new customer takes 4090.
                P004.AtendimentoTests.NoSistema({"CodIniCliTextBox", "4090"})
                Cadastro(Nothing, New Dictionary(Of String, DialogResult), Nothing,
                         Clica("F4Button"),
                         Function(f)
                             sCodigo = Campo(f, "CodigoTextBox").Text
                             Return True
                         End Function)
            Finally
                ' Removes the setting even when the walk-through fails, so later tests keep the
                ' register's default numbering.
                oLoja.Executa("DELETE FROM TB_CONFIGURACAO WHERE DSC_SECAO = 'CLIENTE' AND DSC_CHAVE = 'CODIGO INICIAL'")
            End Try
            Assert.Equal("4090", sCodigo)
        End Sub

        <Fact>
        Public Sub LimiteDeCreditoGravadoNaAlteracao()
            Cliente("4001", "LIMITE LTDA")
            ' "Confirma Alterações ?" is answered Yes so that F12 saves the change.
            Cadastro("4001", New Dictionary(Of String, DialogResult) From {{"Confirma Alterações ?", DialogResult.Yes}}, Nothing,
                     Function(f)
                         Assert.Equal("LIMITE LTDA", Campo(f, "ClienteTextBox").Text.Trim)
                         CType(Campo(f, "LimiteCreditoCheckBox"), CheckBox).Checked = True
                         ' Typed as "500,00" in the pt-BR format; the test expects it stored as
                         ' 500.
                         Campo(f, "LimiteMaskedTextBox").Text = "500,00"
                         Return True
                     End Function,
                     Clica("F12Button"))
            Dim dr As DataRow = oLoja.Ler("SELECT FLAG_LIMITE_CREDITO, VLR_LIMITE_CREDITO FROM TB_CLIENTE WHERE COD_CLIENTE = '4001'").Rows(0)
            Assert.True("S" = dr("FLAG_LIMITE_CREDITO").ToString, oLog.ToString)
            Assert.Equal(500D, CDec(dr("VLR_LIMITE_CREDITO")))
        End Sub

        <Fact>
        Public Sub AlteracaoComCpfDeOutroClienteRecusada()
            Dim bF12 As Boolean = False
            Cliente("4009", "PRIMEIRO LTDA")
            Cliente("4010", "SEGUNDO LTDA")
            ' Gives 4009 the CPF that 4010 will then try to take.
            oLoja.Executa("UPDATE TB_CLIENTE SET CNPJ_CPF = '12345678909' WHERE COD_CLIENTE = '4009'")
            Cadastro("4010", New Dictionary(Of String, DialogResult), Nothing,
                     Function(f)
                         Campo(f, "CnpjCpfTextBox").Text = "12345678909"
                         Return True
                     End Function,
                     Clica("F12Button"),
                     Function(f)
                         ' Read after the refusal: the save button must still be enabled so the
                         ' user can correct the CPF and try again.
                         bF12 = Passos.Controle(Of Button)(f, "F12Button").Enabled
                         Return True
                     End Function)
            Assert.Contains("CNPJ/CPF Já Cadastrado Para o Cliente : PRIMEIRO LTDA!", oLog.ToString)
            Assert.True(bF12, oLog.ToString)
            ' No row may show 4010 with the duplicate CPF, so the refusal must not have saved
            ' anything.
            Assert.Empty(oLoja.Ler("SELECT COD_CLIENTE FROM TB_CLIENTE WHERE COD_CLIENTE = '4010' AND CNPJ_CPF = '12345678909'").Rows)
        End Sub

        <Fact>
        Public Sub ObservacaoDoClienteGravada()
            Cliente("4002", "NOTA LTDA")
            Cadastro("4002", New Dictionary(Of String, DialogResult),
                     Em("Formcliobs", Sub(f)
                                          Campo(f, "observacaoTextBox").Text = "ENTREGAR SO A TARDE"
                                          Passos.Controle(Of Button)(f, "F12Button").PerformClick()
                                          Passos.Clica(f, "F9Button")
                                      End Sub),
                     Clica("F6Button"))
            Dim dt As DataTable = oLoja.Ler("SELECT TEXTO FROM TB_CLI_OBS WHERE COD_CLIENTE = '4002'")
            ' Exactly one note row, so the save must not be repeated when the screen is left with
            ' F9.
            Assert.True(dt.Rows.Count = 1, oLog.ToString)
            Assert.Equal("ENTREGAR SO A TARDE", dt.Rows(0)(0).ToString)
        End Sub

        <Fact>
        Public Sub ObservacaoNovaGravadaAoSairComF9()
            Cliente("4011", "NOTA F9 LTDA")
            ' Without F12 on the note screen, leaving with F9 raises "Confirma Alterações ?". The
            ' Yes answer is what saves the note.
            Cadastro("4011", New Dictionary(Of String, DialogResult) From {{"Confirma Alterações ?", DialogResult.Yes}},
                     Em("Formcliobs", Sub(f)
                                          Campo(f, "observacaoTextBox").Text = "LIGAR ANTES"
                                          Passos.Clica(f, "F9Button")
                                      End Sub),
                     Clica("F6Button"))
            Dim dt As DataTable = oLoja.Ler("SELECT TEXTO FROM TB_CLI_OBS WHERE COD_CLIENTE = '4011'")
            Assert.True(dt.Rows.Count = 1, oLog.ToString)
            Assert.Equal("LIGAR ANTES", dt.Rows(0)(0).ToString)
        End Sub

        <Fact>
        Public Sub RelatorioDeAtivosListaOCliente()
            Dim sRelatorio As String = Nothing
            Cliente("4003", "RELATORIO LTDA")
            ' The report list comes up once for the report and once more after it; the second time
            ' it is closed, which sRelatorio being set tells apart.
            Cadastro("4003", New Dictionary(Of String, DialogResult),
                     Function(f)
                         Select Case f.GetType().Name
                             Case "Formimprime"
                                 ' The first report of the list: the active customers; the list closes once it is shown.
                                 Dim oGrade As DataGridView = Passos.Controle(Of DataGridView)(f, "RelatorioDataGridView")
                                 oGrade.CurrentCell = oGrade.Rows(0).Cells(0)
                                 If sRelatorio Is Nothing Then Passos.Tecla(oGrade, Keys.Enter) Else f.Close()
                             Case "Formrelcli"
                                 ' F12 with the filter left empty by SemFiltro, so no group,
                                 ' sector, type or sex narrows the list.
                                 Passos.Clica(f, "F12Button")
                             Case "Formdat001"
                                 ' Customers registered in 2024.
                                 Campo(f, "InicioMaskedTextBox").Text = "01/01/2024"
                                 Campo(f, "FinalMaskedTextBox").Text = "31/12/2024"
                                 Passos.Tecla(Campo(f, "FinalMaskedTextBox"), Keys.Enter)
                             Case "FormRelatAtivo"
                                 ' The viewer's child controls' texts, joined with line feeds,
                                 ' hold the rendered report. The assertions look in them for the
                                 ' customer's name and the word Ativos.
                                 sRelatorio = String.Join(vbLf, f.Controls.OfType(Of Microsoft.Reporting.WinForms.ReportViewer).First.Controls.Cast(Of Control).Select(Function(c) c.Text))
                                 f.Close()
                             Case Else
                                 Return False
                         End Select
                         Return True
                     End Function,
                     Clica("F7Button"))
            Assert.True(sRelatorio IsNot Nothing, oLog.ToString)
            Assert.Contains("RELATORIO LTDA", sRelatorio)
            Assert.Contains("Ativos", sRelatorio)
        End Sub

        ''' <summary>
        ''' A new customer's F12 with the name left empty is refused once: the screen keeps the code and the CPF
        ''' typed, with the focus on the name, and the name typed there and F12 (through the display) save it.
        ''' </summary>
        <Fact>
        Public Sub SemNomeRecusaEGravaComONomeDigitado()
            Dim sCodigo As String = Nothing
            Dim sMantido As String = Nothing
            Dim sCaixas As String = Nothing
            ' Frees this CPF in case an earlier run saved it, since the register refuses a CPF
            ' that another customer already holds.
            oLoja.Executa("DELETE FROM TB_CLIENTE WHERE CNPJ_CPF = '11144477735'")
            Cadastro(Nothing, New Dictionary(Of String, DialogResult), Nothing,
                     Clica("F4Button"),
                     Function(f)
                         sCodigo = Campo(f, "CodigoTextBox").Text
                         CType(Campo(f, "TipoClienteComboBox"), ComboBox).Text = "Convênio"
                         ' Focus goes to the CPF box so that Teclado types there. After F12 with
                         ' no name, the refusal should move the focus to the name box.
                         Campo(f, "CnpjCpfTextBox").Focus()
                         Teclado.Digita(f, "11144477735")
                         Teclado.Tecla(f, "F12")
                         Return True
                     End Function,
                     Function(f)
                         ' The boxes met so far, and the screen as the refusal left it.
                         sCaixas = String.Join(vbLf, oLog.ToString.Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).Where(Function(s) s.StartsWith("MessageBoxForm")))
                         ' For example, "4091 11144477735 True" when the code is 4091: the code
                         ' and CPF survived the refusal, and the name box has the focus.
                         sMantido = Campo(f, "CodigoTextBox").Text & " " & Campo(f, "CnpjCpfTextBox").Text & " " & (f.ActiveControl Is Campo(f, "ClienteTextBox"))
                         ' Typed into the focused control, which is the name box if the refusal
                         ' left the focus there.
                         Teclado.Digita(f, "BRUNO SEM NOME")
                         Teclado.Tecla(f, "F12")
                         Return True
                     End Function)
            Assert.Equal("MessageBoxForm | Atenção | Nome ou Código do Cliente Não Informado !", sCaixas)
            Assert.Equal(sCodigo & " 11144477735 True", sMantido)
            ' No error box may appear anywhere in the run, before or after the second F12.
            Assert.DoesNotContain("MessageBoxForm | Erro", oLog.ToString)
            Dim dt As DataTable = oLoja.Ler("SELECT NOME_FANTASIA, CNPJ_CPF FROM TB_CLIENTE WHERE COD_CLIENTE = @C", "@C", sCodigo)
            Assert.True(dt.Rows.Count = 1, oLog.ToString)
            Assert.Equal("BRUNO SEM NOME 11144477735", dt.Rows(0)(0).ToString.Trim & " " & dt.Rows(0)(1).ToString.Trim)
        End Sub

        <Fact>
        Public Sub CpfInvalidoPerguntaAntesDeSeguir()
            Cadastro(Nothing, New Dictionary(Of String, DialogResult), Nothing,
                     Clica("F4Button"),
                     Function(f)
                         ' The CPF box gets the focus before its text is set, and the focus then
                         ' moves away, so leaving the box triggers its check of the invalid value.
                         Campo(f, "CnpjCpfTextBox").Focus()
                         Campo(f, "CnpjCpfTextBox").Text = "52998224700"
                         Campo(f, "ClienteTextBox").Focus()
                         Return True
                     End Function,
                     Function(f) f.ActiveControl Is Campo(f, "CnpjCpfTextBox"))
            Assert.Contains("Cnpj/Cpf Inválido,  Continua Mesmo Assim ?", oLog.ToString)
        End Sub

        <Fact>
        Public Sub BoletoGravaOArquivoDoTituloEAvisaQueOProgramaFalta()
            Cliente("4004", "BOLETO LTDA")
            ' One open title of 150 for the customer, due 20240510. The file assertions below look
            ' for its due date, its amount written as 15000, its number 4104 and the customer's
            ' name.
            oLoja.Executa("DELETE FROM TB_TITULO_FINANCEIRO WHERE COD_RELACIONADO = '4004' " &
                          "INSERT INTO TB_TITULO_FINANCEIRO (NRO_TITULO_FINANCEIRO, DTA_TITULO_FINANCEIRO, DTA_VENCIMENTO, COD_RELACIONADO, VLR_TITULO, STS_TITULO_FINANCEIRO, FLG_TITULO_FINANCEIRO, COD_LOJA, NRO_PARCELA_ATUAL) " &
                          "VALUES ('4104', '20240401', '20240510', '4004', 150, 'A', 'C', '0001', 1)")
            Dim bMarcado As Boolean = False
            Cadastro("4004", New Dictionary(Of String, DialogResult),
                     Function(f)
                         Select Case f.GetType().Name
                             Case "Formimprime"
                                 ' The boleto, for the customer on screen (not a chosen title).
                                 Dim oGrade As DataGridView = Passos.Controle(Of DataGridView)(f, "RelatorioDataGridView")
                                 ' Rows(1) is the second report of the list. The list comes back
                                 ' after the boleto screen and is then closed, because bMarcado is
                                 ' already set.
                                 oGrade.CurrentCell = oGrade.Rows(1).Cells(0)
                                 If Not bMarcado Then Passos.Tecla(oGrade, Keys.Enter) Else f.Close()
                             Case "FormBol001"
                                 If bMarcado Then
                                     f.Close()
                                 Else
                                     Dim oGrade As DataGridView = Passos.Controle(Of DataGridView)(f, "BoletoDataGridView")
                                     ' Exactly one title is listed, the one inserted above. Its
                                     ' checkbox column is ticked before F12 writes the file.
                                     Assert.Equal(1, oGrade.Rows.Count)
                                     oGrade.Rows(0).Cells("coluna7").Value = True
                                     bMarcado = True
                                     Passos.Clica(f, "F12Button")
                                 End If
                             Case Else
                                 Return False
                         End Select
                         Return True
                     End Function,
                     Clica("F7Button"))
            ' The file is expected in the folder the connection reports.
            Dim sArquivo As String = IO.Path.Combine(oLoja.Pasta, "BOLADMIN.txt")
            Assert.True(IO.File.Exists(sArquivo), oLog.ToString)
            Dim sTexto As String = IO.File.ReadAllText(sArquivo)
            Assert.Contains("01=20240510", sTexto)
            Assert.Contains("03=15000", sTexto)
            Assert.Contains("07=4104", sTexto)
            Assert.Contains("15=BOLETO LTDA", sTexto)
            ' The slip program is not installed: its start fails and the screen says so.
            Assert.Contains("MessageBoxForm | Erro F12Button_Click | File not found.", oLog.ToString)
        End Sub

        <Fact>
        Public Sub VendasPorLojaSomamAsVendasAPrazoDoPeriodo()
            Dim dtRelatorio As DataTable = Nothing
            Cliente("4005", "VENDAS LTDA")
            ' Loads the payment method rows, which the inserted payments refer to with code 4.
            oLoja.Executa(Auxiliares.Script.Alimenta_MeioPagto)
            ' Two credit sales for 4005: 80 on 10/04/2024 and 30 on 20/03/2024. Each has its sale,
            ' sale-data and payment rows.
            oLoja.Executa("INSERT INTO TB_VENDAS (NRO_VENDA, DTA_HRA_VENDA, COD_LOJA, STS_VENDA, VLR_VENDA) VALUES ('4201', '20240410 10:00:00', '0001', 'A', 80) " &
                          "INSERT INTO TB_DADOS_VENDAS (NRO_VENDA, DTA_HRA_VENDA, COD_LOJA, STS_VENDA, FLG_DADOS_VENDAS, COD_CLIENTE, COD_CONSUMIDOR) VALUES ('4201', '20240410 10:00:00', '0001', 'A', 'I', '4005', '1') " &
                          "INSERT INTO TB_PAGAMENTOS (NRO_PAGAMENTO, COD_LOJA, DTA_HRA_MOVIMENTACAO, IDE_SEQFIS, COD_MEIO_PAGAMENTO, VLR_PAGAMENTO, COD_CLIENTE, COD_CONSUMIDOR) VALUES ('4201', '0001', '20240410 10:00:00', 1, 4, 80, '4005', '1') " &
                          "INSERT INTO TB_VENDAS (NRO_VENDA, DTA_HRA_VENDA, COD_LOJA, STS_VENDA, VLR_VENDA) VALUES ('4202', '20240320 10:00:00', '0001', 'A', 30) " &
                          "INSERT INTO TB_DADOS_VENDAS (NRO_VENDA, DTA_HRA_VENDA, COD_LOJA, STS_VENDA, FLG_DADOS_VENDAS, COD_CLIENTE, COD_CONSUMIDOR) VALUES ('4202', '20240320 10:00:00', '0001', 'A', 'I', '4005', '1') " &
                          "INSERT INTO TB_PAGAMENTOS (NRO_PAGAMENTO, COD_LOJA, DTA_HRA_MOVIMENTACAO, IDE_SEQFIS, COD_MEIO_PAGAMENTO, VLR_PAGAMENTO, COD_CLIENTE, COD_CONSUMIDOR) VALUES ('4202', '0001', '20240320 10:00:00', 1, 4, 30, '4005', '1')")
            Try
                Cadastro("4005", New Dictionary(Of String, DialogResult),
                         Function(f)
                             Select Case f.GetType().Name
                                 Case "Formimprime"
                                     ' The last report of the list: sales per store.
                                     Dim oGrade As DataGridView = Passos.Controle(Of DataGridView)(f, "RelatorioDataGridView")
                                     ' Rows(12) is the sales-per-store report. The list is closed
                                     ' on its return, once dtRelatorio is filled.
                                     oGrade.CurrentCell = oGrade.Rows(12).Cells(0)
                                     If dtRelatorio Is Nothing Then Passos.Tecla(oGrade, Keys.Enter) Else f.Close()
                                 Case "Formdat001"
                                     ' April 2024 only, so the 30 from March must be left out.
                                     Campo(f, "InicioMaskedTextBox").Text = "01/04/2024"
                                     Campo(f, "FinalMaskedTextBox").Text = "30/04/2024"
                                     Passos.Tecla(Campo(f, "FinalMaskedTextBox"), Keys.Enter)
                                 Case "FormRelatorio"
                                     Dim oViewer = f.Controls.OfType(Of Microsoft.Reporting.WinForms.ReportViewer).First
                                     ' Reads the report's data straight from the viewer's first
                                     ' data source, a BindingSource over a DataTable, rather than
                                     ' from the rendered text.
                                     dtRelatorio = CType(CType(oViewer.LocalReport.DataSources(0).Value, BindingSource).DataSource, DataTable)
                                     f.Close()
                                 Case Else
                                     Return False
                             End Select
                             Return True
                         End Function,
                         Clica("F7Button"))
            Finally
                ' Removes the 42xx sales even when the walk-through fails. The constructor doesn't
                ' clear these tables, so leftover rows would reach later runs.
                oLoja.Executa("DELETE FROM TB_PAGAMENTOS WHERE NRO_PAGAMENTO LIKE '42%' DELETE FROM TB_DADOS_VENDAS WHERE NRO_VENDA LIKE '42%' DELETE FROM TB_VENDAS WHERE NRO_VENDA LIKE '42%'")
            End Try
            Assert.True(dtRelatorio IsNot Nothing, oLog.ToString)
            ' Single fails if the customer appears twice, so the sales must be summed into one row
            ' per customer.
            Dim dr As DataRow = dtRelatorio.Select("COD_CLIENTE = '4005'").Single
            Assert.Equal("0001", dr("COD_LOJA").ToString)
            ' Only April's sale, past due since 10/04 with no interest set: its amount.
            Assert.Equal(80D, CDec(dr("VENDAS")))
        End Sub

        <Fact>
        Public Sub EnderecoDeCobrancaGravadoComARazaoSocial()
            Cliente("4006", "ENDERECO LTDA")
            Cadastro("4006", New Dictionary(Of String, DialogResult),
                     Em("FormEnd001", Sub(f)
                                          Assert.Equal("ENDERECO LTDA", Campo(f, "RazaoTextBox").Text)
                                          CType(Campo(f, "TipoComboBox"), ComboBox).Text = "COBRANÇA"
                                          Campo(f, "RazaoTextBox").Text = "ENDERECO E CIA LTDA"
                                          Campo(f, "EnderecoTextBox").Text = "RUA DAS FLORES"
                                          Campo(f, "NumeroTextBox").Text = "12"
                                          Campo(f, "MunicipioTextBox").Text = "SAO PAULO"
                                          Passos.Controle(Of Button)(f, "F12Button").PerformClick()
                                          Passos.Clica(f, "F9Button")
                                      End Sub),
                     Clica("F10Button"))
            Dim dt As DataTable = oLoja.Ler("SELECT COD_TIPO_ENDERECO, NOME_LOGRADOURO, NRO_IMOVEL, MUNICIPIO FROM TB_ENDERECOS WHERE COD_CLIENTE = '4006'")
            Assert.True(dt.Rows.Count = 1, oLog.ToString)
            ' The test expects type COBRANÇA stored as code 3.
            Assert.Equal(3, CInt(dt.Rows(0)("COD_TIPO_ENDERECO")))
            Assert.Equal("RUA DAS FLORES", dt.Rows(0)("NOME_LOGRADOURO").ToString)
            Assert.Equal("ENDERECO E CIA LTDA", oLoja.Ler("SELECT RAZAO_SOCIAL FROM TB_CLIENTE WHERE COD_CLIENTE = '4006'").Rows(0)(0).ToString)
        End Sub

        <Fact>
        Public Sub ClienteSemMovimentoExcluidoNaLimpeza()
            Cliente("4007", "EXCLUIR LTDA")
            ' The delete question is answered Yes. The customer has no sales or titles, so the
            ' clean-up may delete it.
            Cadastro("4007", New Dictionary(Of String, DialogResult) From {{"Confirma Exclusão da Base de Dados do Cliente ?", DialogResult.Yes}},
                     Em("FormLCli001", Sub(f)
                                           Passos.Controle(Of Button)(f, "F12Button").PerformClick()
                                           Passos.Clica(f, "F9Button")
                                       End Sub),
                     Clica("ExcluirButton"))
            Assert.True(oLoja.Ler("SELECT COD_CLIENTE FROM TB_CLIENTE WHERE COD_CLIENTE = '4007'").Rows.Count = 0, oLog.ToString)
        End Sub

        ''' <summary>
        ''' The register's Limpeza (FormMbd001) of the customer "before the period" with the date left empty
        ''' runs nothing: the customer's settled title stays and no clean-up is logged.
        ''' </summary>
        <Fact>
        Public Sub LimpezaSemDataNaoExecuta()
            Dim bTela As Boolean = False
            Cliente("4008", "LIMPEZA LTDA")
            ' Sets 30 days in the company table, removes any earlier titles and clean-up log
            ' entries for this test, and adds one settled title dated 2020 that a real clean-up
            ' could remove.
            oLoja.Executa("UPDATE TB_EMPRESAS SET NRO_DIAS_BACKUP = 30 WHERE COD_LOJA = '0001' " &
                          "DELETE FROM TB_TITULO_FINANCEIRO WHERE COD_RELACIONADO = '4008' DELETE FROM TB_OCORRENCIA WHERE DSC_OCORRENCIA LIKE 'Limpeza de cliente%' " &
                          "INSERT INTO TB_TITULO_FINANCEIRO (NRO_TITULO_FINANCEIRO, DTA_TITULO_FINANCEIRO, COD_LOJA, COD_RELACIONADO, STS_TITULO_FINANCEIRO, FLG_TITULO_FINANCEIRO, VLR_TITULO, NRO_PARCELA_ATUAL) " &
                          "VALUES ('4008', '20200101', '0001', '4008', 'Q', 'C', 10, 1)")
            ' The same value goes into the shared company row in memory, as in the first test.
            Auxiliares.Publicas.drEmpresa("NRO_DIAS_BACKUP") = 30
            Cadastro("4008", New Dictionary(Of String, DialogResult),
                     Em("FormMbd001", Sub(f)
                                          bTela = True
                                          ' Chooses "before the period" and presses F12 without
                                          ' typing a date. The assertions then require that
                                          ' nothing was deleted or logged.
                                          CType(Campo(f, "PeriodoRadioButton"), RadioButton).PerformClick()
                                          Passos.Clica(f, "F12Button")
                                      End Sub),
                     Clica("LimpezaButton"))
            Assert.True(bTela, oLog.ToString)
            Assert.Equal(1, oLoja.Ler("SELECT NRO_TITULO_FINANCEIRO FROM TB_TITULO_FINANCEIRO WHERE COD_RELACIONADO = '4008'").Rows.Count)
            Assert.Empty(oLoja.Ler("SELECT DSC_OCORRENCIA FROM TB_OCORRENCIA WHERE DSC_OCORRENCIA LIKE 'Limpeza de cliente%'").Rows)
        End Sub

        ''' <summary>
        ''' The quick registration the point-of-sale identification (056) opens: the register stays
        ''' hidden, asks the CPF until a valid one is given and saves the customer under the typed name.
        ''' </summary>
        <Fact>
        Public Sub IdentificacaoCadastraComCpfValido()
            Dim iCpf As Integer = 0
            ' bIden starts the quick identification flow and sNomeIden gives the name it saves. It
            ' is driven without Cadastro because the register itself stays hidden and never runs
            ' the search.
            Dim oTela As New Formcli001.FormCli001 With {.bIden = True, .sCdUser = "ADMIN", .sNomeIden = "CARLOS IDENTIFICADO"}
            oLoja.Executa("DELETE FROM TB_CLIENTE WHERE CNPJ_CPF = '39053344705'")
            P003.Tela.Durante(Function() oTela.ShowDialog(),
                              Sub(f)
                                  Dim sMsg As String = Passos.Mensagem(f)
                                  oLog.AppendLine(f.GetType().Name & " | " & f.Text & " | " & sMsg)
                                  If sMsg IsNot Nothing Then
                                      ' Every message box gets No if it has a No button and OK
                                      ' otherwise. The invalid-CPF notice asserted below is one of
                                      ' them.
                                      P003.Tela.Botao(f, If(P003.Tela.Botao(f, DialogResult.No) Is Nothing, DialogResult.OK, DialogResult.No)).PerformClick()
                                  ElseIf f.GetType().Name = "FormCgCpf" Then
                                      ' An invalid CPF first, then a valid one.
                                      iCpf += 1
                                      ' The first call gives a CPF the check refuses and the next
                                      ' call a valid one. The register must keep asking until the
                                      ' second is accepted.
                                      Campo(f, "CnpjCpfTextBox").Text = If(iCpf = 1, "39053344700", "39053344705")
                                      Passos.Clica(f, "F12Button")
                                  End If
                              End Sub)
            Assert.Contains("CPF\CNPJ Inválido.", oLog.ToString)
            Dim dt As DataTable = oLoja.Ler("SELECT NOME_FANTASIA FROM TB_CLIENTE WHERE CNPJ_CPF = '39053344705'")
            Assert.True(dt.Rows.Count = 1, oLog.ToString)
            ' Saved under the name passed in sNomeIden and found by the valid CPF.
            Assert.Equal("CARLOS IDENTIFICADO", dt.Rows(0)(0).ToString.Trim)
        End Sub

    End Class

End Namespace
