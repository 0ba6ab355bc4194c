' Drives the time-clock forms (the punch screen, its maintenance screen and its report) through
' scripted steps and checks both the TB_PONTO rows and the report text. The constructor gives each
' test a fresh store code. It switches to pt-BR, installs the shared connection, store and user in
' the program's globals, and sets a company row billed today. It also empties TB_VENDAS and makes
' sure user P1 exists. Relogio, Manutencao and Relatorio each open one form modally and hand it to
' Passos.Executar with a list of steps, which Confirma and Preenche build. Dispose removes the
' store's cards and restores the culture.
Imports System.Globalization
Imports System.Threading
Imports Almevik
Imports Auxiliares
Imports Conexao
Imports Tests.P003
Imports Tests.P043
Imports Tests.P021Banco
Imports Xunit

Namespace P070

    ''' <summary>
    ''' The time clock as the point of sale opens it (ponto.FormPonto after the user's login), its
    ''' maintenance screen and its report, on a store of its own in the SQL Server stand-in.
    ''' </summary>
    Public Class PontoTests
        Implements IClassFixture(Of StandIn), IDisposable

        ''' <summary>
        ''' Kept as Object and used late-bound; the same connection is also installed as
        ''' GenericCommand.GenericConnection.
        ''' </summary>
        Private ReadOnly oCn As Object
        Private ReadOnly oSql As New ADOSeven.GenericSql
        ''' <summary>
        ''' Captured before the constructor switches to pt-BR, so Dispose can put the thread back as
        ''' it found it.
        ''' </summary>
        Private ReadOnly oCultura As CultureInfo = Thread.CurrentThread.CurrentCulture
        ''' <summary>
        ''' "P" plus the first six hex digits of a new GUID, seven characters in all, so each test's
        ''' cards can be told apart by COD_LOJA in Cartao and Dispose.
        ''' </summary>
        Private ReadOnly sLoja As String = "P" & Guid.NewGuid.ToString("N").Substring(0, 6)
        Private ReadOnly oData As New Data

        Public Sub New(ByVal oBanco As StandIn)
            ' With pt-BR the "/" in custom formats such as "dd/MM/yyyy" stays a slash, so the
            ' dates built here match what the forms write and the report prints.
            Thread.CurrentThread.CurrentCulture = New CultureInfo("pt-BR")
            Assert.True(oBanco.Estruturar())
            oCn = oBanco.Conectar(StandIn.Loja)
            GenericCommand.GenericConnection = oCn
            ProPublicas.sCodLoja = sLoja
            ProPublicas.sUser = "P1"
            ' The billing date must be today for the clock to accept a punch;
            ' LojaComOutraDataDeFaturamentoNaoRegistra calls this again with yesterday.
            Faturamento(Date.Today)
            ' Empties every sale so no earlier sale blocks a punch, then adds user P1 only when
            ' missing, so repeated runs don't insert it twice.
            Executa("DELETE FROM TB_VENDAS IF NOT EXISTS (SELECT COD_USUARIO_SISTEMA FROM TB_USUARIO_SISTEMA WHERE COD_USUARIO_SISTEMA = 'P1') " &
                    "INSERT INTO TB_USUARIO_SISTEMA (COD_USUARIO_SISTEMA, DSC_USUARIO_SISTEMA, ST_REG) VALUES ('P1', 'MARIA', 'A')")
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Removes only this store's cards; sales a test inserts are left for the next
            ' constructor to clear.
            Executa("DELETE FROM TB_PONTO WHERE COD_LOJA = '" & sLoja & "'")
            oCn.Dispose()
            Thread.CurrentThread.CurrentCulture = oCultura
        End Sub

        ''' <summary>
        ''' Builds a one-row table shaped like the company record and stores the row in
        ''' Publicas.drEmpresa; text columns stay strings, only DTA_FATURAMENTO is typed Date. A
        ''' second call replaces the row with one from a new table.
        ''' </summary>
        Private Sub Faturamento(ByVal dData As Date)
            Dim dt As New DataTable
            For Each sColuna As String In {"COD_LOJA", "DSC_LOJA", "NRO_CNPJ", "DSC_ENDERECO"}
                dt.Columns.Add(sColuna)
            Next
            dt.Columns.Add("DTA_FATURAMENTO", GetType(Date))
            Publicas.drEmpresa = dt.Rows.Add(sLoja, "CENTRO", "11222333000181", "RUA A", dData)
        End Sub

        Private Sub Executa(ByVal sTexto As String)
            ' Fails the test at once when the statement fails, so later assertions never run on
            ' stale data.
            Assert.True(oSql.GenericExecSqlNonQuery(New GenericCommand(sTexto, oCn), False, False, True, False))
        End Sub

        Private Function Cartao() As DataTable
            Dim dt As New DataTable
            ' Reads every card of this test's store, whatever the user or date.
            oSql.GenericReadSql(dt, New GenericCommand("SELECT * FROM TB_PONTO WHERE COD_LOJA = '" & sLoja & "'", oCn), "Ponto", Nothing, True)
            Return dt
        End Function

        ''' <summary>Opens the clock as FormCaixa does for user P1 and plays the steps.</summary>
        Private Shared Sub Relogio(ByVal ParamArray aPassos() As Func(Of Form, Boolean))
            ' The user code and name are set as the point of sale sets them; Passos.Executar shows
            ' the dialog while the steps run against it.
            Using oForm As New ponto.FormPonto With {._sUser = "P1", ._sNome = "MARIA"}
                Passos.Executar(Sub() oForm.ShowDialog(), aPassos)
            End Using
        End Sub

        ''' <summary>Answers Yes to the confirmation whose text starts with sInicio.</summary>
        Private Shared Function Confirma(ByVal sInicio As String) As Func(Of Form, Boolean)
            Return Function(oTopo)
                       ' Concatenating with "" turns a missing message into an empty string, so
                       ' StartsWith can't throw; the step returns False and leaves a form whose
                       ' text doesn't match.
                       If Not ("" & Passos.Mensagem(oTopo)).StartsWith(sInicio) Then Return False
                       ' The & mnemonic marker is stripped so a button captioned "&Yes" is found.
                       oTopo.Controls.OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = "Yes").PerformClick()
                       Return True
                   End Function
        End Function

        ''' <summary>The report of P1 for today, as F7 opens it, read off the viewer.</summary>
        Private Shared Function Relatorio() As String
            Dim sTexto As String = Nothing
            ' Both ends of the period are today in yyyyMMdd.
            Using oForm As New ponto.Formrelatorio With {._sUser = "P1", ._sDtDe = Date.Today.ToString("yyyyMMdd"), ._sDtAte = Date.Today.ToString("yyyyMMdd")}
                Passos.Executar(Sub() oForm.ShowDialog(),
                                Passos.Em(Of ponto.Formrelatorio)(Sub(f)
                                                                       ' The text is taken from the first TextBox inside
                                                                       ' the form's first control before the form is
                                                                       ' closed.
                                                                       sTexto = f.Controls(0).Controls.OfType(Of TextBox).First.Text
                                                                       f.Close()
                                                                   End Sub))
            End Using
            Return sTexto
        End Function

        <Fact>
        Public Sub EntradaESaidaRegistradasETotalizadasNoRelatorio()
            ' The first opening writes the entry, the second the exit of the same card.
            Relogio(Confirma("Confirma Registro de Entrada"))
            Relogio(Confirma("Confirma Registro de Saída"))
            ' Single fails unless exactly one card exists, proving both punches went into one row.
            Dim dr As DataRow = Cartao().Rows.Cast(Of DataRow).Single
            Assert.Equal(Date.Today, CDate(dr("DTA_PONTO")))
            Dim tEntrada As TimeSpan = TimeSpan.Parse(dr("HRA_ENTRADA_1").ToString)
            Dim tSaida As TimeSpan = TimeSpan.Parse(dr("HRA_SAIDA_1").ToString)
            Assert.True(tSaida >= tEntrada)
            Assert.Equal(DBNull.Value, dr("HRA_ENTRADA_2"))
            ' Each time is floored to whole minutes before subtracting, so seconds never count:
            ' 09:15:50 to 10:02:10 gives 602 − 555 = 47 minutes.
            Dim iMinutos As Integer = CInt(Math.Floor(tSaida.TotalMinutes) - Math.Floor(tEntrada.TotalMinutes))
            Assert.Contains("MARIA | " & Date.Today.ToString("dd/MM/yyyy") & " | " & dr("HRA_ENTRADA_1").ToString & " | " & dr("HRA_SAIDA_1").ToString, Relatorio())
            ' Minutes become hours and two-digit minutes: 47 gives "0:47", 125 gives "2:05". Each
            ' Relatorio call opens a fresh report form.
            Assert.Contains(" | " & (iMinutos \ 60) & ":" & (iMinutos Mod 60).ToString("00") & " | ", Relatorio())
        End Sub

        <Fact>
        Public Sub CartaoComAsQuatroSaidasEncerraODia()
            ' The card already holds all four entry and exit pairs for today, so the clock has no
            ' slot left to fill.
            Executa("INSERT INTO TB_PONTO (COD_LOJA, DTA_PONTO, COD_USUARIO_SISTEMA, HRA_ENTRADA_1, HRA_SAIDA_1, HRA_ENTRADA_2, HRA_SAIDA_2, " &
                    "HRA_ENTRADA_3, HRA_SAIDA_3, HRA_ENTRADA_4, HRA_SAIDA_4) VALUES ('" & sLoja & "', '" & oData.DToS(Date.Today) & "', 'P1', " &
                    "'08:00:00', '10:00:00', '10:15:00', '12:00:00', '13:00:00', '15:00:00', '15:15:00', '17:30:00')")
            Relogio(Passos.Responde("Dia Encerrado !", "OK"))
            ' Worked time: 2:00 + 1:45 + 2:00 + 2:15.
            Assert.Contains(" | 8:00 | ", Relatorio())
        End Sub

        <Fact>
        Public Sub LojaComOutraDataDeFaturamentoNaoRegistra()
            ' Billing date yesterday while the clock runs today.
            Faturamento(Date.Today.AddDays(-1))
            Relogio(Passos.Responde("Verifique a Data de Faturamento da Loja !", "OK"))
            Assert.Equal(0, Cartao().Rows.Count)
        End Sub

        <Fact>
        Public Sub HoraAnteriorAUltimaVendaNaoRegistra()
            ' A sale at 23:59:59 today is later than any punch the test can make.
            Executa("INSERT INTO TB_VENDAS (NRO_VENDA, DTA_HRA_VENDA, COD_LOJA, STS_VENDA) VALUES ('1', '" & oData.DToS(Date.Today) & " 23:59:59', '" & sLoja & "', 'A')")
            Relogio(Passos.Responde("Hora do Ponto Menor que a Ultima Venda!", "OK"))
            Assert.Equal(0, Cartao().Rows.Count)
        End Sub

        ''' <summary>Opens the maintenance screen, picks P1, types the date and answers what it asks.</summary>
        Private Shared Sub Manutencao(ByVal ParamArray aPassos() As Func(Of Form, Boolean))
            ' Three fixed steps come first. The first types P1 and presses Enter. The second takes
            ' the highlighted row of the FormbrowsePrd lookup with Enter. The third types today's
            ' date and presses Enter. The caller's steps follow.
            Dim lPassos As New List(Of Func(Of Form, Boolean)) From {
                Passos.Em(Of ponto.FormManutencao)(Sub(f)
                                                        Tela.Controle(Of TextBox)(f, "UsuarioTextBox").Text = "P1"
                                                        ' The Enter is posted with BeginInvoke because it
                                                        ' opens the lookup modally; sent inline, the step
                                                        ' would block inside it until the lookup closed.
                                                        f.BeginInvoke(New Action(Sub() Tela.Tecla(Tela.Controle(Of TextBox)(f, "UsuarioTextBox"), Keys.Enter)))
                                                    End Sub),
                Passos.Em(Of FormbrowsePrd)(Sub(f) Tela.Tecla(Tela.Controle(Of DataGridView)(f, "DataGrid"), Keys.Enter)),
                Passos.Em(Of ponto.FormManutencao)(Sub(f)
                                                        Tela.Controle(Of MaskedTextBox)(f, "DataMaskedTextBox").Text = Date.Today.ToString("dd/MM/yyyy")
                                                        f.BeginInvoke(New Action(Sub() Tela.Tecla(Tela.Controle(Of MaskedTextBox)(f, "DataMaskedTextBox"), Keys.Enter)))
                                                    End Sub)}
            lPassos.AddRange(aPassos)
            Using oForm As New ponto.FormManutencao
                Passos.Executar(Sub() oForm.ShowDialog(), lPassos.ToArray)
            End Using
        End Sub

        ''' <summary>
        ''' Fills the time boxes in the order entry 1, exit 1, entry 2, exit 2, one per given time;
        ''' fewer times leave the rest as they were, and more than four throw.
        ''' </summary>
        Private Shared Function Preenche(ByVal sMotivo As String, ByVal ParamArray aHoras() As String) As Func(Of Form, Boolean)
            Return Passos.Em(Of ponto.FormManutencao)(
                Sub(f)
                    Dim aCampos() As String = {"EntradaMaskedTextBox", "SaidaMaskedTextBox", "Entrada2MaskedTextBox", "Saida2MaskedTextBox"}
                    For i As Integer = 0 To aHoras.Length - 1
                        Tela.Controle(Of MaskedTextBox)(f, aCampos(i)).Text = aHoras(i)
                    Next
                    Tela.Controle(Of TextBox)(f, "MotivoTextBox").Text = sMotivo
                    ' F12 is posted so the save, and any message it raises, run after this step
                    ' has returned.
                    f.BeginInvoke(New Action(Sub() Tela.Tecla(f, Keys.F12)))
                End Sub)
        End Function

        <Fact>
        Public Sub ManutencaoIncluiEAlteraOCartaoComMotivo()
            ' A new card: Yes to include it, then four times and a reason.
            Manutencao(Passos.Responde("Não Existe Registro de Ponto! Deseja Incluir?", "Yes"),
                       Preenche("ESQUECEU", "08:00:00", "12:00:00", "13:00:00", "17:30:00"),
                       Passos.Em(Of ponto.FormManutencao)(Sub(f) f.Close()))
            ' 08:00–12:00 plus 13:00–17:30 gives 4:00 + 4:30 = 8:30.
            Assert.Contains(" | 8:30 | ESQUECEU", Relatorio())
            ' The second visit loads the card; a cleared time is written empty.
            Manutencao(Passos.Em(Of ponto.FormManutencao)(Sub(f) Assert.Equal("13:00:00", Tela.Controle(Of MaskedTextBox)(f, "Entrada2MaskedTextBox").Text)),
                       Preenche("SAIU CEDO", "08:00:00", "12:00:00", "  :  :", "  :  :"),
                       Passos.Em(Of ponto.FormManutencao)(Sub(f) f.Close()))
            Dim dr As DataRow = Cartao().Rows(0)
            ' The blank mask "  :  :" is stored as NULL, not as text.
            Assert.Equal(DBNull.Value, dr("HRA_ENTRADA_2"))
            Assert.Equal("SAIU CEDO", dr("DSC_MOTIVO"))
            ' Only the first pair remains: 08:00–12:00 = 4:00.
            Assert.Contains(" | 4:00 | SAIU CEDO", Relatorio())
        End Sub

        <Fact>
        Public Sub ManutencaoSemMotivoNaoGrava()
            ' A reason of a single space is refused like an empty one; only the first entry is
            ' typed.
            Manutencao(Passos.Responde("Não Existe Registro de Ponto! Deseja Incluir?", "Yes"),
                       Preenche(" ", "08:00:00"),
                       Passos.Responde("Campo Motivo Inválida !", "OK"),
                       Passos.Em(Of ponto.FormManutencao)(Sub(f) f.Close()))
            ' The refusal writes nothing, not even the typed entry.
            Assert.Equal(0, Cartao().Rows.Count)
        End Sub

        ''' <summary>A name that finds no user drops the one chosen before: the card asked for next is nobody's, not the last user's.</summary>
        <Fact>
        Public Sub ManutencaoComNomeSemUsuarioNaoFicaComOAnterior()
            ' No to including P1's card, then a name that matches no user, with Enter on the user
            ' box and the date box in one posted action.
            Manutencao(Passos.Responde("Não Existe Registro de Ponto! Deseja Incluir?", "No"),
                       Passos.Em(Of ponto.FormManutencao)(Sub(f)
                                                               Tela.Controle(Of TextBox)(f, "UsuarioTextBox").Text = "NINGUEM CADASTRADO"
                                                               f.BeginInvoke(New Action(Sub()
                                                                                            Tela.Tecla(Tela.Controle(Of TextBox)(f, "UsuarioTextBox"), Keys.Enter)
                                                                                            Tela.Tecla(Tela.Controle(Of MaskedTextBox)(f, "DataMaskedTextBox"), Keys.Enter)
                                                                                        End Sub))
                                                           End Sub),
                       Passos.Responde("Digite Um Usuário!", "OK"),
                       Passos.Em(Of ponto.FormManutencao)(Sub(f) f.Close()))
        End Sub

    End Class

End Namespace
