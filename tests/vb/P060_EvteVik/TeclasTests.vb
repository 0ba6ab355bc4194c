Imports System.Reflection
Imports Conexao
Imports Tests.P043
Imports Xunit

Namespace P060

    ''' <summary>The menu's keyboard tools, pressed on the menu behind the licence check.</summary>
    Public Class TeclasTests
        Inherits Programa

        Public Sub New(ByVal oFixture As P021Banco.StandIn)
            MyBase.New(oFixture, True)
        End Sub

        ''' <summary>
        ''' The key pressed on the menu with its modifiers held, as the menu reads them: the key from
        ''' KeyCode and the modifiers from Control.ModifierKeys, which Mono takes from its X11 keyboard's state, so
        ''' they are held there until the menu has read them (a user lets go of Ctrl after the key).
        ''' </summary>
        Private Shared Function Atalho(ByVal eTecla As Keys) As Func(Of Form, Boolean)
            Return Menu(Sub(oMenu)
                            Segura(eTecla And Keys.Modifiers)
                            Passos.Tecla(oMenu, eTecla And Keys.KeyCode)
                            oMenu.BeginInvoke(New Action(Sub() Segura(Keys.None)))
                        End Sub)
        End Function

        ''' <summary>Holds the modifiers (Shift, Ctrl, Alt) in Mono's keyboard state, and lets go of the others.</summary>
        Private Shared Sub Segura(ByVal eModificadores As Keys)
            Dim oTeclado As Object = GetType(Form).Assembly.GetType("System.Windows.Forms.XplatUIX11").GetField("Keyboard", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
            Dim aEstado As Byte() = CType(oTeclado.GetType.GetField("key_state_table", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(oTeclado), Byte())
            aEstado(&H10) = If((eModificadores And Keys.Shift) = Keys.Shift, CByte(&H80), CByte(0))
            aEstado(&H11) = If((eModificadores And Keys.Control) = Keys.Control, CByte(&H80), CByte(0))
            aEstado(&H12) = If((eModificadores And Keys.Alt) = Keys.Alt, CByte(&H80), CByte(0))
        End Sub

        ''' <summary>
        ''' Ctrl+C (the IBGE check), Ctrl+I (indexing), Ctrl+N, Ctrl+P and Ctrl+W (the Napp, PgFarma and
        ''' WebDecisor scripts) each ask for the database's master login first; F9 leaves it with no message.
        ''' </summary>
        <Fact>
        Public Sub TeclasDoBancoPedemOLoginMaster()
            Dim lPassos As New List(Of Func(Of Form, Boolean)) From {Liberado()}
            For Each eTecla As Keys In {Keys.C, Keys.I, Keys.N, Keys.P, Keys.W}
                lPassos.Add(Atalho(Keys.Control Or eTecla))
                lPassos.Add(Fecha(Of Conexao.FormLogSql)())
            Next
            lPassos.Add(Sair())
            Abrir(lPassos.ToArray)
        End Sub

        ''' <summary>The database's master login typed on the display, as Ctrl+I, Ctrl+N, Ctrl+P and Ctrl+W ask for it.</summary>
        Private Shared Function LoginMaster() As Func(Of Form, Boolean)
            Return Passos.Em(Of FormLogSql)(Sub(oLogin)
                                                Teclado.Digita(oLogin, Usuario)
                                                Teclado.Tecla(oLogin, "Return")
                                                Teclado.Digita(oLogin, Senha)
                                                Teclado.Tecla(oLogin, "Return", "F12")
                                            End Sub)
        End Function

        ''' <summary>The key's work on the menu run to its end (its handler returned) with no message box on the way.</summary>
        Private Shared Function SemErroAteOFim() As Func(Of Form, Boolean)
            Return Function(oTopo)
                       Assert.Null(Passos.Mensagem(oTopo))
                       Return Not Passos.Ocupada(Application.OpenForms.OfType(Of EvteVik.FormEvteVik).First())
                   End Function
        End Function

        ''' <summary>
        ''' Ctrl+I indexes each table of the database: 060's batch (USE of the database, its own transaction around
        ''' the rebuild of the table's indexes) runs inside the program's transaction and commits, table after table.
        ''' </summary>
        <Fact>
        Public Sub CtrlIIndexaCadaTabelaNaTransacaoDoPrograma()
            Util.oUsuarioLogado = New UsuarioLogado
            Abrir(Liberado(), Atalho(Keys.Control Or Keys.I), LoginMaster(),
                  Passos.Responde("Deseja Indexar Base de Dados ?", "Yes"), SemErroAteOFim(), SairSob())
        End Sub

        ''' <summary>
        ''' Ctrl+N, twice: Napp's views, then its login and database user (read-only) made once, the second run finding
        ''' them; the new login, with its password, reads the views.
        ''' </summary>
        <Fact>
        Public Sub CtrlNCriaOLoginDaNappQueLeAsViews()
            Util.oUsuarioLogado = New UsuarioLogado
            Abrir(Liberado(), Atalho(Keys.Control Or Keys.N), LoginMaster(), SemErroAteOFim(),
                  Atalho(Keys.Control Or Keys.N), LoginMaster(), SemErroAteOFim(), SairSob())
            Assert.Equal(1, Ler("SELECT name FROM sys.sql_logins WHERE name = 'IntegracaoNapp'").Rows.Count)
            Assert.Equal(1, Ler("SELECT name FROM sys.sysusers WHERE name = 'IntegracaoNapp'").Rows.Count)
            Dim oSql As New ADOSeven.GenericSql
            Dim oCn As Object = Nothing
            Assert.True(oSql.GenericConnect(oCn, "127.0.0.1," & oBanco.Porta, oBanco.Porta, "IntegracaoNapp", "IntegracaoNapp", P021Banco.StandIn.Loja, 30, False))
            Using oNapp As Data.SqlClient.SqlConnection = CType(oCn, Data.SqlClient.SqlConnection)
                For Each sView As String In {"DADOSDAVENDA", "ITENSDAVENDA", "CATALOGO"}
                    Dim dt As New DataTable
                    oSql.GenericReadSql(dt, New GenericCommand("SELECT * FROM " & sView, oNapp), sView)
                    Assert.True(dt.Columns.Count > 0, sView)
                Next
            End Using
        End Sub

        ''' <summary>
        ''' Ctrl+A opens the files' screen, Ctrl+Alt+M the connection settings (038), and Alt+F, where the
        ''' store's state has the PAF-ECF, its fiscal menu (068), which finds no fiscal terminal here and closes.
        ''' </summary>
        <Fact>
        Public Sub TeclasAbremAsTelas()
            Dim bPaf As Boolean = Almevik.ProPublicas._bPaf
            Almevik.ProPublicas._bPaf = True
            Try
                Abrir(Liberado(),
                      Atalho(Keys.Control Or Keys.A), Fecha(Of EvteVik.FormArquivo)(),
                      Atalho(Keys.Control Or Keys.Alt Or Keys.M), Pronta(Of OnDados.FormOnline)(Sub(f) Passos.Clica(f, "F9Button")),
                      Atalho(Keys.Alt Or Keys.F),
                      Passos.Responde("Não Existe Terminal Configurado.", "OK"),
                      Passos.Responde("Terminal Fiscal Não Encontrado !", "OK"),
                      Sair())
            Finally
                Almevik.ProPublicas._bPaf = bPaf
            End Try
        End Sub

        ''' <summary>
        ''' Alt+E pressed on the display, as a user presses it, asks for the login of the deliveries (028), which
        ''' then open: no button opens them.
        ''' </summary>
        <Fact>
        Public Sub AltEAbreAsEntregas()
            Util.oUsuarioLogado = New UsuarioLogado
            Abrir(Liberado(),
                  Teclas("alt+e"),
                  Passos.Em(Of FormLogSql)(Sub(oLogin)
                                               Teclado.Digita(oLogin, Usuario)
                                               Teclado.Tecla(oLogin, "Return")
                                               Teclado.Digita(oLogin, Senha)
                                               Teclado.Tecla(oLogin, "Return", "F12")
                                           End Sub),
                  Fecha(Of Entregas.FormEntregas)(),
                  SairSob())
        End Sub

        ''' <summary>
        ''' Ctrl+F1 shows the database the menu is connected to; F5 paints the buttons with the
        ''' colours of ONLINE.INI [TELA]; Ctrl+S checks the licence again, which the licence server
        ''' refuses, so the modules are blocked again.
        ''' </summary>
        <Fact>
        Public Sub TeclasMostramOBancoPintamEVerificamALicenca()
            Auxiliares.Publicas.objINI.VarIni("TELA", "LETRA", "Red", Arquivo("ONLINE.INI"), "W")
            Abrir(Liberado(),
                  Atalho(Keys.Control Or Keys.F1),
                  Passos.Responde(" Ip: 127.0.0.1," & oBanco.Porta & vbNewLine & " BANCO: " & P021Banco.StandIn.Loja & vbNewLine & " Usuário: sa" & vbNewLine & " Versão: VERSÃO 2.0", "OK"),
                  Atalho(Keys.F5),
                  Menu(Sub(oMenu) Assert.Equal(Drawing.Color.Red, Passos.Controle(Of Button)(oMenu, "ProdutoButton").ForeColor)),
                  Atalho(Keys.Control Or Keys.S),
                  Menu(Sub(oMenu) Assert.True(Campo(Of Boolean)(oMenu, "_bBloqueado"))),
                  Sair())
        End Sub

        ''' <summary>
        ''' sTecla pressed on the display with the focus on the menu's sDe, left to the menu's own message loop (the
        ''' arrows and Tab are dialog keys); once the focus has left sDe, it stands on sPara.
        ''' </summary>
        Private Shared Function Seta(ByVal sTecla As String, ByVal sDe As String, ByVal sPara As String) As Func(Of Form, Boolean)()
            Return {Menu(Sub(oMenu)
                             Assert.Same(Passos.Controle(Of Button)(oMenu, sDe), oMenu.ActiveControl)
                             Teclado.Envia(oMenu, sTecla)
                         End Sub),
                    Function(oTopo) TypeOf oTopo Is EvteVik.FormEvteVik AndAlso oTopo.ActiveControl IsNot Passos.Controle(Of Button)(oTopo, sDe) AndAlso
                                    Passos.Em(Of EvteVik.FormEvteVik)(Sub(oMenu) Assert.Same(Passos.Controle(Of Button)(oMenu, sPara), oMenu.ActiveControl))(oTopo)}
        End Function

        ''' <summary>
        ''' The arrows between the menu's two columns: from Checkout, Shift+Tab reaches Sair and Left its
        ''' row's Fiscal; Tab goes on to Financeiro, where Left comes back to the left column, to Checkout,
        ''' its row's pair, and not to Sair.
        ''' </summary>
        <Fact>
        Public Sub SetaEsquerdaVoltaAColunaDaEsquerda()
            Abrir({Liberado()}.Concat(Seta("shift+Tab", "CheckoutButton", "SairButton")).Concat(Seta("Left", "SairButton", "FiscalButton")).
                  Concat(Seta("Tab", "FiscalButton", "FinanceiroButton")).Concat(Seta("Left", "FinanceiroButton", "CheckoutButton")).Concat({Sair()}).ToArray)
        End Sub

    End Class

End Namespace
