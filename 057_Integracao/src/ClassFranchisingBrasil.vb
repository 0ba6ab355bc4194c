Imports System.Net
Imports System.Text
Imports System.Web.Script.Serialization

''' <summary>
''' The loyalty programme's service (the store's setting gives its address, sApi): the discount of
''' a loyal customer's product, and the sales and returns sent to it. Every message is the JSON of
''' its structure, posted to the address plus "desconto", "venda" or "devolucao"; the service
''' answers a JSON object whose first value is "OK" when it took the message.
''' </summary>
Public Class ClassFranchisingBrasil

    Public Enum FormaDesconto
        Fidelidade = 3
    End Enum

    Public Structure Comunicacao
        Public sApi As String
        Public sBandeira As String
    End Structure

    Public Structure Cliente
        Public scpf, scartao, snome, snascimento, ssex, semail, sendereco, inumero, sbairro, scep, scidade, sestado, sddd, scelular As String
        Public ifidelidade As Integer
    End Structure

    Public Structure Vendedor
        Public sCodVen As String
        Public sDscVen As String
    End Structure

    Public Structure Produto
        Public sean, sproduto, sfim_tratamento As String
        Public iquantidade As Decimal
        Public dvalor_custo, dvalor_base, dvalor_final As Decimal
    End Structure

    Public Structure DescProd
        Public sCpf, sCartao, sEan As String
        Public ifidelidade As Integer
        Public Dvenda, dDesconto As Decimal
    End Structure

    Public Class DadosDesconto
        Public strComunicacao As Comunicacao
        Public strProd As DescProd
    End Class

    Public Class DadosVenda
        Public sNroVenda, sDtaVenda, sTipoPagto, sCupom As String
        Public dValor As Decimal
        Public strComunicacao As Comunicacao
        Public strVendedor As Vendedor
        Public strCli As Cliente
        Public lsProd As List(Of Produto)
    End Class

    Public Class DadosDevolucao
        Public sNroVenda, sDtaVenda, sTipoPagto As String
        Public dValor, dVlrDevol As Decimal
        Public strComunicacao As Comunicacao
        Public lsProd As List(Of Produto)
    End Class

    ''' <summary>The discount % the service gives the product, or 0 when it gives none or can't be reached.</summary>
    Public Shared Function Desconto(strDados As DadosDesconto) As Decimal
        Dim sbRet As New StringBuilder
        If Not Envia(strDados.strComunicacao, "desconto", New JavaScriptSerializer().Serialize(strDados.strProd), sbRet) Then Return 0
        Dim oValor As Object = Nothing
        If Resposta(sbRet).TryGetValue("desconto", oValor) Then Return Convert.ToDecimal(oValor, Globalization.CultureInfo.InvariantCulture)
        Return 0
    End Function

    ''' <summary>Sends the sale: sbEnvio gets the message (kept by the caller to resend), sbCupom the service's text for the receipt.</summary>
    Public Shared Function Venda(strVenda As DadosVenda, sbEnvio As StringBuilder, sbCupom As StringBuilder) As Boolean
        sbEnvio.Clear().Append(New JavaScriptSerializer().Serialize(strVenda))
        Dim sbRet As New StringBuilder
        If Not Envia(strVenda.strComunicacao, "venda", sbEnvio.ToString, sbRet) Then Return False
        Dim oCupom As Object = Nothing
        If Resposta(sbRet).TryGetValue("cupom", oCupom) Then sbCupom.Append(oCupom)
        Return True
    End Function

    ''' <summary>Sends the return: sbEnvio gets the message, kept by the caller to resend.</summary>
    Public Shared Function Devolucao(strDevolucao As DadosDevolucao, sbEnvio As StringBuilder) As Boolean
        sbEnvio.Clear().Append(New JavaScriptSerializer().Serialize(strDevolucao))
        Return Envia(strDevolucao.strComunicacao, "devolucao", sbEnvio.ToString, New StringBuilder)
    End Function

    ''' <summary>Sends sbEnvio to the address strCom.sApi (http:// when it names no scheme) with sMetodo; sbRet gets the answer. False when the service can't be reached.</summary>
    Public Shared Function Comunica(strCom As Comunicacao, sbEnvio As StringBuilder, sbRet As StringBuilder, sMetodo As String) As Boolean
        Try
            Using oCliente As New WebClient With {.Encoding = Encoding.UTF8}
                oCliente.Headers(HttpRequestHeader.ContentType) = "application/json"
                If Not String.IsNullOrEmpty(strCom.sBandeira) Then oCliente.Headers("bandeira") = strCom.sBandeira
                ' The settings give the address as host:port (the default 127.0.0.1:8000) or with its scheme.
                sbRet.Clear().Append(oCliente.UploadString(If(strCom.sApi.Contains("://"), "", "http://") & strCom.sApi, sMetodo, sbEnvio.ToString))
            End Using
            Return True
        Catch ex As WebException
            sbRet.Clear().Append(ex.Message)
            Return False
        End Try
    End Function

    Private Shared Function Envia(strCom As Comunicacao, sFuncao As String, sJson As String, sbRet As StringBuilder) As Boolean
        If String.IsNullOrEmpty(strCom.sApi) Then Return False
        strCom.sApi = strCom.sApi.TrimEnd("/"c) & "/" & sFuncao
        Return Comunica(strCom, New StringBuilder(sJson), sbRet, "POST") AndAlso
               String.Equals(CStr(Resposta(sbRet).Values.FirstOrDefault()), "OK", StringComparison.OrdinalIgnoreCase)
    End Function

    Private Shared Function Resposta(sbRet As StringBuilder) As Dictionary(Of String, Object)
        Try
            Return If(New JavaScriptSerializer().Deserialize(Of Dictionary(Of String, Object))(sbRet.ToString), New Dictionary(Of String, Object))
        Catch ex As ArgumentException
            Return New Dictionary(Of String, Object)
        End Try
    End Function

End Class
