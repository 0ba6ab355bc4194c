' Looks up clients by CPF/CNPJ, posts client JSON and downloads titles from a remote REST API over
' HttpWebRequest. Each public method calls Comunicar with an enumFuncoes value. Comunicar maps
' that value by member name onto enumMetodos, whose Description holds the HTTP verb and path, and
' builds the request with key and secret headers. It then returns status, status text and body
' without throwing. The public methods deserialize the body and throw unless the reply is 200 with
' a successful payload. Requests and responses are logged to a per-integration file when the
' integration folder exists.
Imports System.ComponentModel
Imports System.IO
Imports System.Net
Imports System.Text
Imports Auxiliares

Public Class ClassLocAPPAPI
    ''' <summary>
    ''' Supplies PathIntegracao, the folder that receives the request and response logs; logging is
    ''' skipped when that folder does not exist.
    ''' </summary>
    Private oClassIntegracoes As Integracao.ClassIntegracoes
    ''' <summary>
    ''' Active integration settings: URL is the API base address, Chave is sent as x-api-secret and
    ''' masked in logs, and Descricao names the log file.
    ''' </summary>
    Private oIntegracoesDados As Integracao.ClassIntegracoes.IntegracoesAtivas

    'Comandos API
    Private oAPI As HttpWebRequest = Nothing

    ''' <summary>
    ''' Comunicar turns a member of this enum into its name and parses that name into enumMetodos,
    ''' so every member here needs a same-named member there.
    ''' </summary>
    Private Enum enumFuncoes
        <Description("Consultar Clientes")> ConsultarClientes = 0
        <Description("Enviar Clientes")> EnviarClientesSistema = 1
        <Description("Baixar Titulos")> BaixarTitulos = 2
    End Enum

    ''' <summary>
    ''' Each Description is the HTTP verb, one space, then the path relative to the configured base
    ''' URL; Comunicar splits it on that space.
    ''' </summary>
    Private Enum enumMetodos
        <Description("GET ApiPessoa/Get")> ConsultarClientes = 0
        <Description("POST ApiPessoa/InsertOrUpdate")> EnviarClientesSistema = 1
        <Description("GET ApiTitulo/Get")> BaixarTitulos = 2
    End Enum

    Public Sub New(ByVal poClassIntegracoes As Integracao.ClassIntegracoes, poIntegracaoDados As Integracao.ClassIntegracoes.IntegracoesAtivas)
        oClassIntegracoes = poClassIntegracoes
        oIntegracoesDados = poIntegracaoDados
    End Sub
    ''' <summary>
    ''' Sends one request for the chosen function and returns code, text and body, catching every
    ''' exception so that failures come back as codes. The code is the HTTP status when the server
    ''' answered, 999998 when a WebException carried no response, and 999999 for any other error.
    ''' </summary>
    Private Function Comunicar(ByVal oenumFuncoes As enumFuncoes, ByVal sDadosEnvio As String) As Integracao.API.ClassRetornoHTTP
        Dim oStreamReaderResp As StreamReader = Nothing 'Captura Resposta da API
        Dim oResp As Integracao.API.ClassRetornoHTTP

        oResp = New API.ClassRetornoHTTP
        oResp.RetornoCodigo = -1
        oResp.RetornoMensagem = "Iniciando Comunicacao com Servidor"
        oResp.APIRestResult = ""

        Try
            ' ServicePointManager settings are process-wide: this forces TLS 1.2 for later
            ' connections and stops POST bodies from waiting on a 100-Continue reply.
            System.Net.ServicePointManager.Expect100Continue = False
            System.Net.ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12

            ' Concatenation turns a Nothing argument into an empty string, so Trim cannot fail and
            ' an absent payload simply means no body.
            sDadosEnvio = "" & sDadosEnvio & ""
            sDadosEnvio = sDadosEnvio.Trim

            Dim sAPIURL As String
            Dim sAPIMetodoPath As String
            Dim sAPIMetodo As String

            sAPIURL = oIntegracoesDados.URL
            ' Example: ConsultarClientes becomes the name "ConsultarClientes", parsed to
            ' enumMetodos.ConsultarClientes, whose description "GET ApiPessoa/Get" yields method
            ' GET and path ApiPessoa/Get.
            sAPIMetodoPath = clsEnum.ToDescriptionFromEnum(clsEnum.ToEnumFromString(Of enumMetodos)(oenumFuncoes.ToString()))
            sAPIMetodo = Publicas.objSTR.RetString(sAPIMetodoPath, " ", 1).Trim
            sAPIMetodoPath = Publicas.objSTR.RetString(sAPIMetodoPath, " ", 2).Trim

            oAPI = HttpWebRequest.Create(New Uri(New Uri(sAPIURL), sAPIMetodoPath))
            ' Timeout is in milliseconds, so the request gives up after 15 seconds and surfaces as
            ' a WebException.
            oAPI.Timeout = 15000
            oAPI.CookieContainer = New CookieContainer()
            oAPI.Method = sAPIMetodo
            oAPI.Accept = "application/json"
            oAPI.ContentType = "application/json"

            ' Case-insensitive check: a URL containing "homolog." gets the fixed key literal, and
            ' any other URL sends the company CNPJ from Publicas.drEmpresa.
            If sAPIURL.ToLower.IndexOf("homolog.") > -1 Then
                oAPI.Headers.Add("x-api-key", "HOMOLOG_API_KEY")
            Else
                oAPI.Headers.Add("x-api-key", Publicas.drEmpresa("nro_cnpj").ToString)
            End If
            oAPI.Headers.Add("x-api-secret", oIntegracoesDados.Chave)
            ' The two GET functions carry their input in headers and clear the payload so no body
            ' is written. BaixarTitulos expects "a;b;c", giving DataInicial a, DataFinal b and
            ' TipoTitulo c. EnviarClientesSistema keeps the payload as the JSON body.
            Select Case oenumFuncoes
                Case enumFuncoes.BaixarTitulos
                    oAPI.Headers.Add("DataInicial", Publicas.objSTR.RetString(sDadosEnvio, ";", 1))
                    oAPI.Headers.Add("DataFinal", Publicas.objSTR.RetString(sDadosEnvio, ";", 2))
                    oAPI.Headers.Add("TipoTitulo", Publicas.objSTR.RetString(sDadosEnvio, ";", 3))
                    sDadosEnvio = ""
                Case enumFuncoes.ConsultarClientes
                    oAPI.Headers.Add("cpfcnpj", sDadosEnvio)
                    sDadosEnvio = ""
            End Select

            Dim sHeadersLog As String = oAPI.Headers.ToString
            ' The secret is masked before logging; an empty Chave is skipped because
            ' String.Replace rejects an empty search string.
            If Not String.IsNullOrEmpty(oIntegracoesDados.Chave) Then sHeadersLog = sHeadersLog.Replace(oIntegracoesDados.Chave, "***")

            ' WriteAllText starts the log file afresh on every call, so it holds only the latest
            ' request; the handlers below append the response to it.
            If Directory.Exists(oClassIntegracoes.PathIntegracao) Then File.WriteAllText(Path.Combine(oClassIntegracoes.PathIntegracao, oIntegracoesDados.Descricao & ".log"), sAPIMetodo & " " & sAPIURL & sAPIMetodoPath & ControlChars.NewLine &
                                        "   Header: " & sHeadersLog.Replace(vbLf, "").Replace(vbCr, " / ") & ControlChars.NewLine &
                                        If(sDadosEnvio.Trim <> "", "   Body: " & sDadosEnvio.Trim & ControlChars.NewLine, "") & ControlChars.NewLine)

            ' ContentLength must be set before GetRequestStream, and it uses the UTF-8 byte count,
            ' not the character count, so non-ASCII JSON is measured correctly.
            If sDadosEnvio.Trim <> "" Then
                Dim data() As Byte = Encoding.UTF8.GetBytes(sDadosEnvio)
                oAPI.ContentLength = data.Length
                Using stream As Stream = oAPI.GetRequestStream()
                    stream.Write(data, 0, data.Length)
                End Using
            End If

            ' HttpWebRequest throws WebException for non-success statuses such as 404 or 500, so
            ' only success responses are read here; error bodies are read in the handler below.
            Using oResponse As HttpWebResponse = oAPI.GetResponse
                oStreamReaderResp = New StreamReader(oResponse.GetResponseStream)

                oResp.RetornoCodigo = oResponse.StatusCode
                oResp.RetornoMensagem = oResponse.StatusDescription
                oResp.APIRestResult = oStreamReaderResp.ReadToEnd
            End Using
            If Directory.Exists(oClassIntegracoes.PathIntegracao) Then File.AppendAllText(Path.Combine(oClassIntegracoes.PathIntegracao, oIntegracoesDados.Descricao & ".log"), " << " & oResp.RetornoCodigo.ToString & " \ " & oResp.RetornoMensagem & ControlChars.NewLine &
                                        "    " & oResp.APIRestResult & ControlChars.NewLine & ControlChars.NewLine)
        Catch exWeb As WebException
            oStreamReaderResp = Nothing
            Dim oWeb As HttpWebResponse = Nothing
            ' Response is set only when the server answered; timeouts and connection failures
            ' leave it Nothing.
            oWeb = CType(exWeb.Response, HttpWebResponse)
            If oWeb IsNot Nothing Then
                oResp.RetornoCodigo = CInt(oWeb.StatusCode)
                oResp.RetornoMensagem = oWeb.StatusDescription
                oStreamReaderResp = New StreamReader(oWeb.GetResponseStream)
            End If

            If oStreamReaderResp IsNot Nothing Then
                oResp.APIRestResult = oStreamReaderResp.ReadToEnd
            Else
                ' No server answer at all: 999998 and the exception text fill every field, so this
                ' case always carries a non-empty body.
                oResp.RetornoCodigo = 999998
                oResp.RetornoMensagem = exWeb.Message
                oResp.APIRestResult = exWeb.Message
            End If
            If Directory.Exists(oClassIntegracoes.PathIntegracao) Then File.AppendAllText(Path.Combine(oClassIntegracoes.PathIntegracao, oIntegracoesDados.Descricao & ".log"), " << (exWeb): " & oResp.RetornoCodigo.ToString & " \ " & oResp.RetornoMensagem & ControlChars.NewLine &
                                        "    " & oResp.APIRestResult & ControlChars.NewLine & ControlChars.NewLine)
        Catch ex As Exception
            ' A non-web failure, such as an invalid base URL, gives 999999 and leaves the body
            ' empty, which the public methods report as a reply without content.
            oResp.RetornoCodigo = 999999
            oResp.RetornoMensagem = ex.Message
            If Directory.Exists(oClassIntegracoes.PathIntegracao) Then File.AppendAllText(Path.Combine(oClassIntegracoes.PathIntegracao, oIntegracoesDados.Descricao & ".log"), " << (ex): " & oResp.RetornoCodigo.ToString & " \ " & oResp.RetornoMensagem & ControlChars.NewLine &
                                        "    " & oResp.APIRestResult & ControlChars.NewLine & ControlChars.NewLine)
        Finally
            If oStreamReaderResp IsNot Nothing Then oStreamReaderResp.Close()
        End Try
        Return oResp
    End Function

    ''' <summary>
    ''' Returns the deserialized lookup only when the status is 200 and Sucesso is true. An empty
    ''' body, a payload that deserializes to Nothing, or any other status throws an exception
    ''' combining the code, status text and the API's Messagem.
    ''' </summary>
    Public Function GetClientes(sCNPJCPF As String) As Integracao.API.GetClientes
        Dim oAPI As Integracao.API.GetClientes = Nothing
        Dim oRet As Integracao.API.ClassRetornoHTTP = Comunicar(enumFuncoes.ConsultarClientes, sCNPJCPF)

        If oRet IsNot Nothing Then
            oRet.APIRestResult = If(oRet.APIRestResult, "")
            oRet.RetornoMensagem = If(oRet.RetornoMensagem, "")
        End If

        If oRet IsNot Nothing AndAlso oRet.APIRestResult <> String.Empty Then
            oAPI = New Integracao.API.GetClientes
            ' Deserialization exceptions are not caught here and reach the caller unchanged.
            oAPI = API.GetClientes.JsonDeserialize(Of Integracao.API.GetClientes)(oRet.APIRestResult)

            If oAPI IsNot Nothing Then
                ' A 200 status is not enough; the payload's Sucesso flag must also be set.
                If oRet.RetornoCodigo = 200 Then
                    If Not oAPI.Sucesso Then
                        Throw New Exception("GetClientes: " & vbNewLine &
                                           "Erro: " & oRet.RetornoCodigo.ToString &
                                           If(oRet.RetornoMensagem <> String.Empty, vbNewLine & "Mensagem: " & oRet.RetornoMensagem, "") &
                                           If(oAPI.Messagem <> String.Empty, vbNewLine & "Mensagem API: " & oAPI.Messagem, "")
                        )
                    End If
                Else
                    Throw New Exception("GetClientes: " & vbNewLine &
                                      "Erro: " & oRet.RetornoCodigo.ToString &
                                      If(oRet.RetornoMensagem <> String.Empty, vbNewLine & "Mensagem: " & oRet.RetornoMensagem, "") &
                                      If(oAPI.Messagem <> String.Empty, vbNewLine & "Mensagem API: " & oAPI.Messagem, "")
                    )
                End If
            Else
                Throw New Exception("GetClientes: Erro Formatação de Comunicar()" & vbNewLine &
                                   "Erro: " & oRet.RetornoCodigo.ToString &
                                   If(oRet.RetornoMensagem <> String.Empty, vbNewLine & "Mensagem: " & oRet.RetornoMensagem, "")
                )
            End If
        Else
            If oRet IsNot Nothing Then
                Throw New Exception("GetClientes: " & vbNewLine &
                                   "Erro: " & oRet.RetornoCodigo.ToString &
                                   If(oRet.RetornoMensagem <> String.Empty, vbNewLine & "Mensagem: " & oRet.RetornoMensagem, "")
                )
            Else
                Throw New Exception("GetClientes: Sem Resposta de Comunicar()")
            End If
        End If

        Return oAPI
    End Function

    ''' <summary>
    ''' Follows the same decision flow as GetClientes; sDadosTitulos must hold the
    ''' semicolon-separated start date, end date and title type that Comunicar turns into headers.
    ''' </summary>
    Public Function GetTitulos(sDadosTitulos As String) As Integracao.API.GetTitulos
        Dim oAPI As Integracao.API.GetTitulos = Nothing
        Dim oRet As Integracao.API.ClassRetornoHTTP = Comunicar(enumFuncoes.BaixarTitulos, sDadosTitulos)

        If oRet IsNot Nothing Then
            oRet.APIRestResult = If(oRet.APIRestResult, "")
            oRet.RetornoMensagem = If(oRet.RetornoMensagem, "")
        End If

        If oRet IsNot Nothing AndAlso oRet.APIRestResult <> String.Empty Then
            oAPI = New Integracao.API.GetTitulos
            oAPI = API.GetTitulos.JsonDeserialize(Of Integracao.API.GetTitulos)(oRet.APIRestResult)

            If oAPI IsNot Nothing Then
                oAPI.Messagem = If(oAPI.Messagem, "")
                If oRet.RetornoCodigo = 200 Then
                    If Not oAPI.Sucesso Then
                        Throw New Exception("GetTitulos: " & vbNewLine &
                                           "Erro: " & oRet.RetornoCodigo.ToString &
                                           If(oRet.RetornoMensagem <> String.Empty, vbNewLine & "Mensagem: " & oRet.RetornoMensagem, "") &
                                           If(oAPI.Messagem <> String.Empty, vbNewLine & "Mensagem API: " & oAPI.Messagem, "")
                        )
                    End If
                Else
                    Throw New Exception("GetTitulos: " & vbNewLine &
                                      "Erro: " & oRet.RetornoCodigo.ToString &
                                      If(oRet.RetornoMensagem <> String.Empty, vbNewLine & "Mensagem: " & oRet.RetornoMensagem, "") &
                                      If(oAPI.Messagem <> String.Empty, vbNewLine & "Mensagem API: " & oAPI.Messagem, "")
                    )
                End If
            Else
                Throw New Exception("GetTitulos: Erro Formatação de Comunicar()" & vbNewLine &
                                   "Erro: " & oRet.RetornoCodigo.ToString &
                                   If(oRet.RetornoMensagem <> String.Empty, vbNewLine & "Mensagem: " & oRet.RetornoMensagem, "")
                )
            End If
        Else
            If oRet IsNot Nothing Then
                Throw New Exception("GetTitulos: " & vbNewLine &
                                   "Erro: " & oRet.RetornoCodigo.ToString &
                                   If(oRet.RetornoMensagem <> String.Empty, vbNewLine & "Mensagem: " & oRet.RetornoMensagem, "")
                )
            Else
                Throw New Exception("GetTitulos: Sem Resposta de Comunicar()")
            End If
        End If

        Return oAPI
    End Function

    ''' <summary>
    ''' Sends client JSON as a POST body and either returns True or throws; no path returns False.
    ''' </summary>
    Public Function PostClientes(ByVal sJSON As String) As Boolean
        Dim bRet As Boolean = False
        Dim oRet As Integracao.API.ClassRetornoHTTP = Comunicar(enumFuncoes.EnviarClientesSistema, sJSON)
        Dim oLista As Integracao.API.PostClientes

        If oRet IsNot Nothing Then
            oRet.APIRestResult = If(oRet.APIRestResult, "")
            oRet.RetornoMensagem = If(oRet.RetornoMensagem, "")
            oLista = New Integracao.API.PostClientes
            ' Unlike the Get methods, a body that fails to parse becomes Nothing and leads to the
            ' formatting error below instead of propagating.
            Try
                oLista = Integracao.API.PostClientes.JsonDeserialize(Of Integracao.API.PostClientes)(oRet.APIRestResult)
            Catch ex As Exception
                oLista = Nothing
            End Try

            If oLista IsNot Nothing Then
                oLista.Messagem = If(oLista.Messagem, "")
                If oRet.RetornoCodigo = 200 Then
                    ' Success needs status 200, Sucesso explicitly True (Nothing counts as False),
                    ' and either a single Numero or a non-empty Numeros list; Sucesso True with
                    ' both Numero and Numeros Nothing still fails.
                    If If(oLista.Sucesso, False) AndAlso (oLista.Numero.HasValue OrElse If(oLista.Numeros?.Count(), 0) > 0) Then
                        bRet = True
                    End If
                End If

                ' Any parsed reply that is not a success, including a non-200 status, ends here,
                ' with the API's Messagem appended when present.
                If bRet = False Then Throw New Exception("PostClientes: " & vbNewLine &
                                        "Erro: " & oRet.RetornoCodigo.ToString &
                                        If(oRet.RetornoMensagem <> String.Empty, vbNewLine & "Mensagem: " & oRet.RetornoMensagem, "") &
                                        If(oRet.RetornoCodigo.ToString <> String.Empty, vbNewLine & "Codigo API: " & oRet.RetornoCodigo.ToString, "") &
                                        If(oLista.Messagem <> String.Empty, vbNewLine & "Mensagem API: " & oLista.Messagem, ""))
            Else
                Throw New Exception("PostClientes: Erro Formatação de Comunicar()" & vbNewLine &
                                    "Erro: " & oRet.RetornoCodigo.ToString &
                                    If(oRet.RetornoMensagem <> String.Empty, vbNewLine & "Mensagem: " & oRet.RetornoMensagem, ""))
            End If
        Else
            If oRet IsNot Nothing Then
                Throw New Exception("PostClientes: " & vbNewLine &
                                   "Erro: " & oRet.RetornoCodigo.ToString &
                                   If(oRet.RetornoMensagem <> String.Empty, vbNewLine & "Mensagem: " & oRet.RetornoMensagem, ""))
            Else
                Throw New Exception("PostClientes: Sem Resposta de Comunicar()")
            End If
        End If
        Return bRet
    End Function
End Class
