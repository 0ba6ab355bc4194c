Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading
Imports System.Windows.Forms
Imports Almevik
Imports Auxiliares.Publicas
Imports Conexao
Imports Integracao
Imports Xunit

Namespace P057

    ''' <summary>Starts the LocAPP API stand-in (stubs/LocApp) on a free loopback port.</summary>
    Public Class LocApp
        Implements IDisposable

        ''' <summary>
        ''' Base URL that ends in "/api/", so callers pass relative paths such as "ApiPessoa/Get".
        ''' </summary>
        Public ReadOnly sEndereco As String
        Private ReadOnly oProcesso As Process

        Public Sub New()
            Dim iPorta As Integer = P021Banco.StandIn.PortaLivre()
            oProcesso = P021Banco.StandIn.Iniciar("LocApp", CStr(iPorta))
            sEndereco = "http://127.0.0.1:" & iPorta & "/api/"
        End Sub

        ''' <summary>A call to the stand-in as the service's own client would make it, with the store's key.</summary>
        Public Function Chamar(ByVal sMetodo As String, ByVal sCaminho As String, ByVal sCorpo As String, ParamArray aCabecalhos() As String) As String
            Dim oReq As HttpWebRequest = CType(WebRequest.Create(sEndereco & sCaminho), HttpWebRequest)
            oReq.Method = sMetodo
            oReq.Headers.Add("x-api-key", LocAppTests.Cnpj)
            oReq.Headers.Add("x-api-secret", "segredo")
            ' Extra headers arrive as name, value pairs, so the count must be even; for example
            ' "cpfcnpj", sCpf adds one header.
            For i As Integer = 0 To aCabecalhos.Length - 1 Step 2
                oReq.Headers.Add(aCabecalhos(i), aCabecalhos(i + 1))
            Next
            ' A Nothing body sends no content; any other body is sent as UTF-8 JSON.
            If sCorpo IsNot Nothing Then
                Dim aDados() As Byte = Encoding.UTF8.GetBytes(sCorpo)
                oReq.ContentType = "application/json"
                Using oStream = oReq.GetRequestStream()
                    oStream.Write(aDados, 0, aDados.Length)
                End Using
            End If
            ' Error statuses such as 401 or 404 still return their body through the When filter,
            ' so tests can assert on "Sucesso":false. A failure that has no response at all is
            ' rethrown.
            Try
                Using oResp = oReq.GetResponse(), oLeitor As New StreamReader(oResp.GetResponseStream())
                    Return oLeitor.ReadToEnd()
                End Using
            Catch ex As WebException When ex.Response IsNot Nothing
                Using oLeitor As New StreamReader(ex.Response.GetResponseStream())
                    Return oLeitor.ReadToEnd()
                End Using
            End Try
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Kill throws InvalidOperationException when the process has already exited; that case
            ' is ignored so disposal still completes.
            Try
                oProcesso.Kill()
                oProcesso.WaitForExit(5000)
            Catch ex As InvalidOperationException
            End Try
        End Sub

    End Class

    ''' <summary>
    ''' The LocAPP integration as the point of sale runs it (077 FormSol001): the integrations stored in
    ''' the store's settings, ClassIntegracoes.Executar on a thread of its own, the LocAPP worker sending
    ''' the store's customers ("U") and reading the titles of the last five billing days ("D") into the
    ''' store's finance, against the SQL Server and LocAPP stand-ins.
    ''' </summary>
    Public Class LocAppTests
        Implements IClassFixture(Of P021Banco.StandIn), IClassFixture(Of LocApp), IDisposable

        ''' <summary>
        ''' Sent as x-api-key by Chamar and written as NRO_CNPJ of store 0001, so both sides use the
        ''' same store identity.
        ''' </summary>
        Public Const Cnpj As String = "11222333000181"
        Private ReadOnly oBanco As P021Banco.StandIn
        Private ReadOnly oApi As LocApp
        Private ReadOnly sPasta As String
        Private ReadOnly sAnterior As String = Environment.CurrentDirectory
        Private ReadOnly oSql As New ADOSeven.GenericSql
        ''' <summary>
        ''' The mask keeps the tick count non-negative, and a value of at most ten digits padded to
        ''' eleven always starts with "0". For example, 123456 becomes "00000123456".
        ''' </summary>
        Private ReadOnly sCpf As String = (Environment.TickCount And &H7FFFFFFF).ToString("00000000000").Substring(0, 11)
        ''' <summary>
        ''' Billing date of store 0001. Title dates in the "D" test are chosen relative to it:
        ''' 08/05/2024 falls inside the last five days and 01/05/2024 falls before them.
        ''' </summary>
        Private Shared ReadOnly dtFaturamento As Date = New Date(2024, 5, 10)

        Public Sub New(ByVal oFixture As P021Banco.StandIn, ByVal oLocApp As LocApp)
            oBanco = oFixture
            oApi = oLocApp
            drEmpresa = Nothing
            Assert.True(oBanco.Estruturar())
            ' A unique folder becomes the working directory, so the relative Dados.cfg, online.ini
            ' and Integracao files of one test never mix with another's.
            sPasta = Path.Combine(Path.GetTempPath(), "integracao_" & Guid.NewGuid.ToString("N"))
            Directory.CreateDirectory(sPasta)
            Environment.CurrentDirectory = sPasta
            Dim sDados As String = Path.Combine(sPasta, "Dados.cfg")
            For Each sSecao As String In {"IXROVEL", "Online"}
                For Each aChave As String() In {({"IP", "127.0.0.1," & oBanco.Porta}), ({"Porta", CStr(oBanco.Porta)}), ({"User", "sa"}), ({"Senha", "senha"}), ({"Banco", P021Banco.StandIn.Loja})}
                    objINI.VarIni(sSecao, aChave(0), objAUX.Cript(aChave(1), "X"c), sDados, "W")
                Next
            Next
            objINI.VarIni("Contrato", "Loja", "0001", sDados, "W")
            ' Turns the connectivity check off for this folder's online.ini.
            objINI.VarIni("PING", "Verifica", "N", Path.Combine(sPasta, "online.ini"), "W")
            ProPublicas.sUser = "ADMIN"
            ' This is an insert-if-missing followed by an unconditional update, so reruns against
            ' the same database only refresh the date and CNPJ.
            Executa("IF NOT EXISTS (SELECT COD_LOJA FROM TB_EMPRESAS WHERE COD_LOJA = '0001') " &
                    "INSERT INTO TB_EMPRESAS (COD_LOJA, DSC_LOJA, FLAG_EMPRESA, UF) VALUES ('0001', 'CENTRO', 'M', 'SP') " &
                    "UPDATE TB_EMPRESAS SET DTA_FATURAMENTO = @DATA, NRO_CNPJ = @CNPJ, DTA_SENHA = GETDATE() WHERE COD_LOJA = '0001'",
                    "@DATA", dtFaturamento, "@CNPJ", Cnpj)
            ' Cleared before VerDadosInicial so the store code is not carried over from an earlier
            ' test.
            ProPublicas.sCodLoja = String.Empty
            Assert.True(ProPublicas.VerDadosInicial(Nothing, New Util.Server, GenericCommand.GenericConnection, False, False, ProPublicas.sCodLoja, True))
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Disconnects only when the shared connection is a SqlConnection, which covers the
            ' case where the constructor failed before connecting.
            If TypeOf GenericCommand.GenericConnection Is Data.SqlClient.SqlConnection Then oSql.GenericDisconnect(GenericCommand.GenericConnection)
            drEmpresa = Nothing
            ProPublicas.sCodLoja = String.Empty
            ' The working directory is restored before the delete, so the folder is no longer
            ' current when it is removed; files still locked make the delete throw IOException,
            ' which is ignored.
            Environment.CurrentDirectory = sAnterior
            Try
                Directory.Delete(sPasta, True)
            Catch ex As IOException
            End Try
        End Sub

        Private Sub Executa(ByVal sTexto As String, ParamArray aParametros() As Object)
            ' Each call opens its own connection to the store database and disposes it. Parameters
            ' are name, value pairs, as in Chamar.
            Using oCn = oBanco.Conectar(P021Banco.StandIn.Loja)
                Dim oCmd As New GenericCommand(sTexto, oCn)
                For i As Integer = 0 To aParametros.Length - 1 Step 2
                    oCmd.Parameters.AddWithValue(CStr(aParametros(i)), aParametros(i + 1))
                Next
                oSql.GenericExecSqlNonQuery(oCmd, False, False, True, False)
            End Using
        End Sub

        Private Function Ler(ByVal sTexto As String, ParamArray aParametros() As Object) As DataTable
            Dim dt As New DataTable
            Using oCn = oBanco.Conectar(P021Banco.StandIn.Loja)
                Dim oCmd As New GenericCommand(sTexto, oCn)
                For i As Integer = 0 To aParametros.Length - 1 Step 2
                    oCmd.Parameters.AddWithValue(CStr(aParametros(i)), aParametros(i + 1))
                Next
                oSql.GenericReadSql(dt, oCmd, "Tabela")
            End Using
            Return dt
        End Function

        ''' <summary>The LocAPP settings saved as the configuration screen saves them, then loaded as the point of sale loads the active ones.</summary>
        Private Function Integracoes(ByVal sChave As String) As ClassIntegracoes
            ' Loads every known integration, changes only the LocAPP entry and saves it. If no
            ' entry has the description "LocAPP", Find returns Nothing and the next line throws.
            Dim oIntegracoes As New ClassIntegracoes(Nothing, Auxiliares.Auxiliar.TipoConexao.Local)
            Dim oLocApp As ClassIntegracoes.IntegracoesAtivas = oIntegracoes.GetIntegracoes("").Find(Function(o) o.Descricao = "LocAPP")
            oLocApp.URL = oApi.sEndereco
            oLocApp.Chave = sChave
            oLocApp.TimeOutUP = 60
            oLocApp.TimeOutDN = 30
            oLocApp.Status = "A"
            oIntegracoes.PutIntegracoes(oLocApp)
            ' Confirms that the saved Status "A" makes at least one integration active before the
            ' dispatcher runs.
            Assert.True(oIntegracoes.Ativo())
            Return oIntegracoes
        End Function

        ''' <summary>Runs the dispatcher's thread with the caller's letter until bPronto holds, then stops it; the messages it raised.</summary>
        Private Function Rodar(ByVal oIntegracoes As ClassIntegracoes, ByVal sQuemChama As String, ByVal bPronto As Func(Of Boolean)) As String
            Dim sbMensagens As New StringBuilder
            ' Executar raises messages from the worker thread, so the builder is locked on both
            ' writes and the final read.
            AddHandler oIntegracoes.onInfoLabel, Sub(sTexto, bErro)
                                                     SyncLock sbMensagens
                                                         sbMensagens.AppendLine(sTexto)
                                                     End SyncLock
                                                 End Sub
            ' A background thread so that a dispatcher that never stops cannot keep the test
            ' process alive; the letter passed to Start selects which jobs run.
            Dim oThread As New Thread(AddressOf oIntegracoes.Executar) With {.IsBackground = True}
            oThread.Start(sQuemChama)
            ' Polls every 500 ms for up to 60 seconds. A condition that never holds still ends the
            ' loop, and the assertions after Rodar then report the failure together with the
            ' collected messages.
            Dim dtLimite As Date = Date.Now.AddSeconds(60)
            While Not bPronto() AndAlso Date.Now < dtLimite
                Thread.Sleep(500)
            End While
            ' Setting the status to Stop asks the dispatcher loop to finish, and the Join below
            ' fails the test if it does not end within 30 seconds.
            oIntegracoes.tsStatus = ClassIntegracoes.ThreadStatus.Stop
            Assert.True(oThread.Join(30000))
            SyncLock sbMensagens
                Return sbMensagens.ToString
            End SyncLock
        End Function

        Private Sub Cliente(ByVal sCodigo As String, ByVal sDocumento As String, ByVal sBairro As String)
            ' Deleting before inserting keeps the seed repeatable for the same code. The number is
            ' empty, the CEP has seven digits and the phone has a hyphen, so the assertions show
            ' how the service reshapes each of them.
            Executa("DELETE FROM TB_CLIENTE WHERE COD_CLIENTE = @COD " &
                    "INSERT INTO TB_CLIENTE (COD_CLIENTE, RAZAO_SOCIAL, NOME_FANTASIA, STATUS_CLIENTE, CNPJ_CPF, NOME_LOGRADOURO, NRO_IMOVEL, COMPLEMENTO, BAIRRO, NRO_CEP, MUNICIPIO, UF, " &
                    "VLR_LIMITE_CREDITO, COD_TIPO_DOCUMENTO, NRO_DOCUMENTO, NRO_DDD, NRO_FONE, NRO_CELULAR, DTA_ALTERACAO, DTA_INCLUSAO, COD_TIPO_CLIENTE, SENHA, FLAG_GERA_COD_DEPENDENTE) VALUES " &
                    "(@COD, 'MARIA DAS DORES', 'MARIA', 'A', @DOC, 'RUA DAS FLORES', '', 'CASA 2', @BAIRRO, '1310100', 'SAO PAULO', 'SP', 150, '2', '123456', '11', '3333-4444', '', GETDATE(), GETDATE(), 1, '', 'N')",
                    "@COD", sCodigo, "@DOC", sDocumento, "@BAIRRO", sBairro)
        End Sub

        <Fact>
        Public Sub ClientesEnviadosETitulosLidos()
            ' Codes come from the last six CPF digits: "00000123456" gives "L123456", so different
            ' prefixes keep codes distinct between tests.
            Cliente("L" & sCpf.Substring(5), sCpf, "CENTRO")
            ' A customer without a neighbourhood fails the service's address rules and is not sent.
            Dim sCpfSemBairro As String = "9" & sCpf.Substring(1)
            ' Replacing the leading "0" with "9" always gives a different CPF, for example
            ' "90000123456", so the two customers never collide at the service.
            Cliente("B" & sCpf.Substring(5), sCpfSemBairro, "")
            Dim oIntegracoes As ClassIntegracoes = Integracoes("segredo")

            ' "U": the customers go to the service, the address and phone as its rules shape them.
            Dim sMsg As String = Rodar(oIntegracoes, "U", Function() oApi.Chamar("GET", "ApiPessoa/Get", Nothing, "cpfcnpj", sCpf).Contains("""Sucesso"":true"))
            ' Read again after Rodar, because the polled condition only proved the customer exists
            ' and its body is needed for the field checks.
            Dim sPessoa As String = oApi.Chamar("GET", "ApiPessoa/Get", Nothing, "cpfcnpj", sCpf)
            Assert.True(sPessoa.Contains("""Sucesso"":true"), sMsg & sPessoa)
            Assert.Contains("""Nome"":""MARIA DAS DORES""", sPessoa)
            Assert.Contains("""RG"":""123456""", sPessoa)
            ' The empty number arrives as "S/N", the seven-digit CEP is padded to eight, and DDD
            ' plus the hyphenated phone become "(11) 33334444".
            Assert.Contains("""Numero"":""S/N""", sPessoa)
            Assert.Contains("""CEP"":""01310100""", sPessoa)
            Assert.Contains("""TelefoneResidencial"":""(11) 33334444""", sPessoa)
            Assert.Contains("""Sucesso"":false", oApi.Chamar("GET", "ApiPessoa/Get", Nothing, "cpfcnpj", sCpfSemBairro))
            ' The checkpoint of the last sending is kept in the integration's own file.
            Dim sUlt As String = ""
            ' The checkpoint is read from the Integracao folder under the temporary working folder
            ' that the constructor made current.
            objINI.VarInis("Geral", "Data Ult Envio", sUlt, Path.Combine(sPasta, "Integracao", "LocAPP.ini"), "R")
            Assert.NotEqual("", sUlt)

            ' "D": the titles of the last five billing days come back into the store's finance; one whose
            ' CPF is no customer of the store is left out, and one emitted before the five days is not asked for.
            oApi.Chamar("POST", "ApiTitulo/Insert", "[" &
                        "{""Numero"":7001,""CpfCnpj"":""" & sCpf & """,""DataEmissao"":""08/05/2024"",""DataVencimento"":""08/06/2024"",""Historico"":""ALUGUEL"",""Status"":""P"",""NumDocOrigem"":""C1"",""Parcela"":2,""ValorLiquido"":100,""Saldo"":40}," &
                        "{""Numero"":7002,""CpfCnpj"":""99999999999"",""DataEmissao"":""08/05/2024"",""DataVencimento"":""08/06/2024"",""Status"":""P"",""NumDocOrigem"":""C2"",""Parcela"":1,""ValorLiquido"":50,""Saldo"":50}," &
                        "{""Numero"":7003,""CpfCnpj"":""" & sCpf & """,""DataEmissao"":""01/05/2024"",""DataVencimento"":""01/06/2024"",""Status"":""C"",""NumDocOrigem"":""C3"",""Parcela"":1,""ValorLiquido"":70,""Saldo"":0}]", "TipoTitulo", "R")
            ' A fresh instance reloads the saved settings, so the "D" pass does not reuse the
            ' state of the instance the "U" pass stopped.
            oIntegracoes = Integracoes("segredo")
            ' The wait ends on the first imported title. Only 7001 qualifies, because 7002's CPF
            ' has no customer and 7003 was issued before the five days.
            sMsg = Rodar(oIntegracoes, "D", Function() Ler("SELECT NRO_TITULO_FINANCEIRO FROM TB_TITULO_FINANCEIRO WHERE NRO_TITULO_FINANCEIRO LIKE 'IT700%'").Rows.Count > 0)
            Dim dt As DataTable = Ler("SELECT NRO_TITULO_FINANCEIRO, COD_RELACIONADO, STS_TITULO_FINANCEIRO, VLR_TITULO, VLR_PAGAMENTO, NRO_PARCELA_ATUAL, DSC_OBSERVACAO, FLG_CTA FROM TB_TITULO_FINANCEIRO WHERE NRO_TITULO_FINANCEIRO LIKE 'IT700%'")
            Assert.True(dt.Rows.Count = 1, sMsg)
            Dim dr As DataRow = dt.Rows(0)
            Assert.Equal("IT7001", dr("NRO_TITULO_FINANCEIRO").ToString.Trim)
            Assert.Equal("L" & sCpf.Substring(5), dr("COD_RELACIONADO").ToString.Trim)
            Assert.Equal("A", dr("STS_TITULO_FINANCEIRO").ToString.Trim)
            Assert.Equal(100D, CDec(dr("VLR_TITULO")))
            ' The paid amount is ValorLiquido minus Saldo: 100 − 40 = 60, while VLR_TITULO keeps
            ' the full 100.
            Assert.Equal(60D, CDec(dr("VLR_PAGAMENTO")))
            Assert.Equal("LOCAPP => (2 / 1) ALUGUEL", dr("DSC_OBSERVACAO").ToString.Trim)
            ' FLG_CTA takes the "R" sent as the TipoTitulo header when the titles were inserted.
            Assert.Equal("R", dr("FLG_CTA").ToString.Trim)
        End Sub

        ''' <summary>A first sending whose customers have no change date on record: they go all the same, the e-mail among their contacts as it is kept.</summary>
        <Fact>
        Public Sub ClientesSemDataDeAlteracaoEnviados()
            Dim sCodigo As String = "N" & sCpf.Substring(5)
            Cliente(sCodigo, sCpf, "CENTRO")
            ' A NULL change date and a contact row of type 2 whose name holds the address; the
            ' test expects that address back as Email.
            Executa("UPDATE TB_CLIENTE SET DTA_ALTERACAO = NULL " &
                    "DELETE FROM TB_CONTATO WHERE COD_CLIENTE = @COD " &
                    "INSERT INTO TB_CONTATO (COD_CLIENTE, NS_CONTATO, NOME_CONTATO, COD_TIPO_CONTATO, DSC_CONTATO, DTA_ULT_ALTERACAO) VALUES (@COD, '1', 'maria@exemplo.com.br', 2, 'EMAIL', GETDATE())",
                    "@COD", sCodigo)
            Dim sMsg As String = Rodar(Integracoes("segredo"), "U", Function() oApi.Chamar("GET", "ApiPessoa/Get", Nothing, "cpfcnpj", sCpf).Contains("""Sucesso"":true"))
            Dim sPessoa As String = oApi.Chamar("GET", "ApiPessoa/Get", Nothing, "cpfcnpj", sCpf)
            Assert.True(sPessoa.Contains("""Sucesso"":true"), sMsg & sPessoa)
            Assert.Contains("""Email"":""maria@exemplo.com.br""", sPessoa)
        End Sub

        ''' <summary>The back-office's "other integrations" link (060 FormSistema): ClassIntegracoes.Configurar opens the settings screen, where LocAPP is edited and saved (F12) and the screen closed (F9).</summary>
        <Fact>
        Public Sub ConfigurarGravaAIntegracaoAtiva()
            ' Removes any saved integration settings first, so the rows read afterwards can only
            ' come from this run of the screen.
            Executa("DELETE FROM TB_CONFIGURACAO WHERE DSC_SECAO LIKE 'INTEGRACOESOUTRAS_%'")
            Dim oIntegracoes As New ClassIntegracoes(Nothing, Auxiliares.Auxiliar.TipoConexao.Local)
            P043.Passos.Executar(Sub() oIntegracoes.Configurar(),
                P043.Passos.Em(Of FormConfigIntegracoes)(Sub(f)
                                                             Dim oCombo = P043.Passos.Controle(Of ComboBox)(f, "ComboBoxIntegracao")
                                                             If oCombo.Items.Count = 0 Then Throw New Exception("sem integrações")
                                                             ' After F12 the combo is expected to be disabled
                                                             ' while the fields are edited; the next step waits
                                                             ' for exactly that state.
                                                             oCombo.SelectedValue = "LAPP"
                                                             P043.Passos.Clica(f, "F12Button")
                                                         End Sub),
                Function(oTopo) TypeOf oTopo Is FormConfigIntegracoes AndAlso Not P043.Passos.Controle(Of ComboBox)(oTopo, "ComboBoxIntegracao").Enabled AndAlso
                                Preenche(oTopo, oApi.sEndereco, "segredo", "60", "30"),
                Function(oTopo) TypeOf oTopo Is FormConfigIntegracoes AndAlso P043.Passos.Controle(Of ComboBox)(oTopo, "ComboBoxIntegracao").Enabled AndAlso
                                Fecha(oTopo))
            Dim dt As DataTable = Ler("SELECT DSC_CHAVE, DSC_VALOR FROM TB_CONFIGURACAO WHERE COD_LOJA = '0001' AND DSC_SECAO = 'INTEGRACOESOUTRAS_LOCAPP'")
            ' Returns the first DSC_VALOR for the key, or Nothing when no row matches, which makes
            ' the assertion fail.
            Dim fValor = Function(sChave As String) dt.Select("DSC_CHAVE = '" & sChave & "'").Select(Function(r) r("DSC_VALOR").ToString.Trim).FirstOrDefault
            Assert.Equal(oApi.sEndereco, fValor("URL"))
            Assert.Equal("segredo", fValor("CHAVE"))
            Assert.Equal("A", fValor("STATUS"))
            Assert.Equal("30", fValor("TIMEOUTDN"))
            ' A new instance proves that the saved row makes the integration active when it is
            ' read from the database.
            Assert.True(New ClassIntegracoes(Nothing, Auxiliares.Auxiliar.TipoConexao.Local).Ativo())
        End Sub

        ''' <summary>
        ''' Values map to TextBox001, TextBox002 and onward in order. It returns True so it can
        ''' serve as a step condition that acts as it is checked.
        ''' </summary>
        Private Shared Function Preenche(ByVal oForm As Form, ParamArray aValores() As String) As Boolean
            For i As Integer = 0 To aValores.Length - 1
                P043.Passos.Controle(Of TextBox)(oForm, "TextBox00" & (i + 1)).Text = aValores(i)
            Next
            P043.Passos.Clica(oForm, "F12Button")
            Return True
        End Function

        ''' <summary>
        ''' Returns True for the same reason as Preenche: as a step condition it closes the screen
        ''' and marks the step done.
        ''' </summary>
        Private Shared Function Fecha(ByVal oForm As Form) As Boolean
            P043.Passos.Clica(oForm, "F9Button")
            Return True
        End Function

        <Fact>
        Public Sub EnvioRecusadoNaoAvancaOControle()
            Cliente("R" & sCpf.Substring(5), sCpf, "CENTRO")
            ' Without the secret the service refuses the sending (401): the customer stays unsent and the
            ' checkpoint of the last sending is not written, so the next pass sends it again.
            Dim oIntegracoes As ClassIntegracoes = Integracoes("")
            Dim sLog As String = Path.Combine(sPasta, "Integracao", "LocAPP.log")
            ' The wait ends when the integration's log records 401; the messages must also name
            ' EnviarClientes and carry the same code.
            Dim sMsg As String = Rodar(oIntegracoes, "U", Function() File.Exists(sLog) AndAlso File.ReadAllText(sLog).Contains("401"))
            Assert.Contains("EnviarClientes", sMsg)
            Assert.Contains("401", sMsg)
            Assert.Contains("""Sucesso"":false", oApi.Chamar("GET", "ApiPessoa/Get", Nothing, "cpfcnpj", sCpf))
            Dim sUlt As String = ""
            objINI.VarInis("Geral", "Data Ult Envio", sUlt, Path.Combine(sPasta, "Integracao", "LocAPP.ini"), "R")
            Assert.Equal("", sUlt)
        End Sub

    End Class

End Namespace
