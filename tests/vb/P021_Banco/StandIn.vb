Imports System.Data.SqlClient
Imports System.Diagnostics
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports Conexao
Imports Xunit

Namespace P021Banco

    ''' <summary>
    ''' Starts the SQL Server stand-in (stubs/SqlServer) on a free loopback port with a data folder of
    ''' its own, and opens connections to it the way the program does, through ADOSeven.GenericSql.
    ''' </summary>
    Public Class StandIn
        Implements IDisposable

        Public Const Loja As String = "LOJA"
        Public ReadOnly Porta As Integer
        Private bEstruturado As Boolean
        Private ReadOnly sPasta As String
        Private ReadOnly oProcesso As Process

        Public Sub New()
            Porta = PortaLivre()
            sPasta = Path.Combine(Path.GetTempPath(), "sqlstandin_" & Guid.NewGuid.ToString("N"))
            Directory.CreateDirectory(sPasta)
            oProcesso = Iniciar("SqlServer", Porta & " """ & sPasta & """")
            ' The runner loads the assemblies from a shadow copy, where Mono looks for the wininet stand-in; it is put
            ' there before any test's program calls it, as Mono keeps a failed look-up for the rest of the run.
            Dim sLib As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "libwininet.so")
            Dim sCopia As String = Path.Combine(Path.GetDirectoryName(GetType(ADOSeven).Assembly.Location), "libwininet.so")
            If File.Exists(sLib) AndAlso Not File.Exists(sCopia) Then File.Copy(sLib, sCopia)
        End Sub

        ''' <summary>A loopback port that no one listens on.</summary>
        Public Shared Function PortaLivre() As Integer
            Dim oLivre As New TcpListener(IPAddress.Loopback, 0)
            oLivre.Start()
            PortaLivre = CType(oLivre.LocalEndpoint, IPEndPoint).Port
            oLivre.Stop()
        End Function

        ''' <summary>
        ''' A loopback port bound and never listening, held until the socket is closed: a connection to it is refused,
        ''' and no stand-in started meanwhile by a test running beside it can take it (as one given by PortaLivre can).
        ''' </summary>
        Public Shared Function PortaFechada() As Socket
            PortaFechada = New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
            PortaFechada.Bind(New IPEndPoint(IPAddress.Loopback, 0))
        End Function

        ''' <summary>
        ''' Starts the stand-in stubs/sNome (its bin/sNome.dll, found in a folder above the tests) with
        ''' these arguments, and returns once it says it is listening.
        ''' </summary>
        Public Shared Function Iniciar(ByVal sNome As String, ByVal sArgumentos As String) As Process
            Dim sDir As String = AppDomain.CurrentDomain.BaseDirectory
            Dim sDll As String = Nothing
            While sDir IsNot Nothing AndAlso sDll Is Nothing
                If File.Exists(Path.Combine(sDir, "stubs", sNome, "bin", sNome & ".dll")) Then sDll = Path.Combine(sDir, "stubs", sNome, "bin", sNome & ".dll")
                sDir = Path.GetDirectoryName(sDir.TrimEnd(Path.DirectorySeparatorChar))
            End While
            Assert.NotNull(sDll)
            Dim oProcesso As Process = Process.Start(New ProcessStartInfo("dotnet", """" & sDll & """ " & sArgumentos) With {
                .UseShellExecute = False, .RedirectStandardOutput = True})
            Assert.Contains("listening", oProcesso.StandardOutput.ReadLine())
            Return oProcesso
        End Function

        ''' <summary>A new connection to the database, opened by GenericConnect with the host and port as the settings give them.</summary>
        Public Function Conectar(ByVal sBanco As String) As SqlConnection
            Dim oCn As Object = Nothing
            Assert.True(New ADOSeven.GenericSql().GenericConnect(oCn, "127.0.0.1," & Porta, Porta, "sa", "senha", sBanco, 30, False))
            Return CType(oCn, SqlConnection)
        End Function

        ''' <summary>Builds the program's structure in the LOJA database once, through Util.VerificaBanco, as a first start does.</summary>
        Public Function Estruturar() As Boolean
            SyncLock Me
                If Not bEstruturado Then
                    Dim oDados As New Util.Server With {.sIP = "127.0.0.1," & Porta, .sPorta = CStr(Porta), .sUser = "sa", .sPWD = "senha", .sBD = Loja, .iTimer = 60}
                    ' The structure is built as at the program's first start: no company row read yet
                    ' (Script.Reducao takes the UF default from it), whatever an earlier test left there.
                    Dim drEmpresa As DataRow = Auxiliares.Publicas.drEmpresa
                    Auxiliares.Publicas.drEmpresa = Nothing
                    bEstruturado = Util.VerificaBanco(Nothing, oDados, Auxiliares.Auxiliar.TipoConexao.Local, True, "", "N", "")
                    Auxiliares.Publicas.drEmpresa = drEmpresa
                End If
                Return bEstruturado
            End SyncLock
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            SqlConnection.ClearAllPools()
            Try
                oProcesso.Kill()
                oProcesso.WaitForExit(5000)
            Catch ex As InvalidOperationException
            End Try
            Try
                Directory.Delete(sPasta, True)
            Catch ex As IOException
            End Try
        End Sub

    End Class

End Namespace
