' Runs a convenio card sale and its administrative queries against a SOAP service. The sale and
' administrative entry points first call Iniciar, which refills the shared settings and
' credentials. Each then builds a request object, whose Credenciado comes from those shared
' fields, and hands it to Comunicar. Comunicar serializes the request with Gerar, logs it with
' passwords masked, calls the operation on a new channel and reads the reply with VerificaRetorno
' into the typed answer. A sale passes through PreAutorizacao (open, validate, show),
' IniciarPagamento, FecharVenda and WS_ConfirmarTransacao, carrying the transaction id forward in
' sNroAutorizacao. Every step reports back through bTrnOk and sMsg.
Imports System.ComponentModel
Imports System.Globalization
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Xml
Imports System.Xml.Serialization
Imports Almevik
Imports Almevik.ProPublicas
Imports Auxiliares

''' <summary>
''' Talks to the WSConvenio service (PBM "B") through the wsconvenio SOAP proxy. Each operation
''' reads the settings, serializes its M_* message, calls the operation at sURL &amp; sPublicacaoWS
''' and reads the M_*_RET answer, whose STATUS "0" means success. In sMsg, "-2" means abandoned by
''' the user, "-400" that the XML could not be built, "-5xx" an unreadable answer and "-999" an
''' exception; otherwise "status - message" as the service answered.
''' </summary>
Public Class clsWSConvenio

    ''' <summary>
    ''' Rebuilt by Configuracao at the start of each operation. Only Comunicar reads it, joining
    ''' sURL and sPublicacaoWS into the endpoint.
    ''' </summary>
    Public Shared _strWSCfg As WSCfg
    ''' <summary>
    ''' Shared, so a seller code set by one PreAutorizacao stays for later calls that carry none. It
    ''' is sent as Vendedor when a transaction is opened.
    ''' </summary>
    Public Shared _sBalconista As String = "ADMIN"
    ''' <summary>
    ''' Together with _sSENHA, it goes into every request's Credenciado. Configuracao blanks both
    ''' before reading them again.
    ''' </summary>
    Public Shared _sCODACESSO As String = ""
    ''' <summary>
    ''' Sent as OPERADOR on cancellations and as Operador when opening a transaction.
    ''' </summary>
    Public Shared _sOperador As String = ""
    Public Shared _sSENHA As String = ""
    ''' <summary>
    ''' Replaced only when a caller passes a terminal code, so a call without one keeps the previous
    ''' value. It is used only to tag log entries.
    ''' </summary>
    Public Shared _sTerminal As String = ""
    ''' <summary>
    ''' Supplies the timestamps written into the request and reply log lines.
    ''' </summary>
    Public Shared _oData As New Auxiliares.Data

    ''' <summary>
    ''' The settings section that all seven reads in Configuracao share.
    ''' </summary>
    Private Const SECAO As String = "WSConvenio"

    ''' <summary>
    ''' The administrative functions: the screens show the descriptions and hand the member's name to
    ''' FormAguarde, which reads it under either spelling.
    ''' </summary>
    Public Enum enumWSConvenio_ADM
        <Description("Cancelamento TOTAL")> Cancelamento_TOTAL
        <Description("Cancelamento PARCIAL")> Cancelamento_PARCIAL
        <Description("Consultar Transação")> Consultar_Transacao
        <Description("Transações Pendentes")> Transacoes_Pendentes
        <Description("Pagamentos Realizados")> Pagamentos_Realizados
        <Description("Grupos de Produtos")> Grupos_de_Produtos
        ''' <summary>
        ''' Each alias equals one of the members above, so the two names of a pair compare and
        ''' convert to the same number. Exibir is always given the underscored members.
        ''' </summary>
        CancelamentoTOTAL = Cancelamento_TOTAL
        CancelamentoPARCIAL = Cancelamento_PARCIAL
        ConsultarTransacao = Consultar_Transacao
        ObterTransacoesPendentes = Transacoes_Pendentes
        ObterPagamentos = Pagamentos_Realizados
        ObterGruposProd = Grupos_de_Produtos
    End Enum

    ''' <summary>
    ''' Its two fields receive PONTOSTRANS and MSGFID from the product validation answer as raw
    ''' text, without parsing.
    ''' </summary>
    Public Structure GeralRetorno
        Public sPONTOSTRANS As String
        Public sMSGFID As String
    End Structure

    ''' <summary>sURL ends in "/": the service is sURL &amp; sPublicacaoWS, the card register sURL &amp; sCadCartoes.</summary>
    Public Structure WSCfg
        Public sURL As String
        Public sPublicacaoWS As String
        Public sURLToken As String
        Public sCadCartoes As String
    End Structure

#Region "Geral"

    ''' <summary>The settings as the configuration screen (FormConfigPBM) saves them; read at the start of every operation.</summary>
    Private Shared Sub Configuracao(ByVal wTela As IWin32Window)
        ' Blanking every field first means that nothing from an earlier operation survives into
        ' this one. The reads below then write into these same fields.
        _strWSCfg = New WSCfg With {.sURL = "", .sPublicacaoWS = "", .sURLToken = "", .sCadCartoes = ""}
        _sOperador = "" : _sCODACESSO = "" : _sSENHA = ""

        ' All reads use the same section, scope, store code and connection type, so the settings
        ' are kept per store.
        ProPublicas.Configuracao(wTela, SECAO, "URL", _strWSCfg.sURL, ConfiguracaoEnum.Geral, String.Empty, sCodLoja, Auxiliar.TipoConexao.SgdAuxiliar, "R")
        ProPublicas.Configuracao(wTela, SECAO, "Publicacao WS", _strWSCfg.sPublicacaoWS, ConfiguracaoEnum.Geral, String.Empty, sCodLoja, Auxiliar.TipoConexao.SgdAuxiliar, "R")
        ProPublicas.Configuracao(wTela, SECAO, "Cadastra Cartoes", _strWSCfg.sCadCartoes, ConfiguracaoEnum.Geral, String.Empty, sCodLoja, Auxiliar.TipoConexao.SgdAuxiliar, "R")
        ProPublicas.Configuracao(wTela, SECAO, "URL Token", _strWSCfg.sURLToken, ConfiguracaoEnum.Geral, String.Empty, sCodLoja, Auxiliar.TipoConexao.SgdAuxiliar, "R")
        ProPublicas.Configuracao(wTela, SECAO, "Operador", _sOperador, ConfiguracaoEnum.Geral, String.Empty, sCodLoja, Auxiliar.TipoConexao.SgdAuxiliar, "R")
        ProPublicas.Configuracao(wTela, SECAO, "Codigo Acesso", _sCODACESSO, ConfiguracaoEnum.Geral, String.Empty, sCodLoja, Auxiliar.TipoConexao.SgdAuxiliar, "R")
        ProPublicas.Configuracao(wTela, SECAO, "Senha Acesso", _sSENHA, ConfiguracaoEnum.Geral, String.Empty, sCodLoja, Auxiliar.TipoConexao.SgdAuxiliar, "R")

        ' Ensures plain concatenation forms the endpoint: a sURL of "base" becomes "base/" before
        ' sPublicacaoWS is appended. An empty sURL becomes "/".
        If Not _strWSCfg.sURL.EndsWith("/") Then _strWSCfg.sURL &= "/"
    End Sub

    ''' <summary>
    ''' Delegates to another PBM class's message display, so both integrations show messages the
    ''' same way.
    ''' </summary>
    Public Shared Sub DisplayMsgPBM(ByVal wTela As IWin32Window, ByVal sMsg1 As String, ByVal sMsg2 As String)
        clsElloMais.DisplayMsgPBM(wTela, sMsg1, sMsg2)
    End Sub

    ''' <summary>The product fields the program's prescriber and validation steps set by name; other names are ignored.</summary>
    Public Shared Sub UpdateMedicamentoString(ByRef oMedicamento As ClassPBM.MedicamentoPadrao, ByVal sCampo As String, ByVal sConteudo As String)
        ' The name is trimmed and upper-cased, so " ufprescritor " still matches. Because the
        ' structure is passed ByRef, the caller's item is changed in place.
        Select Case sCampo.Trim.ToUpper
            Case "TIPOPRESCRITOR" : oMedicamento.strReceita.sTIPOPRESCRITOR = sConteudo
            Case "UFPRESCRITOR" : oMedicamento.strReceita.sUFPRESCRITOR = sConteudo
            Case "STATUSPROD" : oMedicamento.sStatus = sConteudo
        End Select
    End Sub

    ''' <summary>The MD5 of the text as 32 hexadecimal digits, as UltraCard computes it.</summary>
    Public Shared Function GetMD5(ByVal sTexto As String) As String
        ' Delegates to the shared MD5 routine of another PBM class, so both produce the same
        ' digest text.
        Return clsUltraCard.GetMD5(sTexto)
    End Function

    ''' <summary>
    ''' Must run before any request is built, because Credenciado and Comunicar read the shared
    ''' fields that Configuracao refills here. The wait form is started before the settings are
    ''' read, and it is passed as the owner window for that read.
    ''' </summary>
    Private Shared Sub Iniciar(ByVal oAguarde As FormAguarde, ByVal sMsgPadrao As String, ByVal sCodTerminal As String)
        oAguarde._iTimeOut = -999
        oAguarde._sMsgPadrao = sMsgPadrao
        oAguarde.sTpMsg = "999"

        oAguarde.Display("Verificando Configurações Para WSConvenio")
        oAguarde.Start()

        ' A blank terminal code leaves _sTerminal unchanged rather than clearing it.
        If Not String.IsNullOrEmpty(sCodTerminal) Then _sTerminal = sCodTerminal.Trim()

        Configuracao(oAguarde)

        oAguarde.Display("Iniciando Serviço (WSConvenio)")
    End Sub

    ''' <summary>
    ''' Hands strRetorno to the validation screen and reads the form's _strRetorno back whether the
    ''' operator accepts or not. Any change made on the screen therefore reaches the caller in both
    ''' cases; only bTrnOk and sMsg differ.
    ''' </summary>
    Private Shared Function ExibirProdutosConsultados(ByVal oAguarde As FormAguarde, ByVal strPar As ClassPBM.Solicitacao, ByRef strRetorno As ClassPBM.ConfirmacaoAutorizacao) As Boolean
        Dim oForm As FormMValidarProdutos = Nothing

        ExibirProdutosConsultados = False
        strRetorno.bTrnOk = False
        strRetorno.sMsg = ""

        Try
            ' The screen receives the wait form, the original request and the validated answer, so
            ' it can show and change the products.
            oForm = New FormMValidarProdutos With {._oAguarde = oAguarde, ._strPar = strPar, ._strRetorno = strRetorno}

            If oForm.ShowDialog(oAguarde) = DialogResult.OK Then
                strRetorno = oForm._strRetorno
                strRetorno.bTrnOk = True
                ExibirProdutosConsultados = True
            Else
                ' F9 on the screen has already cancelled the transaction when the operator said so.
                strRetorno = oForm._strRetorno
                strRetorno.bTrnOk = False
                strRetorno.sMsg = "-2 - Abandonado Pelo Usuário"
            End If

        Catch ex As Exception
            strRetorno.bTrnOk = False
            strRetorno.sMsg = "WSConvenio.ExibirProdutosConsultados: " & ex.Message
        Finally
            If oForm IsNot Nothing Then oForm.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' strPar is ByRef because the cancellation and query operations read sNroAutorizacao from it
    ''' right after this call. Cancelling the dialog leaves both strPar fields untouched.
    ''' </summary>
    Private Shared Function PegarNroAutorizacao(ByVal wTela As IWin32Window, ByRef strPar As ClassPBM.Solicitacao, ByRef strRetorno As ClassPBM.ConfirmacaoAutorizacao) As Boolean
        Dim oForm As FormCancelarTransacao = Nothing

        PegarNroAutorizacao = False
        strRetorno.bTrnOk = False
        strRetorno.sMsg = ""

        Try
            oForm = New FormCancelarTransacao

            If oForm.ShowDialog(wTela) = DialogResult.OK Then
                ' Every space is removed, not just the outer ones, so "123 456 " becomes "123456"
                ' before it is sent as TRANSID.
                strPar.sNroAutorizacao = oForm.TextBoxAutorizacao.Text.Replace(" ", "").Trim()
                strPar.strDadosPadrao.sMotivo = oForm.TextBoxMotivo.Text.Trim()
                strRetorno.bTrnOk = True
                PegarNroAutorizacao = True
            Else
                strRetorno.sMsg = "-2 - Abandonado Pelo Usuário"
            End If

        Catch ex As Exception
            strRetorno.bTrnOk = False
            strRetorno.sMsg = "WSConvenio.PegarNroAutorizacao: " & ex.Message
        Finally
            If oForm IsNot Nothing Then oForm.Dispose()
        End Try
    End Function

#End Region

#Region "Beneficiário"

    ''' <summary>
    ''' Opens the transaction for the card (sCartao of the request, or the one chosen from the
    ''' company list), validates the products and shows the answer; F12 there accepts it.
    ''' </summary>
    Public Shared Function PreAutorizacao(ByVal wTela As IWin32Window, ByVal strPar As ClassPBM.Solicitacao, ByRef strRetorno As ClassPBM.ConfirmacaoAutorizacao, ByVal oAguarde As FormAguarde) As Boolean
        Dim oForm As FormMListarEmpresas = Nothing
        Dim sCartao As String = ""
        Dim sCPF As String = ""

        PreAutorizacao = False

        Try
            ' Iniciar reloads the settings and credentials before either the company list or the
            ' transaction opening is sent.
            Iniciar(oAguarde, "Aguardando Informações do Beneficiário", strPar.sCodTerminal)
            strRetorno.bTrnOk = False

            ' Overwrites the shared seller code only when the request carries one.
            If Not String.IsNullOrEmpty(strPar.sCodVendedorSistema) Then _sBalconista = strPar.sCodVendedorSistema.Trim()

            ' Without a card number, the operator picks a beneficiary from the company list
            ' instead. If that list call fails, XMLListarEmpresas has already left the service's
            ' message in strRetorno, and nothing further is sent.
            If String.IsNullOrEmpty(strPar.sCartao) Then
                Dim oEmpresas As M_LISTAR_EMPRESAS_RET.clsLISTAR_EMPRESAS_RET = XMLListarEmpresas(oAguarde, strRetorno)

                If oEmpresas IsNot Nothing Then
                    oAguarde.sTpMsg = "4"
                    oAguarde.Display("Aguardando Operador")

                    ' An answer without companies gives the screen an empty array rather than
                    ' Nothing.
                    oForm = New FormMListarEmpresas With {._oAguarde = oAguarde, ._oEmpresas = If(oEmpresas.EMPRESAS, {})}

                    If oForm.ShowDialog(wTela) = DialogResult.OK Then
                        ' Only this path knows the holder's CPF. With a typed card, sCPF stays
                        ' empty and later requests send CPF as Nothing, which XmlSerializer leaves
                        ' out of the XML.
                        sCartao = oForm._oBeneficiario.CARTAO_NUMERO
                        sCPF = oForm._oBeneficiario.TITULAR_CPF
                    Else
                        strRetorno.sMsg = "-2 - Abandonado Pelo Usuário"
                    End If
                End If
            Else
                sCartao = strPar.sCartao.Trim()
            End If

            ' An empty card, from a cancelled or failed list, skips both service calls, keeping
            ' the -2 or the list's message in strRetorno.
            If Not String.IsNullOrEmpty(sCartao) AndAlso WS_AbrirTransacao(sCartao, sCPF, strPar, strRetorno, oAguarde) Then
                ' Failure is assumed before the call, so a path that writes nothing does not keep
                ' the opening's success.
                strRetorno.bTrnOk = False
                strRetorno.sMsg = "-888 - (I) Erro ao Validar Produto"

                If WS_ValidarProdutos(sCartao, sCPF, strPar, strRetorno, oAguarde) Then
                    ' Both service calls must succeed before the screen opens. The screen's result
                    ' then becomes the function's result.
                    PreAutorizacao = ExibirProdutosConsultados(oAguarde, strPar, strRetorno)
                End If
            End If

            oAguarde.subStop()

        Catch ex As Exception
            strRetorno.bTrnOk = False
            strRetorno.sMsg = "Erro PreAutorizacao - " & ex.Message
        Finally
            If oForm IsNot Nothing Then oForm.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' The payment step: the amount on the card (asked for when the authorisation gave none), the
    ''' company's form of payment and, when the card asks for one, the beneficiary's password.
    ''' </summary>
    Public Shared Function IniciarPagamento(ByVal wTela As IWin32Window, ByRef strRetorno As ClassPBM.ConfirmacaoAutorizacao, ByVal oAguarde As FormAguarde) As Boolean
        IniciarPagamento = False

        Try
            Iniciar(oAguarde, "Aguardando Envio de Fechamento de Venda", strRetorno.sCodTerminal)
            strRetorno.bTrnOk = False

            ' AndAlso runs each step only after the previous one returned True. Each step rewrites
            ' bTrnOk and sMsg, so the last step run sets what the caller sees.
            IniciarPagamento = PegarSubsidio(wTela, strRetorno) AndAlso ValidarFormasPagto(oAguarde, strRetorno) AndAlso SolicitarSenha(oAguarde, strRetorno)
            ' Also demands the flag the last step left, so a step that returned True with bTrnOk
            ' False still fails the payment.
            IniciarPagamento = IniciarPagamento AndAlso strRetorno.bTrnOk

            oAguarde.subStop()

        Catch ex As Exception
            strRetorno.bTrnOk = False
            strRetorno.sMsg = "Erro IniciarPagamento - " & ex.Message
        End Try
    End Function

    Private Shared Function PegarSubsidio(ByVal wTela As IWin32Window, ByRef strRetorno As ClassPBM.ConfirmacaoAutorizacao) As Boolean
        Dim oForm As FormValorSubsidio = Nothing
        Dim bRetorno As Boolean = True

        Try
            ' dVlrPbm arrives as the sum of refunds computed by WS_ValidarProdutos.
            strRetorno.dVlrPbm = Publicas.objAUX.FormatDec(strRetorno.dVlrPbm, 2, True)
            strRetorno.dValorVenda = Math.Round(strRetorno.dValorVenda, 2)

            ' Zero means that no validated product carried a card amount, so the operator types it
            ' instead. The sale value is passed to the screen.
            If strRetorno.dVlrPbm = 0 Then
                oForm = New FormValorSubsidio("WSConvenio", "Valor Convênio", strRetorno.dValorVenda)

                bRetorno = (oForm.ShowDialog(wTela) = DialogResult.OK)

                If bRetorno Then
                    strRetorno.dVlrPbm = Publicas.objAUX.FormatDec(oForm.TextBoxDesc_Campo.Text, 2, True)
                Else
                    strRetorno.sMsg = "-2 - Abandonado Pelo Usuário"
                End If
            End If

            ' Runs on both paths, so the amount FecharVenda sends as VALORAUT is always the one
            ' settled here.
            strRetorno.strDadosPadrao.dValorAutorizado = strRetorno.dVlrPbm

        Catch ex As Exception
            bRetorno = False
            strRetorno.sMsg = "WSConvenio.PegarSubsidio: " & ex.Message
        Finally
            ' On success any earlier message is cleared. A cancelled screen keeps the -2 text and
            ' an exception keeps its own text.
            strRetorno.bTrnOk = bRetorno
            If bRetorno Then strRetorno.sMsg = ""
            If oForm IsNot Nothing Then oForm.Dispose()
        End Try

        PegarSubsidio = bRetorno
    End Function

    ''' <summary>The forms of payment of the card's company (EMPRES_ID kept in sCOD_CONVENIO); the one chosen goes to sCod_FormaPagto.</summary>
    Private Shared Function ValidarFormasPagto(ByVal oAguarde As FormAguarde, ByRef strRetorno As ClassPBM.ConfirmacaoAutorizacao) As Boolean
        Dim oForm As FormMValidarFormasPagto = Nothing
        Dim bRetorno As Boolean = False
        Dim sMsg As String = ""

        Try
            ' EMPRES_ID must already have been filled by WS_AbrirTransacao; otherwise the service
            ' is asked about an empty company.
            Dim oEnvio As New M_VALIDAR_FORMASPAGTO.VALIDAR_FORMASPAGTO With {
                .Credenciado = Credenciado(Of M_VALIDAR_FORMASPAGTO.CREDENCIADO)(),
                .EMPRES_ID = strRetorno.strDadosPadrao.sCOD_CONVENIO}

            Dim oRetorno As M_VALIDAR_FORMASPAGTO_RET.clsVALIDAR_FORMASPAGTO_RET = Comunicar(Of M_VALIDAR_FORMASPAGTO_RET.clsVALIDAR_FORMASPAGTO_RET)(oAguarde, "MValidarFormasPagto", oEnvio,
                Function(ws, sXml) ws.MValidarFormasPagto(New wsWSConvenio.MValidarFormasPagtoRequest With {.Body = New wsWSConvenio.MValidarFormasPagtoRequestBody With {.xml = sXml}}).Body.MValidarFormasPagtoResult, sMsg)

            ' A failed call leaves bRetorno False, so the Finally writes the "status - message"
            ' text from Comunicar.
            If oRetorno IsNot Nothing Then
                oForm = New FormMValidarFormasPagto With {._oFORMAPAGTO = oRetorno.FORMAPAGTO}

                ' Pressing OK without a selection counts as abandonment, the same as closing the
                ' screen.
                If oForm.ShowDialog(oAguarde) = DialogResult.OK AndAlso oForm._FORMAPAGTO IsNot Nothing Then
                    strRetorno.strDadosPadrao.sCod_FormaPagto = oForm._FORMAPAGTO.CODIGO
                    bRetorno = True
                Else
                    sMsg = "-2 - Abandonado Pelo Usuário"
                End If
            End If

        Catch ex As Exception
            bRetorno = False
            sMsg = "WSConvenio.ValidarFormasPagto: " & ex.Message
        Finally
            ' The result and message are written in one place for every path, including the
            ' exception path.
            strRetorno.bTrnOk = bRetorno
            strRetorno.sMsg = If(bRetorno, "", sMsg)
            If oForm IsNot Nothing Then oForm.Dispose()
        End Try

        ValidarFormasPagto = bRetorno
    End Function

    Private Shared Function SolicitarSenha(ByVal oAguarde As FormAguarde, ByRef strRetorno As ClassPBM.ConfirmacaoAutorizacao) As Boolean
        Dim oForm As FormSenhaCliente = Nothing
        Dim bRetorno As Boolean = True

        Try
            ' WS_AbrirTransacao stores only "S" or "N", so any other answer never asks for a
            ' password. Without a prompt, this step succeeds and leaves the stored password
            ' unchanged.
            If strRetorno.strDadosPadrao.sFLG_SENHA = "S" Then
                oForm = New FormSenhaCliente("WSConvenio", "Senha Beneficiário")

                bRetorno = (oForm.ShowDialog(oAguarde) = DialogResult.OK)

                If bRetorno Then
                    strRetorno.strDadosPadrao.sSenha_Beneficiario = oForm.TextBoxDesc_Campo.Text.Trim()
                Else
                    strRetorno.sMsg = "-2 - Abandonado Pelo Usuário"
                End If
            End If

        Catch ex As Exception
            bRetorno = False
            strRetorno.sMsg = "WSConvenio.SolicitarSenha: " & ex.Message
        Finally
            strRetorno.bTrnOk = bRetorno
            If bRetorno Then strRetorno.sMsg = ""
            If oForm IsNot Nothing Then oForm.Dispose()
        End Try

        SolicitarSenha = bRetorno
    End Function

#End Region

#Region "Serviços Administrativos"

    Public Shared Function ADM_CancelamentoTOTAL(ByVal sQuemChama As String, ByVal strPar As ClassPBM.Solicitacao, ByRef strRetorno As ClassPBM.ConfirmacaoAutorizacao, ByVal oAguarde As FormAguarde) As Boolean
        Dim sMsg As String = ""

        ADM_CancelamentoTOTAL = False

        Try
            Iniciar(oAguarde, "Aguardando Informações da Transacao", strPar.sCodTerminal)

            ' A number already in the request skips the screen; OrElse opens the dialog only when
            ' it is empty. If the dialog is cancelled, nothing is sent and strRetorno keeps the -2
            ' set by PegarNroAutorizacao.
            If Not String.IsNullOrEmpty(strPar.sNroAutorizacao) OrElse PegarNroAutorizacao(FormAguarde._wMe, strPar, strRetorno) Then
                Dim oEnvio As New M_CANCELAR_TRANSACAO.CANCELAR_TRANSACAO With {
                    .Credenciado = Credenciado(Of M_CANCELAR_TRANSACAO.CREDENCIADO)(),
                    .TRANSID = strPar.sNroAutorizacao,
                    .OPERADOR = _sOperador}

                Dim oRetorno As M_CANCELAR_TRANSACAO_RET.clsCANCELAR_TRANSACAO_RET = Comunicar(Of M_CANCELAR_TRANSACAO_RET.clsCANCELAR_TRANSACAO_RET)(oAguarde, "MCancelarTransacao", oEnvio,
                    Function(ws, sXml) ws.MCancelarTransacao(New wsWSConvenio.MCancelarTransacaoRequest With {.Body = New wsWSConvenio.MCancelarTransacaoRequestBody With {.xml = sXml}}).Body.MCancelarTransacaoResult, sMsg)

                ' The wait form switches mode before the outcome text is shown, whether the
                ' cancellation succeeded or not.
                oAguarde.sTpMsg = "4"
                If oRetorno IsNot Nothing Then
                    oAguarde.Display("Cancelamento OK")
                    strRetorno.bTrnOk = True
                    strRetorno.sNroAutorizacao = strPar.sNroAutorizacao
                    ' The service's own message is preferred; the default text appears only when
                    ' MSG is empty.
                    strRetorno.sMsg = If(String.IsNullOrEmpty(oRetorno.MSG), "Transação [" & strPar.sNroAutorizacao & "], Cancelada com Sucesso", oRetorno.MSG)
                    ADM_CancelamentoTOTAL = True
                Else
                    oAguarde.Display("Erro no Cancelamento")
                    strRetorno.bTrnOk = False
                    strRetorno.sMsg = sMsg
                End If
            End If

            oAguarde.subStop()

        Catch ex As Exception
            strRetorno.bTrnOk = False
            strRetorno.sMsg = "Erro ADM_CancelamentoTOTAL - " & ex.Message
        End Try
    End Function

    ''' <summary>Cancels the products chosen on the cancellation screen, with their quantities and total, from the transaction asked for.</summary>
    Public Shared Function ADM_CancelamentoPARCIAL(ByVal sQuemChama As String, ByVal strPar As ClassPBM.Solicitacao, ByRef strRetorno As ClassPBM.ConfirmacaoAutorizacao, ByVal oAguarde As FormAguarde) As Boolean
        Dim oForm As FormPbmCancelamento = Nothing
        Dim sMsg As String = ""

        ADM_CancelamentoPARCIAL = False

        Try
            Iniciar(oAguarde, "Aguardando Informações Para Cancelamento", strPar.sCodTerminal)

            ' Unlike the total cancellation, this always asks for the number and reason, even when
            ' the request already has one.
            If PegarNroAutorizacao(FormAguarde._wMe, strPar, strRetorno) Then
                oForm = New FormPbmCancelamento
                oForm.Text = " Cancelamento Parcial - Produtos"
                oForm.lblVlrUnitLiq.Visible = True
                oForm.txtVlrUnitLiq.Visible = True

                If oForm.ShowDialog(FormAguarde._wMe) = DialogResult.OK Then
                    Dim lsProdutos As New List(Of M_CANCELAR_PRODTRANS.PRODUTO)
                    Dim dTotal As Decimal = 0

                    ' VLR_ITEM is the net unit price typed on the screen.
                    For Each oItem As DataRow In oForm._dtItens.Rows
                        ' Each row becomes one product with invariant two-decimal text, so a
                        ' quantity of 2 is sent as "2.00". A null quantity or price makes CDec
                        ' throw, which ends in the Catch with nothing sent.
                        lsProdutos.Add(New M_CANCELAR_PRODTRANS.PRODUTO With {.CODBARRAS = oItem("COD_PRODUTO").ToString.Trim, .QTDECANC = Texto(CDec(oItem("QTD_PEDIDO"))), .VLRUNIT = Texto(CDec(oItem("VLR_ITEM")))})
                        ' Each row's price and quantity go through Arredondar before being added,
                        ' and the sum is sent as VALORTOTALCANC.
                        dTotal += Arredondar("V", oItem("VLR_ITEM"), oItem("QTD_PEDIDO"), "", "S")
                    Next

                    Dim oEnvio As New M_CANCELAR_PRODTRANS.CANCELAR_PRODTRANS With {
                        .Credenciado = Credenciado(Of M_CANCELAR_PRODTRANS.CREDENCIADO)(),
                        .TRANSID = strPar.sNroAutorizacao,
                        .OPERADOR = _sOperador,
                        .PRODUTOS = lsProdutos.ToArray,
                        .VALORTOTALCANC = Texto(dTotal)}

                    Dim oRetorno As M_CANCELAR_PRODTRANS_RET.clsCANCELAR_PRODTRANS_RET = Comunicar(Of M_CANCELAR_PRODTRANS_RET.clsCANCELAR_PRODTRANS_RET)(oAguarde, "MCancelarProdTrans", oEnvio,
                        Function(ws, sXml) ws.MCancelarProdTrans(New wsWSConvenio.MCancelarProdTransRequest With {.Body = New wsWSConvenio.MCancelarProdTransRequestBody With {.xml = sXml}}).Body.MCancelarProdTransResult, sMsg)

                    oAguarde.sTpMsg = "4"
                    If oRetorno IsNot Nothing Then
                        oAguarde.Display("Cancelamento OK")
                        strRetorno.bTrnOk = True
                        strRetorno.sNroAutorizacao = strPar.sNroAutorizacao
                        strRetorno.sMsg = If(String.IsNullOrEmpty(oRetorno.MSG), "Transação [" & strPar.sNroAutorizacao & "], Cancelada com Sucesso", oRetorno.MSG)
                        ADM_CancelamentoPARCIAL = True
                    Else
                        strRetorno.bTrnOk = False
                        strRetorno.sMsg = sMsg
                    End If
                Else
                    strRetorno.bTrnOk = False
                    strRetorno.sMsg = "-2 - Abandonado Pelo Usuário"
                End If
            End If

            oAguarde.subStop()

        Catch ex As Exception
            strRetorno.bTrnOk = False
            strRetorno.sMsg = "Erro ADM_CancelamentoPARCIAL - " & ex.Message
        Finally
            If oForm IsNot Nothing Then oForm.Dispose()
        End Try
    End Function

    Public Shared Function ADM_ObterTransacoesPendentes(ByVal sQuemChama As String, ByVal strPar As ClassPBM.Solicitacao, ByRef strRetorno As ClassPBM.ConfirmacaoAutorizacao, ByVal oAguarde As FormAguarde) As Boolean
        Dim sMsg As String = ""

        ADM_ObterTransacoesPendentes = False

        Try
            Iniciar(oAguarde, "Aguardando Informações do Operador", strPar.sCodTerminal)

            Dim oEnvio As New M_OBTER_TRANSACOES_PENDENTES.OBTER_TRANSACOES_PENDENTES With {.Credenciado = Credenciado(Of M_OBTER_TRANSACOES_PENDENTES.CREDENCIADO)()}

            Dim oRetorno As M_OBTER_TRANSACOES_PENDENTES_RET.clsOBTER_TRANSACOES_PENDENTES = Comunicar(Of M_OBTER_TRANSACOES_PENDENTES_RET.clsOBTER_TRANSACOES_PENDENTES)(oAguarde, "MObterTransacoesPendentes", oEnvio,
                Function(ws, sXml) ws.MObterTransacoesPendentes(New wsWSConvenio.MObterTransacoesPendentesRequest With {.Body = New wsWSConvenio.MObterTransacoesPendentesRequestBody With {.xml = sXml}}).Body.MObterTransacoesPendentesResult, sMsg)

            ' The loading lambda runs only when the answer arrived, so TRANSACOES is never read
            ' from a Nothing reply. Exibir also stops the wait form and sets strRetorno.
            ADM_ObterTransacoesPendentes = Exibir(oAguarde, oRetorno IsNot Nothing, sMsg, enumWSConvenio_ADM.Transacoes_Pendentes,
                                                  Sub(f) f._oTransacaoPendente = oRetorno.TRANSACOES, strRetorno)

        Catch ex As Exception
            strRetorno.bTrnOk = False
            strRetorno.sMsg = "Erro ADM_ObterTransacoesPendentes - " & ex.Message
        End Try
    End Function

    Public Shared Function ADM_ConsultarTransacao(ByVal sQuemChama As String, ByVal strPar As ClassPBM.Solicitacao, ByRef strRetorno As ClassPBM.ConfirmacaoAutorizacao, ByVal oAguarde As FormAguarde) As Boolean
        Dim sMsg As String = ""

        ADM_ConsultarTransacao = False

        Try
            Iniciar(oAguarde, "Aguardando Informações da Transacao", strPar.sCodTerminal)

            If Not String.IsNullOrEmpty(strPar.sNroAutorizacao) OrElse PegarNroAutorizacao(FormAguarde._wMe, strPar, strRetorno) Then
                Dim oEnvio As New M_CONSULTAR_TRANSACAO.CONSULTAR_TRANSACAO With {
                    .Credenciado = Credenciado(Of M_CONSULTAR_TRANSACAO.CREDENCIADO)(),
                    .TRANSID = strPar.sNroAutorizacao}

                Dim oRetorno As M_CONSULTAR_TRANSACAO_RET.clsCONSULTAR_TRANSACAO = Comunicar(Of M_CONSULTAR_TRANSACAO_RET.clsCONSULTAR_TRANSACAO)(oAguarde, "MConsultarTransacao", oEnvio,
                    Function(ws, sXml) ws.MConsultarTransacao(New wsWSConvenio.MConsultarTransacaoRequest With {.Body = New wsWSConvenio.MConsultarTransacaoRequestBody With {.xml = sXml}}).Body.MConsultarTransacaoResult, sMsg)

                ' Runs only inside the If, so a cancelled number dialog leaves the wait form
                ' running and strRetorno as PegarNroAutorizacao set it.
                ADM_ConsultarTransacao = Exibir(oAguarde, oRetorno IsNot Nothing, sMsg, enumWSConvenio_ADM.Consultar_Transacao,
                                                Sub(f) f._oTransacao = oRetorno.AUTORIZACOES, strRetorno)
            End If

        Catch ex As Exception
            strRetorno.bTrnOk = False
            strRetorno.sMsg = "Erro ADM_ConsultarTransacao - " & ex.Message
        End Try
    End Function

    Public Shared Function ADM_ObterPagamentos(ByVal sQuemChama As String, ByVal strPar As ClassPBM.Solicitacao, ByRef strRetorno As ClassPBM.ConfirmacaoAutorizacao, ByVal oAguarde As FormAguarde) As Boolean
        Dim sMsg As String = ""

        ADM_ObterPagamentos = False

        Try
            Iniciar(oAguarde, "Aguardando Informações do Operador", strPar.sCodTerminal)

            Dim oEnvio As New M_OBTER_PAGAMENTOS.OBTER_PAGAMENTOS With {.Credenciado = Credenciado(Of M_OBTER_PAGAMENTOS.CREDENCIADO)()}

            Dim oRetorno As M_OBTER_PAGAMENTOS_RET.clsOBTER_PAGAMENTOS = Comunicar(Of M_OBTER_PAGAMENTOS_RET.clsOBTER_PAGAMENTOS)(oAguarde, "MObterPagamentos", oEnvio,
                Function(ws, sXml) ws.MObterPagamentos(New wsWSConvenio.MObterPagamentosRequest With {.Body = New wsWSConvenio.MObterPagamentosRequestBody With {.xml = sXml}}).Body.MObterPagamentosResult, sMsg)

            ADM_ObterPagamentos = Exibir(oAguarde, oRetorno IsNot Nothing, sMsg, enumWSConvenio_ADM.Pagamentos_Realizados,
                                         Sub(f) f._oPagamento = oRetorno.PAGAMENTOS, strRetorno)

        Catch ex As Exception
            strRetorno.bTrnOk = False
            strRetorno.sMsg = "Erro ADM_ObterPagamentos - " & ex.Message
        End Try
    End Function

    ''' <summary>The product groups of the service, for relating the store's product lines to them (FormMObterGruposProd).</summary>
    Public Shared Function ADM_ObterGruposProd(ByVal sQuemChama As String, ByVal strPar As ClassPBM.Solicitacao, ByRef strRetorno As ClassPBM.ConfirmacaoAutorizacao, ByVal oAguarde As FormAguarde) As Boolean
        Dim sMsg As String = ""

        ADM_ObterGruposProd = False

        Try
            Iniciar(oAguarde, "Aguardando Informações do Grupo de Produtos", strPar.sCodTerminal)

            Dim oEnvio As New M_OBTER_GRUPOS_PROD.OBTER_GRUPOS_PROD With {.Credenciado = Credenciado(Of M_OBTER_GRUPOS_PROD.CREDENCIADO)()}

            Dim oRetorno As M_OBTER_GRUPOS_PROD_RET.clsOBTER_GRUPOS_PROD = Comunicar(Of M_OBTER_GRUPOS_PROD_RET.clsOBTER_GRUPOS_PROD)(oAguarde, "MObterGruposProd", oEnvio,
                Function(ws, sXml) ws.MObterGruposProd(New wsWSConvenio.MObterGruposProdRequest With {.Body = New wsWSConvenio.MObterGruposProdRequestBody With {.xml = sXml}}).Body.MObterGruposProdResult, sMsg)

            If oRetorno IsNot Nothing Then
                oAguarde.sTpMsg = "4"
                oAguarde.Display("Aguardando Operador")

                Using oForm As New FormMObterGruposProd With {._sQuemChama = sQuemChama, ._oGrupos = oRetorno.GRUPOS}
                    ' The screen's result is ignored: once the groups arrive, the operation counts
                    ' as successful however the screen is closed.
                    oForm.ShowDialog(oAguarde)
                End Using

                strRetorno.bTrnOk = True
                strRetorno.sMsg = ""
                ADM_ObterGruposProd = True
            Else
                strRetorno.bTrnOk = False
                strRetorno.sMsg = sMsg
            End If

            oAguarde.subStop()

        Catch ex As Exception
            strRetorno.bTrnOk = False
            strRetorno.sMsg = "Erro ADM_ObterGruposProd - " & ex.Message
        End Try
    End Function

    ''' <summary>Shows an administrative answer in FormMObterTransacoesPendentes, or leaves the service's message in strRetorno.</summary>
    Private Shared Function Exibir(ByVal oAguarde As FormAguarde, ByVal bOk As Boolean, ByVal sMsg As String, ByVal eFuncao As enumWSConvenio_ADM,
                                   ByVal Carregar As Action(Of FormMObterTransacoesPendentes), ByRef strRetorno As ClassPBM.ConfirmacaoAutorizacao) As Boolean
        ' The screen is created, loaded by Carregar and shown only on success, so Carregar may
        ' assume the answer exists.
        If bOk Then
            oAguarde.sTpMsg = "4"
            oAguarde.Display("Aguardando Informações do Operador")

            Using oForm As New FormMObterTransacoesPendentes With {._oAguarde = oAguarde, ._enumFNC = eFuncao}
                Carregar(oForm)
                oForm.ShowDialog(oAguarde)
            End Using
        End If

        strRetorno.bTrnOk = bOk
        strRetorno.sMsg = If(bOk, "", sMsg)

        ' Stops the wait form here, which is why the three callers do not call subStop themselves.
        oAguarde.subStop()

        Return bOk
    End Function

#End Region

#Region "WebServices"

    ''' <summary>Closes the transaction with the sale's products, form of payment, amount and password; the authoriser's receipt comes back in sComprovante.</summary>
    Public Shared Function FecharVenda(ByVal wTela As IWin32Window, ByVal strPar As ClassPBM.Recebimento, ByRef strRetorno As ClassPBM.ConfirmacaoRecebimento, ByVal oAguarde As FormAguarde) As Boolean
        Dim sMsg As String = ""

        FecharVenda = False

        Try
            Iniciar(oAguarde, "Aguardando Envio de Fechamento de Venda", strPar.sCodTerminal)
            strRetorno.bTrnOk = False

            Dim lsProdutos As New List(Of M_FECHAR_TRANSACAO.PRODUTO)
            ' A request without items sends no products rather than failing.
            If strPar.strItemPadrao IsNot Nothing Then
                For Each oItem As ClassPBM.MedicamentoPadrao In strPar.strItemPadrao
                    Dim oProduto As New M_FECHAR_TRANSACAO.PRODUTO With {.CODBARRAS = oItem.sCodEAN}
                    ' A prescriber block is added only when a prescriber number exists; otherwise
                    ' the product carries just its barcode.
                    If Not String.IsNullOrEmpty(oItem.strReceita.sNUMPRESCRITOR) Then
                        oProduto.PRESCRITOR = New M_FECHAR_TRANSACAO.PRESCRITOR With {
                            .TIPOPRESCRITOR = oItem.strReceita.sTIPOPRESCRITOR, .UFPRESCRITOR = oItem.strReceita.sUFPRESCRITOR,
                            .NUMPRESCRITOR = oItem.strReceita.sNUMPRESCRITOR, .NUMRECEITA = oItem.strReceita.sNUMRECEITA,
                            .DATARECEITA = oItem.strReceita.sDATARECEITA}
                    End If
                    lsProdutos.Add(oProduto)
                Next
            End If

            Dim oEnvio As New M_FECHAR_TRANSACAO.FECHAR_TRANSACAO With {
                .Credenciado = Credenciado(Of M_FECHAR_TRANSACAO.CREDENCIADO)(),
                .Cartao = strPar.strDadosPadrao.sCartao,
                .TRANSID = strPar.sNroAutorizacao,
                .PRODUTOS = If(lsProdutos.Count > 0, lsProdutos.ToArray, Nothing),
                .FORMAPAGTO = strPar.strDadosPadrao.sCod_FormaPagto,
                .VALORAUT = Texto(strPar.strDadosPadrao.dValorAutorizado),
                .SENHA_CARTAO = strPar.strDadosPadrao.sSenha_Beneficiario}

            Dim oRetorno As M_FECHAR_TRANSACAO_RET.clsFECHAR_TRANSACAO_RET = Comunicar(Of M_FECHAR_TRANSACAO_RET.clsFECHAR_TRANSACAO_RET)(oAguarde, "MFecharTransacao", oEnvio,
                Function(ws, sXml) ws.MFecharTransacao(New wsWSConvenio.MFecharTransacaoRequest With {.Body = New wsWSConvenio.MFecharTransacaoRequestBody With {.xml = sXml}}).Body.MFecharTransacaoResult, sMsg)

            If oRetorno IsNot Nothing Then
                oAguarde.sTpMsg = "4"
                oAguarde.Display("Venda Fechada " & oRetorno.TRANSID)

                ' Keeps the id sent when the service answers without one.
                strRetorno.sNroAutorizacao = If(String.IsNullOrEmpty(oRetorno.TRANSID), strPar.sNroAutorizacao, oRetorno.TRANSID)
                ' The receipt lines are joined with CRLF, so three LINHA entries give a receipt
                ' with two line breaks. A missing receipt gives "".
                strRetorno.sComprovante = If(oRetorno.CUPOMAUT Is Nothing, "", String.Join(vbCrLf, oRetorno.CUPOMAUT.LINHA))
                strRetorno.sComprovanteAdicional = If(oRetorno.CUPOMPD Is Nothing, "", String.Join(vbCrLf, oRetorno.CUPOMPD.LINHA))
                strRetorno.bTrnOk = True
                strRetorno.sMsg = ""
                FecharVenda = True
            Else
                strRetorno.bTrnOk = False
                strRetorno.sMsg = sMsg
            End If

            oAguarde.subStop()

        Catch ex As Exception
            strRetorno.bTrnOk = False
            strRetorno.sMsg = "Erro FecharVenda - " & ex.Message
        End Try
    End Function

    ''' <summary>Confirms the closed transaction once its receipt printed; the fiscal document is the access key, or the coupon number without one.</summary>
    Public Shared Function WS_ConfirmarTransacao(ByRef strRecebimento As ClassPBM.Recebimento, ByRef strRetorno As ClassPBM.ConfirmacaoAutorizacao, ByVal oAguarde As FormAguarde) As Boolean
        Dim sMsg As String = ""

        WS_ConfirmarTransacao = False

        Try
            Iniciar(oAguarde, "Aguardando Confirmar Transação", strRetorno.sCodTerminal)

            ' The card and transaction id come from strRetorno, filled by the earlier steps; only
            ' the fiscal document comes from strRecebimento.
            Dim oEnvio As New M_CONFIRMAR_TRANSACAO.CONFIRMAR_TRANSACAO With {
                .Credenciado = Credenciado(Of M_CONFIRMAR_TRANSACAO.CREDENCIADO)(),
                .CARTAO = strRetorno.sCartao,
                .TRANSID = strRetorno.sNroAutorizacao,
                .DOCFISCAL = If(String.IsNullOrEmpty(strRecebimento.sChaveAcesso), strRecebimento.sNroCupom, strRecebimento.sChaveAcesso)}

            Dim oRetorno As M_CONFIRMAR_TRANSACAO_RET.clsCONFIRMAR_TRANSACAO = Comunicar(Of M_CONFIRMAR_TRANSACAO_RET.clsCONFIRMAR_TRANSACAO)(oAguarde, "MConfirmarTransacao", oEnvio,
                Function(ws, sXml) ws.MConfirmarTransacao(New wsWSConvenio.MConfirmarTransacaoRequest With {.Body = New wsWSConvenio.MConfirmarTransacaoRequestBody With {.xml = sXml}}).Body.MConfirmarTransacaoResult, sMsg)

            If oRetorno IsNot Nothing Then
                oAguarde.sTpMsg = "4"
                oAguarde.Display("Venda Confirmada " & oRetorno.TRANSID)

                If Not String.IsNullOrEmpty(oRetorno.TRANSID) Then strRetorno.sNroAutorizacao = oRetorno.TRANSID
                strRetorno.bTrnOk = True
                strRetorno.sMsg = ""
                WS_ConfirmarTransacao = True
            Else
                strRetorno.bTrnOk = False
                strRetorno.sMsg = sMsg
            End If

            oAguarde.subStop()

        Catch ex As Exception
            strRetorno.bTrnOk = False
            strRetorno.sMsg = "Erro WS_ConfirmarTransacao - " & ex.Message
        End Try
    End Function

    ''' <summary>Opens the transaction for the card: its id goes to sNroAutorizacao, the company to sCOD_CONVENIO, the password flag to sFLG_SENHA.</summary>
    Private Shared Function WS_AbrirTransacao(ByVal sCartao As String, ByVal sCPF As String, ByVal strPar As ClassPBM.Solicitacao, ByRef strRetorno As ClassPBM.ConfirmacaoAutorizacao, ByVal oAguarde As FormAguarde) As Boolean
        Dim sMsg As String = ""

        WS_AbrirTransacao = False

        ' This method has no Try, so an exception raised while building the request reaches
        ' PreAutorizacao's Catch. Comunicar catches its own errors.
        Dim oEnvio As New M_ABRIR_TRANSACAO.ABRIR_TRANSACAO With {
            .Credenciado = Credenciado(Of M_ABRIR_TRANSACAO.CREDENCIADO)(),
            .Cartao = sCartao,
            .CPF = If(String.IsNullOrEmpty(sCPF), Nothing, sCPF),
            .Operador = _sOperador,
            .Vendedor = _sBalconista,
            .CNPJ = If(Publicas.drEmpresa IsNot Nothing AndAlso Publicas.drEmpresa.Table.Columns.Contains("NRO_CNPJ"), Publicas.drEmpresa("NRO_CNPJ").ToString.Trim, Nothing)}

        Dim oRetorno As M_ABRIR_TRANSACAO_RET.clsABRIR_TRANSACAO = Comunicar(Of M_ABRIR_TRANSACAO_RET.clsABRIR_TRANSACAO)(oAguarde, "MAbrirTransacao", oEnvio,
            Function(ws, sXml) ws.MAbrirTransacao(New wsWSConvenio.MAbrirTransacaoRequest With {.Body = New wsWSConvenio.MAbrirTransacaoRequestBody With {.xml = sXml}}).Body.MAbrirTransacaoResult, sMsg)

        If oRetorno IsNot Nothing Then
            oAguarde.sTpMsg = "4"
            oAguarde.Display("Transação " & oRetorno.TRANSID)

            strRetorno.sNroAutorizacao = oRetorno.TRANSID
            strRetorno.sBeneficiario = oRetorno.NOMECONVENIADO
            strRetorno.sDscOperadora = oRetorno.NOMECREDENCIADO
            strRetorno.strDadosPadrao.sCOD_CONVENIO = oRetorno.EMPRES_ID
            ' Anything other than exactly "S", including Nothing or lower-case, is stored as "N".
            ' SolicitarSenha relies on this.
            strRetorno.strDadosPadrao.sFLG_SENHA = If(oRetorno.PEDE_SENHA = "S", "S", "N")
            strRetorno.strDadosPadrao.sFLG_FIDELIDADE = If(oRetorno.FIDELIDADE = "S", "S", "N")
            strRetorno.strDadosPadrao.sFLG_PROGRAMA = oRetorno.PROG_DESC
            ' Unreadable or missing points become 0 through Valor.
            strRetorno.strDadosPadrao.dQTD_PONTOS = Valor(oRetorno.SALDO_PONTOS)
            strRetorno.bTrnOk = True
            strRetorno.sMsg = ""
            WS_AbrirTransacao = True
        Else
            strRetorno.bTrnOk = False
            strRetorno.sMsg = sMsg
        End If
    End Function

    ''' <summary>
    ''' Validates the request's products in the open transaction and rebuilds strItemPadrao from the
    ''' answer, in the order sent. A product the service blocks (status 2) gets no administrator
    ''' code, so the sale keeps its own price for it; the others carry the card's amount as refund.
    ''' </summary>
    Private Shared Function WS_ValidarProdutos(ByVal sCartao As String, ByVal sCPF As String, ByVal strPar As ClassPBM.Solicitacao, ByRef strRetorno As ClassPBM.ConfirmacaoAutorizacao, ByVal oAguarde As FormAguarde) As Boolean
        Dim sMsg As String = ""

        WS_ValidarProdutos = False

        Dim lsProdutos As New List(Of M_VALIDAR_PRODUTOS.PRODUTO)
        ' A request without items sends an empty product array.
        For Each oItem As ClassPBM.MedicamentoPadrao In If(strPar.strItemPadrao, New List(Of ClassPBM.MedicamentoPadrao))
            lsProdutos.Add(New M_VALIDAR_PRODUTOS.PRODUTO With {
                .CODBARRAS = oItem.sCodEAN, .DESCRICAO = oItem.sDscPrd, .QTDE = Texto(oItem.dQtdSolicitada),
                .PRCUNITBRU = Texto(oItem.dVlrPrcAtUnit), .PRCUNITLIQ = Texto(oItem.dVlrPrdDscUnit), .PRCFABRICA = Texto(oItem.dVlrCpa),
                .GRUPO = oItem.sGrupo, .BLOQ_DESC = If(oItem.bForcaDescontoZero, "S", "N"), .ORIGEM_DESCONTO = oItem.sOrigemDesconto})
        Next

        Dim oEnvio As New M_VALIDAR_PRODUTOS.VALIDAR_PRODUTOS With {
            .Credenciado = Credenciado(Of M_VALIDAR_PRODUTOS.CREDENCIADO)(),
            .Cartao = sCartao,
            .CPF = If(String.IsNullOrEmpty(sCPF), Nothing, sCPF),
            .TRANSID = strRetorno.sNroAutorizacao,
            .PRODUTOS = lsProdutos.ToArray}

        Dim oRetorno As M_VALIDAR_PRODUTOS_RET.clsVALIDAR_PRODUTOS = Comunicar(Of M_VALIDAR_PRODUTOS_RET.clsVALIDAR_PRODUTOS)(oAguarde, "MValidarProdutos", oEnvio,
            Function(ws, sXml) ws.MValidarProdutos(New wsWSConvenio.MValidarProdutosRequest With {.Body = New wsWSConvenio.MValidarProdutosRequestBody With {.xml = sXml}}).Body.MValidarProdutosResult, sMsg)

        If oRetorno IsNot Nothing Then
            oAguarde.sTpMsg = "4"
            oAguarde.Display("Retorno WSConvenio - OK ")

            ' Clearing the total and the list first keeps a repeated validation from adding to a
            ' previous answer.
            strRetorno.dVlrPbm = 0
            strRetorno.strItemPadrao = New List(Of ClassPBM.MedicamentoPadrao)
            If Not String.IsNullOrEmpty(oRetorno.TRANSID) Then strRetorno.sNroAutorizacao = oRetorno.TRANSID
            strRetorno.strWSConvenio.sPONTOSTRANS = oRetorno.PONTOSTRANS
            strRetorno.strWSConvenio.sMSGFID = oRetorno.MSGFID

            Dim aProdutos() As M_VALIDAR_PRODUTOS_RET.PRODUTO = If(oRetorno.PRODUTOS, {})
            For iPos As Integer = 0 To aProdutos.Length - 1
                Dim oOut As New ClassPBM.MedicamentoPadrao
                With aProdutos(iPos)
                    oOut.sStatus = .STATUSPROD
                    ' Status "2" gets no administrator code and status "1" forces a zero discount.
                    ' Any other status is kept as an ordinary card product.
                    oOut.sCOD_ADMINISTRADOR = If(.STATUSPROD = "2", "", ClassPBM.WSCONVENIO)
                    oOut.bForcaDescontoZero = (.STATUSPROD = "1")
                    oOut.sCodEAN = .CODBARRAS
                    oOut.sCodPrd = .CODBARRAS
                    oOut.dQtdAutorizada = Valor(.QTDE)
                    oOut.dVlrPrcAtUnit = Valor(.PRCUNIT)
                    oOut.dVlrPrdBruto = Valor(.VLRBRU)
                    oOut.dDescontoPercentual = Valor(.PERCDESC)
                    oOut.dDescontoValor = Valor(.VLRDESC)
                    ' The unit discount is the total discount divided by the authorised quantity:
                    ' VLRDESC 3.00 with QTDE 2 gives 1.50. A zero quantity gives 0 instead of
                    ' dividing by zero.
                    oOut.dDescontoValorUnit = If(oOut.dQtdAutorizada = 0, 0, Publicas.objAUX.FormatDec(oOut.dDescontoValor / oOut.dQtdAutorizada, 2, True))
                    oOut.dVlrPrdLiq = Valor(.VLRLIQ)
                    ' The refund is the net value only for products that keep the administrator
                    ' code, so a blocked product adds nothing to dVlrPbm.
                    oOut.dVlrReembolso = If(String.IsNullOrEmpty(oOut.sCOD_ADMINISTRADOR), 0, oOut.dVlrPrdLiq)
                    oOut.sNomePrograma = .NOMEPROGRAMA
                    ' A missing OBRIGRECEITA is read as "false".
                    oOut.sObrigaReceita = If(.OBRIGRECEITA, "false")
                    oOut.sPontos01 = .PONTOSPROD
                    oOut.sMensagem01 = .MENSAGEM
                    If .LISTA_DESC_QTD IsNot Nothing AndAlso .LISTA_DESC_QTD.Length > 0 Then
                        ' Only the first quantity-discount tier is kept, even when the service
                        ' sends several.
                        Dim oDesc As M_VALIDAR_PRODUTOS_RET.DESC_POR_QTD = .LISTA_DESC_QTD(0)
                        oOut.strLISTA_DESC_QTD = New ClassPBM.LISTA_DESC_QTD With {.sQTDE = oDesc.QTDE, .sDESC = oDesc.DESC, .sPRCUNIT_RET = oDesc.PRCUNIT_RET}
                    End If
                End With

                ' Description, requested quantity, sequence and prescription come from the item sent at the same position.
                If iPos < strPar.strItemPadrao.Count Then
                    With strPar.strItemPadrao(iPos)
                        oOut.sDscPrd = .sDscPrd
                        oOut.dQtdSolicitada = .dQtdSolicitada
                        oOut.iSequencial = .iSequencial
                        oOut.strReceita = .strReceita
                    End With
                End If

                ' dVlrPbm becomes the sum of refunds. For example, net values 10.00 and 5.50, with
                ' the second product at status 2, give 10.00; PegarSubsidio later reads this sum.
                strRetorno.dVlrPbm += oOut.dVlrReembolso
                strRetorno.strItemPadrao.Add(oOut)
            Next

            ' The card used for the validation is stored for WS_ConfirmarTransacao, which sends
            ' strRetorno.sCartao.
            strRetorno.sCartao = sCartao
            strRetorno.bTrnOk = True
            strRetorno.sMsg = ""
            WS_ValidarProdutos = True
        Else
            strRetorno.bTrnOk = False
            strRetorno.sMsg = sMsg
        End If
    End Function

    ''' <summary>
    ''' Returns the answer, or Nothing, and sets bTrnOk and sMsg from the outcome, which
    ''' PreAutorizacao leaves in place when no company is chosen.
    ''' </summary>
    Private Shared Function XMLListarEmpresas(ByVal oAguarde As FormAguarde, ByRef strRetorno As ClassPBM.ConfirmacaoAutorizacao) As M_LISTAR_EMPRESAS_RET.clsLISTAR_EMPRESAS_RET
        Dim sMsg As String = ""
        Dim oEnvio As New M_LISTAR_EMPRESAS.LISTAR_EMPRESAS With {.Credenciado = Credenciado(Of M_LISTAR_EMPRESAS.CREDENCIADO)()}

        XMLListarEmpresas = Comunicar(Of M_LISTAR_EMPRESAS_RET.clsLISTAR_EMPRESAS_RET)(oAguarde, "MListarEmpresas", oEnvio,
            Function(ws, sXml) ws.MListarEmpresas(New wsWSConvenio.MListarEmpresasRequest With {.Body = New wsWSConvenio.MListarEmpresasRequestBody With {.xml = sXml}}).Body.MListarEmpresasResult, sMsg)

        strRetorno.bTrnOk = XMLListarEmpresas IsNot Nothing
        strRetorno.sMsg = sMsg
    End Function

    ''' <summary>The authorisations of one payment to the store (the payments screen's double-click).</summary>
    Public Shared Function XMLAutorizacoesPagto(ByVal oAguarde As FormAguarde, ByVal sId As String, ByRef sMsgErro As String) As M_OBTER_AUTORIZACOES_PAGTO_RET.clsAUTORIZACOES_PAGTO
        ' This method and XMLConsultarCartoes do not call Iniciar. They use the credentials and
        ' URL left by the operation that opened the calling screen.
        Dim oEnvio As New M_OBTER_AUTORIZACOES_PAGTO.OBTER_AUTORIZACOES_PAGTO With {
            .Credenciado = Credenciado(Of M_OBTER_AUTORIZACOES_PAGTO.CREDENCIADO)(),
            .PAGAMENTO_CRED_ID = sId}

        Return Comunicar(Of M_OBTER_AUTORIZACOES_PAGTO_RET.clsAUTORIZACOES_PAGTO)(oAguarde, "MObterAutorizacoesPagto", oEnvio,
            Function(ws, sXml) ws.MObterAutorizacoesPagto(New wsWSConvenio.MObterAutorizacoesPagtoRequest With {.Body = New wsWSConvenio.MObterAutorizacoesPagtoRequestBody With {.xml = sXml}}).Body.MObterAutorizacoesPagtoResult, sMsgErro)
    End Function

    ''' <summary>The cards whose name, number or CPF match sBeneficiario, in the company sEmpresa ("0" for all).</summary>
    Public Shared Function XMLConsultarCartoes(ByVal oAguarde As FormAguarde, ByVal sBeneficiario As String, ByVal sEmpresa As String, ByRef sMsgErro As String) As M_CONSULTAR_CARTOES_RET.clsCONSULTAR_CARTOES
        Dim oEnvio As New M_CONSULTAR_CARTOES.CONSULTAR_CARTOES With {
            .Credenciado = Credenciado(Of M_CONSULTAR_CARTOES.CREDENCIADO)(),
            .NomeCartaoCPF = sBeneficiario,
            .EMPRES_ID = sEmpresa}

        Return Comunicar(Of M_CONSULTAR_CARTOES_RET.clsCONSULTAR_CARTOES)(oAguarde, "MConsultarCartoes", oEnvio,
            Function(ws, sXml) ws.MConsultarCartoes(New wsWSConvenio.MConsultarCartoesRequest With {.Body = New wsWSConvenio.MConsultarCartoesRequestBody With {.xml = sXml}}).Body.MConsultarCartoesResult, sMsgErro)
    End Function

#End Region

#Region "Auxiliares"

    ''' <summary>Each request type declares its own CREDENCIADO; all carry the store's access code and password.</summary>
    Private Shared Function Credenciado(Of T As New)() As T
        ' Late binding through Object resolves CodigoAcesso and SenhaAcesso by name at run time. A
        ' type lacking either member would throw, which the callers' Catch blocks report.
        Dim oCredenciado As Object = New T
        oCredenciado.CodigoAcesso = _sCODACESSO
        oCredenciado.SenhaAcesso = _sSENHA
        Return oCredenciado
    End Function

    ''' <summary>
    ''' Sends oEnvio serialized through fChamada and returns the answer read as T when its STATUS
    ''' is "0"; otherwise Nothing, with "status - message" in sMsg.
    ''' </summary>
    Private Shared Function Comunicar(Of T As New)(ByVal oAguarde As FormAguarde, ByVal sFuncao As String, ByVal oEnvio As Object,
                                                   ByVal fChamada As Func(Of wsWSConvenio.wsconvenioSoap, String, String), ByRef sMsg As String) As T
        Dim oFabrica As ServiceModel.ChannelFactory(Of wsWSConvenio.wsconvenioSoap) = Nothing
        Dim sStatus As String = ""

        Comunicar = Nothing
        sMsg = ""

        Try
            oAguarde.sTpMsg = "999"
            oAguarde.Display("Aguardando Resposta do WSConvenio")

            Dim sXml As String = Gerar(oEnvio)
            ' When serialization fails, the service is never called and the caller receives -400.
            If String.IsNullOrEmpty(sXml) Then
                sMsg = "-400 - Erro ao Gerar XML"
                Exit Function
            End If

            ' Passwords are masked only in the log; the XML actually sent keeps them.
            ClassPBM.CriaLog("AC >> WS (" & _oData.DToCT(Date.Now) & ")" & vbCrLf & "   >> " & sFuncao & vbCrLf & "      " & OcultarSenhas(sXml), "Y", _sTerminal, ClassPBM.WSCONVENIO)

            Dim sUrl As String = _strWSCfg.sURL & _strWSCfg.sPublicacaoWS
            ' The URL's scheme chooses the security mode: https uses transport security and
            ' anything else uses none. Replies are unbounded in size, with one minute to send and
            ' two to receive.
            Dim oBinding As New ServiceModel.BasicHttpBinding(If(sUrl.StartsWith("https", StringComparison.OrdinalIgnoreCase), ServiceModel.BasicHttpSecurityMode.Transport, ServiceModel.BasicHttpSecurityMode.None)) With {
                .MaxReceivedMessageSize = Integer.MaxValue, .SendTimeout = TimeSpan.FromMinutes(1), .ReceiveTimeout = TimeSpan.FromMinutes(2)}
            ' A new factory per call means a changed URL in the settings takes effect on the next
            ' operation. Abort in the Finally discards the factory whatever the outcome.
            oFabrica = New ServiceModel.ChannelFactory(Of wsWSConvenio.wsconvenioSoap)(oBinding, New ServiceModel.EndpointAddress(sUrl))

            ' The call blocks the screen's thread until the answer; Mono's WCF client hands parts of
            ' its work back to the current synchronization context, which the blocked screen never
            ' runs, so the call goes without it and only times out when the service does not answer.
            Dim oContexto As Threading.SynchronizationContext = Threading.SynchronizationContext.Current
            Dim sRetorno As String
            Threading.SynchronizationContext.SetSynchronizationContext(Nothing)
            Try
                ' fChamada wraps the XML in the operation's request body and returns the result
                ' string from the channel.
                sRetorno = fChamada(oFabrica.CreateChannel(), sXml)
            Finally
                Threading.SynchronizationContext.SetSynchronizationContext(oContexto)
            End Try

            oAguarde.sTpMsg = "4"
            oAguarde.Display("Verificando Retorno do WSConvenio")
            ClassPBM.CriaLog("WS >> AC (" & _oData.DToCT(Date.Now) & ")" & vbCrLf & "   " & sRetorno, "Y", _sTerminal, ClassPBM.WSCONVENIO)

            ' A fresh instance of T gives VerificaRetorno the type to deserialize into; the
            ' deserialized object replaces it.
            Dim oRetorno As Object = New T
            If VerificaRetorno(sRetorno, oRetorno, sStatus, sMsg) Then
                Comunicar = oRetorno
            Else
                ' A rejected answer becomes, for example, "3 - text" from the service's STATUS and
                ' MSG, or "-501 - Erro Lendo XML (Retorno)" for an unreadable reply.
                sMsg = sStatus & " - " & sMsg
            End If

        Catch ex As Exception
            Comunicar = Nothing
            ' Exceptions, network failures and timeouts among them, end here, so callers only ever
            ' see Nothing plus a message.
            sMsg = "(-999) - Exception" & vbCr & vbCr & ex.Message
            ClassPBM.CriaLog("WS >> AC (" & _oData.DToCT(Date.Now) & ")" & vbCrLf & "      (Exception: " & ex.Message & ")", "Y", _sTerminal, ClassPBM.WSCONVENIO)
        Finally
            If oFabrica IsNot Nothing Then oFabrica.Abort()
            oAguarde.sTpMsg = "3"
        End Try
    End Function

    ''' <summary>The message as XML without declaration or namespaces; "" when it cannot be serialized.</summary>
    Private Shared Function Gerar(ByVal objeto As Object) As String
        Try
            Dim oNamespaces As New XmlSerializerNamespaces
            ' The empty prefix and namespace pair stops XmlSerializer from adding the xsi and xsd
            ' namespace attributes to the root element.
            oNamespaces.Add("", "")
            Using oTexto As New StringWriter
                Using oEscritor As XmlWriter = XmlWriter.Create(oTexto, New XmlWriterSettings With {.OmitXmlDeclaration = True})
                    Call New XmlSerializer(objeto.GetType()).Serialize(oEscritor, objeto, oNamespaces)
                End Using
                Return oTexto.ToString()
            End Using
        Catch ex As Exception
            ' Any serialization failure, including a Nothing message, yields "", which Comunicar
            ' turns into -400.
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Reads sXml into objeto (an instance of the answer's type) and checks STATUS. The codes are
    ''' -500 for an empty answer, -501 when it could not be read, -509 without STATUS, the
    ''' service's own status otherwise; success clears both.
    ''' </summary>
    Private Shared Function VerificaRetorno(ByVal sXml As String, ByRef objeto As Object, ByRef sStatus As String, ByRef sMsg As String) As Boolean
        VerificaRetorno = False
        Try
            ' Status and message are set before each stage, so a failure reports the stage
            ' reached. A reply that cannot be deserialized keeps -501, with the exception text
            ' appended by the Catch.
            sStatus = "-500"
            sMsg = "Sem Resposta"

            If Not String.IsNullOrEmpty(sXml) Then
                sStatus = "-501"
                sMsg = "Erro Lendo XML (Retorno)"

                Using oLeitor As New StringReader(sXml)
                    objeto = New XmlSerializer(objeto.GetType()).Deserialize(oLeitor)
                End Using

                ' STATUS and MSG are read by late binding, so every answer type must expose them
                ' under these names.
                If String.IsNullOrEmpty(objeto.STATUS) Then
                    sStatus = "-509"
                    sMsg = "LayOut XML Inválido"
                Else
                    sStatus = objeto.STATUS.ToString()
                    If sStatus = "0" Then
                        VerificaRetorno = True
                    Else
                        ' A missing MSG becomes "", so the caller's text ends in "status - ".
                        sMsg = If(objeto.MSG, "").ToString()
                    End If
                End If
            End If

        Catch ex As Exception
            sMsg = sMsg & " " & ex.Message
        Finally
            ' Success leaves both outputs empty, so Comunicar has nothing to prefix.
            If VerificaRetorno Then
                sStatus = ""
                sMsg = ""
            End If
        End Try
    End Function

    Private Shared Function OcultarSenhas(ByVal sXml As String) As String
        ' Matches any element whose name starts with "senha" in any case, such as SENHA_CARTAO,
        ' and only when written without attributes. For example, "<SenhaAcesso>x</SenhaAcesso>" is
        ' logged as "<SenhaAcesso>****</SenhaAcesso>".
        Return Regex.Replace(sXml, "<(senha\w*)>[^<]*</\1>", "<$1>****</$1>", RegexOptions.IgnoreCase)
    End Function

    ''' <summary>Amounts and quantities travel as text with a point and two decimals.</summary>
    Private Shared Function Texto(ByVal dValor As Decimal) As String
        ' The invariant culture keeps the point whatever the machine's locale, so 1234.5 is sent
        ' as "1234.50", without a thousands separator.
        Return dValor.ToString("0.00", CultureInfo.InvariantCulture)
    End Function

    Private Shared Function Valor(ByVal sValor As String) As Decimal
        Dim dValor As Decimal = 0
        ' Commas become points before parsing, so " 12,5 " reads as 12.5. Empty, Nothing or
        ' unparsable text gives 0, since a failed TryParse leaves dValor at 0.
        If Not String.IsNullOrEmpty(sValor) Then Decimal.TryParse(sValor.Trim.Replace(",", "."), NumberStyles.Number, CultureInfo.InvariantCulture, dValor)
        Return dValor
    End Function

#End Region

End Class
