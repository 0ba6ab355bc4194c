Imports System.IO
Imports System.Reflection
Imports Almevik
Imports Auxiliares.Publicas
Imports Conexao
Imports Tests.P043
Imports Xunit

Namespace P060

    ''' <summary>
    ''' The program as a user meets it: the back-office menu FormEvteVik opened from a working folder of
    ''' its own, against the SQL Server stand-in, where the store 0001 (in BA, outside the PAF-ECF rules, its flag
    ''' read afresh at the start) and a master user T60 exist.
    ''' With bConfigurado the folder holds Dados.cfg pointing at the stand-in, as after a first start; with
    ''' bVazio the database is empty and the folder holds only what the README's start writes there.
    ''' </summary>
    Public MustInherit Class Programa
        Implements IClassFixture(Of P021Banco.StandIn), IDisposable

        Public Const Usuario As String = "T60"
        Public Const Senha As String = "60606"
        Protected ReadOnly oBanco As P021Banco.StandIn
        Protected ReadOnly sPasta As String
        Private ReadOnly sAnterior As String = Environment.CurrentDirectory
        Private ReadOnly oSql As New ADOSeven.GenericSql
        Private ReadOnly oCultura As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture

        Protected Sub New(ByVal oFixture As P021Banco.StandIn, ByVal bConfigurado As Boolean, Optional ByVal bVazio As Boolean = False)
            oBanco = oFixture
            ' The program runs with Brazilian number formats (README: LANG=pt_BR.ISO-8859-1).
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("pt-BR")
            drEmpresa = Nothing
            ProPublicas.sCodLoja = String.Empty
            ProPublicas._bPaf = False
            ' The user logged in a moment ago: the modules' logins check the session without the
            ' login screen while it lasts (the settings' DURACAO TELA LOGIN, in minutes).
            Util.oUsuarioLogado = New UsuarioLogado With {.Codigo = Usuario, .Nome = "TESTE", .Senha = Senha, .DataLogIn = Date.Now}
            If Not bVazio Then Assert.True(oBanco.Estruturar())
            ' The licence server that ONLINE.INI [CONTRATO] IP names below: its CADCLI holds no contract, so it refuses every store.
            Using oCn = oBanco.Conectar("ralraro")
                Assert.True(oSql.GenericExecSqlNonQuery(New GenericCommand("IF OBJECT_ID('CADCLI') IS NULL CREATE TABLE CADCLI (CONTRATO VARCHAR(10), DS_FANTA VARCHAR(60), " &
                    "RZ_SOCIAL VARCHAR(60), STATUS VARCHAR(1), CGC VARCHAR(18), INSCRI VARCHAR(20), ESTADO VARCHAR(2), MODELO VARCHAR(10), LIBERADO VARCHAR(1), PRI_VEZ VARCHAR(1))", oCn), False, False, True, False))
            End Using
            sPasta = Path.Combine(Path.GetTempPath(), "evtevik_" & Guid.NewGuid.ToString("N"))
            Directory.CreateDirectory(sPasta)
            Environment.CurrentDirectory = sPasta
            objINI.VarIni("CONTRATO", "IP", "127.0.0.1," & oBanco.Porta, Arquivo("online.ini"), "W")
            If bVazio Then Return
            objINI.VarIni("PING", "Verifica", "N", Arquivo("online.ini"), "W")
            If bConfigurado Then
                For Each sSecao As String In {"IXROVEL", "Online"}
                    For Each aChave As String() In {({"IP", "127.0.0.1," & oBanco.Porta}), ({"Porta", CStr(oBanco.Porta)}), ({"User", "sa"}), ({"Senha", "senha"}), ({"Banco", P021Banco.StandIn.Loja})}
                        objINI.VarIni(sSecao, aChave(0), objAUX.Cript(aChave(1), "X"c), Arquivo("Dados.cfg"), "W")
                    Next
                Next
                objINI.VarIni("Contrato", "Loja", "0001", Arquivo("Dados.cfg"), "W")
            End If
            Executa("IF NOT EXISTS (SELECT COD_LOJA FROM TB_EMPRESAS WHERE COD_LOJA = '0001') " &
                    "INSERT INTO TB_EMPRESAS (COD_LOJA, DSC_LOJA, FLAG_EMPRESA, UF) VALUES ('0001', 'CENTRO', 'M', 'BA') " &
                    "UPDATE TB_EMPRESAS SET DTA_FATURAMENTO = @DATA, DTA_FATURAMENTO_ANTERIOR = DATEADD(DAY, -1, @DATA), QTD_DIAS = 30, DTA_SENHA = GETDATE() WHERE COD_LOJA = '0001' " &
                    "IF NOT EXISTS (SELECT COD_USUARIO_SISTEMA FROM TB_USUARIO_SISTEMA WHERE COD_USUARIO_SISTEMA = @USU) " &
                    "INSERT INTO TB_USUARIO_SISTEMA (COD_USUARIO_SISTEMA, DSC_USUARIO_SISTEMA, CD_SENHA, ST_REG, MASTER) VALUES (@USU, 'TESTE', @SENHA, 'A', 'S') " &
                    EvteVik.LandeZaOn.GravaConfig("0001", "GERAL", "DURACAO TELA LOGIN", "1", "", "30", Usuario),
                    "@DATA", Date.Today, "@USU", Usuario, "@SENHA", objSTR.PadL(Trim(objAUX.Cript(objSTR.PadL(Senha, 5, " "c), "X"c)), 5, " "c))
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            If TypeOf GenericCommand.GenericConnection Is Data.SqlClient.SqlConnection Then oSql.GenericDisconnect(GenericCommand.GenericConnection)
            drEmpresa = Nothing
            ProPublicas.sCodLoja = String.Empty
            Util.oUsuarioLogado = New UsuarioLogado
            Environment.CurrentDirectory = sAnterior
            Threading.Thread.CurrentThread.CurrentCulture = oCultura
            Try
                Directory.Delete(sPasta, True)
            Catch ex As IOException
            End Try
        End Sub

        Protected Function Arquivo(ByVal sNome As String) As String
            Return Path.Combine(sPasta, sNome)
        End Function

        Protected Sub Executa(ByVal sTexto As String, ParamArray aParametros() As Object)
            Using oCn = oBanco.Conectar(P021Banco.StandIn.Loja)
                Dim oCmd As New GenericCommand(sTexto, oCn)
                For i As Integer = 0 To aParametros.Length - 1 Step 2
                    oCmd.Parameters.AddWithValue(CStr(aParametros(i)), aParametros(i + 1))
                Next
                Assert.True(oSql.GenericExecSqlNonQuery(oCmd, False, False, True, False))
            End Using
        End Sub

        Protected Function Ler(ByVal sTexto As String) As DataTable
            Dim dt As New DataTable
            Using oCn = oBanco.Conectar(P021Banco.StandIn.Loja)
                oSql.GenericReadSql(dt, New GenericCommand(sTexto, oCn), "Tabela")
            End Using
            Return dt
        End Function

        ''' <summary>Opens the menu, as the program's start does, and plays the steps on whatever is on top.</summary>
        Protected Sub Abrir(ByVal ParamArray aPassos() As Func(Of Form, Boolean))
            Using oMenu As New EvteVik.FormEvteVik
                Passos.Executar(Sub() oMenu.ShowDialog(), aPassos)
            End Using
        End Sub

        ''' <summary>A step on the menu once its start has run and enabled its buttons.</summary>
        Protected Shared Function Menu(ByVal acao As Action(Of EvteVik.FormEvteVik)) As Func(Of Form, Boolean)
            Return Function(oTopo) TypeOf oTopo Is EvteVik.FormEvteVik AndAlso Passos.Controle(Of Button)(oTopo, "SairButton").Enabled AndAlso Passos.Em(acao)(oTopo)
        End Function

        ''' <summary>
        ''' Keys pressed on the menu through the display, in xdotool's names ("alt+e"), once the step has
        ''' returned, so that the screen they open goes to the next steps.
        ''' </summary>
        Protected Shared Function Teclas(ByVal sTeclas As String) As Func(Of Form, Boolean)
            Return Menu(Sub(oMenu) oMenu.BeginInvoke(New Action(Sub() Teclado.Tecla(oMenu, sTeclas))))
        End Function

        ''' <summary>038's FormOnline given the stand-in on both tabs, and sContrato as the store, then saved with F12.</summary>
        Protected Function Online(ByVal sContrato As String) As Func(Of Form, Boolean)
            Return Passos.Em(Of OnDados.FormOnline)(
                Sub(oOnline)
                    For Each sSufixo As String In {"", "off"}
                        Passos.Controle(Of TextBox)(oOnline, "Ip" & sSufixo & "TextBox").Text = "127.0.0.1," & oBanco.Porta
                        Passos.Controle(Of TextBox)(oOnline, "Porta" & sSufixo & "TextBox").Text = CStr(oBanco.Porta)
                        Passos.Controle(Of TextBox)(oOnline, "Banco" & sSufixo & "TextBox").Text = P021Banco.StandIn.Loja
                        Passos.Controle(Of TextBox)(oOnline, "Usuario" & sSufixo & "TextBox").Text = "sa"
                        Passos.Controle(Of TextBox)(oOnline, "Senha" & sSufixo & "TextBox").Text = "senha"
                    Next
                    Passos.Controle(Of TextBox)(oOnline, "TimeTextBox").Text = "30"
                    Passos.Controle(Of TextBox)(oOnline, "TimeConexaoTextBox").Text = "30"
                    Passos.Controle(Of TextBox)(oOnline, "ContratoTextBox").Text = sContrato
                    Passos.Clica(oOnline, "F12Button")
                End Sub)
        End Function

        ''' <summary>The menu's button clicked, as the user does.</summary>
        Protected Shared Function Botao(ByVal sBotao As String) As Func(Of Form, Boolean)
            Return Menu(Sub(oMenu) Passos.Clica(oMenu, sBotao))
        End Function

        ''' <summary>
        ''' A step on the screen of type T once its loading is over: screens that read the database
        ''' while loading let the message loop run, so the step waits until T has stayed on top half a second.
        ''' </summary>
        Protected Shared Function Pronta(Of T As Form)(ByVal acao As Action(Of T)) As Func(Of Form, Boolean)
            Dim iVezes As Integer = 0
            Return Function(oTopo)
                       If Not TypeOf oTopo Is T Then Return False
                       iVezes += 1
                       Return iVezes > 5 AndAlso Passos.Em(acao)(oTopo)
                   End Function
        End Function

        ''' <summary>The screen of type T, once loaded, checked and then closed as its own F9 does.</summary>
        Protected Shared Function Fecha(Of T As Form)(Optional ByVal verifica As Action(Of T) = Nothing) As Func(Of Form, Boolean)
            Return Pronta(Of T)(Sub(oTela)
                                    If verifica IsNot Nothing Then verifica(oTela)
                                    Passos.Tecla(oTela, Keys.F9)
                                End Sub)
        End Function

        ''' <summary>The menu with its licence found in force: the tests of the modules begin behind the check.</summary>
        Protected Shared Function Liberado() As Func(Of Form, Boolean)
            Return Menu(Sub(oMenu) GetType(EvteVik.FormEvteVik).GetField("_bBloqueado", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(oMenu, False))
        End Function

        ''' <summary>The menu's sMenu opens the sub-menu T, whose sBotao is clicked; the screens follow, each closed as the user does, then the sub-menu and the menu.</summary>
        Protected Sub AbreItem(Of T As Form)(ByVal sMenu As String, ByVal sBotao As String, ByVal ParamArray aTela() As Func(Of Form, Boolean))
            Abrir({Liberado(), Botao(sMenu), Pronta(Of T)(Sub(f) Passos.Clica(f, sBotao))}.
                  Concat(aTela).Concat({Fechada(Of T)(), Sair()}).ToArray)
        End Sub

        ''' <summary>The screen of type T, once loaded, checked and then closed from its title bar.</summary>
        Protected Shared Function Fechada(Of T As Form)(Optional ByVal verifica As Action(Of T) = Nothing) As Func(Of Form, Boolean)
            Return Pronta(Of T)(Sub(oTela)
                                    If verifica IsNot Nothing Then verifica(oTela)
                                    oTela.Close()
                                End Sub)
        End Function

        ''' <summary>The program's own choice box (SMessages.SvMsgBox) answered with the button captioned sBotao.</summary>
        Protected Shared Function Escolhe(ByVal sBotao As String) As Func(Of Form, Boolean)
            Return Passos.Em(Of Auxiliares.FormMessage)(Sub(f) f.Controls.OfType(Of FlowLayoutPanel).First.Controls.OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = sBotao).PerformClick())
        End Function

        ''' <summary>The menu closed through its Sair button.</summary>
        Protected Shared Function Sair() As Func(Of Form, Boolean)
            Return Botao("SairButton")
        End Function

        ''' <summary>
        ''' The menu closed through its Sair button whatever is above it: after a screen opened from keys pressed on
        ''' the display has closed, Mono still shows here a form that the keys' handler closed (not so when the same
        ''' keys are pressed by hand).
        ''' </summary>
        Protected Shared Function SairSob() As Func(Of Form, Boolean)
            Return Passos.Em(Of Form)(Sub(f) Passos.Clica(Application.OpenForms.OfType(Of EvteVik.FormEvteVik).First(), "SairButton"))
        End Function

        ''' <summary>A private field of the menu (the start's state), read as the program holds it.</summary>
        Protected Shared Function Campo(Of T)(ByVal oMenu As EvteVik.FormEvteVik, ByVal sNome As String) As T
            Return CType(GetType(EvteVik.FormEvteVik).GetField(sNome, BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.Public).GetValue(oMenu), T)
        End Function

    End Class

End Namespace
