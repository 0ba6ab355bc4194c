' Sends a pre-authorization request to a remote web service and maps its answer back onto the
' caller's objects, logging each stage. PreAutorizacao drives the flow. It copies the sale into a
' SolicitacaoDTO, logs the request, opens the session with WSFP.IniciarWS, and sends the request
' through ExSolicitacao, which retries. It then copies the AutorizacaoDTO reply into a
' ConfirmacaoAutorizacao. Gerar and LimpaXML turn the request and reply DTOs into single-line XML
' for the log. GerarClasse reads a reply back from an XML file when a debug flag is on.
' LogMedicamentos formats item lists for the same log.
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization
Imports Auxiliares
Imports PBM.wsFPopular
Imports PBM.ClassPBM

Partial Public Class FPopular

    ''' <summary>
    ''' Makes at most two attempts, counted by icont (i only bounds the loop), and waits one second
    ''' before the second attempt. It returns "" once a call succeeds, leaving the reply in oRET. If
    ''' both attempts throw, it returns the last exception's message and oRET keeps whatever the
    ''' caller passed in.
    ''' </summary>
    Private Shared Function ExSolicitacao(ByVal sTerminal As String, ByRef oRET As AutorizacaoDTO, ByVal oPAR As SolicitacaoDTO) As String
        Dim sRET As String = ""
        Dim icont As Integer = 0
        Dim imax As Integer = 2
        For i As Integer = imax To 1 Step -1
            icont = icont + 1
            If icont > 1 Then
                Threading.Thread.Sleep(1000)
            End If
            Try
                ClassPBM.CriaLog("   Enviar " & icont.ToString & " de " & imax.ToString(), "Y", sTerminal, "F")
                oRET = WSFP.fpPopular.executarSolicitacao(oPAR, WSFP.oUSU)
                sRET = ""
            Catch ex As Exception
                sRET = ex.Message
                ' A failed attempt skips the Exit For below, so the loop goes on to the next
                ' attempt.
                Continue For
            End Try
            Exit For
        Next
        Return sRET
    End Function

    ''' <summary>
    ''' Returns the object's XML on one line, or String.Empty if serialization or parsing throws for
    ''' any reason. The output feeds only log lines here, so a failure costs an empty log entry
    ''' rather than an exception.
    ''' </summary>
    Public Shared Function Gerar(Of T)(ByVal objeto As T) As String
        Dim xE As XElement = Nothing
        Try
            Dim serializer As New XmlSerializer(GetType(T))
            Using ms As New MemoryStream
                ' The reader wraps the same stream the serializer writes to, so the stream must be
                ' rewound to 0 before XElement.Load, or the load would start at the end and find
                ' nothing.
                Using reader As TextReader = New StreamReader(ms, Text.Encoding.UTF8)
                    serializer.Serialize(ms, objeto)
                    ms.Position = 0
                    xE = XElement.Load(reader)
                    ' Drops the root attributes whose local name is xsi or xsd, which are the
                    ' xmlns:xsi and xmlns:xsd declarations XmlSerializer adds, so the logged XML
                    ' carries only the DTO's own data.
                    xE.Attributes().Where(Function(x) x.Name.LocalName.Equals("xsi") OrElse x.Name.LocalName.Equals("xsd")).Remove()
                End Using
            End Using
        Catch ex As System.Exception
            xE = Nothing
        End Try
        If Not xE Is Nothing Then
            ' converte string e jah limpa XML
            Return LimpaXML(xE.ToString)
        Else
            Return String.Empty
        End If
    End Function

    ''' <summary>
    ''' Deserializes sXML into objeto and reports success as True. On any exception it returns False
    ''' and objeto keeps the value it had on entry. Fragment conformance lets the reader accept
    ''' input without an XML declaration.
    ''' </summary>
    Public Shared Function GerarClasse(Of T)(ByVal sXML As String, ByRef objeto As T) As Boolean
        Dim bRET As Boolean = False
        Try
            Dim settings As New XmlReaderSettings
            settings.ConformanceLevel = ConformanceLevel.Fragment
            settings.ValidationType = ValidationType.None
            Dim reader As XmlReader = XmlReader.Create(New StringReader(sXML), settings)
            Dim serializer As New XmlSerializer(GetType(T), "")
            objeto = CType(serializer.Deserialize(reader), T)
            bRET = True
        Catch ex As System.Exception
        End Try
        Return bRET
    End Function

    ''' <summary>
    ''' Flattens indented XML into one line. It trims the ends, deletes every LF, Tab and CR, then
    ''' rewrites each '&gt;' followed by 2, 4 … 18 spaces and a '&lt;' as "&gt;&lt;". Example:
    ''' "&lt;a&gt;\r\n  &lt;b&gt;" becomes "&lt;a&gt;  &lt;b&gt;" after the line breaks go, then
    ''' "&lt;a&gt;&lt;b&gt;". Runs of an odd number of spaces, or more than 18, are left as they
    ''' are. An element whose text is only such an even run of spaces also loses that text.
    ''' </summary>
    Private Shared Function LimpaXML(ByVal xml As String) As String
        Dim limpatxt() As String
        Dim nContar As Integer

        'Indico os caracteres que quero retirar do Xml
        ReDim limpatxt(11)

        limpatxt(0) = ControlChars.Lf
        limpatxt(1) = ControlChars.Tab
        limpatxt(2) = ControlChars.Cr
        limpatxt(3) = ">  <"
        limpatxt(4) = ">    <"
        limpatxt(5) = ">      <"
        limpatxt(6) = ">        <"
        limpatxt(7) = ">          <"
        limpatxt(8) = ">            <"
        limpatxt(9) = ">              <"
        limpatxt(10) = ">                <"
        limpatxt(11) = ">                  <"
        'neste momento dou um trim para remover espaços em branco
        Dim XmlLimpo As String = xml.Trim
        For nContar = 0 To limpatxt.Length - 1
            'caso queira substituir o caracter por algo diferente de vazio
            If limpatxt(nContar).IndexOf(">"c) <> -1 Then
                XmlLimpo = XmlLimpo.Replace(limpatxt(nContar), "><")
            Else
                XmlLimpo = XmlLimpo.Replace(limpatxt(nContar), "")
            End If
            'para cada caracter verifico se o mesmo ainda se repete
            Do While XmlLimpo.Contains(limpatxt(nContar))
                If limpatxt(nContar).IndexOf(">"c) <> -1 Then
                    XmlLimpo = XmlLimpo.Replace(limpatxt(nContar), "><")
                Else
                    XmlLimpo = XmlLimpo.Replace(limpatxt(nContar), "")
                End If
            Loop
        Next
        'Retorno o Xml Limpo
        Return XmlLimpo
    End Function

    ''' <summary>
    ''' Builds a text block: a "PRODUTOS" header padded to 20 with '-' characters, then, for each
    ''' item, one "name =value" line per field, then a 20-character '-' separator line. Null string
    ''' fields print as empty and numbers print with their default string form. An empty list yields
    ''' only the header. Any failure, including a null list, is rethrown with a "LogMedicamentos - "
    ''' prefix.
    ''' </summary>
    Private Shared Function LogMedicamentos(ByVal strMed As List(Of Medicamento))
        Dim sR As New String(Char.MinValue, 0)
        Dim sFDS As New String(Char.MinValue, 0)
        Dim sFinE As New String(Char.MinValue, 0)
        Dim sFinM As New String(Char.MinValue, 0)
        Dim sStatus As New String(Char.MinValue, 0)

        Try
            LogMedicamentos = objSTR.PadC("PRODUTOS", 20, Chr(45)) + vbCrLf
            With strMed
                For i As Integer = 0 To (strMed.Count - 1)
                    ' Most fields come from the nested strItemPopular, but the barcode, authorized
                    ' quantity and net sale price come from the Medicamento itself.
                    Dim strDado As MedicamentoF = strMed.Item(i).strItemPopular
                    If strMed.Item(i).sCodPrd Is Nothing Then
                        sR = String.Empty
                    Else
                        sR = strMed.Item(i).sCodPrd.ToString.Trim
                    End If
                    If strDado.sFdsUnidApresentacao Is Nothing Then
                        sFDS = String.Empty
                    Else
                        sFDS = strDado.sFdsUnidApresentacao.ToString.Trim
                    End If
                    If strDado.sFinAutorizacaoEstorno Is Nothing Then
                        sFinE = String.Empty
                    Else
                        sFinE = strDado.sFinAutorizacaoEstorno.ToString.Trim
                    End If
                    If strDado.sFinAutorizacaoMedicamento Is Nothing Then
                        sFinM = String.Empty
                    Else
                        sFinM = strDado.sFinAutorizacaoMedicamento.ToString.Trim
                    End If
                    If strDado.sFstatusTransacao Is Nothing Then
                        sStatus = String.Empty
                    Else
                        sStatus = strDado.sFstatusTransacao.ToString.Trim
                    End If

                    LogMedicamentos = CType(LogMedicamentos & _
                                "CodigoBarra =" & sR & vbCrLf & _
                                "Unidade =" & sFDS & vbCrLf & _
                                "AutorizacaoEstorno =" & sFinE & vbCrLf & _
                                "AutorizacaoMedicamento =" & sFinM & vbCrLf & _
                                "StatusTransacao =" & sStatus & vbCrLf & _
                                "QtdAutorizada =" & strMed.Item(i).dQtdAutorizada & vbCrLf & _
                                "QtdDevolvida =" & strDado.dFqtDevolvida & vbCrLf & _
                                "QtdEstornada =" & strDado.dFqtEstornada & vbCrLf & _
                                "QtdPrescrita =" & strDado.dFqtPrescrita & vbCrLf & _
                                "QtdSolicitada=" & strDado.dFqtSolicitada & vbCrLf & _
                                "ValorPrecoSubsidiadoMS=" & strDado.dFvlPrecoSubsidiadoMS & vbCrLf & _
                                "ValorPrecoSubsidiado =" & strDado.dFvlPrecoSubsidiado & vbCrLf & _
                                "ValorPrecoSubsidiadoPaciente =" & strDado.dFvlPrecoSubsidiadoPaciente & vbCrLf & _
                                "ValorPrecoSubsidiadoPacientePosEstorno =" & strDado.dFvlPrecoSubsidiadoPacientePosEstorno & vbCrLf & _
                                "ValorPrecoVenda =" & strMed.Item(i).dVlrPrecoVendaLiq & vbCrLf & _
                                "ValorSubsidiadoMSPosEstorno =" & strDado.dFvlrSubsidiadoMSPosEstorno & vbCrLf & _
                                "ValorTotalVendaPosEstorno =" & strDado.dFvlrTotalVendaPosEstorno & vbCrLf, String)
                    strDado = Nothing

                    LogMedicamentos = CType(LogMedicamentos & objSTR.PadL(String.Empty, 20, Chr(45)) + vbCrLf, String)
                Next
            End With
        Catch ex As Exception
            Throw New Exception("LogMedicamentos - " & vbCrLf & ex.Message)
        End Try

    End Function

    ' Neste metodo, conformado abaixo, efetuamos a chamada ao FP informando os dados para que eles retornem com a avaliação nos itens e retornem com o codigo da solicitação para que possamos autorizar
    Public Shared Function PreAutorizacao(ByVal strPar As Solicitacao, ByRef strRetorno As ConfirmacaoAutorizacao) As Boolean
        ' Returns True only when the service answered and RetornoOk accepted its return code. It
        ' returns False without sending anything if WSFP.IniciarWS returns Nothing. Every
        ' exception, including a failed send, is rethrown with an "Erro Pre_autorizacao - "
        ' prefix. strRetorno and its strPopular must already exist, because the reply is written
        ' into them.
        Dim oRET As New AutorizacaoDTO()
        Dim oPAR As New SolicitacaoDTO()
        Dim oMEDs As New List(Of MedicamentoDTO)

        Dim i As Integer = 0
        Dim meditem As MedicamentoDTO
        Dim strMED As Medicamento

        Dim objDATA As New Auxiliares.Data
        Dim strMensagemDebug As String = New Char() {}
        Dim strExecutadoEm As New String(Char.MinValue, 0)
        Dim strDtEmissao As New String(Char.MinValue, 0)

        Dim bRETORNO As Boolean = False

        Try
            ' Each sale item becomes a MedicamentoDTO carrying barcode, requested quantity, net
            ' sale price and prescribed quantity. A null or empty item list sends an empty array.
            If Not strPar.strItem Is Nothing Then
                If strPar.strItem.Count > 0 Then
                    For i = 0 To (strPar.strItem.Count - 1)
                        meditem = New MedicamentoDTO()

                        With strPar.strItem(i)
                            meditem.coCodigoBarra = .sCodPrd
                            meditem.qtSolicitada = .strItemPopular.dFqtSolicitada
                            meditem.vlPrecoVenda = .dVlrPrecoVendaLiq
                            meditem.qtPrescrita = .strItemPopular.dFqtPrescrita
                        End With

                        oMEDs.Add(meditem)
                    Next
                End If
            End If

            ' Passes sFDtEmis to objSTR.RetString with a space separator and index 1, then trims
            ' the result and formats it with objDATA.SToC. That value becomes the request's
            ' prescription date string.
            strDtEmissao = objSTR.RetString(strPar.strPopular.sFDtEmis, " ", 1)

            oPAR.coSolicitacaoFarmacia = strPar.strPopular.sFCodigoFar
            oPAR.arrMedicamentoDTO = oMEDs.ToArray()
            oPAR.dtEmissaoReceitaAsString = objDATA.SToC(strDtEmissao.Trim)
            oPAR.nuCnpj = strPar.strPopular.sFCnpj
            oPAR.nuCpf = strPar.strPopular.sFCpf
            oPAR.nuCrm = strPar.strPopular.sFCrm
            oPAR.sgUfCrm = strPar.strPopular.sFUFCrm
            ' Builds the request's dnaEstacao from the CPF, CNPJ, CRM, CRM state and emission date
            ' already set on oPAR above, so those assignments must come before this call.
            oPAR.dnaEstacao = Solicitacao(strExecutadoEm, oPAR.nuCpf, oPAR.nuCnpj, oPAR.nuCrm, oPAR.sgUfCrm, objDATA.SToC(strPar.strPopular.sFDtEmis))

            ' Writes the computed value back onto the caller's input so that it shows in the log
            ' below and stays with the caller's object.
            strPar.strPopular.sFDnaEstacao = oPAR.dnaEstacao

            strMensagemDebug = "*** PreAutorizacao***" & vbCrLf & ">AC-ENVIOU(" & objDATA.DToC(Conexao.Util.PegaData) & " - " & objDATA.DToHS(Conexao.Util.PegaData) & ")" & vbCrLf & _
                                "LoginFarmacia =" & strPar.strPopular.sFLoginFar.ToString.Trim & vbCrLf & _
                                "SenhaFarmacia =" & objAUX.Cript(objSTR.PadR(strPar.strPopular.sFSenhaFar.ToString.Trim, strPar.strPopular.sFSenhaFar.ToString.Length, " "c), "X"c) & vbCrLf & _
                                "LoginVendedor =" & strPar.strPopular.sFLoginVen.ToString.Trim & vbCrLf & _
                                "SenhaVendedor =" & objAUX.Cript(objSTR.PadR(strPar.strPopular.sFSenhaVen.ToString.Trim, strPar.strPopular.sFSenhaVen.ToString.Trim.Length, " "c), "X"c) & vbCrLf & _
                                "Cnpj =" & strPar.strPopular.sFCnpj.ToString.Trim & vbCrLf & _
                                "CodigoFar =" & strPar.strPopular.sFCodigoFar.ToString.Trim & vbCrLf & _
                                "Cpf =" & strPar.strPopular.sFCpf.ToString.Trim & vbCrLf & _
                                "Crm =" & strPar.strPopular.sFCrm.ToString.Trim & vbCrLf & _
                                "UFCrm =" & strPar.strPopular.sFUFCrm.ToString.Trim & vbCrLf & _
                                "DtEmis =" & strPar.strPopular.sFDtEmis.ToString.Trim & vbCrLf & _
                                "DnaEstacao =" & strPar.strPopular.sFDnaEstacao.ToString.Trim & vbCrLf
            If Not strPar.strItem Is Nothing Then
                If strPar.strItem.Count > 0 Then
                    strMensagemDebug = CType(strMensagemDebug & LogMedicamentos(strPar.strItem), String)
                End If
            End If
            ' The terminal code chooses which log CriaLog writes to from here on. When
            ' sCodTerminal is null, strExecutadoEm stays an empty string.
            If Not strPar.sCodTerminal Is Nothing Then strExecutadoEm = strPar.sCodTerminal
            ClassPBM.CriaLog(strMensagemDebug, "Y", strExecutadoEm, "F")

            ' A Nothing result means no session could be opened. The method then returns False
            ' without calling the service.
            If WSFP.IniciarWS(strPar.strPopular.sFLoginFar, strPar.strPopular.sFSenhaFar, strPar.strPopular.sFLoginVen, strPar.strPopular.sFSenhaVen, strExecutadoEm) Is Nothing Then
                Return bRETORNO
            End If

            ' Logs the outgoing request and the WSFP.oUSU user DTO as single-line XML. Gerar logs
            ' an empty string for either one if it cannot be serialized.
            strMensagemDebug = ">> AC (XML) " & vbTab & Gerar(Of SolicitacaoDTO)(oPAR) & vbCrLf & _
                                "            " & vbTab & Gerar(Of UsuarioFarmaciaDTO)(WSFP.oUSU)
            ClassPBM.CriaLog(strMensagemDebug, "Y", strExecutadoEm, "F")

            ' executar pre autorização
            strMensagemDebug = ExSolicitacao(strExecutadoEm, oRET, oPAR)
            ' A non-empty string means both attempts failed. Throwing here sends control to the
            ' outer Catch, so no reply mapping runs.
            If strMensagemDebug <> "" Then
                Throw New Exception(strMensagemDebug)
            End If

            strMensagemDebug = "<< FP (XML) " & vbTab & Gerar(Of AutorizacaoDTO)(oRET)
            ClassPBM.CriaLog(strMensagemDebug, "Y", strExecutadoEm, "F")

            ' strDtEmissao is reused to receive the INI value and starts at "N" as the default.
            ' VarInis reads the "Farmacia Popular" key from the "Debug" section of online.ini in
            ' the current directory. With "S" and fpdebug_atendimento.xml present, the live reply
            ' is replaced by the file's contents. If that file fails to deserialize, oRET is a
            ' fresh, empty AutorizacaoDTO, because GerarClasse's result is ignored.
            strDtEmissao = "N"
            objINI.VarInis("Debug", "Farmacia Popular", strDtEmissao, Path.Combine(CurDir(), "online.ini"), "RW")
            If strDtEmissao = "S" AndAlso File.Exists("fpdebug_atendimento.xml") Then
                strMensagemDebug = File.ReadAllText("fpdebug_atendimento.xml")
                oRET = New AutorizacaoDTO()
                GerarClasse(Of AutorizacaoDTO)(strMensagemDebug, oRET)
            End If

            strRetorno.strPopular.sFCodigoRet = oRET.inAutorizacaoSolicitacao
            strRetorno.sMsg = oRET.descMensagemErro
            strRetorno.sNroAutorizacao = oRET.nuAutorizacao
            strRetorno.strPopular.sFNome = oRET.noPessoa
            ' Success is decided only by RetornoOk applied to the reply's return code. The message
            ' and authorization number are copied whatever the outcome.
            strRetorno.bTrnOk = RetornoOk(strRetorno.strPopular.sFCodigoRet)

            ' The reply's items replace strRetorno.strItem only when the service returned an item
            ' array. Otherwise the caller's existing item list is left untouched.
            If Not oRET.arrMedicamentoDTO Is Nothing Then
                strRetorno.strItem = New List(Of Medicamento)
                strMED = New Medicamento
                For i = 0 To (oRET.arrMedicamentoDTO.Length - 1)
                    With oRET.arrMedicamentoDTO(i)
                        strMED.sCodPrd = .coCodigoBarra
                        strMED.dQtdAutorizada = .qtAutorizada
                        strMED.dVlrPrecoVendaLiq = .vlPrecoVenda
                        strMED.strItemPopular.sFinAutorizacaoMedicamento = .inAutorizacaoMedicamento
                        strMED.strItemPopular.dFqtPrescrita = .qtPrescrita
                        strMED.strItemPopular.dFqtSolicitada = .qtSolicitada
                        strMED.strItemPopular.dFvlPrecoSubsidiado = .vlPrecoSubsidiadoMS
                        strMED.strItemPopular.dFvlPrecoSubsidiadoPaciente = .vlPrecoSubsidiadoPaciente
                    End With

                    strRetorno.strItem.Add(strMED)
                Next
            End If

            bRETORNO = strRetorno.bTrnOk

            ' Nulls are turned into String.Empty before the log text below calls Trim on these
            ' fields. sFCodigoSol and sFStatus are not filled from the reply here; they are only
            ' normalized.
            If strRetorno.strPopular.sFCodigoRet Is Nothing Then strRetorno.strPopular.sFCodigoRet = String.Empty
            If strRetorno.sMsg Is Nothing Then strRetorno.sMsg = String.Empty
            If strRetorno.strPopular.sFCodigoSol Is Nothing Then strRetorno.strPopular.sFCodigoSol = String.Empty
            If strRetorno.sNroAutorizacao Is Nothing Then strRetorno.sNroAutorizacao = String.Empty
            If strRetorno.strPopular.sFNome Is Nothing Then strRetorno.strPopular.sFNome = String.Empty
            If strRetorno.strPopular.sFStatus Is Nothing Then strRetorno.strPopular.sFStatus = String.Empty

            ' This timestamp uses DateTime.Now, while the request log line uses
            ' Conexao.Util.PegaData.
            strMensagemDebug = CType("" & vbCrLf & _
                                "<FP-ENVIOU(" & objDATA.DToC(System.DateTime.Now) & " - " & objDATA.DToHS(System.DateTime.Now) & ")" & vbCrLf & _
                                "CodigoRetorno =" & strRetorno.strPopular.sFCodigoRet.Trim & vbCrLf & _
                                "Msg =" & strRetorno.sMsg.Trim & vbCrLf & _
                                "CodigoSolicitacao =" & strRetorno.strPopular.sFCodigoSol.Trim & vbCrLf & _
                                "NroAutorizacao =" & strRetorno.sNroAutorizacao.Trim & vbCrLf & _
                                "Nome =" & Convert.ToString(strRetorno.strPopular.sFNome).Trim & vbCrLf & _
                                "Status =" & Convert.ToString(strRetorno.strPopular.sFStatus).Trim & vbCrLf & _
                                IIf(strRetorno.bTrnOk, "RETORNO =OK", "RETORNO =NOK") & _
                                vbCrLf, String)
            ' Items in the log come from the reply as copied into strRetorno.strItem, not from the
            ' request.
            If Not strRetorno.strItem Is Nothing Then
                If strRetorno.strItem.Count > 0 Then
                    strMensagemDebug = CType(strMensagemDebug & LogMedicamentos(strRetorno.strItem), String)
                End If
            End If
            ClassPBM.CriaLog(strMensagemDebug, "Y", strExecutadoEm, "F")
        Catch ex As Exception
            Throw New Exception("Erro Pre_autorizacao - " & ex.Message)
        End Try
        Return bRETORNO
    End Function

End Class
