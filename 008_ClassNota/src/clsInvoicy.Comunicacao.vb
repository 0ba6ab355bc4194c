' Sends Invoicy documents, here an NF-e number-range inutilização, by one of three routes picked
' by _enumTipoIntegracao: a SOAP call (ComunicarWS), a file dropped in a connector folder and
' polled for a reply (ComunicarConector with AguardarRetornoConector), or no send at all in
' Simulador mode. WS.Comunicar stores the request XML on strResposta and chooses the route. Each
' reply is parsed document by document into clsXML and copied onto strResposta. A shared Finally
' then turns SitCodigoSefaz and RetornoOk into Status "0", "-10" or "-1". Every send route reads
' the shared WS._strCfg, which BuscarDadosWS fills from store settings or an INI file, and each
' exchange is appended to a log through CriaLog.
Imports System.IO

Imports ClassNota.wsInvoicy
Imports System.Xml.Serialization
Imports System.Net
Imports System.Text
Imports ClassNota.clsResposta
Imports System.Xml

Partial Public Class clsInvoicy

    ''' <summary>
    ''' Returns True only when WS.Comunicar does. On success it overwrites the Status that Comunicar
    ''' set (for example "0") with "999999", so callers see that code for a finished inutilização.
    ''' Any exception, including a failed file write after a good send, gives Status "-999999" and
    ''' False.
    ''' </summary>
    Public Shared Function XMLInutilizacao(oAguarde As FormAguarde,
                                           strEnvio As ClassPublicas.strEnvio,
                                           ByRef strResposta As ClassPublicas.strResposta) As Boolean
        Dim iRetorno As Boolean = False
        Try
            oAguarde.sTpMsg = "999"
            oAguarde.Display("Enviando Inutilizacao ao (" & _sDscInt & ")")

            ' The integrator CNPJ from config takes priority over strEnvio.sCNPJEmissor whenever
            ' it is non-empty. IIf evaluates both branches and returns Object, which is converted
            ' back to String by the property assignment.
            Dim oInutilizacao As New Invoicy.Inutilizacao With {
                .ModeloDocumento = "NFe",
                .Versao = WS._strCfg.sVersao,
                .CnpjEmissor = IIf(Not String.IsNullOrEmpty(WS._strCfg.sIntegradorCNPJ), WS._strCfg.sIntegradorCNPJ, strEnvio.sCNPJEmissor),
                .tpAmb = WS._strCfg.sTpAmb,
                .Serie = strEnvio.sSerie,
                .NumeroInicial = strEnvio.sNumeroInicial,
                .NumeroFinal = strEnvio.sNumeroFinal,
                .Justificativa = strEnvio.sJustificativa
            }

            Dim sXMLEnvio As String
            Dim sFile As String

            ' In connector mode the access and partner keys travel inside the document itself.
            ' ComunicarConector writes only the XML to disk and has no SOAP header to carry EmpPK
            ' as ComunicarWS does.
            If IsConector(_enumTipoIntegracao) Then
                oInutilizacao.ChaveAcesso = WS._strCfg.sEmpCA
                oInutilizacao.ChaveParceiro = WS._strCfg.sEmpPK
            End If


            If IsConector(_enumTipoIntegracao) Then
                ' The connector file name is 14 CNPJ digits, 9 number digits, 5 series digits,
                ' then "000000" and "00", so 36 characters. For example, CNPJ "123", number "15"
                ' and series "1" give "00000000000123" & "000000015" & "00001" & "000000" & "00".
                ' PadLeft never truncates, so longer values make a longer name. ComunicarConector
                ' appends ".xml", and AguardarRetornoConector looks for the same base name plus
                ' "-ret.xml".
                sFile = oInutilizacao.CnpjEmissor.Trim.PadLeft(14, "0"c)
                sFile &= oInutilizacao.NumeroInicial.Trim.PadLeft(9, "0"c)
                sFile &= oInutilizacao.Serie.Trim.PadLeft(5, "0"c)
                sFile &= "0".PadLeft(6, "0"c)
                sFile &= "0".PadLeft(2, "0"c)
            Else
                ' The web-service route ignores sFile, so Nothing is passed.
                sFile = Nothing
            End If
            sXMLEnvio = Gerar(Of Invoicy.Inutilizacao)(oInutilizacao)

            iRetorno = WS.Comunicar(oAguarde, sXMLEnvio, "", sFile, strResposta)

            If iRetorno Then
                ' Only the web-service route saves the returned XML as inut-<chave>.xml under
                ' sPathXMLPDF; the connector route reports its file paths through CaminhoArquivos
                ' instead. If sChave is Nothing, Trim throws and the Catch below marks the call as
                ' failed even though the send succeeded.
                If Not IsConector(_enumTipoIntegracao) AndAlso Not String.IsNullOrEmpty(strResposta.sXMLNFe) Then
                    strResposta.sFileXML = IO.Path.Combine(WS._strCfg.sPathXMLPDF, "inut-" & strResposta.sChave.Trim & ".xml")
                    IO.File.WriteAllText(strResposta.sFileXML, strResposta.sXMLNFe)
                End If

                strResposta.Status = "999999"


            End If

        Catch ex As Exception
            strResposta.Status = "-999999"
            strResposta.Msg = ex.Message
            iRetorno = False
        End Try

        Return iRetorno
    End Function

    ''' <summary>
    ''' Appends stxtLog to a file under LOGNFE in the current directory, creating the folder when
    ''' needed. The file name is _sCodInt, "_", six characters of the DToS date string starting at
    ''' index 2, ".", and sTerminal padded by PadL to three characters with '0' (terminal "7"
    ''' becomes "007"). Text that is empty or only blanks writes nothing. A Nothing stxtLog throws,
    ''' and the error is rethrown wrapped.
    ''' </summary>
    Friend Shared Sub CriaLog(stxtLog As String, sTerminal As String)

        Dim stDir As String
        Dim stArq As String
        Dim txtLog As StreamWriter = Nothing

        Try
            If stxtLog.Trim <> String.Empty Then
                stDir = IO.Path.Combine(CurDir(), "LOGNFE\")
                If Not Directory.Exists(stDir) Then Directory.CreateDirectory(stDir)

                ' Cria o arquivo a ser gravado...
                If String.IsNullOrEmpty(_sCodInt) Then
                    ' Sets the shared _sCodInt, so this default stays for every later caller, not
                    ' only for this log line.
                    _sCodInt = "I"
                End If

                ' Substring(2, 6) below needs DToS to return at least eight characters, or it
                ' throws and the log call fails.
                stArq = _oData.DToS(DateTime.Now)

                stArq = _sCodInt & "_" & stArq.Substring(2, 6) & "." & Auxiliares.Publicas.objSTR.PadL(sTerminal, 3, "0"c)

                ' Close runs again in Finally so the file is released when WriteLine throws. A
                ' second Close on an already closed StreamWriter does nothing.
                txtLog = New StreamWriter(stDir & stArq, System.IO.File.Exists(stDir & stArq))
                txtLog.WriteLine(stxtLog)
                txtLog.Close()

            End If

        Catch ex As Exception
            ' ComunicarWS and ComunicarConector call this inside their Try blocks, so this
            ' exception becomes their "-999999" status message.
            Throw New Exception("clsInvoicy.CriaLog - " & vbNewLine & ex.Message)
        Finally
            If txtLog IsNot Nothing Then
                txtLog.Close()
            End If
        End Try
    End Sub

    Partial Public Class WS
        ''' <summary>
        ''' ComunicarWS calls Execute on this client directly, so it must hold a client before any
        ''' web-service send.
        ''' </summary>
        Private Shared _ws As recepcaoSoapPortClient = Nothing
        Private Shared oBinding As System.ServiceModel.BasicHttpBinding = Nothing

        ''' <summary>
        ''' Shared settings read by every send path: keys, CNPJ, environment, version, output
        ''' folder, connector folders and timeout.
        ''' </summary>
        Friend Shared _strCfg As WSCfg

        Public Shared ReadOnly _sSecaoCfg As String = "InvoicyWS"

        Public Shared ReadOnly Property oCfgInvoicy As WSCfg
            Get
                Return _strCfg
            End Get
        End Property

        ''' <summary>
        ''' Polls every 100 ms for up to iConectorTimeOut seconds, plus processing time. A timeout
        ''' of 125 gives a deadline of 125000 ms, about 1250 polls. The reply file is
        ''' &lt;sConectorPathResposta&gt;\&lt;name&gt;-ret.xml. The error case needs both
        ''' &lt;sConectorPathEnvio&gt;\Erro\&lt;name&gt;\&lt;name&gt;.xml and Erro.log in that
        ''' folder. Returns Nothing when neither appears before the deadline.
        ''' </summary>
        Private Shared Function AguardarRetornoConector(sFile As String) As Invoicyretorno

            Dim cronometro As New Stopwatch
            Dim oRetorno As Invoicyretorno = Nothing

            ' arquivo de resposta do conector
            Dim sRetorno As String = IO.Path.Combine(_strCfg.sConectorPathResposta, IO.Path.GetFileNameWithoutExtension(sFile) & "-ret.xml")

            ' Obtendo o Erro
            Dim sERRDir As String = IO.Path.Combine(_strCfg.sConectorPathEnvio, "Erro")
            ' sERRDir first becomes the per-request error folder. Erro.log is taken from it, and
            ' then the variable is reused to hold the path of the request copy inside it.
            sERRDir = IO.Path.Combine(sERRDir, IO.Path.GetFileNameWithoutExtension(sFile))
            Dim sERRTxt As String = IO.Path.Combine(sERRDir, "Erro.log")
            sERRDir = IO.Path.Combine(sERRDir, IO.Path.GetFileName(sFile))

            Dim sRetErro As String

            cronometro.Start()

            ' enquanto o tempo do cronometro não pecorrer todo o timeout
            While cronometro.ElapsedMilliseconds <= _strCfg.iConectorTimeOut * 1000
                ' dou um tempo entre as consultas
                Threading.Thread.Sleep(100)

                ' The success check runs first, so if both a reply and an error appear, the reply
                ' wins.
                If IO.File.Exists(sRetorno) Then ' verifico se o arquivo de retorno foi criado

                    ' dou um tempo para o conector terminar de jogar a resposta
                    Threading.Thread.Sleep(200)

                    sRetErro = IO.File.ReadAllText(sRetorno)

                    ' The raw reply file becomes the Documento of a synthetic message with code
                    ' 100. ComunicarConector can then parse it exactly like a web-service reply.
                    oRetorno = New Invoicyretorno()

                    oRetorno.Mensagem = New Invoicyretorno.MensagemType From {New InvoiCyRetornoMensagemItem}

                    ' The From initializer already created Item(0), so this index exists. The line
                    ' only replaces that item with a fresh one.
                    oRetorno.Mensagem.Item(0) = New InvoiCyRetornoMensagemItem()

                    oRetorno.Mensagem.Item(0).Documentos = New InvoiCyRetornoMensagemItem.DocumentosType

                    oRetorno.Mensagem.Item(0).Codigo = CInt("100")
                    oRetorno.Mensagem.Item(0).Descricao = "Comunicou com InvoicyWS"

                    oRetorno.Mensagem.Item(0).Documentos.Add(New InvoiCyRetornoMensagemItem.DocumentosItem)
                    oRetorno.Mensagem.Item(0).Documentos.Item(0).Documento = sRetErro

                    ' removo o arquivo de resposta
                    IO.File.Delete(sRetorno)

                    ' saio do loop
                    Exit While


                    ' verifico se o arquivo de resposta esta na pasta de erro 
                ElseIf IO.File.Exists(sERRDir) AndAlso IO.File.Exists(sERRTxt) Then
                    ' Error replies carry code -999901 and the Erro.log text with line breaks
                    ' removed, but no Documentos. ComunicarConector therefore leaves
                    ' SitCodigoSefaz untouched and its Finally falls back to Status "-1". Only
                    ' Erro.log is deleted; the request copy in the error folder stays.
                    Threading.Thread.Sleep(200)

                    sRetErro = IO.File.ReadAllText(sERRTxt)

                    oRetorno = New Invoicyretorno()

                    oRetorno.Mensagem = New Invoicyretorno.MensagemType From {New InvoiCyRetornoMensagemItem}

                    oRetorno.Mensagem.Item(0) = New InvoiCyRetornoMensagemItem()

                    oRetorno.Mensagem.Item(0).Codigo = -999901
                    oRetorno.Mensagem.Item(0).Descricao = sRetErro.Replace(vbCrLf, "")

                    ' removo o arquivo de resposta
                    IO.File.Delete(sERRTxt)

                    ' saio do loop
                    Exit While
                End If
            End While

            ' Nothing here means a timeout. ComunicarConector then copies nothing and reports
            ' "-1".
            Return oRetorno

        End Function


        ''' <summary>
        ''' Reads or writes, as sGravarLer says, one WSCfg. The InvoicyWS mode pairs each key with a
        ''' strCfg field through the shop-scoped Configuracao call. The connector and integrador
        ''' modes use kprnfeintegrador.ini in the current directory instead. "CNPJ TST" is always
        ''' passed "R" in both branches. Any other mode fills nothing, but the folder check at the
        ''' end still runs.
        ''' </summary>
        Public Shared Sub BuscarDadosWS(wTela As IWin32Window,
                                        ByRef strCfg As WSCfg,
                                        sSecao As String,
                                        sTipoConexao As Auxiliares.Auxiliar.TipoConexao,
                                        sGravarLer As String)

            Dim sFile As String
            Dim sTimeOut As String = ""


            ' INVOICY ' 
            Select Case _enumTipoIntegracao

                Case enumIntegracao.InvoicyWS

                    ' ja vou direto buscar pelo AlmeVik 
                    Almevik.ProPublicas.Configuracao(wTela, sSecao, "URL", strCfg.sURL, Almevik.ProPublicas.ConfiguracaoEnum.Loja, "",
                                                       Almevik.ProPublicas.sCodLoja,
                                                       sTipoConexao, sGravarLer)

                    Almevik.ProPublicas.Configuracao(wTela, sSecao, "EMPPK", strCfg.sEmpPK, Almevik.ProPublicas.ConfiguracaoEnum.Loja, "",
                                                       Almevik.ProPublicas.sCodLoja,
                                                       sTipoConexao, sGravarLer)

                    Almevik.ProPublicas.Configuracao(wTela, sSecao, "EMPCO", strCfg.sEmpCO, Almevik.ProPublicas.ConfiguracaoEnum.Loja, "",
                                                       Almevik.ProPublicas.sCodLoja,
                                                       sTipoConexao, sGravarLer)

                    Almevik.ProPublicas.Configuracao(wTela, sSecao, "EMPCA", strCfg.sEmpCA, Almevik.ProPublicas.ConfiguracaoEnum.Loja, "",
                                                       Almevik.ProPublicas.sCodLoja,
                                                       sTipoConexao, sGravarLer)

                    Almevik.ProPublicas.Configuracao(wTela, sSecao, "Tipo Ambiente", strCfg.sTpAmb, Almevik.ProPublicas.ConfiguracaoEnum.Loja, "",
                                                       Almevik.ProPublicas.sCodLoja,
                                                       sTipoConexao, sGravarLer)

                    Almevik.ProPublicas.Configuracao(wTela, sSecao, "Versao", strCfg.sVersao, Almevik.ProPublicas.ConfiguracaoEnum.Loja, "",
                                                       Almevik.ProPublicas.sCodLoja,
                                                       sTipoConexao, sGravarLer)

                    Almevik.ProPublicas.Configuracao(wTela, sSecao, "PathXMLPDF", strCfg.sPathXMLPDF, Almevik.ProPublicas.ConfiguracaoEnum.Loja, "",
                                                       Almevik.ProPublicas.sCodLoja,
                                                       sTipoConexao, sGravarLer)

                    Almevik.ProPublicas.Configuracao(wTela, sSecao, "CNPJ TST", strCfg.sCNPJTST, Almevik.ProPublicas.ConfiguracaoEnum.Loja, "",
                                                       Almevik.ProPublicas.sCodLoja,
                                                       sTipoConexao, "R")

                ' All four connector and integrador variants share the same INI file and keys. The
                ' connector folder, printing and timeout keys live in the "<section> Conector"
                ' section.
                Case enumIntegracao.ConectorInvoicy,
                     enumIntegracao.ConectorInvoicySS,
                     enumIntegracao.IntegradorInvoicy,
                     enumIntegracao.IntegradorInvoicySS

                    sFile = IO.Path.Combine(CurDir(), "kprnfeintegrador.ini")

                    ' não gravar o CNPJ de volta no INI 
                    ' por que alguns caras quando pegam o PDV ele já vem amarrado em uma filial
                    ' não é necessario ficar gravando isso no INI 
                    strCfg.sIntegradorCNPJ = ""
                    ' The field is cleared before a read-only "R" access, so a missing key leaves
                    ' it empty. XMLInutilizacao then falls back to the sender's CNPJ.
                    Auxiliares.Publicas.objINI.VarInis(sSecao, "CNPJ Empresa", strCfg.sIntegradorCNPJ, sFile, "R")

                    Auxiliares.Publicas.objINI.VarInis(sSecao, "URL", strCfg.sURL, sFile, sGravarLer)
                    Auxiliares.Publicas.objINI.VarInis(sSecao, "EMPPK", strCfg.sEmpPK, sFile, sGravarLer)
                    Auxiliares.Publicas.objINI.VarInis(sSecao, "EMPCO", strCfg.sEmpCO, sFile, sGravarLer)
                    Auxiliares.Publicas.objINI.VarInis(sSecao, "EMPCA", strCfg.sEmpCA, sFile, sGravarLer)
                    Auxiliares.Publicas.objINI.VarInis(sSecao, "Tipo Ambiente", strCfg.sTpAmb, sFile, sGravarLer)
                    Auxiliares.Publicas.objINI.VarInis(sSecao, "Versao", strCfg.sVersao, sFile, sGravarLer)
                    Auxiliares.Publicas.objINI.VarInis(sSecao, "PathXMLPDF", strCfg.sPathXMLPDF, sFile, sGravarLer)

                    Auxiliares.Publicas.objINI.VarInis(sSecao, "CNPJ TST", strCfg.sCNPJTST, sFile, "R")


                    ' The timeout text is seeded with "125" before the "TimeOut Resposta" key is
                    ' processed.
                    sTimeOut = "125"

                    Auxiliares.Publicas.objINI.VarInis(sSecao & " Conector", "Envio", strCfg.sConectorPathEnvio, sFile, sGravarLer)
                    Auxiliares.Publicas.objINI.VarInis(sSecao & " Conector", "Resposta", strCfg.sConectorPathResposta, sFile, sGravarLer)
                    Auxiliares.Publicas.objINI.VarInis(sSecao & " Conector", "Imprimir", strCfg.sConectorImprimir, sFile, sGravarLer)
                    Auxiliares.Publicas.objINI.VarInis(sSecao & " Conector", "ApelidoImpressora", strCfg.sConectorApelidoImpressora, sFile, sGravarLer)

                    Auxiliares.Publicas.objINI.VarInis(sSecao & " Conector", "TimeOut Resposta", sTimeOut, sFile, sGravarLer)
                    ' If(sTimeOut, 125) only steps in when sTimeOut is Nothing. Any converted
                    ' value of 5 or less is replaced by 125 seconds, so "3" becomes 125 while "60"
                    ' stays 60.
                    strCfg.iConectorTimeOut = Auxiliares.Publicas.objAUX.IXROVELStrToInt(If(sTimeOut, 125))

                    If strCfg.iConectorTimeOut <= 5 Then
                        strCfg.iConectorTimeOut = 125
                    End If


            End Select

            ' Runs for every mode. A configured but missing output folder is created so later
            ' WriteAllText calls into it do not fail.
            If Not String.IsNullOrEmpty(strCfg.sPathXMLPDF) AndAlso Not IO.Directory.Exists(strCfg.sPathXMLPDF) Then
                IO.Directory.CreateDirectory(strCfg.sPathXMLPDF)
            End If

        End Sub



        ''' <summary>
        ''' Connector modes go to ComunicarConector and Simulador returns True at once. Every other
        ''' mode goes to ComunicarWS. Simulador leaves strResposta as it was apart from sXMLInvoicy.
        ''' </summary>
        Friend Shared Function Comunicar(oAguarde As FormAguarde, sDadosEnvio As String, sParametros As String, sFile As String, ByRef strResposta As ClassPublicas.strResposta) As Boolean

            ' Set before dispatch, so even failed sends keep the request XML on strResposta.
            strResposta.sXMLInvoicy = sDadosEnvio

            If IsConector(_enumTipoIntegracao) Then

                Return ComunicarConector(oAguarde, sDadosEnvio, sParametros, sFile, strResposta)

            ElseIf _enumTipoIntegracao = enumIntegracao.Simulador Then

                Return True

            Else

                Return ComunicarWS(sDadosEnvio, sParametros, strResposta)

            End If

        End Function

        ''' <summary>
        ''' Wraps sDadosEnvio in an InvoiCy envelope and sends it through _ws, or reads a canned
        ''' reply in debug mode. It then copies each returned document onto strResposta. The result
        ''' is True only when the Finally block finds a SitCodigoSefaz that RetornoOk accepts.
        ''' </summary>
        Friend Shared Function ComunicarWS(sDadosEnvio As String, sParametros As String, ByRef strResposta As ClassPublicas.strResposta) As Boolean
            Dim iRetorno As Boolean

            Dim oEnvio As wsInvoicy.InvoiCy = Nothing
            Dim oREspInvoicy As wsInvoicy.Invoicyretorno = Nothing

            ' crio variavel de resposta 
            iRetorno = False
            Dim _xmlci As clsXML
            Dim _b64 As Byte()
            Dim sLogMsg As String = ""
            Dim sDebugXML As String = "N"


            Try

                '' inicio a classe de comunicação 
                oEnvio = New wsInvoicy.InvoiCy()

                '' inicio o CABECALHO 
                oEnvio.Cabecalho = New InvoiCyRecepcaoCabecalho()
                '' inicio a DADOS ,com 1 item 
                oEnvio.Dados = New wsInvoicy.InvoiCy.DadosType()
                '' inicio a informações 
                oEnvio.Informacoes = New InvoiCyRecepcaoInformacoes()

                ' ''' cabecalho 
                oEnvio.Cabecalho.EmpPK = _strCfg.sEmpPK
                oEnvio.Cabecalho.EmpCO = _strCfg.sEmpCO
                ' EmpCK is the MD5 of EmpCA followed by the exact document text, so sDadosEnvio
                ' must not change after this point or the hash no longer matches what is sent.
                oEnvio.Cabecalho.EmpCK = GetMD5(_strCfg.sEmpCA & sDadosEnvio)

                ' ''' DADOS 
                oEnvio.Dados.Add(New InvoiCyRecepcaoDadosItem())
                oEnvio.Dados(0).Documento = sDadosEnvio
                oEnvio.Dados(0).Parametros = sParametros


                ' ''' Informacoes 
                ' ''' nao sei o que botar aqui ainda ' 
                oEnvio.Informacoes.Texto = ""

                sDebugXML = "N"


                ' The debug switch is key "NFe Invoicy" in section [Debug] of online.ini in the
                ' current directory.
                Auxiliares.Publicas.objINI.VarInis("Debug", "NFe Invoicy", sDebugXML, IO.Path.Combine(CurDir(), "online.ini"), "RW")

                ' Debug mode needs the switch set to "S" and nfeinvoicydebug.xml in the current
                ' directory. The reply is then deserialized from that file and nothing is sent.
                If sDebugXML = "S" AndAlso File.Exists("nfeinvoicydebug.xml") Then

                    sLogMsg = System.IO.File.ReadAllText("nfeinvoicydebug.xml")

                    oREspInvoicy = New Invoicyretorno()

                    ' GerarClasse replaces the instance created just above with the deserialized
                    ' reply.
                    oREspInvoicy = CType(GerarClasse(Of wsInvoicy.Invoicyretorno)(sLogMsg), Invoicyretorno)

                    sDebugXML = "OK"


                Else

                    sLogMsg = Gerar(Of wsInvoicy.InvoiCy)(oEnvio)

                    ' These replacements only make the log readable and hide EmpPK; the envelope
                    ' actually sent is still oEnvio.
                    sLogMsg = sLogMsg.Replace("&lt;", "<").Replace("&gt;", ">")

                    If Not String.IsNullOrEmpty(_strCfg.sEmpPK) Then sLogMsg = sLogMsg.Replace(_strCfg.sEmpPK, "***")

                    CriaLog("AC >> WS (" & _oData.DToCT(DateTime.Now) & ")" & vbNewLine & "   " & sLogMsg, _sTerminal)

                    ' ''' forcando o TLS 1.2 
                    System.Net.ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12

                    ' Mono's WCF client hands parts of its work back to the current synchronization
                    ' context, which the screen's thread, blocked in this call, never runs.
                    Dim oContexto As Threading.SynchronizationContext = Threading.SynchronizationContext.Current
                    Threading.SynchronizationContext.SetSynchronizationContext(Nothing)
                    Try
                        oREspInvoicy = _ws.Execute(oEnvio)
                    Finally
                        ' Restored in Finally so the caller's context returns even when Execute
                        ' throws.
                        Threading.SynchronizationContext.SetSynchronizationContext(oContexto)
                    End Try

                End If

                ' A Nothing reply skips all copying, and the Finally block then reports "-1".
                If oREspInvoicy IsNot Nothing Then

                    sLogMsg = Gerar(Of Invoicyretorno)(oREspInvoicy)
                    CriaLog("WS >> AC (" & _oData.DToCT(DateTime.Now) & ")" & vbNewLine & "   " & sLogMsg, _sTerminal)

                    ' Each message overwrites CodigoInvoicy and DescricaoInvoicy, and each
                    ' document overwrites the fields below. With several messages or documents,
                    ' the last one wins.
                    For Each oMSG As InvoiCyRetornoMensagemItem In oREspInvoicy.Mensagem

                        ' ' Codigo e descrição sintetica da mensagem 
                        strResposta.CodigoInvoicy = oMSG.Codigo.ToString()
                        strResposta.DescricaoInvoicy = oMSG.Descricao

                        If oMSG.Documentos IsNot Nothing Then

                            For Each oDOC As InvoiCyRetornoMensagemItem.DocumentosItem In oMSG.Documentos

                                ' inicializa a classe onde vamos receber o doc xml ' 
                                _xmlci = New clsXML

                                ' carrego os dados do xml 
                                _xmlci = CType(GerarClasse(Of clsXML)(oDOC.Documento), clsXML)

                                ' uso o status do DOCUMENTO  
                                If _xmlci IsNot Nothing Then

                                    ' A Situacao element is preferred over the flat DocSitCodigo
                                    ' and DocSitDescricao. If neither is present, SitCodigoSefaz
                                    ' keeps whatever value strResposta already had.
                                    If _xmlci.Situacao IsNot Nothing Then

                                        strResposta.SitCodigoSefaz = _xmlci.Situacao.SitCodigo
                                        strResposta.SitDescricaoSefaz = _xmlci.Situacao.SitDescricao

                                    ElseIf _xmlci.DocSitCodigo IsNot Nothing Then
                                        strResposta.SitCodigoSefaz = _xmlci.DocSitCodigo
                                        strResposta.SitDescricaoSefaz = _xmlci.DocSitDescricao

                                    End If


                                    ' The number is only replaced when the reply has one. The
                                    ' fields after it are copied even when empty, so they can
                                    ' become Nothing.
                                    If Not String.IsNullOrEmpty(_xmlci.DocNumero) Then
                                        strResposta.sNumeroInicial = _xmlci.DocNumero

                                    End If

                                    strResposta.sSerie = _xmlci.DocSerie
                                    strResposta.sModelo = _xmlci.DocModelo
                                    strResposta.sProtocolo = _xmlci.DocProtocolo
                                    strResposta.sChave = _xmlci.DocChaAcesso

                                    strResposta.sLinkPDF = _xmlci.DocPDFDownload
                                    strResposta.sLinkXML = _xmlci.DocXMLDownload

                                    strResposta.sdigVal = _xmlci.DocDigestValue
                                    strResposta.dhRecbto = _xmlci.DocDhAut


                                    ' DocXML and DocXMLBase64 are both decoded into sXMLNFe. When
                                    ' both are present, DocXMLBase64 wins because it runs later.
                                    ' retorno.xml in the current directory is overwritten on each
                                    ' decode.
                                    If Not String.IsNullOrEmpty(_xmlci.DocXML) Then
                                        ' converto o xml em base64 para string 
                                        _b64 = Convert.FromBase64String(_xmlci.DocXML)

                                        ' The decoding is UTF-8, so accented characters are
                                        ' kept.
                                        strResposta.sXMLNFe = Encoding.UTF8.GetString(_b64)

                                        ' gravo o xml 
                                        File.WriteAllText("retorno.xml", strResposta.sXMLNFe)

                                    End If

                                    ' converto o pdf para preview 
                                    If Not String.IsNullOrEmpty(_xmlci.DocPDFBase64) Then
                                        ' Besides keeping the bytes on strResposta, the PDF is
                                        ' written as binary to retorno.pdf in the current
                                        ' directory, replacing any earlier file.
                                        strResposta.byDanfePDF = Convert.FromBase64String(_xmlci.DocPDFBase64)

                                        File.WriteAllBytes("retorno.pdf", strResposta.byDanfePDF)

                                    End If


                                    If Not String.IsNullOrEmpty(_xmlci.DocXMLBase64) Then
                                        ' converto o xml em base64 para string 
                                        _b64 = Convert.FromBase64String(_xmlci.DocXMLBase64)

                                        strResposta.sXMLNFe = Encoding.UTF8.GetString(_b64)

                                        ' gravo o xml 
                                        File.WriteAllText("retorno.xml", strResposta.sXMLNFe)

                                    End If

                                End If

                            Next

                        End If

                    Next

                End If

            Catch ex As Exception
                ' The Finally block runs after this. If a valid SitCodigoSefaz was already copied
                ' before the exception, it can still replace these values with "0" and True.
                iRetorno = False
                strResposta.Status = "-999999"
                strResposta.Msg = "WS-ComunicarWS (Invoicy) - " & vbNewLine & ex.Message

            Finally

                ' The outcome mapping: a non-empty SitCodigoSefaz gives "0" and True when
                ' RetornoOk accepts it, otherwise "-10". Without it, earlier Status and Msg values
                ' are kept, or "-1" and a generic message are filled in. For example, a reply with
                ' code 100 but no documents ends as "-1" and False.
                If Not String.IsNullOrEmpty(strResposta.SitCodigoSefaz) Then
                    If RetornoOk(strResposta) Then
                        strResposta.Status = "0"
                        strResposta.Msg = ""
                        iRetorno = True

                    Else
                        strResposta.Status = "-10"
                        strResposta.Msg = "Erro na Comunicação Com Invoicy"

                    End If
                Else

                    If String.IsNullOrEmpty(strResposta.Status) Then
                        strResposta.Status = "-1"
                    End If
                    If String.IsNullOrEmpty(strResposta.Msg) Then
                        strResposta.Msg = "Erro na Comunicacao com " & _sDscInt
                    End If

                End If

            End Try

            Return iRetorno
        End Function

        ''' <summary>
        ''' Writes the request to the connector's send folder under sFile plus ".xml". It then waits
        ''' on a task for AguardarRetornoConector, or uses nfeinvoicyconectordebug.xml in debug
        ''' mode. The reply is parsed like ComunicarWS's, and also reads CaminhoArquivos. Finally
        ''' deletes the request file and maps the status the same way.
        ''' </summary>
        Friend Shared Function ComunicarConector(oAguarde As FormAguarde, sDadosEnvio As String, sParametros As String, sFile As String, ByRef strResposta As ClassPublicas.strResposta) As Boolean
            Dim iRetorno As Boolean

            Dim oREspInvoicy As wsInvoicy.Invoicyretorno = Nothing

            ' crio variavel de resposta 
            iRetorno = False

            Dim _xmlci As clsXML
            Dim _b64 As Byte()
            Dim sLogMsg As String = ""
            Dim sDebugXML As String = "N"


            Try
                ' Done first because the debug check, the write, the poll and the Finally delete
                ' all rely on this one extended name. A Nothing sFile would become just ".xml".
                sFile &= ".xml"

                Auxiliares.Publicas.objINI.VarInis("Debug", "NFe Invoicy", sDebugXML, IO.Path.Combine(CurDir(), "online.ini"), "RW")

                ' In debug mode the file content is wrapped as a code-100 message with one
                ' document, the same shape AguardarRetornoConector builds from a real reply.
                If sDebugXML = "S" AndAlso File.Exists("nfeinvoicyconectordebug.xml") Then

                    sLogMsg = System.IO.File.ReadAllText("nfeinvoicyconectordebug.xml")

                    oREspInvoicy = New Invoicyretorno()

                    oREspInvoicy.Mensagem = New Invoicyretorno.MensagemType From {New InvoiCyRetornoMensagemItem}

                    oREspInvoicy.Mensagem.Item(0) = New InvoiCyRetornoMensagemItem()

                    oREspInvoicy.Mensagem.Item(0).Documentos = New InvoiCyRetornoMensagemItem.DocumentosType

                    oREspInvoicy.Mensagem.Item(0).Codigo = CInt("100")
                    oREspInvoicy.Mensagem.Item(0).Descricao = "Comunicou com InvoicyWS"

                    oREspInvoicy.Mensagem.Item(0).Documentos.Add(New InvoiCyRetornoMensagemItem.DocumentosItem)
                    oREspInvoicy.Mensagem.Item(0).Documentos.Item(0).Documento = sLogMsg

                    sDebugXML = "OK"


                Else

                    ' The log text puts the parameters on their own indented line, while the file
                    ' written below joins them to the document with no separator.
                    sLogMsg = sDadosEnvio & If(sParametros <> String.Empty, vbNewLine & "   " & sParametros, "")

                    sLogMsg = sLogMsg.Replace("&lt;", "<").Replace("&gt;", ">")

                    If Not String.IsNullOrEmpty(_strCfg.sEmpPK) Then sLogMsg = sLogMsg.Replace(_strCfg.sEmpPK, "***")
                    ' Both keys are masked because XMLInutilizacao puts ChaveAcesso and
                    ' ChaveParceiro inside the connector document.
                    If Not String.IsNullOrEmpty(_strCfg.sEmpCA) Then sLogMsg = sLogMsg.Replace(_strCfg.sEmpCA, "***")

                    CriaLog("AC >> WS (" & _oData.DToCT(DateTime.Now) & ")" & vbNewLine & "   " & sLogMsg, _sTerminal)

                    ' Writing into sConectorPathEnvio is what hands the request to the connector;
                    ' the reply is only looked for after this.
                    IO.File.WriteAllText(IO.Path.Combine(_strCfg.sConectorPathEnvio, sFile), sDadosEnvio & sParametros)

                    If oAguarde IsNot Nothing Then
                        oAguarde.Display("Aguardando Retorno Invoicy Conector !")
                    End If

                    ' Jogado como Async para não gerar erro no WCF do sistema no inicio junto 
                    ' As classes dos conectores em C#, por não alterar a Assembly do WCF na memoria do 
                    ' sistema. 

                    Dim oRetTask As Task(Of Invoicyretorno) =
                        New Task(Of Invoicyretorno)(Function() AguardarRetornoConector(sFile))

                    ' Wait blocks the calling thread for the whole poll, up to the configured
                    ' timeout. An exception inside the poll comes out of Wait wrapped in an
                    ' AggregateException, which the Catch below turns into "-999999".
                    oRetTask.Start()
                    oRetTask.Wait()

                    ' Result is Nothing when the poll timed out, and then nothing below is copied.
                    oREspInvoicy = CType(oRetTask.Result, Invoicyretorno)

                End If


                If oREspInvoicy IsNot Nothing Then

                    If oAguarde IsNot Nothing Then
                        oAguarde.Display("Verificando Retorno Invoicy Conector !")
                    End If
                    sLogMsg = Gerar(Of Invoicyretorno)(oREspInvoicy)
                    CriaLog("WS >> AC (" & _oData.DToCT(DateTime.Now) & ")" & vbNewLine & "   " & sLogMsg, _sTerminal)

                    For Each oMSG As InvoiCyRetornoMensagemItem In oREspInvoicy.Mensagem

                        ' ' Codigo e descrição sintetica da mensagem 
                        strResposta.CodigoInvoicy = oMSG.Codigo.ToString()
                        strResposta.DescricaoInvoicy = oMSG.Descricao

                        If oMSG.Documentos IsNot Nothing Then

                            For Each oDOC As InvoiCyRetornoMensagemItem.DocumentosItem In oMSG.Documentos

                                ' inicializa a classe onde vamos receber o doc xml ' 
                                _xmlci = New clsXML

                                ' carrego os dados do xml 
                                _xmlci = CType(GerarClasse(Of clsXML)(oDOC.Documento), clsXML)

                                ' uso o status do DOCUMENTO  
                                If _xmlci IsNot Nothing Then

                                    ' Ajuste para Quando o Sistema for conversar com o Conector via File
                                    ' O XML vem com a Situação Correta, não Fake
                                    If _xmlci.Situacao IsNot Nothing Then

                                        strResposta.SitCodigoSefaz = _xmlci.Situacao.SitCodigo
                                        strResposta.SitDescricaoSefaz = _xmlci.Situacao.SitDescricao

                                    ElseIf _xmlci.DocSitCodigo IsNot Nothing Then
                                        strResposta.SitCodigoSefaz = _xmlci.DocSitCodigo
                                        strResposta.SitDescricaoSefaz = _xmlci.DocSitDescricao

                                    End If

                                    If Not String.IsNullOrEmpty(_xmlci.DocNumero) Then
                                        strResposta.sNumeroInicial = _xmlci.DocNumero

                                    End If

                                    strResposta.sSerie = _xmlci.DocSerie
                                    strResposta.sModelo = _xmlci.DocModelo
                                    strResposta.sProtocolo = _xmlci.DocProtocolo
                                    strResposta.sChave = _xmlci.DocChaAcesso

                                    strResposta.sLinkPDF = _xmlci.DocPDFDownload
                                    strResposta.sLinkXML = _xmlci.DocXMLDownload

                                    strResposta.sdigVal = _xmlci.DocDigestValue
                                    strResposta.dhRecbto = _xmlci.DocDhAut


                                    If Not String.IsNullOrEmpty(_xmlci.DocXML) Then
                                        ' converto o xml em base64 para string 
                                        _b64 = Convert.FromBase64String(_xmlci.DocXML)

                                        strResposta.sXMLNFe = Encoding.UTF8.GetString(_b64)

                                        ' gravo o xml 
                                        File.WriteAllText("retorno.xml", strResposta.sXMLNFe)

                                    End If

                                    ' converto o pdf para preview 
                                    If Not String.IsNullOrEmpty(_xmlci.DocPDFBase64) Then
                                        strResposta.byDanfePDF = Convert.FromBase64String(_xmlci.DocPDFBase64)

                                        ' PDF não pode ser salvo como arquivo de TEXTO, não tem como usar File.WriteAllText nele
                                        ' Usar Sempre WriteAllBytes
                                        File.WriteAllBytes("retorno.pdf", strResposta.byDanfePDF)

                                    End If


                                    If Not String.IsNullOrEmpty(_xmlci.DocXMLBase64) Then
                                        ' converto o xml em base64 para string 
                                        _b64 = Convert.FromBase64String(_xmlci.DocXMLBase64)

                                        strResposta.sXMLNFe = Encoding.UTF8.GetString(_b64)

                                        ' gravo o xml 
                                        File.WriteAllText("retorno.xml", strResposta.sXMLNFe)

                                    End If

                                    ' Only connector replies are read for these paths, which point
                                    ' to the PDF and XML files the connector produced.
                                    If _xmlci.CaminhoArquivos IsNot Nothing Then

                                        strResposta.sFilePDF = _xmlci.CaminhoArquivos.CaminhoPDF
                                        strResposta.sFileXML = _xmlci.CaminhoArquivos.CaminhoXML

                                    End If

                                End If

                            Next

                        End If


                    Next

                End If


            Catch ex As Exception
                iRetorno = False
                strResposta.Status = "-999999"
                strResposta.Msg = "WS-ComunicarConector (Invoicy) - " & vbNewLine & ex.Message

            Finally

                ' para o conector, deleto o arquivo de envio
                If File.Exists(IO.Path.Combine(_strCfg.sConectorPathEnvio, sFile)) Then
                    ' Runs after success, timeout or exception alike, so a leftover request is not
                    ' picked up again under the same name.
                    File.Delete(IO.Path.Combine(_strCfg.sConectorPathEnvio, sFile))
                End If

                ' Same outcome mapping as ComunicarWS. A timeout or an error reply leaves
                ' SitCodigoSefaz empty and ends as "-1" unless the Catch already set a status.
                If Not String.IsNullOrEmpty(strResposta.SitCodigoSefaz) Then
                    If RetornoOk(strResposta) Then
                        strResposta.Status = "0"
                        strResposta.Msg = ""
                        iRetorno = True

                    Else
                        strResposta.Status = "-10"
                        strResposta.Msg = "Erro na Comunicação Com Invoicy"

                    End If
                Else

                    If String.IsNullOrEmpty(strResposta.Status) Then
                        strResposta.Status = "-1"
                    End If
                    If String.IsNullOrEmpty(strResposta.Msg) Then
                        strResposta.Msg = "Erro na Comunicacao com " & _sDscInt
                    End If

                End If

            End Try

            Return iRetorno
        End Function

    End Class

End Class
