' Talks to a remote REST API described by an active-integration record (base URL, key, password,
' client id), either to fetch a product list or to upload a sales file. Each route's HTTP verb and
' relative path live in Description attributes on enumMetodos, whose member names match
' enumFuncoes so that a function can be looked up by name. Comunicar sends JSON requests with
' HttpWebRequest, and ComunicarRestSharp posts a file with RestSharp. Neither throws: both return
' a ClassRetornoHTTP holding the status code, message and body. GetProdutos and PutVendasSistema
' then deserialize that body and raise exceptions on every outcome they do not accept.
Imports System.ComponentModel
Imports System.Net
Imports System.IO
Imports RestSharp
Imports Auxiliares
Imports Auxiliares.Publicas

Public Class ClassConciliadoraAPI
    Private oClassIntegracoes As ClassIntegracoes
    Private oIntegracoesDados As ClassIntegracoes.IntegracoesAtivas
    ''' <summary>
    ''' Holds the request built by the latest Comunicar call and is replaced on every call.
    ''' </summary>
    Private oAPI As HttpWebRequest = Nothing

    ''' <summary>
    ''' Inicializar a Classe
    ''' </summary>
    Public Sub New(ByVal poClassIntegracoes As ClassIntegracoes, ByVal poIntegracaoDados As ClassIntegracoes.IntegracoesAtivas)
        ' Only references are kept, so URL, Chave, Senha and ClientId are read from the record at
        ' the moment each request is built.
        oClassIntegracoes = poClassIntegracoes
        oIntegracoesDados = poIntegracaoDados
    End Sub

    Private Enum enumFuncoes
        <Description("Enviar Vendas")> EnvioVendaSistema
        <Description("Produtos Cadastrados")> Produtos
    End Enum

    ''' <summary>
    ''' Each Description is a verb, a space, then a path relative to the base URL; NameOf gives the
    ''' bare member name, so Produtos becomes "GET api/Produtos".
    ''' </summary>
    Private Enum enumMetodos
        <Description("POST " & "api/" & NameOf(enumFuncoes.EnvioVendaSistema))> EnvioVendaSistema
        <Description("GET " & "api/" & NameOf(enumFuncoes.Produtos))> Produtos
    End Enum

    Private Function Comunicar(ByVal oenumFuncoes As enumFuncoes, ByVal sDadosEnvio As String) As Integracao.API.ClassRetornoHTTP
        Dim sreader As StreamReader = Nothing
        Dim oRet As New Integracao.API.ClassRetornoHTTP
        ' -1 with the starting message means no reply has been recorded yet; success or any
        ' handler overwrites it.
        oRet.RetornoCodigo = -1
        oRet.RetornoMensagem = "Iniciando Comunicacao com Servidor"
        oRet.APIRestResult = ""

        Try
            ' These settings apply to the whole process: they turn off the Expect: 100-continue
            ' handshake and limit later connections to TLS 1.2.
            ServicePointManager.Expect100Continue = False
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12

            Dim sBaseURL As String = oIntegracoesDados.URL
            Dim sURL As String
            Dim sType As String

            ' Maps the function to the enumMetodos member of the same name and takes its
            ' Description, then splits it at the space; for Produtos, sType is "GET" and sURL is
            ' "api/Produtos".
            sURL = clsEnum.ToDescriptionFromEnum(clsEnum.ToEnumFromString(Of enumMetodos)(oenumFuncoes.ToString()))
            sType = objSTR.RetString(sURL, " ", 1).Trim()
            sURL = objSTR.RetString(sURL, " ", 2).Trim()

            Select Case oenumFuncoes
                Case Else
                    ' Uri resolution appends the path when the base ends with a slash; otherwise
                    ' the last segment of the base is replaced.
                    oAPI = WebRequest.Create(New Uri(New Uri(sBaseURL), sURL))
                    oAPI.Timeout = 15000
                    oAPI.CookieContainer = New CookieContainer()
                    oAPI.Method = sType
                    oAPI.Accept = "application/json"
                    oAPI.ContentType = "application/json"
                    ' The key is sent exactly as stored, with no scheme prefix added.
                    oAPI.Headers.Add("Authorization", oIntegracoesDados.Chave)


                    ' GetResponse throws WebException for error statuses such as 404 or 500, so
                    ' this block records only successful replies, and error bodies are read in the
                    ' handler below.
                    Using Response As HttpWebResponse = oAPI.GetResponse()
                        sreader = New StreamReader(Response.GetResponseStream())
                        ' The HttpStatusCode value becomes its number, e.g. OK gives 200.
                        oRet.RetornoCodigo = Response.StatusCode
                        oRet.RetornoMensagem = Response.StatusDescription
                        oRet.APIRestResult = sreader.ReadToEnd()
                    End Using

            End Select
        Catch webEx As WebException
            sreader = Nothing
            Dim oResponse As HttpWebResponse = Nothing

            ' Response is Nothing when no reply arrived at all, such as on a timeout or a failed
            ' connection. In that case the code is 999998 and the message is copied into the body,
            ' so the body is not empty.
            oResponse = webEx.Response

            If oResponse IsNot Nothing Then
                oRet.RetornoCodigo = oResponse.StatusCode
                oRet.RetornoMensagem = oResponse.StatusDescription
                sreader = New StreamReader(oResponse.GetResponseStream())
            End If

            If sreader IsNot Nothing Then
                oRet.APIRestResult = sreader.ReadToEnd()
            Else
                oRet.RetornoCodigo = 999998
                oRet.RetornoMensagem = webEx.Message
                oRet.APIRestResult = webEx.Message
            End If

        Catch ex As Exception
            ' Any other failure gives 999999 and leaves the body empty.
            oRet.RetornoCodigo = 999999
            oRet.RetornoMensagem = ex.Message

        Finally
            If sreader IsNot Nothing Then
                sreader.Close()
            End If
        End Try

        Return oRet
    End Function

    Private Function ComunicarRestSharp(ByVal sFile As String) As Integracao.API.ClassRetornoHTTP
        Dim sreader As StreamReader = Nothing
        Dim oRet As New Integracao.API.ClassRetornoHTTP
        oRet.RetornoCodigo = -1
        oRet.RetornoMensagem = "Iniciando Comunicacao com Servidor"
        oRet.APIRestResult = ""

        Try
            ServicePointManager.Expect100Continue = False
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12

            Dim sURL As String
            Dim oResponse As IRestResponse
            sURL = clsEnum.ToDescriptionFromEnum(enumMetodos.EnvioVendaSistema)
            sURL = objSTR.RetString(sURL, " ", 2).Trim()

            Dim oRequest As RestRequest = New RestRequest(Method.POST)
            ' Always targets the EnvioVendaSistema path; the verb is fixed as POST, not read from
            ' the description.
            Dim oClient As RestClient = New RestClient(New Uri(New Uri(oIntegracoesDados.URL), sURL))

            ' Same 15-second limit as in Comunicar.
            oClient.Timeout = 15000
            ' Sends the password and client id as parameters, with the file under the field name
            ' "file".
            oRequest.AddParameter("senha", oIntegracoesDados.Senha)
            oRequest.AddParameter("idEmpresa", oIntegracoesDados.ClientId)
            oRequest.AddFile("file", sFile, Nothing)
            oResponse = oClient.Execute(oRequest)
            ' Execute records transport failures in ErrorException instead of throwing. Rethrowing
            ' sends them to the handlers below, while a completed HTTP error falls through and is
            ' returned with its status code.
            If oResponse.ResponseStatus <> ResponseStatus.Completed AndAlso oResponse.ErrorException IsNot Nothing Then
                Throw oResponse.ErrorException
            End If
            oRet.APIRestResult = oResponse.Content
            oRet.RetornoCodigo = oResponse.StatusCode
            oRet.RetornoMensagem = oResponse.StatusDescription

        Catch webEx As WebException
            sreader = Nothing
            Dim oResponse As HttpWebResponse = Nothing

            oResponse = webEx.Response

            If oResponse IsNot Nothing Then
                oRet.RetornoCodigo = oResponse.StatusCode
                oRet.RetornoMensagem = oResponse.StatusDescription
                sreader = New StreamReader(oResponse.GetResponseStream())
            End If

            If sreader IsNot Nothing Then
                oRet.APIRestResult = sreader.ReadToEnd()
            Else
                oRet.RetornoCodigo = 999998
                oRet.RetornoMensagem = webEx.Message
                oRet.APIRestResult = webEx.Message
            End If

        Catch ex As Exception
            oRet.RetornoCodigo = 999999
            oRet.RetornoMensagem = ex.Message

        Finally
            If sreader IsNot Nothing Then
                sreader.Close()
            End If
        End Try

        Return oRet
    End Function

    Public Function GetProdutos() As Integracao.API.ClassRetornoProdutos
        Dim oRetorno As Integracao.API.ClassRetornoHTTP
        Dim oAPIRet As Integracao.API.ClassRetornoProdutos = Nothing

        oRetorno = Comunicar(enumFuncoes.Produtos, "")
        If oRetorno Is Nothing Then GoTo SemResposta

        ' Turns Nothing into empty strings so the comparisons and message building below cannot
        ' fail on null.
        oRetorno.APIRestResult = If(oRetorno.APIRestResult, "")
        oRetorno.RetornoMensagem = If(oRetorno.RetornoMensagem, "")

        ' An empty body, for example after a 999999 failure, goes to SemResposta, which throws
        ' with the code and message.
        If oRetorno Is Nothing OrElse oRetorno.APIRestResult = String.Empty Then
            GoTo SemResposta
        End If

        oAPIRet = New Integracao.API.ClassRetornoProdutos
        ' Nothing here means the body did not fit the expected shape, and it is reported with the
        ' HTTP code.
        oAPIRet = oAPIRet.JsonDeserialize(Of Integracao.API.ClassRetornoProdutos)(oRetorno.APIRestResult)
        If oAPIRet Is Nothing Then
            Throw New Exception("GetProdutos: Erro Formatação de Comunicar()" & vbNewLine &
                            "Erro: " & oRetorno.RetornoCodigo.ToString() & If(oRetorno.RetornoMensagem = String.Empty, "", vbNewLine & "Mensagem: " & oRetorno.RetornoMensagem))
        End If

        oAPIRet.Message = If(oAPIRet.Message, "")

        ' Only 200 is accepted. Any other code throws with the HTTP message and the API's own
        ' message, for example a 401 whose JSON carries Message.
        Select Case oRetorno.RetornoCodigo
            Case 200
                ' A missing or empty list returns Nothing rather than an empty result, so callers
                ' must check for it.
                If oAPIRet.value Is Nothing OrElse oAPIRet.value.Count < 1 Then
                    oAPIRet = Nothing
                Else
                    ' Trims each item's Nome and Modalidade, removes accents and upper-cases them.
                    ' Both must be non-null, since Trim is called on them.
                    oAPIRet.value.ForEach(Sub(oItem)
                                              oItem.Nome = objSTR.SemAcento(oItem.Nome.Trim()).ToUpper()
                                              oItem.Modalidade = objSTR.SemAcento(oItem.Modalidade.Trim()).ToUpper()
                                          End Sub)
                End If

            Case Else
                Throw New Exception("GetProdutos: " & vbNewLine & "Erro: " & oRetorno.RetornoCodigo.ToString() &
                                    If(oRetorno.RetornoMensagem = String.Empty, "", vbNewLine & "Mensagem: " & oRetorno.RetornoMensagem) &
                                    If(oAPIRet.Message = String.Empty, "", vbNewLine & "Mensagem API: " & oAPIRet.Message))
        End Select

        Return oAPIRet

' Reached only through GoTo, and it always throws.
SemResposta:
        If Not oRetorno Is Nothing Then
            Throw New Exception("GetProdutos: " & vbNewLine & "Erro: " & oRetorno.RetornoCodigo.ToString() &
                                If(oRetorno.RetornoMensagem = String.Empty, "", vbNewLine & "Mensagem: " & oRetorno.RetornoMensagem))
        End If
        Throw New Exception("GetProdutos: Sem Resposta de Comunicar()")
    End Function
    '''<summary>Envio de Vendas para Sistema</summary>
    Public Function PutVendasSistema(sFile As String) As Boolean
        ' bRet becomes True only on 200 with no XML errors, and every other path throws, so this
        ' method never returns False.
        Dim bRet As Boolean = False

        Dim oRetorno As Integracao.API.ClassRetornoHTTP
        Dim oAPIRet As API.ClassRetornoEnvioVendaSistema

        oRetorno = ComunicarRestSharp(sFile)
        If oRetorno Is Nothing Then GoTo SemResposta

        oRetorno.APIRestResult = If(oRetorno.APIRestResult, "")
        oRetorno.RetornoMensagem = If(oRetorno.RetornoMensagem, "")

        ' Unlike GetProdutos, an empty body is not checked first and goes straight to
        ' deserialization.
        oAPIRet = New Integracao.API.ClassRetornoEnvioVendaSistema
        oAPIRet = oAPIRet.JsonDeserialize(Of Integracao.API.ClassRetornoEnvioVendaSistema)(oRetorno.APIRestResult)
        If oAPIRet Is Nothing Then
            Throw New Exception("PutVendasSistema: Erro Formatação de Comunicar()" & vbNewLine & "Erro: " & oRetorno.RetornoCodigo.ToString() & If(oRetorno.RetornoMensagem = String.Empty, "", vbNewLine & "Mensagem: " & oRetorno.RetornoMensagem))
        End If

        oAPIRet.Mensagem = If(oAPIRet.Mensagem, "")

        Select Case oRetorno.RetornoCodigo
            Case 200
                If oAPIRet.XMLErros Is Nothing OrElse oAPIRet.XMLErros.Count < 1 Then
                    bRet = True
                Else
                    ' The rejected reply is logged in a LOG folder beside the sent file, e.g.
                    ' C:\x\vendas.xml logs to C:\x\LOG\vendas_log.txt. The method still throws
                    ' afterwards.
                    Dim s As String = System.IO.Path.GetDirectoryName(sFile)
                    s = System.IO.Path.Combine(s, "LOG")
                    If Not System.IO.Directory.Exists(s) Then
                        System.IO.Directory.CreateDirectory(s)
                    End If

                    s = System.IO.Path.Combine(s, System.IO.Path.GetFileNameWithoutExtension(sFile) & "_log.txt")
                    ' Each entry is a timestamp, a tab, then the full raw reply; the file is
                    ' created if missing and appended to otherwise.
                    System.IO.File.AppendAllText(s, Date.Now.ToString("dd/MM/yyyy HH:mm:ss") & Chr(9) & oRetorno.APIRestResult & vbNewLine)

                End If
        End Select

        If bRet = False Then
            ' The error combines the HTTP code and message with the API's own code and message,
            ' each added only when not empty.
            Throw New Exception("PutVendasSistema: " & vbNewLine & "Erro: " & oRetorno.RetornoCodigo.ToString() & If(oRetorno.RetornoMensagem = String.Empty, "", vbNewLine & "Mensagem: " & oRetorno.RetornoMensagem) & If(oAPIRet.Codigo.ToString() = String.Empty, "", vbNewLine & "Codigo API: " & oAPIRet.Codigo.ToString()) & If(oAPIRet.Mensagem = String.Empty, "", vbNewLine & "Mensagem API: " & oAPIRet.Mensagem))
        End If

        Return bRet

SemResposta:
        If Not oRetorno Is Nothing Then
            Throw New Exception("PutVendasSistema: " & vbNewLine & "Erro: " & oRetorno.RetornoCodigo.ToString() & If(oRetorno.RetornoMensagem = String.Empty, "", vbNewLine & "Mensagem: " & oRetorno.RetornoMensagem))
        End If
        Throw New Exception("PutVendasSistema: Sem Resposta de Comunicar()")
    End Function
End Class
