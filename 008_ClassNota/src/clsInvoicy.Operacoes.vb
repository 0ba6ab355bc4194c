' Runs NF-e operations for the Invoicy integration: a sale, a cancellation, a CCe event, an
' inutilização, a DANFE reprint and a download of a note's XML. Each FP_, ADM_ and FO_ function
' configures and starts the shared FormAguarde progress window, stores the terminal code in the
' shared _sTerminal, and stops the window in its Finally block. All of them except the reprint
' call WS.IniciarWS before building Invoicy objects. They then serialize those objects with Gerar
' and send them through WS.Comunicar, which fills the strResposta passed by reference. Status
' "999999" marks success, "-777" a failed service start and "-999999" a caught exception. When the
' integration is a conector, requests also carry the partner keys and a padded document ID;
' otherwise the returned XML and PDF are written to disk here.
Imports System.IO

Partial Public Class clsInvoicy
#Region "Integras"

#Region "Cupom Fiscal"

    ''' <summary>
    ''' Issues the sale held in strEnvio.oEnvio, which must be an Invoicy.Envio unless the
    ''' homologation debug file replaces it. A non-empty strRetorno.sXMLInvoicy makes the sale
    ''' replace an earlier document: a conector queues a DescartarDocumento to send after the sale,
    ''' and other integrations send a SubstituirDocumento as the call parameter. Returns True only
    ''' when the last send made in the loop succeeded; sQuemChama is not read here.
    ''' </summary>
    Friend Shared Function FP_Venda(ByVal sQuemChama As Nota.enum_TELA, strEnvio As strEnvio, ByRef strRetorno As strResposta, oAguarde As FormAguarde) As Boolean
        Dim sXMLEnviar As String = New String("".ToCharArray)
        Dim sParametro As String = New String("".ToCharArray)
        Dim sId As String = New String("".ToCharArray)
        Dim bRet As Boolean = False
        Try
            ' The progress window is configured and started before any work, so it stays visible
            ' through the service start-up; the Finally block stops it on every path.
            oAguarde._iTimeOut = -999
            oAguarde._sMsgPadrao = "Iniciando Venda NFe (" & _sDscInt & ")"
            oAguarde.sTpMsg = "999"
            oAguarde.Display(oAguarde._sMsgPadrao)
            oAguarde.Start()
            'DADOS
            If Not String.IsNullOrEmpty(strEnvio.sCodTerminal) Then _sTerminal = strEnvio.sCodTerminal.Trim
            'START
            oAguarde.Display("Iniciando Serviço (" & _sDscInt & ")")
            ' Nothing is sent unless the web service starts; otherwise the caller gets Status
            ' "-777" and False.
            If WS.IniciarWS(oAguarde) Then
                oAguarde.sTpMsg = "999"
                oAguarde.Display("Verificando Dados da NFe")
                '
                Dim cfNovo As Invoicy.SubstituirDocumento = Nothing
                'se tiver descartar
                Dim cfDescartar As Invoicy.DescartarDocumento = Nothing
                'padrao qtd 1 para enviar o xml da venda, caso for conector qtd 2 para enviar tambem o xml do cupom a ser descartado
                Dim iQTD As Integer = 1
                sId = ""
                sParametro = ""
                ' Turns a null sXMLInvoicy into an empty string, so the test below treats null and
                ' empty alike.
                strRetorno.sXMLInvoicy = If(strRetorno.sXMLInvoicy, "")
                'se o conector
                If Not strRetorno.sXMLInvoicy = String.Empty Then
                    ' Conector: the earlier document (sNumeroInicial) is discarded in favour of
                    ' sNumeroFinal in the same series, through a second send made after the sale.
                    If IsConector(_enumTipoIntegracao) Then
                        iQTD = 2
                        cfDescartar = New Invoicy.DescartarDocumento
                        ' The partner keys come from configuration, and a configured integrator
                        ' CNPJ takes precedence over the issuer CNPJ from strEnvio, the same rule
                        ' the event builders below use.
                        cfDescartar.ChaveAcesso = WS._strCfg.sEmpCA
                        cfDescartar.ChaveParceiro = WS._strCfg.sEmpPK
                        '
                        cfDescartar.CNPJ_emit = IIf(Not String.IsNullOrEmpty(WS._strCfg.sIntegradorCNPJ), WS._strCfg.sIntegradorCNPJ, strEnvio.sCNPJEmissor)
                        cfDescartar.ModeloDocumento = "NFe"
                        cfDescartar.Numero = strEnvio.sNumeroInicial
                        cfDescartar.NumeroSubstituta = strEnvio.sNumeroFinal
                        cfDescartar.Serie = strEnvio.sSerie
                        cfDescartar.SerieSubstituta = strEnvio.sSerie
                        cfDescartar.tpAmb = WS._strCfg.sTpAmb
                    Else
                        'se substituir
                        cfNovo = New Invoicy.SubstituirDocumento
                        ' Other integrations pass the substitution as sParametro together with the
                        ' sale. The old note is strEnvio's sNumeroInicial and series, and the new
                        ' one is the number and series inside the Envio being sent.
                        cfNovo.modelo = "NFe"
                        cfNovo.CNPJ_emit = DirectCast(strEnvio.oEnvio, Invoicy.Envio).emit.Item
                        cfNovo.nNF = strEnvio.sNumeroInicial
                        cfNovo.serie = strEnvio.sSerie
                        cfNovo.nNFSubstituta = DirectCast(strEnvio.oEnvio, Invoicy.Envio).ide.nNF
                        cfNovo.serieSubstituta = DirectCast(strEnvio.oEnvio, Invoicy.Envio).ide.serie
                        ' Serialized now because sParametro goes only with the first send and is
                        ' cleared after it.
                        sParametro = Gerar(Of Invoicy.SubstituirDocumento)(cfNovo)
                    End If
                End If
                '
                'ambiente de homologacao
                If WS._strCfg.sTpAmb = "2" AndAlso cfNovo Is Nothing AndAlso cfDescartar Is Nothing Then
                    'VERIFICAR xml do caminho
                    If File.Exists("nfedebug.xml") Then
                        ' Runs in homologation and only for a plain sale: a nfedebug.xml file in
                        ' the working directory replaces the sale the caller built.
                        Dim strCupom As String = File.ReadAllText("nfedebug.xml")
                        Dim tzi As TimeSpan = TimeZone.CurrentTimeZone.GetUtcOffset(DateTime.Now)
                        ' Removes carriage returns, line feeds and tabs, so an indented file is
                        ' deserialized as a single line.
                        strCupom = strCupom.Replace(vbCr, "").Replace(vbLf, "").Replace(vbTab, "")
                        strEnvio.oEnvio = New Invoicy.Envio
                        strEnvio.oEnvio = GerarClasse(Of Invoicy.Envio)(strCupom)
                        ' Refreshes the emission time to now and the time zone to the current
                        ' offset; an offset of minus three hours is written as "-03:00:00".
                        DirectCast(strEnvio.oEnvio, Invoicy.Envio).ide.dhEmi = _oData.SToDT(_oData.DToS(Date.Now) & " " & Date.Now.ToShortTimeString)
                        DirectCast(strEnvio.oEnvio, Invoicy.Envio).ide.fusoHorario = tzi.ToString
                    End If
                    'destinatario
                    With DirectCast(strEnvio.oEnvio, Invoicy.Envio).dest
                        'cpf ou cnpj
                        .Item = "99999999000191"
                        ' The recipient is overwritten for every plain homologation sale, with or
                        ' without the debug file. With the fixed 14-digit value, the length test
                        ' picks CNPJ_dest; 11 digits or fewer would be tagged CPF.
                        If .Item.Length <= 11 Then
                            .ItemElementName = Invoicy.ItemChoiceType1.CPF_dest
                        Else
                            .ItemElementName = Invoicy.ItemChoiceType1.CNPJ_dest
                        End If
                        '
                        .xNome_dest = "NF-E EMITIDA EM AMBIENTE DE HOMOLOGACAO - SEM VALOR FISCAL"
                        .IE_dest = ""
                        .IM_dest = ""
                        .indIEDest = "2"    '2=Contribuinte isento de Inscrição no cadastro de Contribuintes 
                    End With
                End If
                '
                If Not strEnvio.oEnvio Is Nothing Then
                    ' Envelope fields come from configuration and override whatever the caller or
                    ' the debug file supplied. For example, a configured version "4.00" is sent as
                    ' "4,00".
                    DirectCast(strEnvio.oEnvio, Invoicy.Envio).ModeloDocumento = "NFe"
                    DirectCast(strEnvio.oEnvio, Invoicy.Envio).Versao = WS._strCfg.sVersao.Replace(".", ",")
                    ' Converts the configured environment string into the EnvioIdeTpAmb enum used
                    ' by the ide block.
                    DirectCast(strEnvio.oEnvio, Invoicy.Envio).ide.tpAmb = Auxiliares.clsEnum.ToEnumFromXmlAttrName(Of Invoicy.EnvioIdeTpAmb)(WS._strCfg.sTpAmb)
                    If IsConector(_enumTipoIntegracao) Then
                        DirectCast(strEnvio.oEnvio, Invoicy.Envio).ChaveAcesso = WS._strCfg.sEmpCA
                        DirectCast(strEnvio.oEnvio, Invoicy.Envio).ChaveParceiro = WS._strCfg.sEmpPK
                        ' The print request and printer nickname are added only when the
                        ' configuration value is exactly "S".
                        If WS._strCfg.sConectorImprimir = "S" Then
                            DirectCast(strEnvio.oEnvio, Invoicy.Envio).Imprimir = WS._strCfg.sConectorImprimir
                            DirectCast(strEnvio.oEnvio, Invoicy.Envio).ApelidoImpressora = WS._strCfg.sConectorApelidoImpressora
                        End If
                    End If
                End If
                ' With iQTD = 2 the sale XML goes first and the discard of the earlier document
                ' second. A failed sale ends the loop, so the discard is sent only after a
                ' successful sale and its outcome is the value returned.
                For i As Integer = 1 To iQTD
                    'quando for conector
                    If IsConector(_enumTipoIntegracao) Then
                        'atribuir 
                        If i = 1 Then
                            ' The conector ID is 36 characters when no part exceeds its width:
                            ' CNPJ padded to 14, note number to 9, series to 5, then six and two
                            ' zeros. For example, number "123" and series "1" contribute
                            ' "000000123" and "00001". PadLeft never shortens, so longer values
                            ' lengthen the ID.
                            sId = (DirectCast(strEnvio.oEnvio, Invoicy.Envio).emit.Item).Trim.PadLeft(14, "0") &
                                  (DirectCast(strEnvio.oEnvio, Invoicy.Envio).ide.nNF.Trim.PadLeft(9, "0") &
                                  (DirectCast(strEnvio.oEnvio, Invoicy.Envio).ide.serie).Trim.PadLeft(5, "0")) &
                                  ("0".PadLeft(6, "0")) &
                                  ("0".PadLeft(2, "0"))
                        Else
                            If Not cfDescartar Is Nothing Then
                                ' The discard's ID is built the same way, from the old number and
                                ' series being discarded.
                                sId = (cfDescartar.CNPJ_emit).Trim.PadLeft(14, "0") &
                                  (cfDescartar.Numero.Trim.PadLeft(9, "0") &
                                  (cfDescartar.Serie).Trim.PadLeft(5, "0")) &
                                  ("0".PadLeft(6, "0")) &
                                  ("0".PadLeft(2, "0"))
                            End If
                        End If
                    End If
                    'gerar xml
                    If i = 1 Then
                        ' The first pass serializes the sale and the second pass the discard.
                        sXMLEnviar = Gerar(Of Invoicy.Envio)(DirectCast(strEnvio.oEnvio, Invoicy.Envio))
                    Else
                        ' cfDescartar is always set when iQTD is 2, so the second pass always
                        ' sends the discard XML.
                        If Not cfDescartar Is Nothing Then sXMLEnviar = Gerar(Of Invoicy.DescartarDocumento)(cfDescartar)
                    End If
                    'SERVICE INVOICY
                    bRet = WS.Comunicar(oAguarde, sXMLEnviar, sParametro, sId, strRetorno)
                    ' After the sale, success also requires returned NF-e XML and non-empty DANFE
                    ' PDF bytes. Without them the loop ends and the discard is never sent.
                    If i = 1 Then
                        'verificar status
                        bRet = bRet AndAlso Not String.IsNullOrEmpty(strRetorno.sXMLNFe) AndAlso Not strRetorno.byDanfePDF Is Nothing AndAlso strRetorno.byDanfePDF.Length > 0
                        'ver se tem retorno
                        If Not bRet Then Exit For
                        If Not IsConector(_enumTipoIntegracao) Then
                            ' The files are named after the returned key: key K gives
                            ' K-nfeProc.xml and K.pdf in sPathXMLPDF. A missing folder or a null
                            ' sChave throws and ends in the Catch.
                            strRetorno.sFileXML = Path.Combine(WS._strCfg.sPathXMLPDF, strRetorno.sChave.Trim + "-nfeProc.xml")
                            strRetorno.sFilePDF = Path.Combine(WS._strCfg.sPathXMLPDF, strRetorno.sChave.Trim + ".pdf")
                            File.WriteAllText(strRetorno.sFileXML, strRetorno.sXMLNFe)
                            File.WriteAllBytes(strRetorno.sFilePDF, strRetorno.byDanfePDF)
                        End If
                        ' Status is set after the sale; the discard pass does not reset it here,
                        ' although its Comunicar result becomes the returned value.
                        strRetorno.Status = "999999"
                    End If
                    ' Clearing sParametro keeps the substitution parameter out of the second send.
                    sParametro = ""
                Next
            Else
                ' Service start-up failed, so no request was built or sent.
                strRetorno.Status = "-777"
                strRetorno.Msg = "Erro [IniciarWC]"
            End If
        Catch ex As Exception
            ' bRet is forced to False because the exception may come after the sale already
            ' succeeded, for example while the files are being written.
            strRetorno.Status = "-999999"
            strRetorno.Msg = "Erro FP_Venda - " & ex.Message
            bRet = False
            ' The full exception text is logged with a timestamp under the current terminal code.
            CriaLog("*** Exception (" & _oData.DToCT(Date.Now) & ")" & vbNewLine & "   " & ex.ToString & vbNewLine, _sTerminal)
        Finally
            ' Stops the progress window even when an exception was caught.
            If Not oAguarde Is Nothing Then oAguarde.subStop()
        End Try
        Return bRet
    End Function

#End Region

#Region "Administrativas"

    ''' <summary>
    ''' With a note number in strEnvio, the cancellation is sent at once through XMLCancelamento.
    ''' Without one, PegarDadosNota collects the data from the operator, and the function reports
    ''' True whatever that screen did. An exception leaves bRet False, and unlike FP_Venda nothing
    ''' is logged.
    ''' </summary>
    Friend Shared Function ADM_Cancelamento(ByVal sQuemChama As Nota.enum_TELA, strEnvio As strEnvio, ByRef strRetorno As strResposta, oAguarde As FormAguarde) As Boolean
        Dim sXMLEnviar As String = New String("".ToCharArray)

        Dim bRet As Boolean = False

        Try
            oAguarde._iTimeOut = -999
            oAguarde._sMsgPadrao = "Iniciando Cancelamento NFe (" & _sDscInt & ")"
            oAguarde.sTpMsg = "999"
            oAguarde.Display(oAguarde._sMsgPadrao)
            oAguarde.Start()
            'DADOS
            If Not String.IsNullOrEmpty(strEnvio.sCodTerminal) Then _sTerminal = strEnvio.sCodTerminal.Trim
            'START
            oAguarde.Display("Iniciando Serviço (" & _sDscInt & ")")
            If WS.IniciarWS(oAguarde) Then
                If Not String.IsNullOrEmpty(strEnvio.sNumeroInicial) Then
                    bRet = XMLCancelamento(oAguarde, strEnvio, strRetorno)
                Else
                    oAguarde.sTpMsg = "4"
                    oAguarde.Display("Aguardando Dados do Operador")
                    '
                    PegarDadosNota(oAguarde, enum_ADM.Cancelamento, strEnvio, strRetorno)
                    '
                    bRet = True
                End If
            Else
                strRetorno.Status = "-777"
                strRetorno.Msg = "Erro [IniciarWC]"
            End If
        Catch ex As Exception
            strRetorno.Status = "-999999"
            strRetorno.Msg = "Erro ADM_Cancelamento - " & ex.Message
        Finally
            If Not oAguarde Is Nothing Then oAguarde.subStop()
        End Try
        Return bRet
    End Function

    ''' <summary>
    ''' Follows the same start-up as the other ADM functions. When strEnvio.oEnvio is set, it must
    ''' hold an Invoicy.EnvioEvento, because XMLCCe casts it directly.
    ''' </summary>
    Friend Shared Function ADM_CCe(ByVal sQuemChama As Nota.enum_TELA, strEnvio As strEnvio, ByRef strRetorno As strResposta, oAguarde As FormAguarde) As Boolean
        Dim sXMLEnviar As String = New String("".ToCharArray)

        Dim bRet As Boolean = False

        Try
            oAguarde._iTimeOut = -999
            oAguarde._sMsgPadrao = "Iniciando CCe (" & _sDscInt & ")"
            oAguarde.sTpMsg = "999"
            oAguarde.Display(oAguarde._sMsgPadrao)
            oAguarde.Start()
            'DADOS
            If Not String.IsNullOrEmpty(strEnvio.sCodTerminal) Then _sTerminal = strEnvio.sCodTerminal.Trim
            'START
            oAguarde.Display("Iniciando Serviço (" & _sDscInt & ")")
            If WS.IniciarWS(oAguarde) Then
                ' Without the event made by its caller, the operator gives it on the events screen.
                bRet = If(strEnvio.oEnvio Is Nothing, IniciarEventos(oAguarde, strEnvio, strRetorno), XMLCCe(oAguarde, strEnvio, strRetorno))
            Else
                strRetorno.Status = "-777"
                strRetorno.Msg = "Erro [IniciarWC]"
            End If
        Catch ex As Exception
            strRetorno.Status = "-999999"
            strRetorno.Msg = "Erro ADM_CCe - " & ex.Message
        Finally
            If Not oAguarde Is Nothing Then oAguarde.subStop()
        End Try
        Return bRet
    End Function

    ''' <summary>
    ''' Mirrors ADM_Cancelamento, using XMLInutilizacao and the Inutilizacao operator screen. Its
    ''' strResposta parameter plays the role strRetorno has elsewhere.
    ''' </summary>
    Friend Shared Function ADM_Inutilizacao(ByVal sQuemChama As Nota.enum_TELA, strEnvio As strEnvio, ByRef strResposta As strResposta, oAguarde As FormAguarde) As Boolean
        Dim sXMLEnviar As String = New String("".ToCharArray)

        Dim bRet As Boolean = False

        Try
            oAguarde._iTimeOut = -999
            oAguarde._sMsgPadrao = "Iniciando Inutilização NFe (" & _sDscInt & ")"
            oAguarde.sTpMsg = "999"
            oAguarde.Display(oAguarde._sMsgPadrao)
            oAguarde.Start()
            'DADOS
            If Not String.IsNullOrEmpty(strEnvio.sCodTerminal) Then _sTerminal = strEnvio.sCodTerminal.Trim
            'START
            oAguarde.Display("Iniciando Serviço (" & _sDscInt & ")")
            If WS.IniciarWS(oAguarde) Then
                If Not String.IsNullOrEmpty(strEnvio.sNumeroInicial) Then
                    bRet = XMLInutilizacao(oAguarde, strEnvio, strResposta)
                Else
                    oAguarde.sTpMsg = "4"
                    oAguarde.Display("Aguardando Dados do Operador")
                    '
                    PegarDadosNota(oAguarde, enum_ADM.Inutilizacao, strEnvio, strResposta)
                    '
                    bRet = True
                End If
            Else
                strResposta.Status = "-777"
                strResposta.Msg = "Erro [IniciarWC]"
            End If
        Catch ex As Exception
            strResposta.Status = "-999999"
            strResposta.Msg = "Erro ADM_Inutilizacao - " & ex.Message
        Finally
            If Not oAguarde Is Nothing Then oAguarde.subStop()
        End Try
        Return bRet
    End Function

    ''' <summary>
    ''' Does not start the web service; it only opens FormReimprimirDanfe modally, owned by the
    ''' progress window and given the current terminal code.
    ''' </summary>
    Friend Shared Function ADM_ReimprimirDanfe(ByVal sQuemChama As Nota.enum_TELA, strEnvio As strEnvio, ByRef strResposta As strResposta, oAguarde As FormAguarde) As Boolean
        Dim sXMLEnviar As String = New String("".ToCharArray)

        Dim bRet As Boolean = False

        Try
            oAguarde._iTimeOut = -999
            oAguarde._sMsgPadrao = "Iniciando Reimpressão da Danfe NFe (" & _sDscInt & ")"
            oAguarde.sTpMsg = "999"
            oAguarde.Display(oAguarde._sMsgPadrao)
            oAguarde.Start()
            'DADOS
            If Not String.IsNullOrEmpty(strEnvio.sCodTerminal) Then _sTerminal = strEnvio.sCodTerminal.Trim
            '
            oAguarde.sTpMsg = "4"
            oAguarde.Display("Aguardando Dados do Operador")
            '
            Dim oReimprimirDanfe As New FormReimprimirDanfe
            oReimprimirDanfe._sTerminal = _sTerminal

            oReimprimirDanfe.ShowDialog(oAguarde)
            ' A form shown with ShowDialog is not disposed when it closes, so it is released here
            ' explicitly.
            oReimprimirDanfe.Dispose()
            '
            strResposta.Status = "999999"
            strResposta.Msg = ""
            strResposta.CodigoInvoicy = "100"
            strResposta.DescricaoInvoicy = ""
            strResposta.SitCodigoSefaz = "100"
            strResposta.SitDescricaoSefaz = ""
            '
            bRet = True
        Catch ex As Exception
            strResposta.Status = "-999999"
            strResposta.Msg = "Erro ADM_ReimprimirDanfe - " & ex.Message
        Finally
            If Not oAguarde Is Nothing Then oAguarde.subStop()
        End Try
        Return bRet
    End Function

#End Region

#Region "Integras Fiscais"

    ''' <summary>
    ''' Fetches the XML of an existing note. strEnvio.oEnvio must hold an Invoicy.Consulta with
    ''' ChaveAcesso set, unless the homologation debug file replaces it. Success requires returned
    ''' XML, which is written to strEnvio.sPathXML.
    ''' </summary>
    Friend Shared Function FO_DownLoadXMLNFe(ByVal sQuemChama As Nota.enum_TELA, strEnvio As strEnvio, ByRef strRetorno As strResposta, oAguarde As FormAguarde) As Boolean
        Dim sXMLEnviar As String = New String("".ToCharArray)
        Dim sParamRetorno As String = New String("".ToCharArray)

        Dim bRet As Boolean = False
        Try
            oAguarde._iTimeOut = -999
            oAguarde._sMsgPadrao = "Iniciando DownLoadXMLNFe (" & _sDscInt & ")"
            oAguarde.sTpMsg = "999"
            oAguarde.Display(oAguarde._sMsgPadrao)
            oAguarde.Start()
            'DADOS
            If Not String.IsNullOrEmpty(strEnvio.sCodTerminal) Then _sTerminal = strEnvio.sCodTerminal.Trim
            'START
            oAguarde.Display("Iniciando Serviço (" & _sDscInt & ")")
            If WS.IniciarWS(oAguarde) Then
                oAguarde.Display("Buscando XML da NFe, Aguarde !")
                Dim iSerie As Integer = 0
                ' In homologation, nfedebug_downloadxmlnfe.xml in the working directory replaces
                ' the caller's query, with whitespace characters stripped as in FP_Venda.
                If WS._strCfg.sTpAmb = "2" Then
                    'VERIFICAR xml do caminho
                    If File.Exists("nfedebug_downloadxmlnfe.xml") Then
                        Dim strCupom As String = File.ReadAllText("nfedebug_downloadxmlnfe.xml")
                        strCupom = strCupom.Replace(vbCr, "").Replace(vbLf, "").Replace(vbTab, "")
                        strEnvio.oEnvio = New Invoicy.Consulta
                        strEnvio.oEnvio = GerarClasse(Of Invoicy.Consulta)(strCupom)
                    End If
                End If
                '
                Integer.TryParse(DirectCast(strEnvio.oEnvio, Invoicy.Consulta).ChaveAcesso.Substring(22, 3), iSerie)

                DirectCast(strEnvio.oEnvio, Invoicy.Consulta).CnpjEmissor = DirectCast(strEnvio.oEnvio, Invoicy.Consulta).ChaveAcesso.Substring(6, 14)
                DirectCast(strEnvio.oEnvio, Invoicy.Consulta).CnpjEmpresa = strEnvio.sCNPJEmissor
                DirectCast(strEnvio.oEnvio, Invoicy.Consulta).Serie = iSerie.ToString
                DirectCast(strEnvio.oEnvio, Invoicy.Consulta).ModeloDocumento = "NFe"
                DirectCast(strEnvio.oEnvio, Invoicy.Consulta).Versao = WS._strCfg.sVersao.Replace(".", ",")
                DirectCast(strEnvio.oEnvio, Invoicy.Consulta).tpAmb = WS._strCfg.sTpAmb
                DirectCast(strEnvio.oEnvio, Invoicy.Consulta).StatusDocumento = "2"

                'Parametro de Consulta 
                Dim xParamConsulta As New Invoicy.ParametrosConsulta
                ' Only XMLCompleto is "S", so the request asks for the full XML and no PDF, links
                ' or events.
                xParamConsulta.Situacao = "N"
                xParamConsulta.XMLCompleto = "S"
                xParamConsulta.XMLLink = "N"
                xParamConsulta.PDFBase64 = "N"
                xParamConsulta.PDFLink = "N"
                xParamConsulta.Eventos = "N"
                xParamConsulta.TipoImpressao = "N"
                xParamConsulta.DocumentosResumo = "N"
                xParamConsulta.DocumentosDigitacao = "N"

                'serializar
                sXMLEnviar = Gerar(Of Invoicy.Consulta)(DirectCast(strEnvio.oEnvio, Invoicy.Consulta))
                sParamRetorno = Gerar(Of Invoicy.ParametrosConsulta)(xParamConsulta)

                ' The query is sent with an empty ID, and the result counts only if XML came back.
                bRet = WS.Comunicar(oAguarde, sXMLEnviar, sParamRetorno, "", strRetorno)
                'ver retorno
                bRet = bRet AndAlso Not String.IsNullOrEmpty(strRetorno.sXMLNFe)
                If bRet Then
                    ' The file name comes from strEnvio.sChave rather than from the reply, and the
                    ' file goes to the caller's folder rather than sPathXMLPDF.
                    strRetorno.sFileXML = Path.Combine(strEnvio.sPathXML, strEnvio.sChave.Trim + "-nfeProc.xml")
                    File.WriteAllText(strRetorno.sFileXML, strRetorno.sXMLNFe)
                    strRetorno.Status = "999999"
                End If
            Else
                strRetorno.Status = "-777"
                strRetorno.Msg = "Erro [IniciarWC]"
            End If
        Catch ex As Exception
            strRetorno.Status = "-999999"
            strRetorno.Msg = "Erro FO_DownLoadXMLNFe - " & ex.Message
            bRet = False
        Finally
            If Not oAguarde Is Nothing Then oAguarde.subStop()
        End Try
        Return bRet
    End Function

    Friend Shared Sub AbrirArquivosNFe(sFile As String)
        ' Opens the given file through Process.Start; nothing is caught here, so failures reach
        ' the caller.
        Process.Start(sFile)
    End Sub

    ''' <summary>
    ''' Builds and sends the cancellation event for the number and series in strEnvio, with
    ''' strEnvio.sJustificativa as the reason. It neither starts the service nor stops the progress
    ''' window, so callers such as ADM_Cancelamento do both. An exception becomes Status "-999999"
    ''' with the bare message.
    ''' </summary>
    Public Shared Function XMLCancelamento(ByVal oAguarde As FormAguarde, ByVal strEnvio As strEnvio, ByRef strResposta As strResposta) As Boolean
        Dim bRet As Boolean = False
        Try
            oAguarde.sTpMsg = "999"
            oAguarde.Display("Enviando Cancelamento ao (" & _sDscInt & ")")
            '
            Dim xNFeAlterar As New Invoicy.EnvioEvento
            Dim tzi As TimeSpan = TimeZone.CurrentTimeZone.GetUtcOffset(DateTime.Now)
            xNFeAlterar.ModeloDocumento = "NFe"
            xNFeAlterar.Versao = WS._strCfg.sVersao
            xNFeAlterar.Evento.NtfCnpjEmissor = IIf(Not String.IsNullOrEmpty(WS._strCfg.sIntegradorCNPJ), WS._strCfg.sIntegradorCNPJ, strEnvio.sCNPJEmissor)
            xNFeAlterar.Evento.NtfNumero = strEnvio.sNumeroInicial
            xNFeAlterar.Evento.NtfSerie = strEnvio.sSerie
            xNFeAlterar.Evento.tpAmb = WS._strCfg.sTpAmb
            ' The event time is rebuilt from today's date string and the current short time
            ' string.
            xNFeAlterar.Evento.EveInf.EveDh = _oData.SToDT(_oData.DToS(Date.Now) & " " & Date.Now.ToShortTimeString)
            ' Drops the seconds from the offset: "-03:00:00" (9 characters) becomes "-03:00". A
            ' positive offset has no sign, so "03:00:00" becomes "03:00".
            xNFeAlterar.Evento.EveInf.EveFusoHorario = tzi.ToString.Substring(0, tzi.ToString.Count - 3)
            xNFeAlterar.Evento.EveInf.EveTp = "110111"
            xNFeAlterar.Evento.EveInf.EvenSeq = "1"
            xNFeAlterar.Evento.EveInf.Evedet.EveDesc = "Cancelamento"
            xNFeAlterar.Evento.EveInf.Evedet.EvenProt = "0"
            xNFeAlterar.Evento.EveInf.Evedet.EvexJust = strEnvio.sJustificativa
            Dim sId As String
            ' The conector ID has the same layout as in FP_Venda: CNPJ 14, number 9, series 5,
            ' then the event type to 6 and the sequence "1" to "01". Other integrations send no
            ' ID.
            If IsConector(_enumTipoIntegracao) Then
                xNFeAlterar.ChaveAcesso = WS._strCfg.sEmpCA
                xNFeAlterar.ChaveParceiro = WS._strCfg.sEmpPK
                'id
                sId =
                    xNFeAlterar.Evento.NtfCnpjEmissor.Trim.PadLeft(14, "0") &
                    xNFeAlterar.Evento.NtfNumero.Trim.PadLeft(9, "0") &
                    xNFeAlterar.Evento.NtfSerie.Trim.PadLeft(5, "0") &
                    xNFeAlterar.Evento.EveInf.EveTp.PadLeft(6, "0") &
                    xNFeAlterar.Evento.EveInf.EvenSeq.PadLeft(2, "0")
            Else
                sId = Nothing
            End If
            '
            Dim sRet As String = Gerar(Of Invoicy.EnvioEvento)(xNFeAlterar)
            ' Comunicar fills strResposta; a local file is written only when the service returned
            ' XML.
            bRet = WS.Comunicar(oAguarde, sRet, "", sId, strResposta)
            If bRet Then
                If Not IsConector(_enumTipoIntegracao) AndAlso Not String.IsNullOrEmpty(strResposta.sXMLNFe) Then
                    ' Saved as "canc-" plus the returned key in sPathXMLPDF.
                    strResposta.sFileXML = Path.Combine(WS._strCfg.sPathXMLPDF, "canc-" & strResposta.sChave.Trim + ".xml")
                    File.WriteAllText(strResposta.sFileXML, strResposta.sXMLNFe)
                End If
                strResposta.Status = "999999"
            End If
        Catch ex As Exception
            strResposta.Status = "-999999"
            strResposta.Msg = ex.Message
            bRet = False
        End Try
        Return bRet
    End Function


    ''' <summary>
    ''' Completes and sends an EnvioEvento the caller built in strEnvio.oEnvio. Event type, sequence
    ''' and details stay as the caller set them, while number, series, CNPJ, environment, time and
    ''' version are overwritten here from strEnvio and configuration.
    ''' </summary>
    Public Shared Function XMLCCe(ByVal oAguarde As FormAguarde, ByVal strEnvio As strEnvio, ByRef strResposta As strResposta) As Boolean
        Dim bRet As Boolean = False
        Try
            oAguarde.sTpMsg = "999"
            oAguarde.Display("Enviando Evento ao (" & _sDscInt & ")")
            '
            Dim tzi As TimeSpan = TimeZone.CurrentTimeZone.GetUtcOffset(DateTime.Now)
            DirectCast(strEnvio.oEnvio, Invoicy.EnvioEvento).ModeloDocumento = "NFe"
            DirectCast(strEnvio.oEnvio, Invoicy.EnvioEvento).Versao = WS._strCfg.sVersao
            DirectCast(strEnvio.oEnvio, Invoicy.EnvioEvento).Evento.NtfNumero = strEnvio.sNumeroInicial
            DirectCast(strEnvio.oEnvio, Invoicy.EnvioEvento).Evento.NtfSerie = strEnvio.sSerie
            DirectCast(strEnvio.oEnvio, Invoicy.EnvioEvento).Evento.NtfCnpjEmissor = IIf(Not String.IsNullOrEmpty(WS._strCfg.sIntegradorCNPJ), WS._strCfg.sIntegradorCNPJ, strEnvio.sCNPJEmissor)
            DirectCast(strEnvio.oEnvio, Invoicy.EnvioEvento).Evento.tpAmb = WS._strCfg.sTpAmb
            DirectCast(strEnvio.oEnvio, Invoicy.EnvioEvento).Evento.EveInf.EveDh = _oData.SToDT(_oData.DToS(Date.Now) & " " & Date.Now.ToShortTimeString)
            ' The same offset trimming as in XMLCancelamento: "-03:00:00" becomes "-03:00".
            DirectCast(strEnvio.oEnvio, Invoicy.EnvioEvento).Evento.EveInf.EveFusoHorario = tzi.ToString.Substring(0, tzi.ToString.Count - 3)
            'ID
            Dim sId As String
            ' The ID uses the caller's event type and sequence, padded to 6 and 2 characters,
            ' after the same CNPJ, number and series widths.
            If IsConector(_enumTipoIntegracao) Then
                DirectCast(strEnvio.oEnvio, Invoicy.EnvioEvento).ChaveAcesso = WS._strCfg.sEmpCA
                DirectCast(strEnvio.oEnvio, Invoicy.EnvioEvento).ChaveParceiro = WS._strCfg.sEmpPK
                'id
                sId =
                    DirectCast(strEnvio.oEnvio, Invoicy.EnvioEvento).Evento.NtfCnpjEmissor.Trim.PadLeft(14, "0") &
                    DirectCast(strEnvio.oEnvio, Invoicy.EnvioEvento).Evento.NtfNumero.Trim.PadLeft(9, "0") &
                    DirectCast(strEnvio.oEnvio, Invoicy.EnvioEvento).Evento.NtfSerie.Trim.PadLeft(5, "0") &
                    DirectCast(strEnvio.oEnvio, Invoicy.EnvioEvento).Evento.EveInf.EveTp.PadLeft(6, "0") &
                    DirectCast(strEnvio.oEnvio, Invoicy.EnvioEvento).Evento.EveInf.EvenSeq.PadLeft(2, "0")

            Else
                sId = Nothing
            End If
            Dim sRet As String = Gerar(Of Invoicy.EnvioEvento)(DirectCast(strEnvio.oEnvio, Invoicy.EnvioEvento))
            bRet = WS.Comunicar(oAguarde, sRet, "", sId, strResposta)
            If bRet Then
                If Not IsConector(_enumTipoIntegracao) AndAlso Not String.IsNullOrEmpty(strResposta.sXMLNFe) Then
                    ' Saved as "eve-" plus the returned key in sPathXMLPDF, and only for
                    ' integrations that are not conectors.
                    strResposta.sFileXML = Path.Combine(WS._strCfg.sPathXMLPDF, "eve-" & strResposta.sChave.Trim + ".xml")
                    File.WriteAllText(strResposta.sFileXML, strResposta.sXMLNFe)
                End If
                strResposta.Status = "999999"
            End If
        Catch ex As Exception
            strResposta.Status = "-999999"
            strResposta.Msg = ex.Message
            bRet = False
        End Try
        Return bRet
    End Function
#End Region

#End Region

End Class
