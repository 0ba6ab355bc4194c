' Tests FormSol001's download steps between a local database (LOJA) and an online one (WEB),
' calling its private members by reflection. The constructor builds WEB's structure the first
' time, gives both databases the same store 0001 row, and writes Dados.cfg and online.ini into a
' fresh working folder. It sets the store code and only then creates the form. Atualizar runs a
' single step and hands back the log that the step fills through a ByRef argument. Dispose clears
' the static state the form leaves, restores culture and directory, and closes both connections.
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

        ''' <summary>
        ''' This is both the online database's name and the Banco value written to Dados.cfg's
        ''' [Online] section.
        ''' </summary>
        Private Const Online As String = "WEB"
        Private ReadOnly oBanco As P021Banco.StandIn
        Private ReadOnly sPasta As String = Path.Combine(Path.GetTempPath(), "obdalin_" & Guid.NewGuid.ToString("N"))
        ''' <summary>
        ''' The working directory is captured before ChDir moves it to the folder.
        ''' </summary>
        Private ReadOnly sAnterior As String = CurDir()
        Private ReadOnly oLocal As SqlConnection
        Private ReadOnly oWeb As SqlConnection
        Private ReadOnly oForm As ObdaLin.FormSol001
        ''' <summary>
        ''' The culture is captured before it is set to pt-BR, so Dispose can restore it.
        ''' </summary>
        Private ReadOnly oCultura As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture

        Public Sub New(ByVal oFixture As P021Banco.StandIn)
            oBanco = oFixture
            Assert.True(oBanco.Estruturar())
            Directory.CreateDirectory(sPasta)
            ChDir(sPasta)
            ' pt-BR makes dates and numbers format and parse with Brazilian conventions, such as
            ' dd/MM/yyyy.
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("pt-BR")
            oLocal = oBanco.Conectar(P021Banco.StandIn.Loja)
            oWeb = oBanco.Conectar(Online)
            ' WEB persists across tests in the shared fixture, so its structure is built only when
            ' TB_EMPRESAS is missing.
            If Not TabelaExiste(oWeb) Then
                ' The online database gets the program's structure as a first start builds it, with no company row
                ' read yet (TB_REDUCAO's script reads the state from one an earlier test may have left without it).
                Auxiliares.Publicas.drEmpresa = Nothing
                Dim oDados As New Util.Server With {.sIP = "127.0.0.1," & oBanco.Porta, .sPorta = CStr(oBanco.Porta), .sUser = "sa", .sPWD = "senha", .sBD = Online, .iTimer = 60}
                Assert.True(Util.VerificaBanco(Nothing, oDados, Auxiliares.Auxiliar.TipoConexao.Local, True, "", "N", ""))
            End If
            For Each oCn As SqlConnection In {oLocal, oWeb}
                ' The insert runs only if the row is missing, but the update always runs. This
                ' gives the row known values even when an earlier test created it, and removes
                ' attribute rows with "77" codes so the download tests start clean.
                Executar(oCn, "IF NOT EXISTS (SELECT COD_LOJA FROM TB_EMPRESAS WHERE COD_LOJA = '0001') " &
                              "INSERT INTO TB_EMPRESAS (COD_LOJA, DSC_LOJA, FLAG_EMPRESA, UF) VALUES ('0001', 'CENTRO', 'M', 'SP') " &
                              "UPDATE TB_EMPRESAS SET DTA_FATURAMENTO = @DATA, COD_RAMO = 'F', IDE_CASAS_QUANTIDADE = 0, IDE_CASAS_VALOR = 2, QTD_DIAS = 30, DTA_SENHA = GETDATE() WHERE COD_LOJA = '0001' " &
                              "DELETE FROM TB_ATRIBUTO_1 WHERE COD_ATRIBUTO_1 LIKE '77%'", "@DATA", Date.Today)
            Next
            ' Dados.cfg as the store's machine holds it: the local database and the online one.
            For Each aSecao As String() In {({"IXROVEL", P021Banco.StandIn.Loja}), ({"Online", Online})}
                ' Each section gets five keys. Values pass through objAUX.Cript before being
                ' written, as the file holds them.
                For Each aChave As String() In {({"IP", "127.0.0.1," & oBanco.Porta}), ({"Porta", CStr(oBanco.Porta)}), ({"User", "sa"}), ({"Senha", "senha"}), ({"Banco", aSecao(1)})}
                    objINI.VarIni(aSecao(0), aChave(0), objAUX.Cript(aChave(1), "X"c), Path.Combine(sPasta, "Dados.cfg"), "W")
                Next
            Next
            ' The contract store matches sCodLoja set below.
            objINI.VarIni("Contrato", "Loja", "0001", Path.Combine(sPasta, "Dados.cfg"), "W")
            objINI.VarIni("PING", "Verifica", "N", Path.Combine(sPasta, "online.ini"), "W")
            Almevik.ProPublicas.sCodLoja = "0001"
            ' The form is created last, once the config files, the store code and the culture are
            ' in place.
            oForm = New ObdaLin.FormSol001
        End Sub

        Private Shared Function TabelaExiste(ByVal oCn As SqlConnection) As Boolean
            Using oCmd As New SqlCommand("SELECT OBJECT_ID('TB_EMPRESAS')", oCn)
                ' OBJECT_ID gives NULL for a missing table, which ExecuteScalar returns as DBNull.
                Return oCmd.ExecuteScalar() IsNot DBNull.Value
            End Using
        End Function

        Private Shared Sub Executar(ByVal oCn As SqlConnection, ByVal sTexto As String, ParamArray aParametros() As Object)
            Using oCmd As New SqlCommand(sTexto, oCn)
                ' The extra arguments come as name, value pairs, so the loop steps by two.
                For i As Integer = 0 To aParametros.Length - 1 Step 2
                    oCmd.Parameters.AddWithValue(CStr(aParametros(i)), aParametros(i + 1))
                Next
                oCmd.ExecuteNonQuery()
            End Using
        End Sub

        Private Function Local(ByVal sCodigo As String) As String
            Using oCmd As New SqlCommand("SELECT DSC_ATRIBUTO_1 FROM TB_ATRIBUTO_1 WHERE COD_ATRIBUTO_1 = @COD", oLocal)
                oCmd.Parameters.AddWithValue("@COD", sCodigo)
                ' TryCast gives Nothing when no row is found or the description is NULL.
                Return TryCast(oCmd.ExecuteScalar(), String)
            End Using
        End Function

        ''' <summary>Runs one of the window's download steps with the date of the last download, as Verificar passes it; sLinha is its log.</summary>
        Private Function Atualizar(ByVal sPasso As String, ByRef sLinha As String, ByVal sDtOnline As String) As Boolean
            ' The arguments go in an array because MethodInfo.Invoke writes ByRef results back
            ' into that array.
            Dim aArgumentos As Object() = {sLinha, sDtOnline}
            Try
                Return CBool(GetType(ObdaLin.FormSol001).GetMethod(sPasso, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(oForm, aArgumentos))
            Finally
                ' The log is copied back in Finally, so a step that throws still returns what it
                ' wrote. The closed-port test depends on this.
                sLinha = CStr(aArgumentos(0))
            End Try
        End Function

        ''' <summary>The timer's run (Geral) brings a table changed on the online database into the store's.</summary>
        <Fact>
        Public Sub TabelaAlteradaNoOnlineDesceParaALoja()
            ' The local row is dated 20240101 and the online one today, so the online version is
            ' newer and replaces it.
            Executar(oLocal, "INSERT INTO TB_ATRIBUTO_1 (COD_ATRIBUTO_1, DSC_ATRIBUTO_1, DTA_ULT_ALTERACAO) VALUES ('7701', 'ANTIGO', '20240101')")
            Executar(oWeb, "INSERT INTO TB_ATRIBUTO_1 (COD_ATRIBUTO_1, DSC_ATRIBUTO_1, DTA_ULT_ALTERACAO) VALUES ('7701', 'GENERICO', GETDATE())")
            Executar(oWeb, "INSERT INTO TB_ATRIBUTO_1 (COD_ATRIBUTO_1, DSC_ATRIBUTO_1, DTA_ULT_ALTERACAO) VALUES ('7702', 'SIMILAR', GETDATE())")

            ' Geral runs directly on the test thread, so the download has finished when the
            ' assertions run.
            GetType(ObdaLin.FormSol001).GetMethod("Geral", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(oForm, Nothing)

            Assert.Equal("GENERICO", Local("7701"))
            Assert.Equal("SIMILAR", Local("7702"))
        End Sub

        <Fact>
        Public Sub OnlineFora_DescidaFalhaEALojaFicaComoEstava()
            Executar(oLocal, "INSERT INTO TB_ATRIBUTO_1 (COD_ATRIBUTO_1, DSC_ATRIBUTO_1) VALUES ('7701', 'ANTIGO')")
            ' Dados.cfg's online database on a port where nothing listens.
            Dim oFechada As Socket = P021Banco.StandIn.PortaFechada()
            ' The socket holds the port for the whole test and is closed only at the end.
            Dim iPorta As Integer = CType(oFechada.LocalEndPoint, IPEndPoint).Port
            ' Only the online section is rewritten, and it adds a Time-Out key of 5.
            For Each aChave As String() In {({"IP", "127.0.0.1," & iPorta}), ({"Porta", CStr(iPorta)}), ({"User", "sa"}), ({"Senha", "senha"}), ({"Banco", Online}), ({"Time-Out", "5"})}
                objINI.VarIni("Online", aChave(0), objAUX.Cript(aChave(1), "X"c), Path.Combine(sPasta, "Dados.cfg"), "W")
            Next
            objINI.VarIni("PING", "Verifica", "N", Path.Combine(sPasta, "online.ini"), "W")

            Dim sLinha As String = String.Empty
            ' An exception from a method invoked by reflection arrives wrapped in
            ' TargetInvocationException. The step's own message is the inner exception's.
            Dim ex = Assert.Throws(Of TargetInvocationException)(Function() Atualizar("AtuAtributo1", sLinha, String.Empty))
            Assert.StartsWith("Erro AtuAtributo1", ex.InnerException.Message)
            Assert.StartsWith("ERRO AtuAtributo1", sLinha)
            ' The failed download leaves the local row as it was.
            Assert.Equal("ANTIGO", Local("7701"))
            oFechada.Close()
        End Sub

        ''' <summary>The tax download signs in to the fiscal server with the account that ObdaLin.ini's [Fiscal] gives beside its IP.</summary>
        <Fact>
        Public Sub ImpostosDoServidorFiscalComAContaDoObdaLinIni()
            Using oFiscal As SqlConnection = oBanco.Conectar("Fiscal")
                ' Builds TB_IMPOSTO on the fiscal database if it is missing, with one known row,
                ' plus a login and user that ObdaLin.ini will name.
                Executar(oFiscal, "IF OBJECT_ID('TB_IMPOSTO') IS NULL CREATE TABLE TB_IMPOSTO (DSC_CLASSIFICACAO VARCHAR(20) NOT NULL, UF VARCHAR(2) NOT NULL, IDE_EXCECAO INT, IDE_TABELA VARCHAR(2), " &
                                  "PER_NACIONAL DECIMAL(5,2), PER_IMPORTADO DECIMAL(5,2), PER_ESTADUAL DECIMAL(5,2), PER_MUNICIPAL DECIMAL(5,2), DTA_INICIO DATETIME, DTA_FINAL DATETIME, " &
                                  "IDE_VERSAO VARCHAR(20), DSC_FONTE VARCHAR(50), DSC_IMPOSTO VARCHAR(500), DSC_CHAVE VARCHAR(20), DTA_ULT_ALTERACAO DATETIME) " &
                                  "DELETE FROM TB_IMPOSTO INSERT INTO TB_IMPOSTO VALUES ('30049099', 'SP', 0, '0', 13.45, 15.2, 18, 0, '20240101', '20241231', '24.1.A', 'IBPT', 'MEDICAMENTOS', 'A1B2', GETDATE()) " &
                                  "IF NOT EXISTS (SELECT name FROM sys.sql_logins WHERE name = 'fiscal') CREATE LOGIN fiscal WITH PASSWORD = 'Loja2024' " &
                                  "IF NOT EXISTS (SELECT name FROM sys.sysusers WHERE name = 'fiscal') CREATE USER fiscal FOR LOGIN fiscal")
            End Using
            ' The local copy is removed first, so the final value can only come from the download.
            Executar(oLocal, "DELETE FROM TB_IMPOSTO WHERE DSC_CLASSIFICACAO = '30049099'")
            ' These values are written as plain text, unlike Dados.cfg's, which pass through
            ' objAUX.Cript.
            For Each aChave As String() In {({"IP", "127.0.0.1," & oBanco.Porta}), ({"User", "fiscal"}), ({"Senha", "Loja2024"})}
                objINI.VarIni("Fiscal", aChave(0), aChave(1), Path.Combine(sPasta, "ObdaLin.ini"), "W")
            Next

            ' The arguments are an empty log, a list of quoted classifications, and the state to
            ' read.
            Assert.True(CBool(GetType(ObdaLin.FormSol001).GetMethod("CadastraImp", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(oForm, {String.Empty, "'30049099'", "SP"})))

            Using oCmd As New SqlCommand("SELECT PER_NACIONAL FROM TB_IMPOSTO WHERE DSC_CLASSIFICACAO = '30049099' AND UF = 'SP'", oLocal)
                ' 13.45 is the national rate of the seeded row.
                Assert.Equal(13.45D, CDec(oCmd.ExecuteScalar()))
            End Using
        End Sub

        ''' <summary>
        ''' The window pauses, resumes and stops 057's integration thread (as at its closing, Reinicia and the data
        ''' update), each call waiting until the thread reports the state asked for.
        ''' </summary>
        <Fact>
        Public Sub PausaRetomaEParaAThreadDeIntegracoes()
            Dim oIntegracoes As New Integracao.ClassIntegracoes(oForm, Auxiliares.Auxiliar.TipoConexao.Local)
            Dim thIntegracoes As New Threading.Thread(AddressOf oIntegracoes.Executar) With {.IsBackground = True}
            ' The integration object and its thread are put into the form's private fields, where
            ' PauseResumeStopOutrasTH finds them.
            GetType(ObdaLin.FormSol001).GetField("_oIntegracoes", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(oForm, oIntegracoes)
            GetType(ObdaLin.FormSol001).GetField("_thIntegracoes", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(oForm, thIntegracoes)
            thIntegracoes.Start("D")
            Try
                Dim oEstado As Action(Of String) =
                    Sub(sEstado)
                        ' The call runs on a pool task so the test can give up after 15 seconds
                        ' instead of hanging if the thread never reports the state.
                        Dim oPedido = Threading.Tasks.Task.Run(Sub() GetType(ObdaLin.FormSol001).GetMethod("PauseResumeStopOutrasTH", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(oForm, {sEstado}))
                        Assert.True(oPedido.Wait(15000), sEstado)
                    End Sub
                oEstado("P")
                Assert.Equal(Integracao.ClassIntegracoes.ThreadStatus.Pausada, oIntegracoes.tsStatus)
                oEstado("R")
                Assert.Equal(Integracao.ClassIntegracoes.ThreadStatus.Started, oIntegracoes.tsStatus)
                oEstado("S")
                ' After Stop, the thread must end within five seconds.
                Assert.True(thIntegracoes.Join(5000))
                Assert.Equal(Integracao.ClassIntegracoes.ThreadStatus.Stoped, oIntegracoes.tsStatus)
            Finally
                ' Setting Stop here makes a thread left running by a failed assertion end as well.
                oIntegracoes.tsStatus = Integracao.ClassIntegracoes.ThreadStatus.Stop
                thIntegracoes.Join(5000)
            End Try
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            oForm.Dispose()
            ' What the run leaves shared: the local connection, the online one and the store read from it.
            ObdaLin.ClassLocal._oConexaoIxrovel = New Object
            GenericCommand.GenericConnection = Nothing
            Almevik.ProPublicas.sCodLoja = String.Empty
            Auxiliares.Publicas.drEmpresa = Nothing
            ' Pooled connections are dropped so none stay open against the databases between
            ' tests.
            SqlConnection.ClearAllPools()
            Threading.Thread.CurrentThread.CurrentCulture = oCultura
            oLocal.Dispose()
            oWeb.Dispose()
            ChDir(sAnterior)
            ' An IOException on deleting the folder is ignored, so a file still held open does not
            ' fail the test.
            Try
                Directory.Delete(sPasta, True)
            Catch ex As IOException
            End Try
        End Sub

    End Class

End Namespace
