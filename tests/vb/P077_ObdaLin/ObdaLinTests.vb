Imports System.Data.SqlClient
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports Auxiliares.Publicas
Imports Conexao
Imports Xunit

Namespace P077

    ''' <summary>
    ''' OBDALIN's download of a changed table from the online database into the store's local one
    ''' (FormSol001's Atu* steps, which its Geral/Verificar threads run), on two databases of the SQL
    ''' Server stand-in: LOJA as the local one ([IXROVEL] of Dados.cfg) and WEB as the online one.
    ''' </summary>
    Public Class ObdaLinTests
        Implements IClassFixture(Of P021Banco.StandIn), IDisposable

        Private Const Online As String = "WEB"
        Private ReadOnly oBanco As P021Banco.StandIn
        Private ReadOnly sPasta As String = Path.Combine(Path.GetTempPath(), "obdalin_" & Guid.NewGuid.ToString("N"))
        Private ReadOnly sAnterior As String = CurDir()
        Private ReadOnly oLocal As SqlConnection
        Private ReadOnly oWeb As SqlConnection
        Private ReadOnly oForm As ObdaLin.FormSol001

        Public Sub New(ByVal oFixture As P021Banco.StandIn)
            oBanco = oFixture
            Assert.True(oBanco.Estruturar())
            Directory.CreateDirectory(sPasta)
            ChDir(sPasta)
            oLocal = oBanco.Conectar(P021Banco.StandIn.Loja)
            oWeb = oBanco.Conectar(Online)
            Executar(oWeb, "IF OBJECT_ID('TB_ATRIBUTO_1') IS NULL CREATE TABLE TB_ATRIBUTO_1 (COD_ATRIBUTO_1 VARCHAR(10) NOT NULL PRIMARY KEY, DSC_ATRIBUTO_1 VARCHAR(40) NULL, DTA_ULT_ALTERACAO DATETIME NULL)")
            Executar(oWeb, "DELETE FROM TB_ATRIBUTO_1")
            Executar(oLocal, "DELETE FROM TB_ATRIBUTO_1 WHERE COD_ATRIBUTO_1 LIKE '77%'")
            ' The local side as ClassLocal keeps it once VerCaixa has connected.
            ClassLocal_Conexao = oLocal
            oForm = New ObdaLin.FormSol001
        End Sub

        Private Shared Property ClassLocal_Conexao As Object
            Get
                Return ObdaLin.ClassLocal._oConexaoIxrovel
            End Get
            Set(value As Object)
                ObdaLin.ClassLocal._oConexaoIxrovel = value
            End Set
        End Property

        Private Shared Sub Executar(ByVal oCn As SqlConnection, ByVal sTexto As String, ParamArray aParametros() As Object)
            Using oCmd As New SqlCommand(sTexto, oCn)
                For i As Integer = 0 To aParametros.Length - 1 Step 2
                    oCmd.Parameters.AddWithValue(CStr(aParametros(i)), aParametros(i + 1))
                Next
                oCmd.ExecuteNonQuery()
            End Using
        End Sub

        Private Function Local(ByVal sCodigo As String) As String
            Using oCmd As New SqlCommand("SELECT DSC_ATRIBUTO_1 FROM TB_ATRIBUTO_1 WHERE COD_ATRIBUTO_1 = @COD", oLocal)
                oCmd.Parameters.AddWithValue("@COD", sCodigo)
                Return TryCast(oCmd.ExecuteScalar(), String)
            End Using
        End Function

        ''' <summary>Runs one of the window's download steps with the date of the last download, as Verificar passes it; sLinha is its log.</summary>
        Private Function Atualizar(ByVal sPasso As String, ByRef sLinha As String, ByVal sDtOnline As String) As Boolean
            Dim aArgumentos As Object() = {sLinha, sDtOnline}
            Try
                Return CBool(GetType(ObdaLin.FormSol001).GetMethod(sPasso, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(oForm, aArgumentos))
            Finally
                sLinha = CStr(aArgumentos(0))
            End Try
        End Function

        ''' <summary>The online command as VerOn leaves it once connected to the online database.</summary>
        Private Sub ConectarOnline()
            Dim oComando = CType(GetType(ObdaLin.FormSol001).GetField("_oComandoOnline", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(oForm), GenericCommand)
            oComando.Connection = oWeb
        End Sub

        <Fact>
        Public Sub TabelaAlteradaNoOnlineDesceParaALoja()
            Executar(oLocal, "INSERT INTO TB_ATRIBUTO_1 (COD_ATRIBUTO_1, DSC_ATRIBUTO_1, DTA_ULT_ALTERACAO) VALUES ('7701', 'ANTIGO', '20240101')")
            Executar(oWeb, "INSERT INTO TB_ATRIBUTO_1 (COD_ATRIBUTO_1, DSC_ATRIBUTO_1, DTA_ULT_ALTERACAO) VALUES ('7701', 'GENERICO', '20240502')")
            Executar(oWeb, "INSERT INTO TB_ATRIBUTO_1 (COD_ATRIBUTO_1, DSC_ATRIBUTO_1, DTA_ULT_ALTERACAO) VALUES ('7702', 'SIMILAR', '20240503')")
            ' Changed before the last download: left where it is.
            Executar(oWeb, "INSERT INTO TB_ATRIBUTO_1 (COD_ATRIBUTO_1, DSC_ATRIBUTO_1, DTA_ULT_ALTERACAO) VALUES ('7703', 'ETICO', '20240101')")
            ConectarOnline()

            Dim sLinha As String = String.Empty
            Assert.True(Atualizar("AtuAtributo1", sLinha, "20240501 00:00:00"))

            Assert.Contains("Dado(s) Encontrado(s) 2.", sLinha)
            Assert.Equal("GENERICO", Local("7701"))
            Assert.Equal("SIMILAR", Local("7702"))
            Assert.Null(Local("7703"))
        End Sub

        <Fact>
        Public Sub OnlineFora_DescidaFalhaEALojaFicaComoEstava()
            Executar(oLocal, "INSERT INTO TB_ATRIBUTO_1 (COD_ATRIBUTO_1, DSC_ATRIBUTO_1) VALUES ('7701', 'ANTIGO')")
            ' Dados.cfg's online database on a port where nothing listens.
            Dim oLivre As New TcpListener(IPAddress.Loopback, 0)
            oLivre.Start()
            Dim iPorta As Integer = CType(oLivre.LocalEndpoint, IPEndPoint).Port
            oLivre.Stop()
            For Each aChave As String() In {({"IP", "127.0.0.1," & iPorta}), ({"Porta", CStr(iPorta)}), ({"User", "sa"}), ({"Senha", "senha"}), ({"Banco", Online}), ({"Time-Out", "5"})}
                objINI.VarIni("Online", aChave(0), objAUX.Cript(aChave(1), "X"c), Path.Combine(sPasta, "Dados.cfg"), "W")
            Next
            objINI.VarIni("PING", "Verifica", "N", Path.Combine(sPasta, "online.ini"), "W")

            Dim sLinha As String = String.Empty
            Dim ex = Assert.Throws(Of TargetInvocationException)(Function() Atualizar("AtuAtributo1", sLinha, String.Empty))
            Assert.StartsWith("Erro AtuAtributo1", ex.InnerException.Message)
            Assert.StartsWith("ERRO AtuAtributo1", sLinha)
            Assert.Equal("ANTIGO", Local("7701"))
        End Sub

        ''' <summary>
        ''' The window pauses, resumes and stops 057's integration thread (as at its closing, Reinicia and the data
        ''' update), each call waiting until the thread reports the state asked for.
        ''' </summary>
        <Fact>
        Public Sub PausaRetomaEParaAThreadDeIntegracoes()
            Dim oIntegracoes As New Integracao.ClassIntegracoes(oForm, Auxiliares.Auxiliar.TipoConexao.Local)
            Dim thIntegracoes As New Threading.Thread(AddressOf oIntegracoes.Executar) With {.IsBackground = True}
            GetType(ObdaLin.FormSol001).GetField("_oIntegracoes", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(oForm, oIntegracoes)
            GetType(ObdaLin.FormSol001).GetField("_thIntegracoes", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(oForm, thIntegracoes)
            thIntegracoes.Start("D")
            Try
                Dim oEstado As Action(Of String) =
                    Sub(sEstado)
                        Dim oPedido = Threading.Tasks.Task.Run(Sub() GetType(ObdaLin.FormSol001).GetMethod("PauseResumeStopOutrasTH", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(oForm, {sEstado}))
                        Assert.True(oPedido.Wait(15000), sEstado)
                    End Sub
                oEstado("P")
                Assert.Equal(Integracao.ClassIntegracoes.ThreadStatus.Pausada, oIntegracoes.tsStatus)
                oEstado("R")
                Assert.Equal(Integracao.ClassIntegracoes.ThreadStatus.Started, oIntegracoes.tsStatus)
                oEstado("S")
                Assert.True(thIntegracoes.Join(5000))
                Assert.Equal(Integracao.ClassIntegracoes.ThreadStatus.Stoped, oIntegracoes.tsStatus)
            Finally
                oIntegracoes.tsStatus = Integracao.ClassIntegracoes.ThreadStatus.Stop
                thIntegracoes.Join(5000)
            End Try
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            oForm.Dispose()
            ClassLocal_Conexao = New Object
            oLocal.Dispose()
            oWeb.Dispose()
            ChDir(sAnterior)
            Try
                Directory.Delete(sPasta, True)
            Catch ex As IOException
            End Try
        End Sub

    End Class

End Namespace
