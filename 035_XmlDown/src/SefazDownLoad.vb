' Gets the XML of an NF-e by its access key. It reuses a file already in the configured download
' folder when one matches the key. Otherwise it loads the certificate settings, reopening the
' configuration dialog until they are complete, then sends a confirmation event and downloads the
' document through a Sefaz client. The result is saved as the key followed by ".xml". Certificate
' data moves between the methods in one DadosCertificado passed ByRef, so each step sees the
' values filled in by the previous one.
Imports System.IO
Imports System.Security.Cryptography.X509Certificates
Imports WSSefaz
Imports Auxiliares
Imports Almevik.ProPublicas

Public Class SefazDownLoad
    ''' <summary>
    ''' Returns True only when the dialog closes with OK. When given Nothing, it first builds and
    ''' loads a DadosCertificado so the form always receives an object to edit.
    ''' </summary>
    Public Shared Function ConfigurarCertificado(oTela As Form, ByRef oDadosCertificado As DadosCertificado, tpConexao As Auxiliar.TipoConexao) As Boolean
        Dim result As Boolean = False
        Try
            ' The Using block disposes the form even when ShowDialog throws.
            Using FormConfigurarCertificado = New FormConfigurarCertificado()
                If oDadosCertificado Is Nothing Then
                    Call GetConfiguracao(oTela, oDadosCertificado, tpConexao, "R")
                End If
                FormConfigurarCertificado.oDadosCertificado = oDadosCertificado
                FormConfigurarCertificado.tpConexao = tpConexao
                result = (FormConfigurarCertificado.ShowDialog(oTela) = DialogResult.OK)
            End Using
        Catch ex As Exception
            ' Only the message text of the inner exception is kept, prefixed with the method name.
            Throw New Exception("ConfigurarCertificado: " & vbCrLf & ex.Message)
        End Try
        Return result
    End Function
    ''' <summary>
    ''' LerGravar is passed unchanged to each Configuracao call, and every caller here passes "R". A
    ''' Nothing argument is replaced by empty file and password with Tipo "A1".
    ''' </summary>
    Public Shared Sub GetConfiguracao(oTela As Form, ByRef oDadosCertificado As DadosCertificado, tpConexao As Auxiliar.TipoConexao, LerGravar As String)
        Try
            If (oDadosCertificado Is Nothing) Then
                oDadosCertificado = New DadosCertificado With {.Arquivo = "", .Senha = "", .Tipo = "A1"}
            End If
            ' All three keys share the same section name and sCodLoja, so the type, file and
            ' password are stored side by side for each store code.
            Configuracao(oTela, "DLXMLNFeWelsarel", "Tipo Certificado", oDadosCertificado.Tipo, ConfiguracaoEnum.ckSisRecursive, "", sCodLoja, tpConexao, LerGravar)
            Configuracao(oTela, "DLXMLNFeWelsarel", "Arquivo Certificado", oDadosCertificado.Arquivo, ConfiguracaoEnum.ckSisRecursive, "", sCodLoja, tpConexao, LerGravar)
            Configuracao(oTela, "DLXMLNFeWelsarel", "Senha Certificado", oDadosCertificado.Senha, ConfiguracaoEnum.ckSisRecursive, "", sCodLoja, tpConexao, LerGravar)
        Catch ex As Exception
            Throw New Exception("GetConfiguracao: " & vbCrLf & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' The checks test length only, on the raw strings. A formatted CNPJ such as
    ''' "12.345.678/0001-90" is 18 characters long and is rejected, while 14 non-digit characters
    ''' pass.
    ''' </summary>
    Public Shared Function DownLoadXMLNFeWelsarel(oTela As Form, Chave As String, CNPJCPF As String, cUF As String, ByRef sFileXML As String, tpConexao As Auxiliar.TipoConexao) As Boolean
        Dim result As Boolean = False
        Try
            If String.IsNullOrWhiteSpace(cUF) Then Throw New ArgumentNullException("cUF")
            If cUF.Length <> 2 Then Throw New ArgumentException("O Código da UF deve ter dois Algarismos", "cUF")
            If String.IsNullOrWhiteSpace(CNPJCPF) Then Throw New ArgumentNullException("CNPJCPF")
            If CNPJCPF.Length <> 14 Then Throw New ArgumentException("O CNPJ deve ter 14 Algarismos", "CNPJCPF")
            If String.IsNullOrWhiteSpace(Chave) Then Throw New ArgumentNullException("Chave")
            If Chave.Length <> 44 Then Throw New ArgumentException("A Chave deve ter 44 Algarismos", "Chave")
            Dim oDadosCertificado As DadosCertificado
            ' If the configured path comes back blank, the fallback is CurDir() itself, not this
            ' XML subfolder.
            Dim PATH_XML_DOWNLOAD = Path.Combine(CurDir(), "XML")
            sFileXML = ""
            Configuracao(oTela, "XML", "PATH", PATH_XML_DOWNLOAD, ConfiguracaoEnum.Online, "", sCodLoja, tpConexao, "R")
            PATH_XML_DOWNLOAD = If(PATH_XML_DOWNLOAD, "").Trim
            If PATH_XML_DOWNLOAD = "" Then PATH_XML_DOWNLOAD = CurDir()
            If Not IO.Directory.Exists(PATH_XML_DOWNLOAD) Then
                IO.Directory.CreateDirectory(PATH_XML_DOWNLOAD)
            End If
            ' The pattern matches any .xml file whose name contains the key, not only "<key>.xml".
            ' The first file enumerated is used, and EnumerateFiles does not guarantee any order.
            Dim FilesXML = Directory.EnumerateFiles(PATH_XML_DOWNLOAD, "*" & Chave & "*.xml")
            If FilesXML.Any Then
                sFileXML = FilesXML(0)
                result = True
            Else
                ' VerificarDadosCertificado rebuilds the object from defaults anyway, so the reset
                ' only makes the starting state explicit.
                oDadosCertificado = Nothing
                If VerificarDadosCertificado(oTela, oDadosCertificado, tpConexao) Then
                    Dim WSSefaz As Sefaz
                    ' For "A3", the client is built from the CNPJ parsed as a Long, with no file
                    ' or password, so a non-numeric CNPJ throws here. Any other Tipo uses the
                    ' stored file and password.
                    If oDadosCertificado.Tipo = "A3" Then
                        WSSefaz = New Sefaz(Long.Parse(CNPJCPF),
                                            Models.NFe.TAmb.Produção,
                                            "https://www1.nfe.fazenda.gov.br/NFeDistribuicaoDFe/NFeDistribuicaoDFe.asmx",
                                            "https://www1.cte.fazenda.gov.br/CTeDistribuicaoDFe/CTeDistribuicaoDFe.asmx",
                                            "https://www.nfe.fazenda.gov.br/NFeRecepcaoEvento4/NFeRecepcaoEvento4.asmx",
                                            "91")
                    Else
                        WSSefaz = New Sefaz(oDadosCertificado.Arquivo,
                                            oDadosCertificado.Senha,
                                            Models.NFe.TAmb.Produção,
                                            "https://www1.nfe.fazenda.gov.br/NFeDistribuicaoDFe/NFeDistribuicaoDFe.asmx",
                                            "https://www1.cte.fazenda.gov.br/CTeDistribuicaoDFe/CTeDistribuicaoDFe.asmx",
                                            "https://www.nfe.fazenda.gov.br/NFeRecepcaoEvento4/NFeRecepcaoEvento4.asmx",
                                            "91")
                    End If
                    ' The confirmation event is sent before the download, and its result is not
                    ' checked here.
                    WSSefaz.ManifestarNFeAsync(CNPJCPF, Chave, Models.NFe.TEventoInfEventoDetEventoDescEvento.ConfirmacaoDaOperação, 1, Nothing)
                    Dim Documento = WSSefaz.BaixarNFeAsync(cUF, CNPJCPF, Chave)
                    ' When Nothing comes back, no file is written and the result stays False.
                    If Documento IsNot Nothing Then
                        sFileXML = Path.Combine(PATH_XML_DOWNLOAD, Chave & ".xml")
                        Documento.SalvarArquivo(sFileXML)
                        result = True
                    End If
                End If
            End If
        Catch ex As Exception
            ' Errors are shown in a message box instead of being thrown, so callers only ever
            ' receive False.
            result = False
            MessageBox.Show(oTela, "DownLoadXMLNFeWelsarel: " & vbCrLf & ex.Message, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Ignores the incoming object and starts from defaults plus stored settings. For example, Tipo
    ''' "A1" with an empty password keeps reopening the dialog until the user fills it in or
    ''' cancels. Tipo "A3" with an empty file path is accepted at once.
    ''' </summary>
    Public Shared Function VerificarDadosCertificado(oTela As Form, ByRef oDadosCertificado As DadosCertificado, tpConexao As Auxiliar.TipoConexao) As Boolean
        Dim result As Boolean = True
        Try
            oDadosCertificado = New DadosCertificado With {.Arquivo = "", .Senha = "", .Tipo = "A1"}
            GetConfiguracao(oTela, oDadosCertificado, tpConexao, "R")
            While (oDadosCertificado.Tipo = "" OrElse (oDadosCertificado.Tipo = "A1" AndAlso (oDadosCertificado.Arquivo = "" OrElse oDadosCertificado.Senha = "")))
                If Not ConfigurarCertificado(oTela, oDadosCertificado, tpConexao) Then
                    result = False
                    Exit While
                End If
            End While
            ' A blank password is turned into Nothing before the data reaches the Sefaz
            ' constructor.
            If oDadosCertificado.Senha = "" Then oDadosCertificado.Senha = Nothing
        Catch ex As Exception
            result = False
            oDadosCertificado = Nothing
            Throw New Exception("ConfigurarCertificado: " & vbCrLf & ex.Message)
        End Try
        Return result
    End Function
End Class
''' <summary>
''' Plain holder for the certificate type, file path and password, shared by reference between the
''' dialog and the download code.
''' </summary>
Public Class DadosCertificado
    Public Tipo As String
    Public Arquivo As String
    Public Senha As String
End Class
