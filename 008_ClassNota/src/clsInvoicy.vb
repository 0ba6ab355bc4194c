' Builds and sends electronic-invoice events through the WS layer and runs the modal admin,
' configuration, events and note-data forms. Each entry point copies its input into a form or
' envelope, runs it, takes back the strResposta, calls WS.ReiniciarWS and then shows the outcome
' through DisplayMsg. The status "999999" serves as the internal success marker: DisplayMsg turns
' it into "0" with no message. _enumTipoIntegracao is set by EnviarEvento and read by IsConector
' and DisplayMsg, so its value persists between calls. Gerar and LimpaXML turn objects into
' compact XML, and GerarClasse turns XML back into objects.
Imports System.ComponentModel
Imports System.IO
Imports System.Reflection
Imports System.Text
Imports System.Xml.Serialization
Imports Auxiliares
Partial Public Class clsInvoicy
#Region "Declarações"
#Region "Enum"
    ' An older set of these enums: clsInvoicy.Configuracao.vb holds the set that FormAguarde and the callers use.
#If False Then

    Public Enum enum_ADM
        <Description("Configurações Invoicy")>
        ConfiguracaoInvoicy
        <Description("Liberar Terminal")>
        LiberaTerminal
        <Description("Vincular Certificado")>
        VincularCertificado
        <Description("Desvincular Certificado")>
        DesvincularCertificado
    End Enum

    Public Enum enumFuncoesPadroes
        <Description("Versões")>
        Versoes
        <Description("Status Storage")>
        Storage
    End Enum

    Public Enum enumIntegracao
        OwnerTecno
        OwnerTecno1
        OwnerTecno2
        ConectorInvoicy
        ConectorInvoicySS
        Simulador
        InvoicyWS
        InvoicySS
        InvoicyLocaweb
        InvoicyUNICARGA
        IntegradorInvoicySS
        nenhum
    End Enum

#End If
#End Region '=> "Fim|Enum"

#Region "Variáveis Locais"
    ''' <summary>
    ''' Shared date helper; EnviarEvento uses it to format the current date when building the event
    ''' timestamp.
    ''' </summary>
    Private Shared _oData As Auxiliares.Data = New Auxiliares.Data()
    ''' <summary>
    ''' Holds the terminal code from the last EnviarEvento call that supplied a non-blank one; a
    ''' blank code leaves the previous value in place.
    ''' </summary>
    Private Shared _sTerminal As String = ""
    ''' <summary>
    ''' Overwritten by each Executar_* entry point from strEnvio before its form opens.
    ''' </summary>
    Private Shared _sCodInt As String = ""
    Private Shared _sDscInt As String = ""
    ''' <summary>
    ''' Public and shared, so the value chosen by the last EnviarEvento call stays in effect for
    ''' later DisplayMsg and IsConector checks until the next call replaces it.
    ''' </summary>
    Public Shared _enumTipoIntegracao As enumIntegracao = enumIntegracao.InvoicyWS
#End Region '=> Variáveis Locais
#End Region '=>"Fim|Declaraões"

#Region "Funções com métodos de embasamento"

    Public Shared Sub CalcularImpostos(ByRef oXMLDestino As Global.ClassNota.Invoicy.Envio)
        For Each oItem As Global.ClassNota.Invoicy.EnvioDetItem In oXMLDestino.det
            If oItem.imposto IsNot Nothing AndAlso oItem.imposto.ICMS IsNot Nothing AndAlso oItem.imposto.ICMS.pICMS > 0 Then
                Dim dBase As Decimal = oItem.prod.vProd - oItem.prod.vDesc
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns False without showing anything when WS.IniciarWS fails or oEnvio is Nothing.
    ''' Otherwise it stamps the envelope, sends it and always restarts WS and displays the result.
    ''' </summary>
    Friend Shared Function EnviarEvento(wTela As IWin32Window, oEnvio As Global.ClassNota.Invoicy.EnvioEvento, ByRef strResposta As ClassPublicas.strResposta, sSufixo As String) As Boolean
        If If(strResposta.sCodTerminal, "").Trim() <> "" Then
            ' The terminal code is kept before strResposta is replaced, because the fresh response
            ' below no longer carries it.
            _sTerminal = strResposta.sCodTerminal.Trim()
        End If
        ' Any previous status and messages are dropped, so the response holds only what
        ' WS.Comunicar fills in.
        strResposta = New ClassPublicas.strResposta()
        sSufixo = If(sSufixo, "").Trim()
        Dim bRetorno As Boolean
        Dim tsFuso As TimeSpan
        Dim sIntegrador As String = ""
        ' Integrator name comes from ELLEVAN.INI in the Windows directory (the working folder where
        ' windir is unset, as off Windows). If empty, it defaults to IntegradorInvoicySS. If it holds
        ' several space-separated words, only the last one is used, so "abc ConectorInvoicy" gives
        ' "ConectorInvoicy".
        Publicas.objINI.VarIni("NFe Migrate", "Exe Integrador", sIntegrador, Path.Combine("" & Environment.GetEnvironmentVariable("windir"), "ELLEVAN.INI"), "R")
        sIntegrador = If(sIntegrador, "").Trim()
        If sIntegrador = "" Then
            sIntegrador = enumIntegracao.IntegradorInvoicySS.ToString()
        ElseIf sIntegrador.Split(" "c).Count() > 1 Then
            sIntegrador = sIntegrador.Split(" "c)(sIntegrador.Split(" "c).Count() - 1)
        End If
        _enumTipoIntegracao = clsEnum.ToEnumFromString(Of enumIntegracao)(sIntegrador)
        Dim sChave, sXML As String
        If WS.IniciarWS(wTela) AndAlso oEnvio IsNot Nothing Then
            oEnvio.ModeloDocumento = "NFe"
            oEnvio.Versao = WS._strCfg.sVersao
            If oEnvio.Evento IsNot Nothing Then
                oEnvio.Evento.NtfCnpjEmissor = CStr(IIf(Not String.IsNullOrEmpty(WS._strCfg.sIntegradorCNPJ), WS._strCfg.sIntegradorCNPJ, oEnvio.Evento.NtfCnpjEmissor))
                oEnvio.Evento.tpAmb = WS._strCfg.sTpAmb
                If oEnvio.Evento.EveInf IsNot Nothing Then
                    ' The offset is taken for the current local moment. This means daylight-saving
                    ' rules in force now decide the value sent.
                    tsFuso = TimeZone.CurrentTimeZone.GetUtcOffset(DateTime.Now)
                    ' The timestamp is rebuilt from the date text of _oData.DToS plus the current
                    ' culture's short time string, then parsed back through SToDT. Its precision
                    ' therefore follows that short time format.
                    oEnvio.Evento.EveInf.EveDh = Publicas.objDATA.SToDT(_oData.DToS(DateTime.Now) & " " & DateTime.Now.ToShortTimeString())
                    ' TimeSpan text has the form hh:mm:ss, and dropping the last three characters
                    ' keeps hours and minutes. For example, -03:00:00 becomes "-03:00". A positive
                    ' offset such as 02:00:00 becomes "02:00", with no plus sign.
                    oEnvio.Evento.EveInf.EveFusoHorario = tsFuso.ToString().Substring(0, tsFuso.ToString().Count() - 3)
                End If
                ' The hash fields are only rewritten when a delivery proof already carries a
                ' non-blank hashEntrega value.
                If oEnvio.Evento.EveInf IsNot Nothing AndAlso oEnvio.Evento.EveInf.Evedet IsNot Nothing AndAlso oEnvio.Evento.EveInf.Evedet.ComprovanteEntrega IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(oEnvio.Evento.EveInf.Evedet.ComprovanteEntrega.hashEntrega) Then
                    ' The stored value is replaced by WS.GetHashSHA1 over the access key followed
                    ' by the previous hashEntrega. Its date and offset are then copied from the
                    ' event so all three agree.
                    oEnvio.Evento.EveInf.Evedet.ComprovanteEntrega.hashEntrega = WS.GetHashSHA1(oEnvio.Evento.ChaAcesso & oEnvio.Evento.EveInf.Evedet.ComprovanteEntrega.hashEntrega)
                    oEnvio.Evento.EveInf.Evedet.ComprovanteEntrega.dhHashEntrega = oEnvio.Evento.EveInf.EveDh
                    oEnvio.Evento.EveInf.Evedet.ComprovanteEntrega.fusoHashEntrega = oEnvio.Evento.EveInf.EveFusoHorario
                End If
            End If
            If IsConector(_enumTipoIntegracao) Then
                oEnvio.ChaveAcesso = WS._strCfg.sEmpCA
                oEnvio.ChaveParceiro = WS._strCfg.sEmpPK
                ' Connector integrations get a 36-character key of zero-padded fields: CNPJ 14,
                ' number 9, series 5, event type 6, sequence 2. For example, CNPJ "123", number
                ' "45", series "1", type "110110" and sequence "1" give "00000000000123"
                ' "000000045" "00001" "110110" "01". The type and sequence are padded without
                ' trimming.
                sChave = oEnvio.Evento.NtfCnpjEmissor.Trim().PadLeft(14, "0"c) & oEnvio.Evento.NtfNumero.Trim().PadLeft(9, "0"c) & oEnvio.Evento.NtfSerie.Trim().PadLeft(5, "0"c) & oEnvio.Evento.EveInf.EveTp.PadLeft(6, "0"c) & oEnvio.Evento.EveInf.EvenSeq.PadLeft(2, "0"c)
            Else
                sChave = Nothing
            End If
            sXML = Gerar(Of Global.ClassNota.Invoicy.EnvioEvento)(oEnvio)
            bRetorno = WS.Comunicar(Nothing, sXML, "", sChave, strResposta)
            If bRetorno Then
                ' Only non-connector integrations that returned XML get a file, named comprent +
                ' suffix + "-" + returned key + ".xml" inside sPathXMLPDF. An existing file of
                ' that name is overwritten.
                If Not IsConector(_enumTipoIntegracao) AndAlso Not String.IsNullOrEmpty(strResposta.sXMLNFe) Then
                    strResposta.sFileXML = Path.Combine(WS._strCfg.sPathXMLPDF, "comprent" & sSufixo & "-" & strResposta.sChave.Trim() & ".xml")
                    File.WriteAllText(strResposta.sFileXML, strResposta.sXMLNFe)
                End If
                ' Marks success so that DisplayMsg shows no dialog and turns the status into "0".
                strResposta.Status = "999999"
            End If
            WS.ReiniciarWS()
            DisplayMsg(wTela, strResposta, "")
        End If
        Return bRetorno
    End Function

    ''' <summary>
    ''' Shows a modal message only when there is text to show. Any exception raised while building
    ''' or showing it is caught and discarded, so callers always continue.
    ''' </summary>
    Friend Shared Sub DisplayMsg(wTela As IWin32Window, ByRef strResposta As ClassPublicas.strResposta, sMsgAux As String)
        Dim oMsg As FormMsg = Nothing
        Try
            Dim sMsg As String = ""
            ' The Simulador integration is always reported as success, whatever the response held.
            If _enumTipoIntegracao = enumIntegracao.Simulador Then
                strResposta.Status = "999999"
            End If
            ' The success marker is converted to "0" and the message is cleared. This changes the
            ' caller's strResposta through ByRef, which is visible to WS.RetornoOk afterwards.
            If Not String.IsNullOrEmpty(strResposta.Status) AndAlso strResposta.Status = "999999" Then
                strResposta.Status = "0"
                strResposta.Msg = ""
                sMsg = ""
            ElseIf String.IsNullOrEmpty(strResposta.Msg) AndAlso String.IsNullOrEmpty(strResposta.CodigoInvoicy) AndAlso String.IsNullOrEmpty(strResposta.SitCodigoSefaz) AndAlso String.IsNullOrEmpty(sMsgAux) Then
                sMsg = "(NFe) Sem Resposta" & vbCr
            Else
                If Not String.IsNullOrEmpty(strResposta.Msg) Then
                    ' The generic status line, the Invoicy block and the SEFAZ block are each
                    ' added only when their own code or message is present. Each block is
                    ' separated by carriage returns.
                    sMsg = sMsg & strResposta.Status.Trim() & vbTab & strResposta.Msg.Trim() & vbCr
                End If
                If Not String.IsNullOrEmpty(strResposta.CodigoInvoicy) Then
                    sMsg = sMsg & vbCr & "[Retorno Invoicy]" & vbCr & "   " & strResposta.CodigoInvoicy.Trim() & " -    " & strResposta.DescricaoInvoicy.Trim() & vbCr
                End If
                If Not String.IsNullOrEmpty(strResposta.SitCodigoSefaz) Then
                    sMsg = sMsg & vbCr & "[Retorno SEFAZ]" & vbCr & "   " & strResposta.SitCodigoSefaz.Trim() & " -    " & strResposta.SitDescricaoSefaz.Trim() & vbCr
                End If
            End If
            If sMsg <> "" OrElse sMsgAux <> "" Then
                oMsg = New FormMsg()
                oMsg.rtMensagem.Text = sMsg & sMsgAux
                ' Trailing carriage returns and spaces from the last block are removed before
                ' display.
                oMsg.rtMensagem.Text = RTrim(oMsg.rtMensagem.Text)
                oMsg.ShowDialog(wTela)
            End If
        Catch ex As Exception
        Finally
            If oMsg IsNot Nothing Then
                oMsg.Dispose()
                ' Lets pending window messages run after the dialog closes, before control returns
                ' to the caller.
                Application.DoEvents()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' The return value comes from WS.RetornoOk in the Finally block, even after an exception. That
    ''' check runs after DisplayMsg has already converted "999999" to "0".
    ''' </summary>
    Public Shared Function Executar_ADM(wTela As IWin32Window, sFuncao As String, sQuemChama As String, ByRef strEnvio As ClassPublicas.strEnvio, ByRef strResposta As ClassPublicas.strResposta) As Boolean
        Dim bRetorno As Boolean = False
        Dim oAguarde As FormAguarde = Nothing
        Try
            _sCodInt = strEnvio.sCodInt
            _sDscInt = strEnvio.sDscInt
            Dim iSerie As Integer
            ' The series is normalised to a plain integer string: "001" becomes "1", and "" or
            ' non-numeric text becomes "0" because a failed TryParse leaves 0.
            Integer.TryParse(strEnvio.sSerie, iSerie)
            strEnvio.sSerie = CStr(iSerie)
            oAguarde = New FormAguarde()
            ' sFuncao must be the Description text of an enum_ADM member. The form receives the
            ' member name, not the description.
            oAguarde._sFuncoes = clsEnum.ToEnumFromDescription(Of enum_ADM)(sFuncao).ToString()
            oAguarde._sQuemChama = sQuemChama
            oAguarde._strEnvio = strEnvio
            oAguarde._strResposta = strResposta
            oAguarde.ShowDialog(wTela)
            ' The form works on its own copy of the response. The result is only seen by the
            ' caller because it is read back here.
            strResposta = CType(oAguarde._strResposta, ClassPublicas.strResposta)
        Catch ex As Exception
            strResposta.Status = "-999999"
            strResposta.Msg = "clsInvoicy.Executar_ADM: " & ex.Message
            bRetorno = False
        Finally
            If oAguarde IsNot Nothing Then
                oAguarde.Dispose()
            End If
            oAguarde = Nothing
            ' The WS restart and message display run on both the success and the failure path.
            WS.ReiniciarWS()
            DisplayMsg(wTela, strResposta, "")
            bRetorno = CBool(WS.RetornoOk(strResposta))
        End Try
        Return bRetorno
    End Function

    ''' <summary>
    ''' Returns True whenever the form closes without an exception, however the user closed it. The
    ''' status is set to "999999", so no success message appears.
    ''' </summary>
    Public Shared Function Executar_Configuracao(wTela As IWin32Window, sQuemChama As String, ByRef strEnvio As ClassPublicas.strEnvio, ByRef strResposta As ClassPublicas.strResposta) As Boolean
        Dim bRetorno As Boolean
        Dim oConfig As FormConfigNFe = Nothing
        bRetorno = False
        Try
            _sCodInt = strEnvio.sCodInt
            _sDscInt = strEnvio.sDscInt
            Dim iSerie As Integer
            Integer.TryParse(strEnvio.sSerie, iSerie)
            strEnvio.sSerie = CStr(iSerie)
            oConfig = New FormConfigNFe()
            ' The form is told which configuration section WS is using and which connection type
            ' the caller asked for.
            oConfig._sIntegracao = WS._sSecaoCfg
            oConfig._tcTipoConexao = strEnvio.tpConexao
            oConfig.LabelNFe.Text = _sDscInt
            oConfig.ShowDialog(wTela)
            strResposta.Status = "999999"
            strResposta.Msg = ""
            bRetorno = True
        Catch ex As Exception
            bRetorno = False
            strResposta.Status = "-999999"
            strResposta.Msg = "Erro Executar_Configuracao - " & ex.Message
        Finally
            If oConfig IsNot Nothing Then
                oConfig.Dispose()
            End If
            oConfig = Nothing
            WS.ReiniciarWS()
            DisplayMsg(wTela, strResposta, "")
        End Try
        Return bRetorno
    End Function

    ''' <summary>
    ''' Follows the same pattern as Executar_Configuracao but opens the additional-settings form. It
    ''' also passes the caller's terminal code.
    ''' </summary>
    Public Shared Function Executar_ConfiguracaoAdicionais(wTela As IWin32Window, sQuemChama As String, ByRef strEnvio As ClassPublicas.strEnvio, ByRef strResposta As ClassPublicas.strResposta) As Boolean
        Dim bRetorno As Boolean
        Dim oConfig As FormConfigNFeAdicionais = Nothing
        bRetorno = False
        Try
            _sCodInt = strEnvio.sCodInt
            _sDscInt = strEnvio.sDscInt
            Dim iSerie As Integer
            Integer.TryParse(strEnvio.sSerie, iSerie)
            strEnvio.sSerie = CStr(iSerie)
            oConfig = New FormConfigNFeAdicionais()
            oConfig._sIntegracao = WS._sSecaoCfg
            oConfig._tcTipoConexao = strEnvio.tpConexao
            oConfig._sTerminal = strEnvio.sCodTerminal
            oConfig.LabelNFe.Text = _sDscInt
            oConfig.ShowDialog(wTela)
            strResposta.Status = "999999"
            strResposta.Msg = ""
            bRetorno = True
        Catch ex As Exception
            bRetorno = False
            strResposta.Status = "-999999"
            strResposta.Msg = "Erro Executar_ConfiguracaoAdicionais - " & ex.Message
        Finally
            If oConfig IsNot Nothing Then
                oConfig.Dispose()
            End If
            oConfig = Nothing
            WS.ReiniciarWS()
            DisplayMsg(wTela, strResposta, "")
        End Try
        Return bRetorno
    End Function

    ''' <summary>
    ''' Follows the same flow as Executar_ADM, except that sFuncao is matched against
    ''' enumFuncoesPadroes descriptions.
    ''' </summary>
    Public Shared Function Executar_FuncoesPadrao(wTela As IWin32Window, sFuncao As String, sQuemChama As String, ByRef strEnvio As ClassPublicas.strEnvio, ByRef strResposta As ClassPublicas.strResposta) As Boolean
        Dim bRetorno As Boolean = False
        Dim oAguarde As FormAguarde = Nothing
        Try
            _sCodInt = strEnvio.sCodInt
            _sDscInt = strEnvio.sDscInt
            Dim iSerie As Integer
            Integer.TryParse(strEnvio.sSerie, iSerie)
            strEnvio.sSerie = CStr(iSerie)
            oAguarde = New FormAguarde()
            oAguarde._sFuncoes = clsEnum.ToEnumFromDescription(Of enumFuncoesPadroes)(sFuncao).ToString()
            oAguarde._sQuemChama = sQuemChama
            oAguarde._strEnvio = strEnvio
            oAguarde._strResposta = strResposta
            oAguarde.ShowDialog(wTela)
            strResposta = CType(oAguarde._strResposta, ClassPublicas.strResposta)
        Catch ex As Exception
            strResposta.Status = "-999999"
            strResposta.Msg = "clsInvoicy.Executar_FuncoesPadrao: " & ex.Message
            bRetorno = False
        Finally
            If oAguarde IsNot Nothing Then
                oAguarde.Dispose()
            End If
            oAguarde = Nothing
            WS.ReiniciarWS()
            DisplayMsg(wTela, strResposta, "")
            bRetorno = CBool(WS.RetornoOk(strResposta))
        End Try
        Return bRetorno
    End Function

    ''' <summary>
    ''' Serialises objeto with XmlSerializer and returns single-line XML. It returns "" only if no
    ''' element was loaded, and it wraps any failure in an exception that carries the full original
    ''' error text.
    ''' </summary>
    Public Shared Function Gerar(Of T)(objeto As T) As String
        Dim xElemento As XElement = Nothing
        Try
            Dim oSerializer As New XmlSerializer(GetType(T))
            Using oStream As New MemoryStream()
                ' The reader wraps the same memory stream the serializer writes to, so the
                ' position must be reset to 0 before loading.
                Using oReader As TextReader = New StreamReader(oStream, Encoding.UTF8)
                    oSerializer.Serialize(oStream, objeto)
                    oStream.Position = 0
                    xElemento = XElement.Load(oReader)
                    ' Removes the xmlns:xsi and xmlns:xsd declarations that XmlSerializer adds, by
                    ' matching their local names "xsi" and "xsd".
                    xElemento.Attributes().Where(Function(x As XAttribute) x.Name.LocalName.Equals("xsi") OrElse x.Name.LocalName.Equals("xsd")).Remove()
                End Using
            End Using
        Catch ex As Exception
            Throw New Exception("Gerar-XML: " & vbCr & ex.ToString())
        End Try
        If xElemento IsNot Nothing Then
            ' XElement.ToString indents with two spaces per level. LimpaXML removes that
            ' indentation and the line breaks.
            Return LimpaXML(xElemento.ToString())
        End If
        Return String.Empty
    End Function

    ''' <summary>
    ''' Returns the deserialised T as Object, so callers must cast it. Any failure is rethrown with
    ''' the method name and the original message.
    ''' </summary>
    Public Shared Function GerarClasse(Of T)(sXML As String) As Object
        Dim oRetorno As Object
        Try
            ' All carriage returns, line feeds and tabs are removed from the whole string. This
            ' includes those inside text values, not just the layout between tags.
            sXML = sXML.Replace(vbCr, "").Replace(vbLf, "").Replace(vbTab, "")
            Dim oSerializer As New XmlSerializer(GetType(T))
            Dim oStream As New MemoryStream(Encoding.UTF8.GetBytes(sXML))
            oRetorno = CType(oSerializer.Deserialize(oStream), T)
        Catch ex As Exception
            oRetorno = Nothing
            Throw New Exception("clsInvoicy.GerarClasse - " & ex.Message)
        End Try
        Return oRetorno
    End Function

    ''' <summary>
    ''' Returns the enum member whose XmlEnum name equals attribVal, using a case-sensitive
    ''' comparison. When none matches, it returns the default value of T, the member with value 0.
    ''' Any T whose base type is not System.Enum raises an exception.
    ''' </summary>
    Private Shared Function GetEnumValueFromXmlAttrName(Of T)(attribVal As String) As T
        Dim oValor As T = Nothing
        If GetType(T).BaseType.FullName.Equals("System.Enum") Then
            For Each oCampo As FieldInfo In GetType(T).GetFields()
                ' Fields without an XmlEnum attribute, including the enum's internal value field,
                ' yield no attributes and are skipped.
                For Each oAtributo As Object In oCampo.GetCustomAttributes(GetType(XmlEnumAttribute), False)
                    If TryCast(oAtributo, XmlEnumAttribute).Name.Equals(attribVal) Then
                        oValor = CType(oCampo.GetValue(Nothing), T)
                        Return oValor
                    End If
                Next
            Next
        Else
            Throw New Exception("The supplied type is not an Enum.")
        End If
        Return oValor
    End Function

    ''' <summary>
    ''' wTela must be a FormAguarde, or the cast fails and the response gets "-999999". After the
    ''' form closes, its messages are cleared and "999999" is set, so DisplayMsg stays silent.
    ''' </summary>
    Private Shared Function IniciarEventos(wTela As IWin32Window, ByRef strEnvio As ClassPublicas.strEnvio, ByRef strResposta As ClassPublicas.strResposta) As Boolean
        Dim bRetorno As Boolean
        Dim oEventos As FormEventos = Nothing
        bRetorno = False
        Try
            oEventos = New FormEventos()
            oEventos._oAguarde = CType(wTela, FormAguarde)
            oEventos._strEnvio = strEnvio
            oEventos._strResposta = strResposta
            oEventos.ShowDialog(wTela)
            bRetorno = True
            strResposta = oEventos._strResposta
            LimparMensagens(strResposta)
            strResposta.Status = "999999"
        Catch ex As Exception
            bRetorno = False
            strResposta.Status = "-999999"
            strResposta.Msg = "clsInvoicy.IniciarEventos: " & ex.Message
        Finally
            If oEventos IsNot Nothing Then
                oEventos.Dispose()
                oEventos = Nothing
            End If
        End Try
        Return bRetorno
    End Function

    Public Shared Function IsConector(enumIntegracaoTipo As enumIntegracao) As Boolean
        ' True for ConectorInvoicy and ConectorInvoicySS only, as checked by EnumExtensions.IsAny.
        ' Such integrations get a built key and the partner credentials in EnviarEvento.
        Return EnumExtensions.IsAny(Of enumIntegracao)(enumIntegracaoTipo, New enumIntegracao() {enumIntegracao.ConectorInvoicy, enumIntegracao.ConectorInvoicySS})
    End Function

    ''' <summary>
    ''' Blanks every field that DisplayMsg reads. Callers set a new status afterwards.
    ''' </summary>
    Friend Shared Sub LimparMensagens(ByRef strResposta As ClassPublicas.strResposta)
        strResposta.Status = ""
        strResposta.Msg = ""
        strResposta.CodigoInvoicy = ""
        strResposta.DescricaoInvoicy = ""
        strResposta.SitCodigoSefaz = ""
        strResposta.SitDescricaoSefaz = ""
    End Sub

    ''' <summary>
    ''' Line breaks and tabs are deleted first, so "&lt;/a&gt;" CR LF "  &lt;b&gt;" becomes
    ''' "&lt;/a&gt;  &lt;b&gt;" and then "&lt;/a&gt;&lt;b&gt;". Only runs of exactly 2, 4 and so on
    ''' up to 18 spaces between "&gt;" and "&lt;" collapse. Odd-length runs and longer runs remain.
    ''' </summary>
    Private Shared Function LimpaXML(xml As String) As String
        Dim aRemover As String() = {vbLf, vbTab, vbCr, ">  <", ">    <", ">      <", ">        <", ">          <", ">            <", ">              <", ">                <", ">                  <"}
        Dim sRetorno As String = xml.Trim()
        For i As Integer = 0 To aRemover.Length - 1
            While sRetorno.Contains(aRemover(i))
                If aRemover(i).IndexOf(">"c) <> -1 Then
                    sRetorno = sRetorno.Replace(aRemover(i), "><")
                Else
                    sRetorno = sRetorno.Replace(aRemover(i), "")
                End If
            End While
        Next
        Return sRetorno
    End Function

    ''' <summary>
    ''' Looks up configured messages by three keys in turn: company type, the item's CFOP, and CFOP
    ''' + "_" + ICMS CST. Each match with a non-empty text is appended with "; " and marked
    ''' sIncluido = "S".
    ''' </summary>
    Private Shared Sub MontarMensagensAdicionais(ByRef oDetItem As Global.ClassNota.Invoicy.EnvioDetItem, ByRef strCfgAdic As NotaParceiros.strCfgAdicionais, ByRef strTrans As Nota.Transportador)
        Dim strMsg As NotaParceiros.strMsgsAdicionais
        strMsg = New NotaParceiros.strMsgsAdicionais()
        Dim sBusca As String = ""
        Dim sMensagem As String = ""
        Dim iPos As Integer = -1
        sBusca = strCfgAdic.sTpEmp
        iPos = strCfgAdic.oMsgAdicionais.FindIndex(Function(x) x.sCodigo = sBusca)
        If iPos > -1 AndAlso Not String.IsNullOrEmpty(strCfgAdic.oMsgAdicionais(iPos).sMensagem) Then
            strMsg = strCfgAdic.oMsgAdicionais(iPos)
            sMensagem = sMensagem & If(sMensagem <> String.Empty, "; ", "") & strCfgAdic.oMsgAdicionais(iPos).sMensagem
            strMsg.sIncluido = "S"
            strCfgAdic.oMsgAdicionais(iPos) = strMsg
        End If
        ' sBusca is replaced even when the CFOP is empty, so the CST key then becomes just "_"
        ' plus the code, such as "_00".
        sBusca = If(oDetItem.prod.CFOP, "")
        If sBusca <> String.Empty Then
            iPos = strCfgAdic.oMsgAdicionais.FindIndex(Function(x) x.sCodigo = sBusca)
            If iPos > -1 AndAlso Not String.IsNullOrEmpty(strCfgAdic.oMsgAdicionais(iPos).sMensagem) Then
                strMsg = strCfgAdic.oMsgAdicionais(iPos)
                sMensagem = sMensagem & If(sMensagem <> String.Empty, "; ", "") & strCfgAdic.oMsgAdicionais(iPos).sMensagem
                strMsg.sIncluido = "S"
                strCfgAdic.oMsgAdicionais(iPos) = strMsg
            End If
        End If
        If oDetItem.imposto IsNot Nothing AndAlso oDetItem.imposto.ICMS IsNot Nothing Then
            ' The key uses the XmlEnum name of the CST, padded to two digits. For example, CFOP
            ' "5102" with a CST name of "0" gives "5102_00".
            sBusca = sBusca & "_" & clsEnum.ToNameXmlAttrNameFromEnum(Of Global.ClassNota.Invoicy.EnvioDetItemImpostoICMSCST)(oDetItem.imposto.ICMS.CST).PadLeft(2, "0"c)
            If sBusca <> String.Empty Then
                iPos = strCfgAdic.oMsgAdicionais.FindIndex(Function(x) x.sCodigo = sBusca)
                If iPos > -1 AndAlso Not String.IsNullOrEmpty(strCfgAdic.oMsgAdicionais(iPos).sMensagem) Then
                    strMsg = strCfgAdic.oMsgAdicionais(iPos)
                    sMensagem = sMensagem & If(sMensagem <> String.Empty, "; ", "") & strMsg.sMensagem
                    strMsg.sIncluido = "S"
                    ' The modified entry is stored back into the list so that the "S" mark is kept
                    ' for the caller.
                    strCfgAdic.oMsgAdicionais(iPos) = strMsg
                End If
            End If
        End If
        If sMensagem <> String.Empty Then
            ' Collected text goes in front of the existing additional data: messages "A" and "B"
            ' with existing "C" give "A; B; C".
            strTrans.sDadosAdicionais = sMensagem & If(strTrans.sDadosAdicionais <> String.Empty, "; " & strTrans.sDadosAdicionais, "")
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when the form closes with OK. The form's response is taken back, cleared
    ''' and set to "999999" even when the user cancels.
    ''' </summary>
    Private Shared Function PegarDadosNota(wTela As IWin32Window, enumFuncao As enum_ADM, ByRef strEnvio As ClassPublicas.strEnvio, ByRef strResposta As ClassPublicas.strResposta) As Boolean
        Dim bRetorno As Boolean
        Dim oCancelInuti As FormCancelInutiNFe = Nothing
        bRetorno = False
        Try
            oCancelInuti = New FormCancelInutiNFe()
            ' wTela must be a FormAguarde; any other window makes the cast fail and the catch
            ' block report "-999999".
            oCancelInuti._oAguarde = CType(wTela, FormAguarde)
            oCancelInuti._enumFuncao = enumFuncao
            oCancelInuti._strEnvio = strEnvio
            oCancelInuti._strResposta = strResposta
            If oCancelInuti.ShowDialog(wTela) = DialogResult.OK Then
                bRetorno = True
            End If
            strResposta = oCancelInuti._strResposta
            LimparMensagens(strResposta)
            strResposta.Status = "999999"
        Catch ex As Exception
            bRetorno = False
            strResposta.Status = "-999999"
            strResposta.Msg = "clsInvoicy.PegarDadosNota: " & ex.Message
        Finally
            If oCancelInuti IsNot Nothing Then
                oCancelInuti.Dispose()
                oCancelInuti = Nothing
            End If
        End Try
        Return bRetorno
    End Function

#End Region '=> "Fim|Funções com métodos de embasamento"
End Class
