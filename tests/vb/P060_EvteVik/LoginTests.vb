Imports System.Reflection
Imports Conexao
Imports Tests.P043
Imports Xunit

Namespace P060

    ''' <summary>
    ''' The login that every module button opens (021 FormLogSql), with no session alive: the user types
    ''' the code, Enter, the password, Enter, and Enter on the new password left blank.
    ''' </summary>
    Public Class LoginTests
        Inherits Programa

        Public Sub New(ByVal oFixture As P021Banco.StandIn)
            MyBase.New(oFixture, True)
            Util.oUsuarioLogado = New UsuarioLogado
        End Sub

        ''' <summary>
        ''' Text typed and Enter pressed on the login, as the keyboard sends them: into the field that holds
        ''' the focus and through its own message handling (so the form's key preview sees it). A login
        ''' where no field holds the focus takes no keys, and the step waits.
        ''' </summary>
        Private Shared Function Digita(ByVal sTexto As String) As Func(Of Form, Boolean)
            Return Function(oTopo)
                       If Not TypeOf oTopo Is FormLogSql Then Return False
                       Dim oCampo As TextBox = {"UsuarioTextBox", "SenhaTextBox", "NovaTextBox"}.Select(Function(s) Passos.Controle(Of TextBox)(oTopo, s)).FirstOrDefault(Function(c) c.Focused)
                       If oCampo Is Nothing Then Return False
                       oCampo.SelectedText = sTexto
                       oCampo.BeginInvoke(New Action(Sub() GetType(Control).GetMethod("WndProc", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(oCampo, {Message.Create(oCampo.Handle, &H100, New IntPtr(Keys.Enter), IntPtr.Zero)})))
                       Return True
                   End Function
        End Function

        ''' <summary>Clientes: the user and password typed on the login open the customers' sub-menu.</summary>
        <Fact>
        Public Sub LoginAbreOModulo()
            Abrir(Liberado(), Botao("ClienteButton"), Digita(Usuario), Digita(Senha), Digita(""),
                  Pronta(Of EvteVik.FormCliente)(Sub(f) f.Close()), Sair())
            Assert.Equal(Usuario, Util.oUsuarioLogado.Codigo)
        End Sub

        ''' <summary>A wrong password is refused and the module stays closed.</summary>
        <Fact>
        Public Sub SenhaErradaRecusada()
            Abrir(Liberado(), Botao("ClienteButton"), Digita(Usuario), Digita("99999"),
                  Passos.Responde("Senha Inválida !", "OK"), Pronta(Of FormLogSql)(Sub(f) Passos.Clica(f, "F9Button")), Sair())
            Assert.Equal("", Util.oUsuarioLogado.Codigo)
        End Sub

    End Class

End Namespace
