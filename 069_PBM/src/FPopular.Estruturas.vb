' Holds return-code checks, a request builder and the data structures and SOAP client setup used
' by the FPopular side of the program. Solicitacao validates the beneficiary and prescription
' fields, asks a gbas instance for the request data through either a batch script or the native
' library, logs the call and disposes the instance. WSFP keeps one shared service client, one
' shared binding and one shared credentials object. The first IniciarWS call builds the client;
' every later call only overwrites the credentials, so callers read oUSU after IniciarWS.
Partial Public Class FPopular

    ''' <summary>
    ''' True only when the code has at least two characters and starts with "00" or "01"; Nothing or
    ''' a one-character code gives False, e.g. "01ABC" gives True and "02" gives False.
    ''' </summary>
    Private Shared Function RetornoOk(ByVal sCodigo As String) As Boolean
        Return sCodigo IsNot Nothing AndAlso sCodigo.Length >= 2 AndAlso (sCodigo.Substring(0, 2) = "00" OrElse sCodigo.Substring(0, 2) = "01")
    End Function
    Public Shared Function RetornoOkProduto(ByVal sCodigo As String) As Boolean
        RetornoOkProduto = False
        If Not String.IsNullOrEmpty(sCodigo) Then
            ' Keeps only the piece that RetString returns for separator "-" and position 1,
            ' trimmed.
            sCodigo = Auxiliares.Publicas.objSTR.RetString(sCodigo, "-", 1).Trim
            ' PadRight(10) makes Substring(0, 2) safe for short input: "0" becomes "0" plus
            ' spaces, the first two characters "0 " trim to "0", and the result is False.
            sCodigo = sCodigo.PadRight(10).Substring(0, 2).Trim
            RetornoOkProduto = (sCodigo = "00")
        End If
    End Function

    ''' <summary>
    ''' Throws with a "Solicitacao - " prefix on any validation or gbas failure. It returns an empty
    ''' string only when gbas returns nothing and has no message to report.
    ''' </summary>
    Private Shared Function Solicitacao(ByVal sTerminal As String, ByVal sCpf As String, ByVal sCnpj As String, ByVal sCrm As String, ByVal sUfCrm As String, ByVal sDtEmis As String) As String
        Dim oGBA As PBM.gbas = Nothing
        Try

            'Verificando se existe DNA
            Solicitacao = String.Empty
            ' In VB, comparing Nothing with String.Empty is True, so a missing value is rejected
            ' the same way as an empty one.
            If sCpf = String.Empty Then Throw New Exception("Campo CPF esta Vazio")
            If sCnpj = String.Empty Then Throw New Exception("Campo CNPJ esta Vazio")
            If sCrm = String.Empty Then Throw New Exception("Campo CRM esta Vazio")
            If sUfCrm = String.Empty Then Throw New Exception("Campo UF esta Vazio")
            If sDtEmis = String.Empty Then Throw New Exception("Campo Data de Emissão esta Vazio")

            oGBA = New PBM.gbas()
            Dim sLog As String
            ' The relative path is resolved against the current directory, so the choice between
            ' the batch script and the DLL depends on the working folder at run time.
            If IO.File.Exists("dnaviamsdos.txt") Then
                sLog = "PegarSolicitacao-DNA (MS-DOS): "
                ' Arguments go in gbas order (CNPJ, CPF, CRM, UF, date), which differs from this
                ' method's own parameter order.
                Solicitacao = oGBA.PegarSolicitacaoExe(sCnpj, sCpf, sCrm, sUfCrm, sDtEmis)
            Else
                sLog = "PegarSolicitacao-DNA (DLL): "
                Solicitacao = oGBA.PegarSolicitacao(sCnpj, sCpf, sCrm, sUfCrm, sDtEmis)
            End If

            ' The log line records every input value whichever path was taken, and CriaLog runs
            ' before the result is checked, so failed calls are logged too.
            sLog &= "[CNPJ=" & sCnpj & "] [CPF=" & sCpf & "] [CRM=" & sCrm & "] [UFCRM=" & sUfCrm & "] [DTEMIS=" & sDtEmis & "]"
            Call PBM.ClassPBM.CriaLog(sLog, "Y", sTerminal, "F")

            'Validando o Retorno.
            If Solicitacao = String.Empty AndAlso oGBA.UltimaMensagem <> String.Empty Then Throw New Exception("[GAS] " & oGBA.UltimaMensagem)

        Catch Ex As Exception
            ' The validation messages thrown above also pass through here, so the caller always
            ' sees the "Solicitacao - " prefix on a new line.
            Throw New Exception("Solicitacao - " & vbNewLine & Ex.Message)
        Finally
            ' Runs on both success and failure, so the gbas instance is released even when a
            ' validation exception is thrown.
            If oGBA IsNot Nothing Then oGBA.Dispose()
        End Try
    End Function

#Region " Funções Auxiliares "

    Public Structure IdentificacaoF
        Public sFCpf As String
        Public sFCnpj As String
        Public sFCrm As String
        Public sFUFCrm As String
        Public sFDtEmis As String
        Public sFDnaEstacao As String
    End Structure

    Public Structure SolicitacaoF
        Public sFCodigoFar As String
        Public sFCpf As String
        Public sFCnpj As String
        Public sFCrm As String
        Public sFUFCrm As String
        Public sFDtEmis As String
        Public sFDnaEstacao As String
        Public sFLoginFar As String
        Public sFSenhaFar As String
        Public sFLoginVen As String
        Public sFSenhaVen As String
    End Structure

    Public Structure RecebimentoF
        Public sFLoginFar As String
        Public sFSenhaFar As String
        Public sFLoginVen As String
        Public sFSenhaVen As String
    End Structure

    Public Structure EstornoF
        Public sFCnpj As String
        Public sFLoginFar As String
        Public sFSenhaFar As String
        Public sFLoginVen As String
        Public sFSenhaVen As String
    End Structure

    Public Structure AutorizacaoF
        Public sFCodigoFar As String
        Public sFLoginFar As String
        Public sFSenhaFar As String
        Public sFLoginVen As String
        Public sFSenhaVen As String
    End Structure

#End Region

#Region " Resultado "

    Public Structure ConfirmacaoAutorizacaoF
        Public sFCodigoRet As String
        Public sFCodigoSol As String
        Public sFNome As String
        Public sFStatus As String
    End Structure

    Public Structure ConfirmacaoEstornoF
        Public sFCodigoRet As String
    End Structure

    Public Structure ConfirmacaoRecebimentoF
        Public sFCodigoRet As String
        Public sFStatus As String
    End Structure

#End Region

    ''' <summary>
    ''' Prices and quantities are Decimal. The PosEstorno fields hold values separate from the
    ''' original prices.
    ''' </summary>
    Public Structure MedicamentoF
        Public sFinAutorizacaoMedicamento As String
        Public sFdsUnidApresentacao As String
        Public dFvlPrecoSubsidiado As Decimal
        Public dFvlPrecoSubsidiadoMS As Decimal
        Public dFvlPrecoSubsidiadoPaciente As Decimal
        Public sFinAutorizacaoEstorno As String
        Public dFqtDevolvida As Decimal
        Public dFqtEstornada As Decimal
        Public dFqtPrescrita As Decimal
        Public dFqtSolicitada As Decimal
        Public sFstatusTransacao As String
        Public dFvlPrecoSubsidiadoPacientePosEstorno As Decimal
        Public dFvlrSubsidiadoMSPosEstorno As Decimal
        Public dFvlrTotalVendaPosEstorno As Decimal
    End Structure

    Public Class WSFP

        ''' <summary>
        ''' Shared across all callers: every IniciarWS call overwrites these credentials, so the
        ''' last caller's login is the one in effect.
        ''' </summary>
        Public Shared oUSU As wsFPopular.UsuarioFarmaciaDTO = Nothing
        Public Shared fpPopular As wsFPopular.ServicoSolicitacaoWSClient = Nothing
        Private Shared _bHomol As Boolean = False

        ''' <summary>
        ''' Created once and reused. Its settings are applied only when the client is created.
        ''' </summary>
        Private Shared oBinding As System.ServiceModel.BasicHttpBinding = Nothing

        ''' <summary>
        ''' Returns the same shared client on every call; only the first call, or a call after
        ''' fpPopular is cleared, creates the client.
        ''' </summary>
        Public Shared Function IniciarWS(ByVal sUserFar As String, ByVal sPassFar As String, ByVal sUserVen As String, ByVal sPassVen As String, ByVal sTerminal As String) As wsFPopular.ServicoSolicitacaoWSClient
            Dim strEndpoint As System.ServiceModel.EndpointAddress = Nothing
            Dim sLog As String = ""

            Try

                If fpPopular Is Nothing Then
                    ' Sets the allowed TLS versions for the whole process, not just this client.
                    System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls Or System.Net.SecurityProtocolType.Tls11 Or System.Net.SecurityProtocolType.Tls12

                    If oBinding Is Nothing Then oBinding = New System.ServiceModel.BasicHttpBinding(New System.ServiceModel.BasicHttpSecurityMode())
                    With oBinding
                        .Name = "WebWorkerSoap"
                        .CloseTimeout = TimeSpan.FromMinutes(1)
                        .OpenTimeout = TimeSpan.FromMinutes(1)
                        .ReceiveTimeout = TimeSpan.FromMinutes(4)
                        .SendTimeout = TimeSpan.FromMinutes(1)
                        ' Transport security needs an https address, which is why the endpoint
                        ' below must use https.
                        .Security.Mode = System.ServiceModel.BasicHttpSecurityMode.Transport
                    End With

                    Dim sAux As String = ""
                    ' Reads the URL from configuration into sAux by reference; a blank result
                    ' falls back to the built-in service address.
                    Call Almevik.ProPublicas.Configuracao(Nothing, "Farmacia Popular", "URL", sAux, Almevik.ProPublicas.ConfiguracaoEnum.Usuario, String.Empty, Almevik.ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.ADM, "R")
                    If sAux = "" Then sAux = "https://farmaciapopular-autorizador.saude.gov.br/farmaciapopular-autorizador/services/ServicoSolicitacaoWS?wsdl"

                    ' The address used for the endpoint is the service itself, not its metadata,
                    ' e.g. "...ServicoSolicitacaoWS?wsdl" becomes "...ServicoSolicitacaoWS".
                    sAux = sAux.Replace("?wsdl", "")
                    sLog = ">> URL      " & vbTab & sAux

                    strEndpoint = New System.ServiceModel.EndpointAddress(sAux)

                    fpPopular = New wsFPopular.ServicoSolicitacaoWSClient(oBinding, strEndpoint)

                    ' The callback replaces the process-wide certificate check, so it affects
                    ' every HTTPS connection the process opens, not only this service.
                    System.Net.ServicePointManager.ServerCertificateValidationCallback =
                    New System.Net.Security.RemoteCertificateValidationCallback(AddressOf ValidateServerCertificate)

                End If
                If oUSU Is Nothing Then oUSU = New wsFPopular.UsuarioFarmaciaDTO()

                With oUSU
                    .usuarioFarmacia = sUserFar
                    .senhaFarmacia = sPassFar

                    .usuarioVendedor = sUserVen
                    .senhaVendedor = sPassVen
                End With

                Return fpPopular

            Catch Ex As Exception

                sLog = "WSFP-IniciarWS - " & vbNewLine & Ex.Message
                Throw New Exception(sLog)

            Finally
                ' sLog is set only when the client is created or an error occurs, so repeated
                ' successful calls write no log entry.
                If Not String.IsNullOrEmpty(sLog) Then Call PBM.ClassPBM.CriaLog(sLog, "K", sTerminal, "F")
            End Try

        End Function

        Public Shared Function ValidateServerCertificate(ByVal sender As Object, ByVal certificate As System.Security.Cryptography.X509Certificates.X509Certificate, ByVal chain As System.Security.Cryptography.X509Certificates.X509Chain, ByVal sslPolicyErrors As System.Net.Security.SslPolicyErrors) As Boolean
            ' A certificate is accepted only when there are no SSL policy errors at all; a name
            ' mismatch or chain problem causes rejection.
            Return sslPolicyErrors = System.Net.Security.SslPolicyErrors.None
        End Function

    End Class


End Class
