' Talks to two SEFAZ NF-e services over SOAP 1.2, authenticating with one certificate per Sefaz
' instance. The certificate comes either from the user's store, found by CNPJ, or from a .pfx
' file. The two public methods build their request XML as text and pass it to Enviar. Enviar wraps
' the request in the SOAP envelope, posts it with the certificate and returns the parsed reply.
' The manifest returns a cStat string, and the download returns a Documento whose text
' SalvarArquivo writes to disk.
Imports System.IO
Imports System.IO.Compression
Imports System.Net
Imports System.Security.Cryptography.X509Certificates
Imports System.Text
Imports System.Xml

''' <summary>
''' WSSefaz: the client of the SEFAZ NF-e web services that SefazDownLoad uses: the recipient's
''' manifest (NFeRecepcaoEvento4) and the download of an NF-e by its access key (NFeDistribuicaoDFe),
''' SOAP 1.2 with the store's certificate. Only the members SefazDownLoad calls. The setting
''' WSSEFAZ_SERVIDOR (environment), when given, replaces scheme and host of the service addresses,
''' e.g. http://127.0.0.1:8788 for the stand-in in stubs/Sefaz.
''' </summary>
Namespace Global.WSSefaz

    Public Class Sefaz

        ''' <summary>
        ''' Used both as the xmlns of the request elements and as the prefix of the SOAP service
        ''' namespaces ("/wsdl/...").
        ''' </summary>
        Private Const NFe As String = "http://www.portalfiscal.inf.br/nfe"
        Private ReadOnly oCertificado As X509Certificate2
        Private ReadOnly eAmbiente As Models.NFe.TAmb
        Private ReadOnly sUrlDistribuicao As String
        Private ReadOnly sUrlEvento As String
        Private ReadOnly sOrgao As String

        ''' <summary>A3: the certificate installed for this user whose subject holds the CNPJ.</summary>
        Public Sub New(CNPJ As Long, tpAmb As Models.NFe.TAmb, sUrlNFeDistribuicao As String, sUrlCTeDistribuicao As String, sUrlRecepcaoEvento As String, cOrgao As String)
            ' The CNPJ is padded to 14 digits, so 1234567000189 becomes "01234567000189", and the
            ' subject search below needs that full form.
            Me.New(CertificadoInstalado(CNPJ.ToString("00000000000000")), tpAmb, sUrlNFeDistribuicao, sUrlRecepcaoEvento, cOrgao)
        End Sub

        ''' <summary>A1: the certificate file (.pfx) and its password.</summary>
        Public Sub New(sArquivo As String, sSenha As String, tpAmb As Models.NFe.TAmb, sUrlNFeDistribuicao As String, sUrlCTeDistribuicao As String, sUrlRecepcaoEvento As String, cOrgao As String)
            ' The .pfx bytes are read here and handed on as Base64 together with the password.
            Me.New(DistNFe.Certificado.SelecionarCertificadoArquivo(Convert.ToBase64String(File.ReadAllBytes(sArquivo)), sSenha), tpAmb, sUrlNFeDistribuicao, sUrlRecepcaoEvento, cOrgao)
        End Sub

        Private Sub New(oCert As X509Certificate2, tpAmb As Models.NFe.TAmb, sDistribuicao As String, sEvento As String, cOrgao As String)
            oCertificado = oCert
            eAmbiente = tpAmb
            sUrlDistribuicao = sDistribuicao
            sUrlEvento = sEvento
            sOrgao = cOrgao
        End Sub

        ''' <summary>
        ''' Takes the first certificate in CurrentUser\My that has a private key and whose Subject
        ''' text contains the padded CNPJ. The store is closed by Finally even when the loop
        ''' returns, and the method throws when nothing matches.
        ''' </summary>
        Private Shared Function CertificadoInstalado(sCnpj As String) As X509Certificate2
            Dim oStore As New X509Store(StoreName.My, StoreLocation.CurrentUser)
            oStore.Open(OpenFlags.ReadOnly)
            Try
                For Each oCert As X509Certificate2 In oStore.Certificates
                    If oCert.HasPrivateKey AndAlso oCert.Subject.Contains(sCnpj) Then Return oCert
                Next
            Finally
                oStore.Close()
            End Try
            Throw New Exception("Certificado do CNPJ " & sCnpj & " não instalado.")
        End Function

        ''' <summary>Sends the recipient's event, signed with the certificate; returns the event's cStat.</summary>
        Public Function ManifestarNFeAsync(CNPJCPF As String, Chave As String, tpEvento As Models.NFe.TEventoInfEventoDetEventoDescEvento, nSeqEvento As Integer, xJust As String) As String
            ' The event Id is "ID" + tpEvento + key + 2-digit sequence: with tpEvento 210200 and
            ' nSeqEvento 1 it is "ID210200" & Chave & "01". The signature below refers to this
            ' same Id.
            Dim sId As String = "ID" & CInt(tpEvento) & Chave & nSeqEvento.ToString("00")
            ' Reads the XmlEnum name of the enum member by reflection, so ConfirmacaoDaOperação
            ' gives "Confirmacao da Operacao" for descEvento.
            Dim sDesc As String = CType(GetType(Models.NFe.TEventoInfEventoDetEventoDescEvento).GetField(tpEvento.ToString).GetCustomAttributes(GetType(Serialization.XmlEnumAttribute), False)(0), Serialization.XmlEnumAttribute).Name
            ' The values are concatenated into the XML as given. dhEvento is local time with its
            ' UTC offset, through the zzz specifier.
            Dim sEvento As String = "<envEvento xmlns=""" & NFe & """ versao=""1.00""><idLote>1</idLote><evento versao=""1.00""><infEvento Id=""" & sId & """>" &
                "<cOrgao>" & sOrgao & "</cOrgao><tpAmb>" & CInt(eAmbiente) & "</tpAmb><CNPJ>" & CNPJCPF & "</CNPJ><chNFe>" & Chave & "</chNFe>" &
                "<dhEvento>" & Now.ToString("yyyy-MM-ddTHH:mm:sszzz") & "</dhEvento><tpEvento>" & CInt(tpEvento) & "</tpEvento><nSeqEvento>" & nSeqEvento & "</nSeqEvento>" &
                "<verEvento>1.00</verEvento><detEvento versao=""1.00""><descEvento>" & sDesc & "</descEvento></detEvento></infEvento></evento></envEvento>"
            ' The infEvento element is signed with the certificate. DocumentElement.OuterXml drops
            ' the XML declaration, so the signed text can sit inside the SOAP body. An empty
            ' operation means the body carries nfeDadosMsg directly.
            Dim oRet As XmlDocument = Enviar(sUrlEvento, NFe & "/wsdl/NFeRecepcaoEvento4", AssinaturaXML.Assinatura.AssinarDocumento(sEvento, sId, "infEvento", oCertificado).DocumentElement.OuterXml, "")
            ' Returns the text of the last cStat element in document order.
            Return oRet.GetElementsByTagName("cStat", NFe)(oRet.GetElementsByTagName("cStat", NFe).Count - 1).InnerText
        End Function

        ''' <summary>The NF-e (nfeProc) of the access key, or Nothing when the service gives no full document.</summary>
        Public Function BaixarNFeAsync(cUF As String, CNPJCPF As String, Chave As String) As Documento
            ' This request is wrapped in an nfeDistDFeInteresse element around nfeDadosMsg.
            Dim oRet As XmlDocument = Enviar(sUrlDistribuicao, NFe & "/wsdl/NFeDistribuicaoDFe",
                "<distDFeInt xmlns=""" & NFe & """ versao=""1.01""><tpAmb>" & CInt(eAmbiente) & "</tpAmb><cUFAutor>" & cUF & "</cUFAutor><CNPJ>" & CNPJCPF & "</CNPJ>" &
                "<consChNFe><chNFe>" & Chave & "</chNFe></consChNFe></distDFeInt>", "nfeDistDFeInteresse")
            ' Nothing is returned when there is no cStat, or when the first one is not exactly
            ' "138".
            If oRet.GetElementsByTagName("cStat", NFe).Count = 0 OrElse oRet.GetElementsByTagName("cStat", NFe)(0).InnerText <> "138" Then Return Nothing
            ' Only docZip entries whose schema attribute starts with "procNFe" are unpacked, and
            ' the first match is returned. Each one is Base64, then GZip, then UTF-8 text.
            For Each oDoc As XmlElement In oRet.GetElementsByTagName("docZip", NFe)
                If oDoc.GetAttribute("schema").StartsWith("procNFe") Then
                    Using oZip As New GZipStream(New MemoryStream(Convert.FromBase64String(oDoc.InnerText)), CompressionMode.Decompress), oLer As New StreamReader(oZip, Encoding.UTF8)
                        Return New Documento(oLer.ReadToEnd())
                    End Using
                End If
            Next
            Return Nothing
        End Function

        Private Function Enviar(sUrl As String, sServico As String, sDados As String, sOperacao As String) As XmlDocument
            Dim sServidor As String = Environment.GetEnvironmentVariable("WSSEFAZ_SERVIDOR")
            If Not String.IsNullOrEmpty(sServidor) Then sUrl = sServidor.TrimEnd("/"c) & New Uri(sUrl).PathAndQuery
            Dim sCorpo As String = "<nfeDadosMsg xmlns=""" & sServico & """>" & sDados & "</nfeDadosMsg>"
            ' With an operation the body becomes <op xmlns=service><nfeDadosMsg
            ' xmlns=service>…</nfeDadosMsg></op>.
            If sOperacao <> "" Then sCorpo = "<" & sOperacao & " xmlns=""" & sServico & """>" & sCorpo & "</" & sOperacao & ">"
            Dim aEnvio As Byte() = Encoding.UTF8.GetBytes("<?xml version=""1.0"" encoding=""utf-8""?><soap12:Envelope xmlns:soap12=""http://www.w3.org/2003/05/soap-envelope""><soap12:Body>" & sCorpo & "</soap12:Body></soap12:Envelope>")
            Dim oReq As HttpWebRequest = CType(WebRequest.Create(sUrl), HttpWebRequest)
            oReq.Method = "POST"
            oReq.ContentType = "application/soap+xml; charset=utf-8"
            ' The same certificate used for signing is presented as the TLS client certificate.
            oReq.ClientCertificates.Add(oCertificado)
            Using oEnvio As Stream = oReq.GetRequestStream()
                oEnvio.Write(aEnvio, 0, aEnvio.Length)
            End Using
            Dim oRet As New XmlDocument
            ' GetResponse throws a WebException on an HTTP error status, so only a successful
            ' reply reaches Load.
            Using oResp As WebResponse = oReq.GetResponse(), oLer As Stream = oResp.GetResponseStream()
                oRet.Load(oLer)
            End Using
            Return oRet
        End Function

    End Class

    ''' <summary>A document the service gave, as its XML text.</summary>
    Public Class Documento

        Private ReadOnly sXml As String

        Public Sub New(sTexto As String)
            sXml = sTexto
        End Sub

        Public Sub SalvarArquivo(sArquivo As String)
            ' UTF8Encoding(False) writes the file without a byte-order mark.
            File.WriteAllText(sArquivo, sXml, New UTF8Encoding(False))
        End Sub

    End Class

    Namespace Models.NFe

        ''' <summary>Environment of the NF-e services (tpAmb).</summary>
        Public Enum TAmb
            ''' <summary>
            ''' Written into requests as CInt, so Produção goes out as tpAmb 1.
            ''' </summary>
            Produção = 1
        End Enum

        ''' <summary>The recipient's events, by tpEvento code; the XmlEnum is the event's descEvento.</summary>
        Public Enum TEventoInfEventoDetEventoDescEvento
            ''' <summary>
            ''' The numeric value is the tpEvento code and part of the event Id, and the XmlEnum
            ''' text becomes descEvento.
            ''' </summary>
            <Serialization.XmlEnum("Confirmacao da Operacao")> ConfirmacaoDaOperação = 210200
        End Enum

    End Namespace

End Namespace
