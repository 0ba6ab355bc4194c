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

        ''' <summary>
        ''' Fingerprint login over the Control iD reader (026; online.ini [Digitalizador] Modelo, the finger on the
        ''' reader in ControliD.dedo beside the program): with nothing enrolled the login says so; the user's code and
        ''' password with F4 (Manutenção Digitais) open the fingers' screen, where Enter enrols the finger on the reader
        ''' under the user's code and the login closes with no message; the next login identifies it and
        ''' opens the module; a finger not enrolled is refused, and the password is asked instead.
        ''' </summary>
        <Fact>
        Public Sub DigitalCadastradaEntraENaoCadastradaRecusada()
            Dim sDedo As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ControliD.dedo")
            Dim sDigitais As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ControliD.digitais")
            Executa("IF NOT EXISTS (SELECT COD_USUARIO_SISTEMA FROM TB_USUARIO_SISTEMA WHERE COD_USUARIO_SISTEMA = '60') " &
                    "INSERT INTO TB_USUARIO_SISTEMA (COD_USUARIO_SISTEMA, DSC_USUARIO_SISTEMA, CD_SENHA, ST_REG, MASTER) VALUES ('60', 'DIGITAL', @SENHA, 'A', 'S')",
                    "@SENHA", Auxiliares.Publicas.objSTR.PadL(Trim(Auxiliares.Publicas.objAUX.Cript(Auxiliares.Publicas.objSTR.PadL(Senha, 5, " "c), "X"c)), 5, " "c))
            Auxiliares.Publicas.objINI.VarIni("Digitalizador", "Modelo", "CONTROLID", Arquivo("online.ini"), "W")
            IO.File.Delete(sDigitais)
            IO.File.WriteAllText(sDedo, "polegar direito")
            Try
                Abrir(Liberado(), Botao("ClienteButton"),
                      Passos.Responde("Nenhuma Digital Cadastrada. Utilize a Opção" & vbCr & "[Manutenção Digitais] na Tela de Login", "OK"),
                      Digita("60"), Digita(Senha),
                      Pronta(Of FormLogSql)(Sub(f) Passos.Tecla(f, Keys.F4)),
                      Digita(""),
                      Pronta(Of clsControliD.FormDigitais)(Sub(f)
                                                               Dim oLista As ListBox = Passos.Controle(Of ListBox)(f, "listBoxDedos")
                                                               oLista.SelectedIndex = 1
                                                               Passos.Tecla(oLista, Keys.Enter)
                                                           End Sub),
                      Pronta(Of clsControliD.FormDigitais)(Sub(f)
                                                               Assert.Equal(" 1", Passos.Controle(Of ListBox)(f, "listBoxDedos").Items(1).ToString)
                                                               f.Close()
                                                           End Sub),
                      Botao("ClienteButton"),
                      Pronta(Of EvteVik.FormCliente)(Sub(f) f.Close()),
                      Menu(Sub(oMenu)
                               Assert.Equal("60", Util.oUsuarioLogado.Codigo)
                               Util.oUsuarioLogado = New UsuarioLogado
                               IO.File.WriteAllText(sDedo, "indicador esquerdo")
                           End Sub),
                      Botao("ClienteButton"),
                      Passos.Responde("(-18) Digital Nao Cadastrada !" & vbCr & "Tenta Novamente ?", "No"),
                      Fecha(Of FormLogSql)(), Sair())
                Assert.Equal("", Util.oUsuarioLogado.Codigo)
            Finally
                IO.File.Delete(sDedo)
                IO.File.Delete(sDigitais)
            End Try
        End Sub

        ''' <summary>A user not registered is refused and emptied; F9 then leaves the login with no message.</summary>
        <Fact>
        Public Sub UsuarioErradoRecusado()
            Abrir(Liberado(), Botao("ClienteButton"), Digita("XYZ"), Passos.Responde("Usuário Inválido !", "OK"),
                  Fecha(Of FormLogSql)(Sub(f) Assert.Equal("", f.UsuarioTextBox.Text)), Sair())
            Assert.Equal("", Util.oUsuarioLogado.Codigo)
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
