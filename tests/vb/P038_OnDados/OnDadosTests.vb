' Drives the database settings dialog FormOnline inside a fresh temporary folder and checks what
' it saves and what it reports. The constructor seeds store '1' in the StandIn LOJA database,
' creates the folder with an online.ini and makes it the working directory; Dispose undoes each of
' these. Each test runs the modal dialog through Roteiro.Durante, which takes its steps in the
' order given, either acting on FormOnline (through Tela) or answering a message box. Results are
' read back afterwards from Dados.cfg in that folder and through ProPublicas.VerDadosInicial.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports Almevik
Imports Auxiliares
Imports Conexao
Imports OnDados
Imports Tests.P021Banco
Imports Tests.P074
Imports Xunit

Namespace P038

    ''' <summary>
    ''' The database settings screen (FormOnline) as the menu opens it: in an empty working folder it
    ''' writes Dados.cfg, which the start's reader (ProPublicas.VerDadosInicial) reads back to connect
    ''' to the stand-in's LOJA database.
    ''' </summary>
    Public Class OnDadosTests
        Implements IClassFixture(Of StandIn), IDisposable

        Private ReadOnly oBanco As StandIn
        ''' <summary>
        ''' Captured when the instance is built, before the constructor's ChDir, so Dispose can
        ''' return to the directory the runner started in.
        ''' </summary>
        Private ReadOnly sAnterior As String = CurDir()
        ''' <summary>
        ''' Captured before any test runs, because saving a contract changes this shared static
        ''' value.
        ''' </summary>
        Private ReadOnly sLojaAnterior As String = ProPublicas.sCodLoja
        ''' <summary>
        ''' A GUID in "N" form gives each test instance its own folder, so no Dados.cfg left by an
        ''' earlier run can satisfy the asserts.
        ''' </summary>
        Private ReadOnly sPasta As String = Path.Combine(Path.GetTempPath(), "ondados_" & Guid.NewGuid.ToString("N"))

        Public Sub New(ByVal oFixture As StandIn)
            oBanco = oFixture
            ' The structure must exist before the seeding below; a failure here fails the test
            ' before the dialog opens.
            Assert.True(oBanco.Estruturar())
            ' Deleting before inserting leaves exactly one row for store '1' however often the
            ' constructor runs. '1' is the contract the first test saves, while the '9' in the
            ' second test has no row in this table.
            Using oCn = oBanco.Conectar(StandIn.Loja), oCmd As New SqlClient.SqlCommand("DELETE FROM TB_EMPRESAS WHERE COD_LOJA = '1' INSERT INTO TB_EMPRESAS (COD_LOJA, DSC_LOJA, NRO_CNPJ) VALUES ('1', 'LOJA 1', '11222333000181')", oCn)
                oCmd.ExecuteNonQuery()
            End Using
            Directory.CreateDirectory(sPasta)
            File.WriteAllLines(Path.Combine(sPasta, "online.ini"), {"[PING]", "Verifica=N"})
            ' The working directory changes last, once the folder exists; the tests then read
            ' Dados.cfg from sPasta, which is where the dialog's save lands.
            ChDir(sPasta)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ChDir(sAnterior)
            ' F12 reads the saved contract into the logged-in store code.
            ProPublicas.sCodLoja = sLojaAnterior
            ' Clears the shared static connection so nothing opened during this test carries over
            ' into later tests.
            GenericCommand.GenericConnection = Nothing
            ' Runs after the ChDir back to sAnterior, since Windows will not delete a directory
            ' that is the process's current directory; True removes Dados.cfg and online.ini along
            ' with the folder.
            Directory.Delete(sPasta, True)
        End Sub

        ''' <summary>Fills both tabs (Online and the local IXROVEL one) with the stand-in and sContrato as the store.</summary>
        Private Sub Preencher(ByVal oForm As Form, ByVal sContrato As String)
            ' Each entry holds the online control name, the offline control name and the value, so
            ' both tabs get identical settings. The address uses the SQL Server "host,port" form,
            ' so the port appears twice.
            For Each aCampo In {({"IpTextBox", "IpOffTextBox", "127.0.0.1," & oBanco.Porta}), ({"PortaTextBox", "PortaoffTextBox", CStr(oBanco.Porta)}),
                                ({"BancoTextBox", "BancooffTextBox", StandIn.Loja}), ({"UsuarioTextBox", "UsuariooffTextBox", "sa"}), ({"SenhaTextBox", "SenhaoffTextBox", "senha"})}
                Roteiro.Controle(Of TextBox)(oForm, aCampo(0)).Text = aCampo(2)
                Roteiro.Controle(Of TextBox)(oForm, aCampo(1)).Text = aCampo(2)
            Next
            Roteiro.Controle(Of TextBox)(oForm, "ContratoTextBox").Text = sContrato
        End Sub

        Private Shared Function Tela(ByVal acao As Action(Of Form)) As Roteiro.Passo
            Return Roteiro.Na(Of FormOnline)(acao)
        End Function

        <Fact>
        Public Sub DadosGravadosConectamOInicio()
            ' ShowDialog blocks, so the steps passed after it are the only way the test acts on
            ' the open dialog.
            Roteiro.Durante(Function() New FormOnline().ShowDialog(),
                            Tela(Sub(f)
                                     Preencher(f, "1")
                                     ' Emptied, the connection time-out is saved as the default of 30 s.
                                     Roteiro.Controle(Of TextBox)(f, "TimeConexaoTextBox").Text = String.Empty
                                     Roteiro.Tecla(f, Keys.F12)
                                 End Sub))

            Dim sTempo As String = String.Empty
            ' VarIni fills sTempo from the [Online] section of the saved file. Reading "30" proves
            ' the emptied box was replaced by the default rather than saved empty.
            Publicas.objINI.VarIni("Online", "TimeConexao", sTempo, Path.Combine(sPasta, "Dados.cfg"))
            Assert.Equal("30", sTempo)
            Dim oDados As New Util.Server
            Dim oCn As Object = Nothing
            Dim sLoja As String = String.Empty
            ' Kept because VerDadosInicial replaces Publicas.drEmpresa, as the DSC_LOJA assert
            ' shows; the Finally puts it back for other tests.
            Dim drEmpresa As DataRow = Publicas.drEmpresa
            Try
                ' Reads Dados.cfg from the working directory and returns True on success. It opens
                ' the connection into oCn and sets sLoja to the saved contract.
                Assert.True(ProPublicas.VerDadosInicial(Nothing, oDados, oCn, False, False, sLoja, True, False, False, Auxiliar.TipoConexao.Local, False))
                Assert.Equal(StandIn.Loja, CType(oCn, SqlClient.SqlConnection).Database)
                Assert.Equal("1", sLoja)
                Assert.Equal("LOJA 1", Publicas.drEmpresa.Item("DSC_LOJA"))
            Finally
                Publicas.drEmpresa = drEmpresa
                ' The null-conditional call keeps the Finally from throwing when the start failed
                ' and oCn is still Nothing, which would hide the real assertion failure.
                CType(oCn, IDisposable)?.Dispose()
            End Try
        End Sub

        ''' <summary>A store the database lacks, not registered, puts the earlier contract back; the screen only closes through F9.</summary>
        <Fact>
        Public Sub ContratoInexistenteVoltaAoAnterior()
            ' Starting at Nothing makes the assert below also prove that the second FormOnline
            ' step ran.
            Dim sContrato As String = Nothing
            Roteiro.Durante(Function() New FormOnline().ShowDialog(),
                            Tela(Sub(f)
                                     Preencher(f, "9")
                                     Roteiro.Tecla(f, Keys.F12)
                                 End Sub),
                            Roteiro.Aviso("Contrato Configurado Não Existe No Banco de Dados! Cadastra?", "No"),
                            Tela(Sub(f)
                                     sContrato = Roteiro.Controle(Of TextBox)(f, "ContratoTextBox").Text
                                     ' Close is tried first to show that it does not close the
                                     ' form: the form is still visible afterwards, and only F9
                                     ' ends the dialog.
                                     f.Close()
                                     Assert.True(f.Visible)
                                     Roteiro.Tecla(f, Keys.F9)
                                 End Sub))
            Assert.Equal(String.Empty, sContrato)
            ' A non-empty starting value shows that VarIni overwrote it, so the saved store key is
            ' present and empty rather than missing.
            Dim sLoja As String = "?"
            Publicas.objINI.VarIni("Contrato", "Loja", sLoja, Path.Combine(sPasta, "Dados.cfg"))
            Assert.Equal(String.Empty, sLoja)
        End Sub

        ''' <summary>
        ''' The connection test: nothing with a field empty, success (and the master user's) against the
        ''' stand-in, the driver's error when nothing listens at the address.
        ''' </summary>
        <Fact>
        Public Sub TesteDeConexao()
            ' The socket stays open until the dialog ends, so its port is held while the test
            ' points the address at it.
            Dim oFechada As Socket = P021Banco.StandIn.PortaFechada()
            Dim iFechada As Integer = CType(oFechada.LocalEndPoint, IPEndPoint).Port
            Dim oTestar As Action(Of Form) = Sub(f) Roteiro.Controle(Of Button)(f, "ConexaoButton").PerformClick()
            Roteiro.Durante(Function() New FormOnline().ShowDialog(),
                            Tela(Sub(f)
                                     ' With the password empty, the first click produces no
                                     ' message, so the first Aviso below answers the second click.
                                     Preencher(f, String.Empty)
                                     Roteiro.Controle(Of TextBox)(f, "SenhaTextBox").Text = String.Empty
                                     oTestar(f)
                                     Roteiro.Controle(Of TextBox)(f, "SenhaTextBox").Text = "senha"
                                     Roteiro.Controle(Of TextBox)(f, "UsuarioMasterTextBox").Text = "master"
                                     Roteiro.Controle(Of TextBox)(f, "SenhaMasterTextBox").Text = "chave"
                                     ' With a master user set, this click shows two messages in
                                     ' turn, and the two Aviso steps answer them in that order.
                                     oTestar(f)
                                 End Sub),
                            Roteiro.Aviso("Conectado Com Sucesso."),
                            Roteiro.Aviso("Usuário Master Conectado Com Sucesso."),
                            Tela(Sub(f)
                                     ' Only the online address changes, to the held port. The
                                     ' driver's error box is then recognised by its caption "Erro
                                     ' ConexaoButton_Click", and its first button dismisses it
                                     ' before F9 closes FormOnline.
                                     Roteiro.Controle(Of TextBox)(f, "IpTextBox").Text = "127.0.0.1," & iFechada
                                     oTestar(f)
                                 End Sub),
                            New Roteiro.Passo With {.Quando = Function(f) f.Text = "Erro ConexaoButton_Click", .Faz = Sub(f) Roteiro.Controles(f).OfType(Of Button).First.PerformClick()},
                            Tela(Sub(f) Roteiro.Tecla(f, Keys.F9)))
            oFechada.Close()
        End Sub

    End Class

End Namespace
