Imports System.IO
Imports Auxiliares
Imports Conexao
Imports Xunit

Namespace P021

    ''' <summary>
    ''' The connection part without a database: the settings VerificaBanco reads before it connects,
    ''' its upgrade decision, the logged-in session, and what the helpers do with no connection.
    ''' </summary>
    Public Class UtilTests

        ''' <summary>Runs VerificaBanco in an empty folder of its own and gives back its trace.</summary>
        Private Shared Function Verificar(ByVal sPasta As String, ByVal oDados As Util.Server, ByVal eTipo As Auxiliar.TipoConexao, ByVal bCript As Boolean,
                                          ByVal sMaq As String, ByVal sVersao As String, ByRef bRet As Boolean) As String
            ' ChDir changes the folder for the whole process, so the previous one is saved to be
            ' put back.
            Dim sAnterior As String = CurDir()
            Dim oSaida As New StringWriter
            ' While this listener is attached, VerificaBanco's Trace output is collected in
            ' oSaida.
            Dim oOuvinte As New TextWriterTraceListener(oSaida)
            Trace.Listeners.Add(oOuvinte)
            Dim bRetorno As Boolean
            Dim oErro As Exception = Nothing
            ' On its own thread: a wrong decision would try the server and wait on a message box.
            Dim oThread As New Threading.Thread(Sub()
                                                    Try
                                                        bRetorno = Util.VerificaBanco(Nothing, oDados, eTipo, bCript, "", sMaq, sVersao)
                                                    Catch ex As Exception
                                                        ' The exception is kept and rethrown on the test
                                                        ' thread, because one thrown on this thread would
                                                        ' not fail the test.
                                                        oErro = ex
                                                    End Try
                                                End Sub) With {.IsBackground = True}
            Try
                ChDir(sPasta)
                ' STA must be set before Start, as it must be for a thread that may show Windows
                ' Forms dialogs.
                oThread.SetApartmentState(Threading.ApartmentState.STA)
                oThread.Start()
                ' A join that times out fails the test instead of hanging it; as a background
                ' thread, a stuck VerificaBanco does not keep the process alive.
                Assert.True(oThread.Join(30000), "VerificaBanco não terminou: tentou o servidor.")
                If oErro IsNot Nothing Then Throw oErro
                bRet = bRetorno
            Finally
                ' Restored even on failure, so later tests do not read or write in this folder.
                ChDir(sAnterior)
                Trace.Listeners.Remove(oOuvinte)
            End Try
            Return oSaida.ToString
        End Function

        Private Shared Function NovaPasta() As String
            Dim sPasta As String = Path.Combine(Path.GetTempPath(), "P021_" & Guid.NewGuid.ToString("N"))
            Directory.CreateDirectory(sPasta)
            Return sPasta
        End Function

        <Fact>
        Public Sub VerificaBancoGravaAsConfiguracoesQueFaltam()
            Dim sPasta As String = NovaPasta()
            ' bRet starts True, so the assertion below proves that VerificaBanco set it to False.
            Dim bRet As Boolean = True
            Dim sTrace As String = Verificar(sPasta, New Util.Server, Auxiliar.TipoConexao.Local, False, "S", "", bRet)
            Assert.False(bRet)

            ' The missing values are written with their defaults, the port ciphered as the file keeps it.
            Dim sPorta As String = ""
            Dim sTempo As String = ""
            ' sVerifica starts as "?", so an empty result can only come from the read.
            Dim sVerifica As String = "?"
            Publicas.objINI.VarIni("ONLINE", "Porta", sPorta, Path.Combine(sPasta, "Dados.cfg"), "R")
            Publicas.objINI.VarIni("ONLINE", "Time-Out", sTempo, Path.Combine(sPasta, "Dados.cfg"), "R")
            Publicas.objINI.VarIni("PING", "Verifica", sVerifica, Path.Combine(sPasta, "online.ini"), "R")
            ' The stored port equals Cript of "1433" with 'X', and differs from the plain text.
            Assert.Equal(Publicas.objAUX.Cript("1433", "X"c), sPorta)
            Assert.NotEqual("1433", sPorta)
            Assert.Equal("60", sTempo)
            Assert.Equal("", sVerifica)
            Assert.Contains("porta= 1433", sTrace)
        End Sub

        <Fact>
        Public Sub VerificaBancoLeASecaoDoTipoEDecifra()
            Dim sPasta As String = NovaPasta()
            ' Dados.cfg holds an ONLINE IP and a full IXROVEL section, with each value written
            ' through Cript.
            File.WriteAllLines(Path.Combine(sPasta, "Dados.cfg"), {
                "[ONLINE]", "IP=" & Publicas.objAUX.Cript("10.0.0.9"),
                "[IXROVEL]", "IP=" & Publicas.objAUX.Cript("127.0.0.1"), "Banco=" & Publicas.objAUX.Cript("LOJA"),
                "UserMaster=" & Publicas.objAUX.Cript("sa"), "SenhaMaster=" & Publicas.objAUX.Cript("x'1~"), "Porta=" & Publicas.objAUX.Cript("14330")})
            Dim bRet As Boolean = True
            ' With ShopDono, the trace shows the IXROVEL values deciphered, not the ONLINE IP.
            Dim sTrace As String = Verificar(sPasta, New Util.Server, Auxiliar.TipoConexao.ShopDono, False, "S", "", bRet)
            Assert.Contains(" ip=127.0.0.1 bd= LOJA porta= 14330 usuario= sa", sTrace)
            ' A value already in the file is kept.
            Assert.Contains("IP=" & Publicas.objAUX.Cript("10.0.0.9"), File.ReadAllText(Path.Combine(sPasta, "Dados.cfg")))
        End Sub

        <Fact>
        Public Sub VersaoRecenteOuInvalidaOuCaixaNaoAtualizamOBanco()
            Dim oDados As New Util.Server With {.sIP = "127.0.0.1", .sBD = "LOJA", .sUser = "sa", .sPWD = "x", .sPorta = "1433"}
            ' Each case is a machine flag and a version string: with "N", a date-like version and
            ' a text that is not a date; with "S", an empty version and an older date.
            For Each oCaso In {({"N", "02/04/2024"}), ({"N", "versao"}), ({"S", ""}), ({"S", "01/01/2020"})}
                Dim bRet As Boolean = True
                ' Each case gets a fresh folder, so a file written by one case cannot affect the
                ' next.
                Dim sTrace As String = Verificar(NovaPasta(), oDados, Auxiliar.TipoConexao.Local, True, oCaso(0), oCaso(1), bRet)
                Assert.False(bRet)
                Assert.Contains("VERIFICABANCO = False", sTrace)
            Next
        End Sub

        <Fact>
        Public Sub SessaoValeAteOFimDoTempoLimite()
            ' A 30-minute TimeOut with a login 29 minutes ago is still valid, and the padded code
            ' " 001 " comes back trimmed.
            Util.oUsuarioLogado = New UsuarioLogado With {.Codigo = " 001 ", .Nome = "ANA", .Senha = "123", .TimeOut = 30, .DataLogIn = Date.Now.AddMinutes(-29)}
            Assert.True(Util.VerificarUsuarioLogado())
            Assert.Equal("001", Util.oUsuarioLogado.Codigo)
            ' Moving the login to 31 minutes ago exceeds the 30-minute limit.
            Util.oUsuarioLogado.DataLogIn = Date.Now.AddMinutes(-31)
            Assert.False(Util.VerificarUsuarioLogado())
        End Sub

        <Fact>
        Public Sub SessaoIncompletaNaoVale()
            ' Each session lacks one thing: a blank name, no password, or a zero TimeOut.
            For Each oSessao In {New UsuarioLogado With {.Codigo = "001", .Nome = " ", .Senha = "123", .TimeOut = 30, .DataLogIn = Date.Now},
                                 New UsuarioLogado With {.Codigo = "001", .Nome = "ANA", .Senha = Nothing, .TimeOut = 30, .DataLogIn = Date.Now},
                                 New UsuarioLogado With {.Codigo = "001", .Nome = "ANA", .Senha = "123", .TimeOut = 0, .DataLogIn = Date.Now}}
                Util.oUsuarioLogado = oSessao
                Assert.False(Util.VerificarUsuarioLogado())
            Next
        End Sub

        <Fact>
        Public Sub SemBancoConectadoNadaEGravadoEADataELocal()
            ' Without a connected database, the occurrence log returns False.
            Assert.False(Util.Registra_Ocor("TESTE", "20240101", "001", "Q", "", "LOGIN"))
            Dim dAntes As Date = Date.Now
            ' With no connection, PegaData returns a time between the two clock readings taken
            ' around it.
            Dim dData As Date = Util.PegaData()
            Assert.InRange(dData, dAntes, Date.Now)
        End Sub

    End Class

End Namespace
