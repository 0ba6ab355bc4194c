' Sends order data for a given CNPJ to a remote JSON API, authenticating with a bearer key taken
' from the integration record passed to the constructor. PostDados calls ComunicarRestSharp, which
' resolves the endpoint path from the enumMetodos description, posts the body and folds status,
' description and body into a ClassRetornoHTTP. Comunicar is a HttpWebRequest counterpart that
' also takes the HTTP verb from that description. Both communication methods report failures as
' numeric codes rather than exceptions, and PostDados turns any non-success into an exception.
Imports System.Net
Imports Auxiliares
Imports Integracao.API

Public Class ClassFarmaciasAPPAPI
	Private oClassIntegracoes As ClassIntegracoes
	Private oIntegracoesDados As ClassIntegracoes.IntegracoesAtivas
	''' <summary>
	''' Holds the request built by the latest Comunicar call and is replaced on each call.
	''' </summary>
	Private oAPI As System.Net.HttpWebRequest = Nothing

	Public Sub New(ByVal poClassIntegracoes As ClassIntegracoes, ByVal poIntegracaoDados As ClassIntegracoes.IntegracoesAtivas)
		oClassIntegracoes = poClassIntegracoes
		oIntegracoesDados = poIntegracaoDados
	End Sub

	Private Function Comunicar(ByVal oenumFuncoes As enumFuncoes, ByVal sDadosEnvio As String) As ClassRetornoHTTP
		Dim oRetorno As New ClassRetornoHTTP
		Dim readResponse As IO.StreamReader = Nothing
		Dim sUrlPadrao As String
		Dim sMetodoComunicacao As String
		Dim sFuncao As String
		Dim lBuffer() As Byte

		' Starting values; every path below overwrites the code, but the general Exception branch
		' leaves APIRestResult holding this start text.
		oRetorno.RetornoCodigo = -1
		oRetorno.APIRestResult = "Iniciando Comunicacao com Servidor"
		oRetorno.RetornoMensagem = ""

		Try

			System.Net.ServicePointManager.Expect100Continue = False
			' These ServicePointManager settings are process-wide, so they also apply to other
			' requests made by the application.
			System.Net.ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12

			sUrlPadrao = Me.oIntegracoesDados.URL
			' The enumFuncoes member is mapped to enumMetodos by name, so Pedido yields the
			' description "POST {cnpj}/orders".
			sFuncao = clsEnum.ToDescriptionFromEnum(clsEnum.ToEnumFromString(Of enumMetodos)(oenumFuncoes.ToString))
			' The first space-separated word is the verb ("POST"), and removing its first
			' occurrence leaves the path "{cnpj}/orders".
			sMetodoComunicacao = Mid(sFuncao, 1, sFuncao.Split(" ")(0).Length).Trim()
			' The path is resolved relative to the configured URL by standard URI rules, so a base
			' without a trailing slash loses its last segment.
			sFuncao = Replace(sFuncao, sMetodoComunicacao, "", , 1).Trim()

			'Montar URL e Requisição
			Me.oAPI = System.Net.HttpWebRequest.Create(New Uri(New Uri(sUrlPadrao), sFuncao))
			' Milliseconds, so 15 seconds.
			oAPI.Timeout = 15000
			oAPI.CookieContainer = New Net.CookieContainer()
			oAPI.Method = sMetodoComunicacao.Trim
			oAPI.Accept = "*/*"
			oAPI.ContentType = "application/json"
			oAPI.Headers.Add("Authorization", "Bearer " & oIntegracoesDados.Chave)

			' With an empty or blank body nothing is written and ContentLength is left unset.
			If sDadosEnvio.Trim = "" Then
			Else
				lBuffer = System.Text.Encoding.UTF8.GetBytes(sDadosEnvio)
				Me.oAPI.ContentLength = lBuffer.Length

				Using vBytesToSend As System.IO.Stream = Me.oAPI.GetRequestStream

					vBytesToSend.Write(lBuffer, 0, lBuffer.Length)
				End Using
			End If


			' GetResponse throws WebException for non-success statuses, which the catch below
			' handles by reading the error body.
			Using Response As HttpWebResponse = Me.oAPI.GetResponse
				readResponse = New System.IO.StreamReader(Response.GetResponseStream(), System.Text.Encoding.UTF8)
				oRetorno.RetornoCodigo = Response.StatusCode
				oRetorno.RetornoMensagem = Response.StatusDescription
				oRetorno.APIRestResult = readResponse.ReadToEnd
			End Using

		Catch exWeb As WebException
			readResponse = Nothing
			Dim retorno As System.Net.HttpWebResponse = Nothing
			' Response is Nothing when no HTTP reply arrived, such as a timeout or connection
			' failure, which leads to code 999998.
			retorno = exWeb.Response
			If retorno IsNot Nothing Then
				oRetorno.RetornoCodigo = CInt(retorno.StatusCode)
				oRetorno.RetornoMensagem = retorno.StatusDescription
				readResponse = New System.IO.StreamReader(retorno.GetResponseStream())
			End If

			If Not readResponse Is Nothing Then
				oRetorno.APIRestResult = readResponse.ReadToEnd()
			Else
				oRetorno.RetornoCodigo = 999998
				oRetorno.RetornoMensagem = exWeb.Message
				oRetorno.APIRestResult = exWeb.Message
			End If

		Catch ex As Exception
			' Any other failure yields 999999 with the exception message.
			oRetorno.RetornoCodigo = 999999
			oRetorno.RetornoMensagem = ex.Message
		Finally
			' Closing the reader also releases the error response stream opened in the
			' WebException branch.
			If Not readResponse Is Nothing Then
				readResponse.Close()
			End If
		End Try

		Return oRetorno
	End Function

	''' <summary>
	''' RestSharp variant used by PostDados; unlike Comunicar it substitutes the CNPJ into the path.
	''' </summary>
	Private Function ComunicarRestSharp(ByVal oenumFuncoes As enumFuncoes, ByVal sDadosEnvio As String, ByVal sCNPJ As String) As ClassRetornoHTTP
		Dim oRetorno As New ClassRetornoHTTP
		Dim readResponse As IO.StreamReader = Nothing

		Dim sFuncao As String

		oRetorno.RetornoCodigo = -1
		oRetorno.RetornoMensagem = "Iniciando Comunicacao com Servidor"
		oRetorno.APIRestResult = ""

		Dim httpResponse As RestSharp.IRestResponse

		Try

			System.Net.ServicePointManager.Expect100Continue = False
			System.Net.ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12

			sFuncao = clsEnum.ToDescriptionFromEnum(clsEnum.ToEnumFromString(Of enumMetodos)(oenumFuncoes.ToString))
			' RetString extracts the path part of the description, then "{cnpj}" is replaced, so
			' "POST {cnpj}/orders" with CNPJ 123 gives "123/orders".
			sFuncao = Publicas.objSTR.RetString(sFuncao, " ", 2).Trim().Replace("{cnpj}", sCNPJ)

			' The verb is fixed to POST regardless of the one written in the description.
			Dim objHTTPReq As New RestSharp.RestRequest(RestSharp.Method.POST)

			'Montar URL e Requisição
			Dim objHTTP As New RestSharp.RestClient(New Uri(New Uri(oIntegracoesDados.URL), sFuncao))

			objHTTP.Timeout = -1

			objHTTPReq.AddHeader("Authorization", "Bearer " & Me.oIntegracoesDados.Chave)

			' Sends sDadosEnvio as the raw JSON request body.
			objHTTPReq.AddParameter("application/json", sDadosEnvio, "application/json", RestSharp.ParameterType.RequestBody)

			httpResponse = objHTTP.Execute(objHTTPReq)

			oRetorno.APIRestResult = httpResponse.Content
			oRetorno.RetornoCodigo = httpResponse.StatusCode
			oRetorno.RetornoMensagem = httpResponse.StatusDescription

		Catch exWeb As WebException
			readResponse = Nothing
			Dim retorno As System.Net.HttpWebResponse = Nothing
			retorno = exWeb.Response
			If retorno IsNot Nothing Then
				oRetorno.RetornoCodigo = CInt(retorno.StatusCode)
				oRetorno.RetornoMensagem = retorno.StatusDescription
				readResponse = New System.IO.StreamReader(retorno.GetResponseStream())
			End If

			If Not readResponse Is Nothing Then
				oRetorno.APIRestResult = readResponse.ReadToEnd()
			Else
				oRetorno.RetornoCodigo = 999998
				oRetorno.RetornoMensagem = exWeb.Message
				oRetorno.APIRestResult = exWeb.Message
			End If

		Catch ex As Exception
			oRetorno.RetornoCodigo = 999999
			oRetorno.RetornoMensagem = ex.Message
		Finally
			If Not readResponse Is Nothing Then
				readResponse.Close()
			End If
		End Try

		Return oRetorno
	End Function

	''' <summary>
	''' Returns True on success and throws otherwise, so a completed call always returns True.
	''' </summary>
	Public Function PostDados(ByVal sJSON As String, ByVal sCNPJ As String) As Boolean
		Dim bRetorno As Boolean
		Dim oRetornoAPI As ClassRespostaFarmaciasAPP.RetornoAPI
		Dim oRetornoHTTP As ClassRetornoHTTP

		bRetorno = False

		oRetornoHTTP = Me.ComunicarRestSharp(enumFuncoes.Pedido, sJSON, sCNPJ)

		If Not oRetornoHTTP Is Nothing Then

			oRetornoAPI = New ClassRespostaFarmaciasAPP.RetornoAPI

			' Nulls become empty strings so the comparisons below never meet Nothing.
			oRetornoHTTP.APIRestResult = If(oRetornoHTTP.APIRestResult Is Nothing, "", oRetornoHTTP.APIRestResult).Trim
			oRetornoHTTP.RetornoMensagem = If(oRetornoHTTP.RetornoMensagem Is Nothing, "", oRetornoHTTP.RetornoMensagem).Trim


			If oRetornoHTTP.APIRestResult <> String.Empty Then

				Try
					' Parse errors are ignored, leaving the empty RetornoAPI created above.
					oRetornoAPI = JSONWelsarel.CustomJavaScriptSerializer.JsonDeserialize(Of ClassRespostaFarmaciasAPP.RetornoAPI)(oRetornoHTTP.APIRestResult)
				Catch ex As Exception
				End Try

			End If

			' Without a usable message, the raw body stands in, so a non-JSON body containing
			' "sucesso" can still count as success.
			If (oRetornoAPI Is Nothing) OrElse If(oRetornoAPI.message Is Nothing, "", oRetornoAPI.message).Trim() = String.Empty Then

				oRetornoAPI = New ClassRespostaFarmaciasAPP.RetornoAPI
				oRetornoAPI.message = If(oRetornoHTTP.APIRestResult = "", "Sem Reposta do Servidor (API)", oRetornoHTTP.APIRestResult)

			End If

			' Example: status 200 with {"message":"Pedido criado com sucesso"} succeeds; status
			' 400, or 200 with a message lacking "sucesso", throws.
			If oRetornoHTTP.RetornoCodigo = 200 _
						AndAlso
					oRetornoHTTP.APIRestResult <> String.Empty _
						AndAlso
					oRetornoAPI.message.IndexOf("sucesso", StringComparison.InvariantCultureIgnoreCase) > -1 Then

				bRetorno = True

			Else
				' The error text carries the code, then the status description and raw body when
				' present, each on its own line.
				Throw New Exception("PostDados: " &
							vbNewLine &
							"Erro: " &
							oRetornoHTTP.RetornoCodigo.ToString() &
							If(oRetornoHTTP.RetornoMensagem <> String.Empty, vbNewLine & "Mensagem: " & oRetornoHTTP.RetornoMensagem, "") &
							If(oRetornoHTTP.APIRestResult <> String.Empty, vbNewLine & "Mensagem API: " & oRetornoHTTP.APIRestResult, ""))

			End If

		Else
			Throw New Exception("PostDados: Sem Resposta de Comunicar()")
		End If

		Return bRetorno
	End Function

	''' <summary>
	''' Members must share names with enumMetodos, since Comunicar and ComunicarRestSharp look the
	''' route up by name.
	''' </summary>
	Private Enum enumFuncoes
		<ComponentModel.Description("Criar Pedido")> Pedido
		<ComponentModel.Description("Listar Pedidos")> ListaPedidos
		<ComponentModel.Description("Atualiza Pedido")> PedidoAtualizar
	End Enum

	''' <summary>
	''' Each description is "VERB path"; placeholders in braces are filled in before the request is
	''' sent.
	''' </summary>
	Private Enum enumMetodos
		<ComponentModel.Description("POST {cnpj}/orders")> Pedido
		<ComponentModel.Description("GET {cnpj}/orders")> ListaPedidos
		<ComponentModel.Description("PATCH {cnpj}/orders/{ordercode}")> PedidoAtualizar
	End Enum
End Class
