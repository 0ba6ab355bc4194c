' Issues Brazilian bank slips (boletos) through a REST web API and saves the returned documents to
' disk. GeraBoleto normalizes tax IDs, postal codes and dates in a Boleto, posts it as form fields
' with RestSharp, and writes the created slip to a file. It returns the new slip's token through a
' DadosBoleto and reports errors through the Boleto itself. DownloadBoleto fetches a second copy
' by appending such a token to the site URL. Both methods authenticate with the account token
' taken from a Site and wrap any failure in a new Exception.
Imports System.Net
Imports System.IO
Imports System.Text

Imports RestSharp
Imports Auxiliares

Public Class ClassCloud

    ''' <summary>
    ''' Connection settings: sTokenConta is used both as the Basic-auth user name and as the token
    ''' header value. Both methods receive it ByVal, so their URL rewrites never reach the caller's
    ''' copy.
    ''' </summary>
    Public Structure Site
        Dim sUrl As String
        Dim sTokenConta As String
    End Structure

    ''' <summary>
    ''' Slip data sent by GeraBoleto; sEmissao and sVencimento may be given as yyyyMMdd and are
    ''' rewritten in place to yyyy-MM-dd. sErro and sHtml are outputs filled only when the API
    ''' rejects the request.
    ''' </summary>
    Public Structure Boleto
        Dim strConta As Conta
        Dim strBenificiario As Beneficiario
        Dim strPagador As Pagador
        Dim sEmissao As String
        Dim sVencimento As String
        Dim sDocumento As String
        Dim sNumero As String
        Dim sTitulo As String
        Dim sInstrucao As String
        Dim sErro As String
        Dim sHtml As String
        Dim dvalor As Decimal
        Dim iSequencial As Integer
    End Structure

    ''' <summary>
    ''' When sBanco is not a short number, GeraBoleto sends it as the account token and ignores the
    ''' other three fields and the beneficiary.
    ''' </summary>
    Public Structure Conta
        Dim sBanco As String
        Dim sAgencia As String
        Dim sNumero As String
        Dim sCarteira As String
    End Structure

    ''' <summary>
    ''' Output of GeraBoleto: sTokenBol is taken from the response Location header, and bExiste is
    ''' set when the API reports a slip with the same number.
    ''' </summary>
    Public Structure DadosBoleto
        Dim sTokenBol As String
        Dim bExiste As Boolean
    End Structure

    ''' <summary>
    ''' scprf takes a CPF or CNPJ as bare digits or already punctuated; GeraBoleto adds the
    ''' punctuation when no dot appears after position 0.
    ''' </summary>
    Public Structure Beneficiario
        Dim sNome As String
        Dim scprf As String
        Dim strEndereco As Endereco
    End Structure

    ''' <summary>
    ''' scep with 8 or more characters and no dash after position 0 gets a dash after its fifth
    ''' character.
    ''' </summary>
    Public Structure Endereco
        Dim scep As String
        Dim suf As String
        Dim slocalidade As String
        Dim sbairro As String
        Dim slogradouro As String
        Dim snumero As String
        Dim scomplemento As String
    End Structure

    Public Structure Pagador
        Dim sNome As String
        Dim scprf As String
        Dim strEndereco As Endereco
    End Structure

    ''' <summary>
    ''' Downloads the slip identified by sTokenBoleto into sPathDow and returns True when the file
    ''' has been written. Any failure is rethrown with the original message appended.
    ''' </summary>
    Public Shared Function DownloadBoleto(ByVal sTokenBoleto As String, ByVal sPathDow As String, ByVal strSite As ClassCloud.Site) As Boolean

        Dim sMeus As New WebClient
        Dim bToken As Byte()
        Dim sPath As New String(CType(String.Empty, Char()))

        Try
            DownloadBoleto = False

            ' Adds the download route only when it is not already in the URL. The Replace
            ' collapses the double slash that appears when the base URL ends with a slash.
            If strSite.sUrl.IndexOf("/boleto/2via/download/") <= 0 Then
                strSite.sUrl += "/boleto/2via/download/"
                strSite.sUrl = strSite.sUrl.Replace("//boleto", "/boleto")
            End If

            sMeus.Headers(HttpRequestHeader.ContentType) = "application/x-www-form-urlencoded"
            ' Basic credentials are the account token as user name and the literal "token" as
            ' password, Base64-encoded as "token:token".
            bToken = UTF8Encoding.UTF8.GetBytes(strSite.sTokenConta & ":token")
            sMeus.Headers(HttpRequestHeader.Authorization) = "Basic " & System.Convert.ToBase64String(bToken)

            ' An empty target falls back to boletos\Boleto.pdf under the current directory.
            If sPathDow = String.Empty Then sPathDow = CurDir() & "\boletos\Boleto.pdf"

            sPath = System.IO.Path.GetDirectoryName(sPathDow)

            If Not System.IO.Directory.Exists(sPath) Then System.IO.Directory.CreateDirectory(sPath)
            ' The old file is removed before the download writes the new one.
            If System.IO.File.Exists(sPathDow) Then System.IO.File.Delete(sPathDow)

            sMeus.DownloadFile(strSite.sUrl & sTokenBoleto, sPathDow)
            sMeus.Dispose()

            DownloadBoleto = True

        Catch ex As Exception
            Throw New Exception("Erro DownloadBoleto" & vbNewLine & ex.Message)
        Finally
            sMeus.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Sends one slip to the API and, on HTTP 201, saves the response body to sPath and optionally
    ''' opens it. sPath is ByRef and may be updated to the final file name. strBoleto is ByRef as
    ''' well, so the caller sees the normalized fields and any sErro or sHtml. Returns False on any
    ''' other status.
    ''' </summary>
    Public Shared Function GeraBoleto(ByRef strBoleto As Boleto, ByRef strDadosBol As DadosBoleto, ByVal strSite As Site, ByRef sPath As String, Optional ByVal bVisualiza As Boolean = False) As Boolean
        Dim Client As New RestClient
        Dim sHeader As New RestRequest

        Dim sBoleto As String = New String(CType(String.Empty, Char()))
        Dim sPathFile As String = New String(CType(String.Empty, Char()))
        Dim sPathLoad As String = New String(CType(String.Empty, Char()))

        Dim sFileHtml As String = New String(CType(String.Empty, Char()))
        Dim sFileEr As String = New String(CType(String.Empty, Char()))

        Try
            GeraBoleto = False

            If strBoleto.strBenificiario.scprf IsNot Nothing Then
                If strBoleto.strBenificiario.scprf <> String.Empty Then
                    ' An already punctuated value is left alone. An 11-digit value becomes a CPF,
                    ' for example 12345678901 to 123.456.789-01. A 14-digit value becomes a CNPJ,
                    ' for example 12345678000199 to 12.345.678/0001-99. Any other length passes
                    ' through unchanged.
                    If strBoleto.strBenificiario.scprf.IndexOf(".") <= 0 Then
                        If strBoleto.strBenificiario.scprf.Length = 11 Then
                            strBoleto.strBenificiario.scprf = strBoleto.strBenificiario.scprf.Substring(0, 3) & "." & strBoleto.strBenificiario.scprf.Substring(3, 3) & "." & strBoleto.strBenificiario.scprf.Substring(6, 3) & "-" & strBoleto.strBenificiario.scprf.Substring(9, 2)
                        ElseIf strBoleto.strBenificiario.scprf.Length = 14 Then
                            strBoleto.strBenificiario.scprf = strBoleto.strBenificiario.scprf.Substring(0, 2) & "." & strBoleto.strBenificiario.scprf.Substring(2, 3) & "." & strBoleto.strBenificiario.scprf.Substring(5, 3) & "/" & strBoleto.strBenificiario.scprf.Substring(8, 4) & "-" & strBoleto.strBenificiario.scprf.Substring(12, 2)
                        End If
                    End If
                End If
            End If

            If strBoleto.strPagador.scprf IsNot Nothing Then
                If strBoleto.strPagador.scprf <> String.Empty Then
                    ' Same CPF/CNPJ formatting as for the beneficiary, applied to the payer.
                    If strBoleto.strPagador.scprf.IndexOf(".") <= 0 Then
                        If strBoleto.strPagador.scprf.Length = 11 Then
                            strBoleto.strPagador.scprf = strBoleto.strPagador.scprf.Substring(0, 3) & "." & strBoleto.strPagador.scprf.Substring(3, 3) & "." & strBoleto.strPagador.scprf.Substring(6, 3) & "-" & strBoleto.strPagador.scprf.Substring(9, 2)
                        ElseIf strBoleto.strPagador.scprf.Length = 14 Then
                            strBoleto.strPagador.scprf = strBoleto.strPagador.scprf.Substring(0, 2) & "." & strBoleto.strPagador.scprf.Substring(2, 3) & "." & strBoleto.strPagador.scprf.Substring(5, 3) & "/" & strBoleto.strPagador.scprf.Substring(8, 4) & "-" & strBoleto.strPagador.scprf.Substring(12, 2)
                        End If
                    End If
                End If
            End If

            If strBoleto.strBenificiario.strEndereco.scep IsNot Nothing Then
                If strBoleto.strBenificiario.strEndereco.scep <> String.Empty Then
                    If strBoleto.strBenificiario.strEndereco.scep.Length >= 8 Then
                        If strBoleto.strBenificiario.strEndereco.scep.IndexOf("-") <= 0 Then
                            ' For example 01310100 becomes 01310-100. Characters past the eighth
                            ' are dropped.
                            strBoleto.strBenificiario.strEndereco.scep = strBoleto.strBenificiario.strEndereco.scep.Substring(0, 5) & "-" & strBoleto.strBenificiario.strEndereco.scep.Substring(5, 3)
                        End If
                    End If
                End If
            End If

            If strBoleto.strPagador.strEndereco.scep IsNot Nothing Then
                If strBoleto.strPagador.strEndereco.scep <> String.Empty Then
                    If strBoleto.strPagador.strEndereco.scep.Length >= 8 Then
                        If strBoleto.strPagador.strEndereco.scep.IndexOf("-") <= 0 Then
                            strBoleto.strPagador.strEndereco.scep = strBoleto.strPagador.strEndereco.scep.Substring(0, 5) & "-" & strBoleto.strPagador.strEndereco.scep.Substring(5, 3)
                        End If
                    End If
                End If
            End If

            If strBoleto.sVencimento IsNot Nothing Then
                If strBoleto.sVencimento <> String.Empty Then
                    ' Expects at least 8 characters in yyyyMMdd form. A shorter undashed value
                    ' makes Substring throw, which the outer Catch rewraps.
                    If strBoleto.sVencimento.IndexOf("-") <= 0 Then
                        strBoleto.sVencimento = strBoleto.sVencimento.Substring(0, 4) & "-" & strBoleto.sVencimento.Substring(4, 2) & "-" & strBoleto.sVencimento.Substring(6, 2)
                    End If
                End If
            End If

            If strBoleto.sEmissao IsNot Nothing Then
                If strBoleto.sEmissao <> String.Empty Then
                    If strBoleto.sEmissao.IndexOf("-") <= 0 Then
                        strBoleto.sEmissao = strBoleto.sEmissao.Substring(0, 4) & "-" & strBoleto.sEmissao.Substring(4, 2) & "-" & strBoleto.sEmissao.Substring(6, 2)
                    End If
                End If
            End If

            ' Removes a doubled slash before "api" in the path. The second Replace restores the
            ' scheme separator that the first one would turn into ":/api" when the host itself
            ' starts with "api".
            If strSite.sUrl.IndexOf("//api") > 0 Then strSite.sUrl = strSite.sUrl.Replace("//api", "/api").Replace(":/api", "://api")

            sHeader = New RestRequest(strSite.sUrl, Method.POST)
            sHeader.AddHeader("Authorization", "Basic " & System.Convert.ToBase64String(New UTF8Encoding().GetBytes(strSite.sTokenConta & ":token")))
            sHeader.AddHeader("Content-Type", "application/x-www-form-urlencoded")
            sHeader.AddHeader("Location", "/api/v1/boletos/" & strSite.sTokenConta)
            sHeader.AddHeader("X-BoletoCloud-Token", strSite.sTokenConta)
            sHeader.AddHeader("X-BoletoCloud-Version", "0.4.5")

            ' A numeric bank code under 7 characters means full account and beneficiary data are
            ' sent. Otherwise sBanco is sent as boleto.conta.token and the API is expected to know
            ' the account.
            If Publicas.objAUX.TestNumeroInt(strBoleto.strConta.sBanco) AndAlso strBoleto.strConta.sBanco.Length < 7 Then
                sHeader.AddParameter("boleto.conta.banco", strBoleto.strConta.sBanco)
                sHeader.AddParameter("boleto.conta.agencia", strBoleto.strConta.sAgencia)
                sHeader.AddParameter("boleto.conta.numero", strBoleto.strConta.sNumero)
                sHeader.AddParameter("boleto.conta.carteira", strBoleto.strConta.sCarteira)
                sHeader.AddParameter("boleto.beneficiario.nome", strBoleto.strBenificiario.sNome)
                sHeader.AddParameter("boleto.beneficiario.cprf", strBoleto.strBenificiario.scprf)
                sHeader.AddParameter("boleto.beneficiario.endereco.cep", strBoleto.strBenificiario.strEndereco.scep)
                sHeader.AddParameter("boleto.beneficiario.endereco.uf", strBoleto.strBenificiario.strEndereco.suf)
                sHeader.AddParameter("boleto.beneficiario.endereco.localidade", strBoleto.strBenificiario.strEndereco.slocalidade)
                sHeader.AddParameter("boleto.beneficiario.endereco.bairro", strBoleto.strBenificiario.strEndereco.sbairro)
                sHeader.AddParameter("boleto.beneficiario.endereco.logradouro", strBoleto.strBenificiario.strEndereco.slogradouro)
                sHeader.AddParameter("boleto.beneficiario.endereco.numero", strBoleto.strBenificiario.strEndereco.snumero)
                sHeader.AddParameter("boleto.beneficiario.endereco.complemento", strBoleto.strBenificiario.strEndereco.scomplemento)
            Else
                sHeader.AddParameter("boleto.conta.token", strBoleto.strConta.sBanco)
            End If

            sHeader.AddParameter("boleto.emissao", strBoleto.sEmissao)
            sHeader.AddParameter("boleto.vencimento", strBoleto.sVencimento)
            sHeader.AddParameter("boleto.documento", strBoleto.sDocumento)
            sHeader.AddParameter("boleto.numero", strBoleto.sNumero)
            ' A zero or negative sequence number is sent as an empty field rather than omitted.
            If strBoleto.iSequencial > 0 Then
                sHeader.AddParameter("boleto.sequencial", strBoleto.iSequencial)
            Else
                sHeader.AddParameter("boleto.sequencial", "")
            End If
            sHeader.AddParameter("boleto.titulo", strBoleto.sTitulo)
            Dim lstHeader As IList(Of Parameter)
            ' The value goes through the culture-dependent decimal ToString. Any comma separator
            ' is then changed to a point so the form field always uses a dot.
            sHeader.AddParameter("boleto.valor", CDec(Publicas.objAUX.FormatDec(strBoleto.dvalor, 2, True)).ToString.Replace(",", "."))
            sHeader.AddParameter("boleto.pagador.nome", strBoleto.strPagador.sNome)
            sHeader.AddParameter("boleto.pagador.cprf", strBoleto.strPagador.scprf)
            sHeader.AddParameter("boleto.pagador.endereco.cep", strBoleto.strPagador.strEndereco.scep)
            sHeader.AddParameter("boleto.pagador.endereco.uf", strBoleto.strPagador.strEndereco.suf)
            sHeader.AddParameter("boleto.pagador.endereco.localidade", strBoleto.strPagador.strEndereco.slocalidade)
            sHeader.AddParameter("boleto.pagador.endereco.bairro", strBoleto.strPagador.strEndereco.sbairro)
            sHeader.AddParameter("boleto.pagador.endereco.logradouro", strBoleto.strPagador.strEndereco.slogradouro)
            sHeader.AddParameter("boleto.pagador.endereco.numero", strBoleto.strPagador.strEndereco.snumero)
            sHeader.AddParameter("boleto.pagador.endereco.complemento", strBoleto.strPagador.strEndereco.scomplemento)
            sHeader.AddParameter("boleto.instrucao", strBoleto.sInstrucao)

            ' The base URL is set to the same address the request was built with.
            Client.BaseUrl = New Uri(strSite.sUrl)

            Dim response As IRestResponse = Client.Execute(sHeader)

            If response.StatusCode = HttpStatusCode.Created Then

                ' With no path given, the current directory plus a trailing backslash is used.
                ' GetDirectoryName then returns that directory itself.
                If sPath = String.Empty Then sPath = CurDir() & "\"
                sPathLoad = System.IO.Path.GetDirectoryName(sPath)

                If Not System.IO.Directory.Exists(sPathLoad) Then System.IO.Directory.CreateDirectory(sPathLoad)

                lstHeader = response.Headers.ToList
                For c As Integer = 0 To lstHeader.Count - 1
                    Select Case lstHeader(c).Name
                        Case "Location" : sBoleto = lstHeader(c).Value
                    End Select
                Next
                ' The Location header carries the created slip's API path. Stripping the fixed
                ' prefix leaves the token that DownloadBoleto appends to its URL.
                strDadosBol.sTokenBol = sBoleto.Replace("/api/v1/boletos/", "").Trim()

                sPathLoad = System.IO.Path.GetFileName(sPath)
                If sPathLoad = String.Empty Then
                    sPathFile = sPath & "\BOLETO\" & strBoleto.sDocumento & ".pdf"
                    sPath = sPathFile
                Else
                    sPathFile = sPath
                End If

                sPathLoad = System.IO.Path.GetDirectoryName(sPathFile)
                If Not String.IsNullOrEmpty(sPathLoad) AndAlso Not System.IO.Directory.Exists(sPathLoad) Then System.IO.Directory.CreateDirectory(sPathLoad)

                If System.IO.File.Exists(sPathFile) Then System.IO.File.Delete(sPathFile)
                ' The raw response body is written as the slip file, replacing any earlier file of
                ' the same name.
                If Not System.IO.File.Exists(sPathFile) Then System.IO.File.WriteAllBytes(sPathFile, response.RawBytes)

                Try
                    ' The external viewer is started and waited on. If Shell throws, for example
                    ' when the executable is not found, Process.Start opens the file with its
                    ' registered handler instead.
                    If bVisualiza Then Shell("AcroRd32.exe """ & sPath & """", AppWinStyle.MaximizedFocus, True, -1)
                Catch ex As Exception
                    Process.Start(sPath) ' Navegador ou PDF Leitor.
                End Try
                GeraBoleto = True
            Else

                ' Even on failure a Location header, if present, yields a token. In the conflict
                ' case this lets the caller reach the existing slip.
                lstHeader = response.Headers.ToList
                For c As Integer = 0 To lstHeader.Count - 1
                    If lstHeader(c).Name = "Location" Then
                        strDadosBol.sTokenBol = lstHeader(c).Value.ToString().Replace("/api/v1/boletos/", "")
                        Exit For
                    End If
                Next

                GeraBoleto = False
                ' An HTML error body is saved as BoletoErro.html in the current directory, and its
                ' path is returned in strBoleto.sHtml for display.
                If response.Content.ToString.IndexOf("html") >= 0 Then
                    sFileHtml = CurDir() & "\BoletoErro.html"
                    If System.IO.File.Exists(sFileHtml) Then System.IO.File.Delete(sFileHtml)
                    ' Encoding.Default writes with the system's ANSI code page, not UTF-8.
                    Dim writer As New StreamWriter(New FileStream(sFileHtml, FileMode.Create), System.Text.Encoding.[Default])
                    writer.Write(response.Content.ToString())
                    writer.Close()
                    writer.Dispose()
                    strBoleto.sHtml = sFileHtml

                    Try
                        If bVisualiza Then Shell("iexplore.exe """ & sFileHtml & """", AppWinStyle.MaximizedFocus, True, -1)
                    Catch ex As Exception
                        Process.Start(sFileHtml)
                    End Try
                Else
                    ' bExiste becomes True only when the duplicate-number message is found in the
                    ' body.
                    strDadosBol.bExiste = (response.Content.ToString.IndexOf("Conflito de dados, já existe um boleto com o mesmo número") > 1)
                    sFileEr = Publicas.objAUX.DesmontaJson(response.Content, "erro")
                    ' Extracts the text between the mensagem tags of the parsed "erro" element; 10
                    ' is the length of "<mensagem>". If either tag is absent, Substring throws and
                    ' the outer Catch rewraps it.
                    strBoleto.sErro = sFileEr.Substring(sFileEr.IndexOf("<mensagem>") + 10, sFileEr.IndexOf("</mensagem>") - (sFileEr.IndexOf("<mensagem>") + 10))
                End If
            End If

        Catch ex As Exception
            ' The prefix is joined to the original message with no separator.
            Throw New Exception("GeraBoleto" & ex.Message)
        End Try

    End Function

End Class
