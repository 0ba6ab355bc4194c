' Synchronises customers and receivable titles between the local database and a remote HTTP API,
' with a timer for each direction. Executar is called repeatedly: IsTimeOut checks the deadline
' held in dTimerTH, then either the upload path (ExecutarUP) or the download path (ExecutarDN)
' runs, and IniciarNovoTimer sets the next deadline. The upload reads customers changed since a
' watermark kept in an INI file, validates and normalises each row, and posts them in batches of
' ten through EnviarClientes. The watermark and a JSON control file are written only when every
' batch succeeds and the thread was not stopped. The download fetches titles for a five-day window
' ending at the billing date and hands each one to IncluirAlterarWithNroTit as a local financial
' title.
Imports System.Text
Imports System.IO
Imports System.Threading
Imports Auxiliares
Imports Almevik
Imports Conexao
Imports Integracao.API
Imports Integracao.Integracoes

Public Class ClassLocAPP
    ''' <summary>
    ''' Default interval in seconds for the upload timer; ValidarCamposCliente also uses it as a
    ''' 60-character cap for complemento and bairro.
    ''' </summary>
    Const cstiTimeOutUP As Integer = 60
    ''' <summary>
    ''' Default interval in seconds for the download timer; ValidarCamposCliente also uses it as the
    ''' pad width for nro_imovel.
    ''' </summary>
    Const cstiTimeOutDN As Integer = 30
    Private oClassIntegracoes As ClassIntegracoes
    Private oIntegracoesDados As ClassIntegracoes.IntegracoesAtivas
    Private oIntegracoesDadosProdutos As List(Of ClassIntegracoes.IntegracoesDadosProdutos)
    ''' <summary>
    ''' INI file that stores the "Data Ult Envio" watermark, built from PathIntegracao plus the
    ''' integration's Descricao; for Descricao "Loja1" it is "&lt;PathIntegracao&gt;\Loja1.ini".
    ''' </summary>
    Private FileINIInt As String
    ''' <summary>
    ''' JSON control file holding the ClientesTXT list, written by PutTXTClientesControle and read
    ''' by GetTXTClientesControle.
    ''' </summary>
    Private FileClientesTXT As String
    ''' <summary>
    ''' "U" selects the upload path in Executar; any other value selects the download path.
    ''' </summary>
    Private sQuemChama As String
    ''' <summary>
    ''' Deadline for the next run. It starts at construction time, so the first Executar call after
    ''' construction already finds it passed.
    ''' </summary>
    Private dTimerTH As DateTime
    Public Property DtMovimento As String = ""
    Public Property DtInicio As String = ""
    Public Property DtFim As String = ""

    Sub New(ByVal psQuemChama As String, poClassIntegracoes As ClassIntegracoes, ByVal poIntegracaoDados As ClassIntegracoes.IntegracoesAtivas, ByVal poIntegracoesDadosProdutos As List(Of ClassIntegracoes.IntegracoesDadosProdutos))
        sQuemChama = psQuemChama
        oClassIntegracoes = poClassIntegracoes
        oIntegracoesDados = poIntegracaoDados
        oIntegracoesDadosProdutos = poIntegracoesDadosProdutos
        FileINIInt = Path.Combine(oClassIntegracoes.PathIntegracao, oIntegracoesDados.Descricao) & ".ini"
        FileClientesTXT = Path.Combine(oClassIntegracoes.PathIntegracao, oIntegracoesDados.Descricao) & "_ClientesTXT.txt"
        dTimerTH = DateTime.Now
    End Sub

    ''' <summary>
    ''' Posts one batch and reports success. An empty or Nothing sbJSON counts as success, so
    ''' callers can call it without checking first. Exceptions are shown through
    ''' onDisplayMessageClasses and return False.
    ''' </summary>
    Public Function EnviarClientes(ByVal oPostClientes As List(Of PostClientes), ByVal sbJSON As StringBuilder, ByRef oTXTClientes As List(Of ClientesTXT)) As Boolean
        EnviarClientes = True

        If sbJSON IsNot Nothing AndAlso sbJSON.ToString.Trim <> "" Then
            EnviarClientes = False
            Try
                Dim oClassLocAPPAPI As New ClassLocAPPAPI(oClassIntegracoes, oIntegracoesDados)

                ' sbJSON holds comma-joined objects; the brackets turn them into a JSON array, so
                ' two clients become "[{...}, {...}]".
                If oClassLocAPPAPI.PostClientes("[" & sbJSON.ToString & "]") Then
                    EnviarClientes = True

                    ' The control list is updated only after the server accepted the batch, so
                    ' customers from a failed batch keep their pending change date.
                    UPDTXTClientesControle(oPostClientes, oTXTClientes)
                End If
            Catch ex As Exception
                oClassIntegracoes.onDisplayMessageClasses("EnviarClientes: " & vbCrLf & ex.Message, oClassIntegracoes.bDebugDSV)
            End Try
        End If
    End Function

    ''' <summary>
    ''' Runs at most one sync per elapsed interval; calls made before the deadline only log the
    ''' current time.
    ''' </summary>
    Public Sub Executar()

        If IsTimeOut() = True Then
            If sQuemChama = "U" Then
                oClassIntegracoes.onDisplayMessageClasses("Executando LocAPP-Envio", oClassIntegracoes.bDebugDSV)

                ExecutarUP()
            Else
                oClassIntegracoes.onDisplayMessageClasses("Executando LocAPP-Retorno", oClassIntegracoes.bDebugDSV)

                ExecutarDN()
            End If

            ' The next deadline is measured from the end of the run, so a slow run pushes the
            ' following one back.
            IniciarNovoTimer()
        Else
            oClassIntegracoes.onDisplayMessageClasses("Timer: " & DateTime.Now.ToString("HH:mm:ss"), oClassIntegracoes.bDebugDSV)
        End If
    End Sub

    ''' <summary>
    ''' Imports receivable titles from the API. Each title is mapped to a TITULOFINANCEIRO and saved
    ''' on its own, so a failure on one title is logged and the loop goes on with the next.
    ''' </summary>
    Private Sub ExecutarDN()
        Try
            Dim oClassLocAPPAPI As New ClassLocAPPAPI(oClassIntegracoes, oIntegracoesDados)
            Dim oPostDN As GetTitulos = Nothing
            Dim dta_faturamento As Date = ClassPublicas.GetDataFaturamento(Auxiliar.TipoConexao.Padrao)

            ' Stores the billing date in the shared company row, where other code that reads
            ' Publicas.drEmpresa can see it.
            Publicas.drEmpresa("dta_faturamento") = dta_faturamento
            ' The query string is "start;end;R", covering five days before the billing date
            ' through the billing date itself; for a billing date on the 10th, the window runs
            ' from the 5th to the 10th.
            oPostDN = oClassLocAPPAPI.GetTitulos(Publicas.objDATA.DToC(dta_faturamento.AddDays(-5)) & ";" & Publicas.objDATA.DToC(dta_faturamento) & ";R")

            If (oPostDN IsNot Nothing) AndAlso (oPostDN.Titulos IsNot Nothing) AndAlso (oPostDN.Titulos.Count > 0) Then
                Dim oTituloFinanceiroBLL As New BLL.TituloFinanceiroBLL()
                For Each oTit As GetTitulos.Titulo In oPostDN.Titulos
                    ' A status beyond Started means the integration thread is being stopped, so
                    ' the remaining titles are left for a later run.
                    If oClassIntegracoes.tsStatus > ClassIntegracoes.ThreadStatus.Started Then
                        Exit For
                    End If

                    Dim oTituloFinanceiroDTO As New DTO.TITULOFINANCEIRO()
                    ' The "IT" prefix keeps imported numbers apart from local ones; remote number
                    ' 123 is stored as "IT123".
                    oTituloFinanceiroDTO.NRO_TITULO_FINANCEIRO = "IT" & oTit.Numero
                    oTituloFinanceiroDTO.DTA_TITULO_FINANCEIRO = Publicas.objDATA.CToST(oTit.DataEmissao)
                    oTituloFinanceiroDTO.COD_LOJA = ProPublicas.sCodLoja

                    ' A parcel number of zero or less is stored as 1.
                    oTituloFinanceiroDTO.NRO_PARCELA_ATUAL = If(oTit.Parcela <= 0, 1, oTit.Parcela)

                    Try
                        ' A lookup failure is only logged, which leaves COD_RELACIONADO as
                        ' Nothing, and the check below then skips the title.
                        oTituloFinanceiroDTO.COD_RELACIONADO = ClassPublicas.GetCodClienteByCNPJCPF(oTit.CpfCnpj, Auxiliar.TipoConexao.Secundaria)
                    Catch ex As Exception
                        oClassIntegracoes.onDisplayMessageClasses("LocAPP-ExecutarDN-GetCodClienteByCNPJCPF: " & vbCrLf & ex.Message, True)
                    End Try

                    If (oTituloFinanceiroDTO.COD_RELACIONADO IsNot Nothing) Then
                        oTituloFinanceiroDTO.DTA_VENCIMENTO = Publicas.objDATA.CToS(oTit.DataVencimento)
                        If (oTit.DataBaixa IsNot Nothing) AndAlso (oTit.DataBaixa.Trim <> "") Then
                            oTituloFinanceiroDTO.DTA_PAGAMENTO = Publicas.objDATA.CToS(oTit.DataBaixa)
                        End If
                        ' Remote statuses C, X and Z all become X; P and S become A; any other
                        ' code is copied unchanged.
                        Select Case oTit.Status
                            Case "C", "X", "Z"
                                oTituloFinanceiroDTO.STS_TITULO_FINANCEIRO = "X"
                            Case "P", "S"
                                oTituloFinanceiroDTO.STS_TITULO_FINANCEIRO = "A"
                            Case Else
                                oTituloFinanceiroDTO.STS_TITULO_FINANCEIRO = oTit.Status
                        End Select
                        ' The denominator counts the titles in this fetched window that share the
                        ' same origin document. Parcel 2 with three matching titles gives "LOCAPP
                        ' => (2 / 3) " followed by the history text.
                        oTituloFinanceiroDTO.DSC_OBSERVACAO = "LOCAPP => (" & oTituloFinanceiroDTO.NRO_PARCELA_ATUAL.ToString & " / " & oPostDN.Titulos.Where(Function(oTitAux) oTitAux.NumDocOrigem = oTit.NumDocOrigem).Count.ToString & ") " & oTit.Historico
                        ' With ValorLiquido 100 and Saldo 30, the paid amount is 70. With Saldo 0,
                        ' the paid amount is the full 100. When Saldo equals ValorLiquido or is
                        ' negative, VLR_PAGAMENTO is not set.
                        If oTit.Saldo > 0 AndAlso oTit.Saldo <> oTit.ValorLiquido Then
                            oTituloFinanceiroDTO.VLR_PAGAMENTO = oTit.ValorLiquido - oTit.Saldo
                        ElseIf oTit.Saldo = 0 Then
                            oTituloFinanceiroDTO.VLR_PAGAMENTO = oTit.ValorLiquido
                        End If
                        oTituloFinanceiroDTO.VLR_TITULO = oTit.ValorLiquido
                        oTituloFinanceiroDTO.COD_ESTADO_TITULO = "T"
                        oTituloFinanceiroDTO.FLG_DATA_FIXA = "N"
                        oTituloFinanceiroDTO.DTA_EMISSAO = Publicas.objDATA.CToS(oTit.DataEmissao)
                        oTituloFinanceiroDTO.NRO_CGCPF = oTit.CpfCnpj
                        oTituloFinanceiroDTO.NRO_DOCUMENTO_PAGO = oTit.NumDocOrigem
                        oTituloFinanceiroDTO.NRO_PARCELA = 1
                        oTituloFinanceiroDTO.FLG_CTA = "R"
                        oTituloFinanceiroDTO.FLG_SERVICO = "CL"
                        oTituloFinanceiroDTO.FLG_TITULO_FINANCEIRO = "C"

                        Try
                            oTituloFinanceiroBLL.IncluirAlterarWithNroTit(oTituloFinanceiroDTO)
                        Catch ex As Exception
                            oClassIntegracoes.onDisplayMessageClasses("LocAPP-ExecutarDN-IncluirAlterarWithNroTit: " & vbCrLf & ex.Message, True)
                        End Try
                    End If
                Next
            End If
        Catch ex As Exception
            oClassIntegracoes.onDisplayMessageClasses("LocAPP-ExecutarDN: " & vbCrLf & ex.Message, True)
        End Try
    End Sub
    ''' <summary>
    ''' Uploads customers changed since the stored watermark. The new watermark is computed before
    ''' sending but written only if no batch failed and the thread was not stopped, so a failed run
    ''' resends the same customers next time.
    ''' </summary>
    Private Sub ExecutarUP()

        Try
            Dim oPostClientes As List(Of PostClientes) = Nothing
            Dim sultData As String = ""

            ' Reads the last-sent watermark from the INI file; the "R" mode fills sultData by
            ' reference.
            Publicas.objINI.VarInis("Geral", "Data Ult Envio", sultData, FileINIInt, "R")

            Dim oTXTClientes As List(Of ClientesTXT) = Nothing

            Dim dtClientesBKP As DataTable = Nothing
            Dim dtClientesEnderecosBKP As DataTable = Nothing
            Dim dtClientesContatosBKP As DataTable = Nothing

            If ClassPublicas.GetClientesContatos(dtClientesBKP, dtClientesEnderecosBKP, dtClientesContatosBKP, sultData, Auxiliar.TipoConexao.Secundaria) Then
                Dim nRegsEnv As Integer
                Dim drContats() As DataRow
                Dim drClieObs() As DataRow
                Dim dtFone As String
                Dim dtCel As String
                Dim sbJSON As New StringBuilder

                oPostClientes = New List(Of PostClientes)

                ' The new watermark is the newest dta_alteracao in the fetched rows. If there are
                ' no rows or the value is null, the current time from Util.PegaData is used
                ' instead.
                Dim oCalc = dtClientesBKP.Compute("max(dta_alteracao)", "")
                If oCalc IsNot Nothing AndAlso oCalc IsNot DBNull.Value Then
                    Dim dta_ult_alteracao As DateTime = oCalc

                    ' The format is "yyyyMMdd HH:mm:ss.fff", for example "20240131 14:05:09.123".
                    sultData = dta_ult_alteracao.ToString("yyyyMMdd HH:mm:ss.fff")
                Else
                    Dim dtAgora As DateTime = Util.PegaData()

                    sultData = dtAgora.ToString("yyyyMMdd HH:mm:ss.fff")
                End If

                For Each drCliente As DataRow In dtClientesBKP.Rows
                    If oClassIntegracoes.tsStatus > ClassIntegracoes.ThreadStatus.Started Then
                        ' Emptying the list on a stop request means the final send after the loop
                        ' has nothing to post.
                        oPostClientes = New List(Of PostClientes)

                        Exit For
                    End If

                    Thread.Sleep(10)

                    ' ValidarCamposCliente also rewrites fields in the row (truncation, "S/N", CEP
                    ' padding), so it must run before the payload below reads those fields.
                    If ValidarCamposCliente(drCliente) AndAlso (VerTXTClientesControle(drCliente, oTXTClientes) = True) Then
                        If dtClientesEnderecosBKP IsNot Nothing AndAlso dtClientesEnderecosBKP.Rows.Count > 0 Then
                            ' Single quotes are doubled so a code such as O'1 cannot break the
                            ' DataTable filter expression.
                            drContats = dtClientesEnderecosBKP.Select("cod_cliente = '" & drCliente("cod_cliente").ToString.Trim.Replace("'", "''") & "'")
                        Else
                            drContats = Nothing
                        End If
                        If dtClientesContatosBKP IsNot Nothing AndAlso dtClientesContatosBKP.Rows.Count > 0 Then
                            drClieObs = dtClientesContatosBKP.Select("cod_cliente = '" & drCliente("cod_cliente").ToString.Trim.Replace("'", "''") & "'")
                        Else
                            drClieObs = Nothing
                        End If

                        ' Dashes and dots are removed before the length test below, so "9876-5432"
                        ' is counted as 8 characters.
                        drCliente("nro_fone") = drCliente("nro_fone").ToString.Replace("-", "").Replace(".", "")
                        drCliente("nro_celular") = drCliente("nro_celular").ToString.Replace("-", "").Replace(".", "")
                        dtFone = If(drCliente("nro_fone").ToString.Trim <> "", drCliente("nro_fone").ToString.Trim, Nothing)
                        dtCel = If(drCliente("nro_celular").ToString.Trim <> "", drCliente("nro_celular").ToString.Trim, Nothing)
                        If dtFone IsNot Nothing Then
                            ' A landline with more than 8 characters and no mobile number is
                            ' treated as a mobile: for example, "998765432" moves to dtCel, and
                            ' the fone and DDD are cleared so no area code is added.
                            If dtFone.Count > 8 AndAlso dtCel Is Nothing Then
                                dtCel = dtFone
                                dtFone = ""
                                drCliente("nro_ddd") = ""
                            End If
                            If drCliente("nro_ddd").ToString.Trim <> "" Then
                                drCliente("nro_ddd") = drCliente("nro_ddd").ToString.Trim.Replace(")", "").Replace("(", "")
                                ' With DDD "(11)" and fone "32104567", the area code is stripped
                                ' of its parentheses and rebuilt, giving "(11) 32104567".
                                dtFone = "(" & drCliente("nro_ddd").ToString.Trim & ") " & dtFone
                            End If
                        End If

                        oPostClientes.Add(New PostClientes With {
                            .CpfCnpj = drCliente("cnpj_cpf").ToString.Trim,
                            .Nome = drCliente("razao_social").ToString.Trim,
                            .NomeFantasia = drCliente("nome_fantasia").ToString.Trim,
                            .Cliente = True,
                            .Status = drCliente("status_cliente").ToString.Trim.Replace("E", "I"),
                            .RG = If(drCliente("cod_tipo_documento") = "2" AndAlso drCliente("nro_documento").ToString.Trim <> "", drCliente("nro_documento").ToString.Trim, Nothing),
                            .InscricaoEstadual = If(drCliente("insc_estadual").ToString.Trim <> "", drCliente("insc_estadual").ToString.Trim, Nothing),
                            .DataNascimento = If(drCliente("dta_nascimento") Is DBNull.Value OrElse drCliente("dta_nascimento").ToString.Trim = "", Nothing, Publicas.objDATA.DToC(CDate(drCliente("dta_nascimento")))),
                            .TelefoneCelular = dtCel,
                            .TelefoneResidencial = dtFone,
                            .Fax = If(drCliente("nro_fax") Is DBNull.Value OrElse drCliente("nro_fax").ToString.Trim = "", Nothing, drCliente("nro_fax").ToString.Trim),
                            .LimiteCredito = CDec(drCliente("vlr_limite_credito"))})

                        ' Index of the client just added, used by the address, contact and
                        ' observation steps below.
                        nRegsEnv = oPostClientes.Count - 1

                        If drCliente("nome_logradouro") IsNot DBNull.Value AndAlso drCliente("nome_logradouro").ToString.Trim <> "" Then
                            ' Creates a one-element address array holding the customer's own main
                            ' address.
                            ReDim Preserve oPostClientes(nRegsEnv).Enderecos(0)
                            oPostClientes(nRegsEnv).Enderecos(0) = New Endereco
                            oPostClientes(nRegsEnv).Enderecos(0).Ativo = True
                            oPostClientes(nRegsEnv).Enderecos(0).Bairro = If(drCliente("bairro") Is DBNull.Value OrElse drCliente("bairro").ToString.Trim = "", Nothing, drCliente("bairro").ToString.Trim)
                            oPostClientes(nRegsEnv).Enderecos(0).CEP = If(drCliente("nro_cep") Is DBNull.Value OrElse drCliente("nro_cep").ToString.Trim = "", Nothing, drCliente("nro_cep").ToString.Trim)
                            oPostClientes(nRegsEnv).Enderecos(0).Cidade = If(drCliente("municipio") Is DBNull.Value OrElse drCliente("municipio").ToString.Trim = "", Nothing, drCliente("municipio").ToString.Trim)
                            oPostClientes(nRegsEnv).Enderecos(0).CpfCnpj = drCliente("cnpj_cpf").ToString.Trim
                            oPostClientes(nRegsEnv).Enderecos(0).Complemento = If(drCliente("complemento") Is DBNull.Value OrElse drCliente("complemento").ToString.Trim = "", Nothing, drCliente("complemento").ToString.Trim)
                            oPostClientes(nRegsEnv).Enderecos(0).Descricao = "PROPRIO"
                            oPostClientes(nRegsEnv).Enderecos(0).Logradouro = If(drCliente("nome_logradouro") Is DBNull.Value OrElse drCliente("nome_logradouro").ToString.Trim = "", Nothing, drCliente("nome_logradouro").ToString.Trim)
                            oPostClientes(nRegsEnv).Enderecos(0).Numero = If(drCliente("nro_imovel") Is DBNull.Value OrElse drCliente("nro_imovel").ToString.Trim = "", Nothing, drCliente("nro_imovel").ToString.Trim)
                            oPostClientes(nRegsEnv).Enderecos(0).CEP = If(drCliente("nro_cep") Is DBNull.Value OrElse drCliente("nro_cep").ToString.Trim = "", Nothing, drCliente("nro_cep").ToString.Trim)
                            oPostClientes(nRegsEnv).Enderecos(0).Principal = True
                            oPostClientes(nRegsEnv).Enderecos(0).UF = If(drCliente("uf") Is DBNull.Value OrElse drCliente("uf").ToString.Trim = "", Nothing, drCliente("uf").ToString.Trim)
                        End If

                        If drContats IsNot Nothing AndAlso drContats.Count > 0 Then
                            Dim nContato As Integer

                            For Each drContato As DataRow In drContats
                                ' A value with "@" after its first character is treated as an
                                ' e-mail and capped at 256 characters. A later e-mail for the same
                                ' customer replaces an earlier one.
                                If drContato("nome_contato").ToString.IndexOf("@") > 0 Then
                                    oPostClientes(nRegsEnv).Email = drContato("nome_contato").ToString.Trim.PadRight(300).Substring(0, 256).Trim
                                Else
                                    If oPostClientes(nRegsEnv).Contatos Is Nothing Then
                                        nContato = 1
                                    Else
                                        nContato = oPostClientes(nRegsEnv).Contatos.Count + 1
                                    End If
                                    ' The contact array grows by one element per non-e-mail row;
                                    ' the first such row creates a one-element array.
                                    ReDim Preserve oPostClientes(nRegsEnv).Contatos(nContato - 1)
                                    nContato = nContato - 1
                                    oPostClientes(nRegsEnv).Contatos(nContato) = New Contato
                                    oPostClientes(nRegsEnv).Contatos(nContato).Ativo = True
                                    oPostClientes(nRegsEnv).Contatos(nContato).Nome = drContato("nome_contato").ToString.Trim
                                End If
                            Next
                        End If

                        If drClieObs IsNot Nothing AndAlso drClieObs.Count > 0 Then
                            oPostClientes(nRegsEnv).Observacoes = ""
                            For Each drObs As DataRow In drClieObs
                                oPostClientes(nRegsEnv).Observacoes &= drObs("texto").ToString & " "
                            Next
                            ' Rows are joined with spaces, and line breaks inside them become " -
                            ' ". If only blanks and line breaks remain, Observacoes is set to
                            ' Nothing and is not sent.
                            If oPostClientes(nRegsEnv).Observacoes.Replace(vbCrLf, "").Trim <> "" Then
                                oPostClientes(nRegsEnv).Observacoes = oPostClientes(nRegsEnv).Observacoes.Replace(vbCrLf, " - ").Trim
                            Else
                                oPostClientes(nRegsEnv).Observacoes = Nothing
                            End If
                        End If

                        If sbJSON.ToString.Trim <> String.Empty Then
                            sbJSON.Append(", ")
                        End If
                        ' Only the object just added is serialised, so sbJSON always matches the
                        ' contents of oPostClientes.
                        sbJSON.Append(oPostClientes(oPostClientes.Count - 1).ToJson)
                    End If

                    ' This test runs after every row, valid or not, and sends as soon as ten
                    ' clients are queued.
                    If (oPostClientes IsNot Nothing AndAlso oPostClientes.Count >= 10) AndAlso (sbJSON.ToString.Trim <> "") Then
                        If (EnviarClientes(oPostClientes, sbJSON, oTXTClientes)) = False Then
                            ' Clearing sultData marks the run as failed: the loop stops and
                            ' neither the watermark nor the control file is saved.
                            sultData = ""
                        End If

                        oPostClientes = New List(Of PostClientes)
                        sbJSON.Clear()

                        If sultData = "" Then
                            Exit For
                        End If
                    End If
                Next

                ' If a stop was requested, the pending list is discarded and the watermark is left
                ' unchanged.
                If oClassIntegracoes.tsStatus > ClassIntegracoes.ThreadStatus.Started Then
                    oPostClientes = Nothing
                    sultData = ""
                End If

                ' Sends the last partial batch of one to nine clients.
                If (oPostClientes IsNot Nothing AndAlso oPostClientes.Count > 0) AndAlso (sbJSON.ToString.Trim <> "") Then
                    If (EnviarClientes(oPostClientes, sbJSON, oTXTClientes)) = False Then
                        sultData = ""
                    End If

                    oPostClientes = Nothing
                    sbJSON.Clear()
                End If

                ' The watermark advances only when every batch succeeded, so the next run queries
                ' from the new date.
                If sultData <> "" Then
                    Publicas.objINI.VarInis("Geral", "Data Ult Envio", sultData, FileINIInt, "W")

                    PutTXTClientesControle(oTXTClientes)
                End If
            End If
        Catch ex As Exception
            oClassIntegracoes.onDisplayMessageClasses("LocAPP-ExecutarUP: " & vbCrLf & ex.Message, True)
        End Try
    End Sub

    ''' <summary>
    ''' Default connection values for a new integration: the API address, an empty key, and the two
    ''' timeout constants.
    ''' </summary>
    Public Function GetValoresDefault(ByVal oenumIntegracao As ClassIntegracoes.enumIntegracao) As ClassIntegracoes.IntegracoesAtivas
        GetValoresDefault = New ClassIntegracoes.IntegracoesAtivas()
        Try
            GetValoresDefault.URL = "https://sistema.locapp.com.br/api/"
            GetValoresDefault.Chave = ""
            GetValoresDefault.TimeOutUP = cstiTimeOutUP
            GetValoresDefault.TimeOutDN = cstiTimeOutDN

            ' When a file exists at this relative path, resolved from the current directory, the
            ' alternative endpoint and a fixed key replace the defaults.
            If File.Exists("..\..\FormEvteVik.vb") Then
                GetValoresDefault.URL = "http://homolog.locapp.com.br/api/"
                GetValoresDefault.Chave = "YOUR_LOCAPP_API_KEY"
            End If
        Catch ex As Exception
            GetValoresDefault = Nothing
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Loads the control list from its JSON file. It returns Nothing when the file is missing,
    ''' empty, or cannot be read or parsed.
    ''' </summary>
    Private Function GetTXTClientesControle() As List(Of ClientesTXT)
        GetTXTClientesControle = Nothing
        Try
            If File.Exists(FileClientesTXT) Then
                Dim sTXT As String = File.ReadAllText(FileClientesTXT).Trim

                If sTXT <> "" Then
                    Dim oclsSBSJSONClass As New clsXMLJSonClass()

                    GetTXTClientesControle = oclsSBSJSONClass.GerarJSonToClass(Of List(Of ClientesTXT))(sTXT)
                End If
            End If
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' For each posted client whose CNPJ/CPF is in the control list, the first match moves its
    ''' DataUltAlteracao into DataControle and then clears DataUltAlteracao. A Nothing list is left
    ''' as it is.
    ''' </summary>
    Public Sub UPDTXTClientesControle(ByVal oPostClientes As List(Of PostClientes), ByRef oTXTClientes As List(Of ClientesTXT))
        Dim nIndOfFile As Integer

        If oTXTClientes IsNot Nothing Then
            For Each oCliPost As PostClientes In oPostClientes
                nIndOfFile = oTXTClientes.FindIndex(Function(oItem) oItem.CNPJCPF = oCliPost.CpfCnpj)
                If nIndOfFile > -1 Then
                    oTXTClientes(nIndOfFile).DataControle = oTXTClientes(nIndOfFile).DataUltAlteracao
                    oTXTClientes(nIndOfFile).DataUltAlteracao = Nothing
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' True only when the deadline has passed and the timeout for this direction is positive. A
    ''' zero or negative timeout therefore stops runs, and an exception returns False.
    ''' </summary>
    Private Function IsTimeOut() As Boolean
        IsTimeOut = False
        Try
            If dTimerTH < DateTime.Now Then
                If sQuemChama = "U" Then
                    IsTimeOut = (oIntegracoesDados.TimeOutUP > 0)
                Else
                    IsTimeOut = (oIntegracoesDados.TimeOutDN > 0)
                End If
            End If
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Sets the next deadline to now plus the direction's timeout in seconds; with TimeOutUP 60 at
    ''' 10:00:00, the next deadline is 10:01:00.
    ''' </summary>
    Private Sub IniciarNovoTimer()
        Try
            If sQuemChama = "U" Then
                ' A zero timeout is replaced with the class default before the next deadline is
                ' computed.
                If oIntegracoesDados.TimeOutUP = 0 Then
                    oIntegracoesDados.TimeOutUP = cstiTimeOutUP
                End If
                dTimerTH = DateTime.Now.AddSeconds(oIntegracoesDados.TimeOutUP)
            ElseIf sQuemChama = "D" Then
                If oIntegracoesDados.TimeOutDN = 0 Then
                    oIntegracoesDados.TimeOutDN = cstiTimeOutDN
                End If
                dTimerTH = DateTime.Now.AddSeconds(oIntegracoesDados.TimeOutDN)
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Writes the control list as a JSON array over the previous file. An empty or Nothing list
    ''' leaves the file untouched, and write errors are ignored.
    ''' </summary>
    Private Sub PutTXTClientesControle(ByVal oClientesTXT As List(Of ClientesTXT))
        Try
            If (oClientesTXT IsNot Nothing) AndAlso (oClientesTXT.Count > 0) Then
                Dim oSBClientes As New StringBuilder

                For Each oItem As ClientesTXT In oClientesTXT
                    If oSBClientes.ToString.Trim <> String.Empty Then
                        oSBClientes.Append(", ")
                    End If

                    oSBClientes.Append(oItem.ToJson)
                Next

                If oSBClientes.ToString.Trim <> String.Empty Then
                    File.WriteAllText(FileClientesTXT, "[" & oSBClientes.ToString & "]")
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Accepts a customer only if it has a nonblank street, district, city, complement, CEP and UF,
    ''' a CNPJ/CPF of 11 or 14 characters, a company name of at least 5 characters, and street and
    ''' district names of at least 2 characters. It also trims and caps the fields it checks. Each
    ''' step runs only while the result is still True, and any exception, such as a missing column,
    ''' makes the result False.
    ''' </summary>
    Private Function ValidarCamposCliente(ByRef oRow As DataRow) As Boolean
        ValidarCamposCliente = False
        Try
            ValidarCamposCliente = (oRow("nome_logradouro") IsNot DBNull.Value AndAlso oRow("nome_logradouro").ToString.Trim <> "")
            ValidarCamposCliente = ValidarCamposCliente AndAlso (oRow("bairro") IsNot DBNull.Value AndAlso oRow("bairro").ToString.Trim <> "")
            ValidarCamposCliente = ValidarCamposCliente AndAlso (oRow("municipio") IsNot DBNull.Value AndAlso oRow("municipio").ToString.Trim <> "")
            ValidarCamposCliente = ValidarCamposCliente AndAlso (oRow("complemento") IsNot DBNull.Value AndAlso oRow("complemento").ToString.Trim <> "")
            ValidarCamposCliente = ValidarCamposCliente AndAlso (oRow("nro_cep") IsNot DBNull.Value AndAlso oRow("nro_cep").ToString.Trim <> "")
            ValidarCamposCliente = ValidarCamposCliente AndAlso (oRow("uf") IsNot DBNull.Value AndAlso oRow("uf").ToString.Trim <> "")
            If (ValidarCamposCliente) Then
                Dim sCampo As String
                sCampo = oRow("cnpj_cpf").ToString.Trim
                ValidarCamposCliente = (sCampo.Count = 11 OrElse sCampo.Count = 14)
            End If
            If (ValidarCamposCliente) Then
                Dim sCampo As String

                sCampo = oRow("razao_social").ToString.Trim
                If sCampo.Count < 5 Then
                    ValidarCamposCliente = False
                Else
                    ' Padding to 150 before taking 128 characters keeps Substring from throwing on
                    ' short names; the final Trim removes the padding. A 200-character name
                    ' becomes its first 128 characters.
                    oRow("razao_social") = sCampo.PadRight(150).Substring(0, 128).Trim
                End If
            End If
            If (ValidarCamposCliente) Then
                Dim sCampo As String

                sCampo = oRow("nome_logradouro").ToString.Trim
                If sCampo.Count < 2 Then
                    ValidarCamposCliente = False
                Else
                    ' Caps the street name at 100 characters.
                    oRow("nome_logradouro") = sCampo.PadRight(120).Substring(0, 100).Trim
                End If
            End If
            If (ValidarCamposCliente) Then
                If oRow("nro_imovel") Is DBNull.Value OrElse oRow("nro_imovel").ToString.Trim = "" Then
                    ' An empty house number is sent as "S/N".
                    oRow("nro_imovel") = "S/N"
                Else
                    ' Pads to 30 (cstiTimeOutDN), then keeps 20 characters, so the number is
                    ' capped at 20.
                    oRow("nro_imovel") = oRow("nro_imovel").ToString.Trim.PadRight(cstiTimeOutDN).Substring(0, 20).Trim
                End If
            End If
            If (ValidarCamposCliente) Then
                Dim sCampo As String

                sCampo = oRow("complemento").ToString.Trim
                ' Pads to 70, then keeps cstiTimeOutUP (60) characters, so the complement is
                ' capped at 60.
                oRow("complemento") = sCampo.PadRight(70).Substring(0, cstiTimeOutUP).Trim
            End If
            If (ValidarCamposCliente) Then
                Dim sCampo As String

                sCampo = oRow("bairro").ToString.Trim
                If sCampo.Count < 2 Then
                    ValidarCamposCliente = False
                Else
                    oRow("bairro") = sCampo.PadRight(70).Substring(0, cstiTimeOutUP).Trim
                End If
            End If
            If (ValidarCamposCliente) Then
                Dim sCampo As String

                sCampo = oRow("nro_cep").ToString.Trim
                ' Restores leading zeros lost in numeric storage: "1310100" becomes "01310100". A
                ' value longer than 8 characters is left unchanged.
                oRow("nro_cep") = sCampo.PadLeft(8, "0"c)
            End If
        Catch ex As Exception
            ValidarCamposCliente = False
        End Try
    End Function
    Private Function VerTXTClientesControle(ByVal oRow As DataRow, ByRef oTXTClientes As List(Of ClientesTXT)) As Boolean
        VerTXTClientesControle = False
        VerTXTClientesControle = True
    End Function
End Class
