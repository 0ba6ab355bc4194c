' Posts a JSON payload to a configured HTTP endpoint with a bearer token and decides whether the
' server accepted it. PostDados hands the text to ComunicarRestSharp, which builds the address
' from an enumMetodos description, sends the body and folds status code, status text and body (or
' an exception message) into a ClassRetornoHTTP. PostDados then parses that body as
' ClassRespostaSolleNix.RetornoAPI and returns True or throws. Comunicar performs the same
' exchange with HttpWebRequest, and both read the URL and key from the IntegracoesAtivas given to
' the constructor.
Imports System.ComponentModel
Imports System.IO
Imports System.Net
Imports Auxiliares
Imports Auxiliares.Publicas
Imports Auxiliares.clsEnum
Imports Integracao.API
Imports RestSharp

Public Class ClassSolleNixAPI

	Private oClassIntegracoes As ClassIntegracoes
	''' <summary>
	''' Supplies URL (base address) and Chave (bearer token) for every request.
	''' </summary>
	Private oIntegracoesDados As ClassIntegracoes.IntegracoesAtivas

	Public Sub New(poClassIntegracoes As ClassIntegracoes, poIntegracaoDados As ClassIntegracoes.IntegracoesAtivas)
		oClassIntegracoes = poClassIntegracoes
		oIntegracoesDados = poIntegracaoDados
	End Sub

	''' <summary>
	''' Each Description holds the HTTP verb and the relative path separated by a space, and members
	''' are looked up from enumFuncoes by name, so both enums must keep matching member names.
	''' </summary>
	Private Enum enumMetodos
		<Description("POST envia")> Envio
	End Enum

	Private Enum enumFuncoes
		<Description("Enviar")> Envio
	End Enum

#Region "Comunicar Servidor API"
	Private oAPI As HttpWebRequest = Nothing
	Private Function Comunicar(oenumFuncoes As enumFuncoes, sDadosEnvio As String) As ClassRetornoHTTP

		Dim sResponseFromServer As StreamReader = Nothing
		Dim oAPIRespostaRetorno As New ClassRetornoHTTP

		' Every path below overwrites these defaults: 999998 marks a WebException with no
		' response, 999999 any other exception.
		oAPIRespostaRetorno.RetornoCodigo = -1
		oAPIRespostaRetorno.RetornoMensagem = "Iniciando Comunicacao com Servidor"
		oAPIRespostaRetorno.APIRestResult = ""

		' ServicePointManager settings are process-wide, so forcing TLS 1.2 and dropping the
		' 100-continue handshake also affects later requests elsewhere in the application.
		Try
			'Enable TLS 1.2:
			ServicePointManager.Expect100Continue = False
			ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12

			Dim sUrl As String = oIntegracoesDados.URL
			Dim sEndereco As String
			Dim sMetodo As String

			' Example: enumFuncoes.Envio gives "Envio", then enumMetodos.Envio, then "POST envia",
			' read as verb "POST" and path "envia".
			sEndereco = clsEnum.ToDescriptionFromEnum(clsEnum.ToEnumFromString(Of enumMetodos)(oenumFuncoes.ToString))
			sMetodo = objSTR.RetString(sEndereco, " ", 1).Trim()
			sEndereco = objSTR.RetString(sEndereco, " ", 2).Trim()

			Select Case oenumFuncoes
				Case enumFuncoes.Envio
					Dim uriPost = New Uri(New Uri(sUrl), sEndereco)
					oAPI = WebRequest.Create(uriPost)
					oAPI.Timeout = 15000
					oAPI.CookieContainer = New CookieContainer()
			End Select

			oAPI.Method = sMetodo
			oAPI.Accept = "*/*"
			oAPI.ContentType = "application/json"
			oAPI.Headers.Add("Authorization", "Bearer " & oIntegracoesDados.Chave)

			' A blank payload sends no body; otherwise ContentLength must be set before
			' GetRequestStream is called.
			If Not sDadosEnvio.Trim = "" Then
				Dim byteArray As Byte() = Text.Encoding.UTF8.GetBytes(sDadosEnvio)

				oAPI.ContentLength = byteArray.Length
				Using dataStream = oAPI.GetRequestStream()
					dataStream.Write(byteArray, 0, byteArray.Length)
				End Using
			End If

			' GetResponse throws WebException for 4xx and 5xx, so error statuses are handled in
			' the catch; StatusCode is stored as its number, e.g. 200.
			Using response As HttpWebResponse = oAPI.GetResponse()
				sResponseFromServer = New StreamReader(response.GetResponseStream(), Text.Encoding.UTF8)
				oAPIRespostaRetorno.RetornoCodigo = response.StatusCode
				oAPIRespostaRetorno.RetornoMensagem = response.StatusDescription
				oAPIRespostaRetorno.APIRestResult = sResponseFromServer.ReadToEnd()
			End Using

		Catch ex As WebException

			' An error status still carries a response whose body becomes the API result; without
			' a response the exception message fills message and result under 999998.
			sResponseFromServer = Nothing
			Dim oHTTPResponse As HttpWebResponse = Nothing
			oHTTPResponse = ex.Response

			If Not oHTTPResponse Is Nothing Then
				oAPIRespostaRetorno.RetornoCodigo = oHTTPResponse.StatusCode
				oAPIRespostaRetorno.RetornoMensagem = oHTTPResponse.StatusDescription
				sResponseFromServer = New StreamReader(oHTTPResponse.GetResponseStream())
			End If

			If Not sResponseFromServer Is Nothing Then
				oAPIRespostaRetorno.APIRestResult = sResponseFromServer.ReadToEnd()
			Else
				oAPIRespostaRetorno.RetornoCodigo = 999998
				oAPIRespostaRetorno.RetornoMensagem = ex.Message
				oAPIRespostaRetorno.APIRestResult = ex.Message
			End If

		Catch ex As Exception
			' APIRestResult stays empty here, so callers get only the code and message.
			oAPIRespostaRetorno.RetornoCodigo = 999999
			oAPIRespostaRetorno.RetornoMensagem = ex.Message
		Finally
			If Not sResponseFromServer Is Nothing Then
				sResponseFromServer.Close()
			End If
		End Try

		Return oAPIRespostaRetorno

	End Function
    ''' <summary>
    ''' Same contract as Comunicar, but the verb is fixed by Method.POST, so only the path part of
    ''' the description is used.
    ''' </summary>
    Private Function ComunicarRestSharp(oenumFuncoes As enumFuncoes, sDadosEnvio As String) As ClassRetornoHTTP

        Dim sResponseFromServer As StreamReader = Nothing
        Dim oAPIRespostaRetorno As New ClassRetornoHTTP

        oAPIRespostaRetorno.RetornoCodigo = -1
        oAPIRespostaRetorno.RetornoMensagem = "Iniciando Comunicacao com Servidor"
        oAPIRespostaRetorno.APIRestResult = ""

        Try
            'Enable TLS 1.2:
            ServicePointManager.Expect100Continue = False
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12

            Dim sEndereco As String

            sEndereco = clsEnum.ToDescriptionFromEnum(clsEnum.ToEnumFromString(Of enumMetodos)(oenumFuncoes.ToString))
            sEndereco = objSTR.RetString(sEndereco, " ", 2).Trim()

            Dim oResult As IRestResponse
            Dim oRequest As New RestRequest(Method.POST)
            Dim oClient As New RestClient(New Uri(New Uri(oIntegracoesDados.URL), sEndereco))

            ' Same 15-second limit as in Comunicar.
            oClient.Timeout = 15000
            oRequest.AddHeader("Authorization", "Bearer " & oIntegracoesDados.Chave)
            oRequest.AddParameter("application/json", sDadosEnvio, "application/json", ParameterType.RequestBody)

            ' Execute reports transport failures in the response rather than throwing: they are
            ' thrown here, so the catch below reports them with their cause.
            oResult = oClient.Execute(oRequest)
            ' HTTP error statuses still arrive as Completed, so a 404 or 500 skips this throw and
            ' its code and body are returned like a success.
            If oResult.ResponseStatus <> ResponseStatus.Completed AndAlso oResult.ErrorException IsNot Nothing Then
                Throw oResult.ErrorException
            End If

            oAPIRespostaRetorno.APIRestResult = oResult.Content
            oAPIRespostaRetorno.RetornoCodigo = oResult.StatusCode
            oAPIRespostaRetorno.RetornoMensagem = oResult.StatusDescription

        Catch ex As WebException

            sResponseFromServer = Nothing
            Dim oHTTPResponse As HttpWebResponse = Nothing
            oHTTPResponse = ex.Response

            If Not oHTTPResponse Is Nothing Then
                oAPIRespostaRetorno.RetornoCodigo = oHTTPResponse.StatusCode
                oAPIRespostaRetorno.RetornoMensagem = oHTTPResponse.StatusDescription
                sResponseFromServer = New StreamReader(oHTTPResponse.GetResponseStream())
            End If

            If Not sResponseFromServer Is Nothing Then
                oAPIRespostaRetorno.APIRestResult = sResponseFromServer.ReadToEnd()
            Else
                oAPIRespostaRetorno.RetornoCodigo = 999998
                oAPIRespostaRetorno.RetornoMensagem = ex.Message
                oAPIRespostaRetorno.APIRestResult = ex.Message
            End If

        Catch ex As Exception
            oAPIRespostaRetorno.RetornoCodigo = 999999
            oAPIRespostaRetorno.RetornoMensagem = ex.Message
        Finally
            If Not sResponseFromServer Is Nothing Then
                sResponseFromServer.Close()
            End If
        End Try

        Return oAPIRespostaRetorno

    End Function


    ''' <summary>
    ''' Returns True only for status 200 with a non-empty body whose message contains "sucesso" in
    ''' any case; every other outcome throws, so False is never returned.
    ''' </summary>
    Public Function PostDados(sJSON As String) As Boolean

		Dim bRetorno As Boolean = False
		Dim oRetornoAPI As ClassRespostaSolleNix.RetornoAPI
		Dim oRetornoHTTP As ClassRetornoHTTP = ComunicarRestSharp(enumFuncoes.Envio, sJSON)

		If Not oRetornoHTTP Is Nothing Then

			oRetornoAPI = New ClassRespostaSolleNix.RetornoAPI()
			' Concatenating with "" turns Nothing into an empty string before Trim, so the
			' comparisons below need no null checks.
			oRetornoHTTP.APIRestResult = (oRetornoHTTP.APIRestResult & "").Trim
			oRetornoHTTP.RetornoMensagem = (oRetornoHTTP.RetornoMensagem & "").Trim

			If Not oRetornoHTTP.APIRestResult = String.Empty Then
				' A body that is not valid JSON for RetornoAPI is ignored here and handled by the
				' fallback below.
				Try
					oRetornoAPI = JSONWelsarel.CustomJavaScriptSerializer.JsonDeserialize(Of ClassRespostaSolleNix.RetornoAPI)(oRetornoHTTP.APIRestResult)
				Catch ex As Exception
				End Try
			End If

			' With no usable message the raw body becomes the message, so a plain-text reply
			' containing "sucesso" also passes; a 200 with body "ok" instead throws with "Erro:
			' 200" and "Mensagem API: ok".
			If oRetornoAPI Is Nothing OrElse
				(oRetornoAPI.message & "").Trim = String.Empty Then

				oRetornoAPI = New ClassRespostaSolleNix.RetornoAPI
				oRetornoAPI.message = If(oRetornoHTTP.APIRestResult = "", "Sem Reposta do Servidor (API)", oRetornoHTTP.APIRestResult)

			End If

			'200 - Ok: Operação realizada com sucesso.

			If oRetornoHTTP.RetornoCodigo = 200 AndAlso
				Not oRetornoHTTP.APIRestResult = String.Empty AndAlso
				oRetornoAPI.message.IndexOf("sucesso", StringComparison.InvariantCultureIgnoreCase) > -1 Then

				bRetorno = True

			Else
				' Empty status text or body lines are left out, so a 999999 failure shows only the
				' "Erro" and "Mensagem" lines.
				Throw New Exception("PostDados: " & vbNewLine &
									"Erro: " & oRetornoHTTP.RetornoCodigo.ToString() &
									If(Not oRetornoHTTP.RetornoMensagem = String.Empty, vbNewLine &
																						"Mensagem: " & oRetornoHTTP.RetornoMensagem, "") &
									If(Not oRetornoHTTP.APIRestResult = String.Empty, vbNewLine &
																						"Mensagem API: " & oRetornoHTTP.APIRestResult, ""))
			End If

		Else
			Throw New Exception("PostDados: " & "Sem Resposta de Comunicar()")
		End If

		Return bRetorno

	End Function

#End Region

End Class
