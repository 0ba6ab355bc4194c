Option Explicit On
Imports System.Net
Imports RestSharp
Imports RestSharp.Authenticators

''' <summary>
''' The PrevSaude web service program (PBM "D"): a JSON service reached through RestSharp at the URL
''' of its settings (section PREVSAUDEWS: URL, user, password, token). The pre-authorisation lists the
''' store's plans, lets the operator pick one and identify the beneficiary (FormPSBuscarClienteExibir),
''' sends the items for authorisation and shows the answer (FormPSAutorizarVendaExibir); closing the
''' sale sends the sold items and then confirms it. The messages came without their addresses, so
''' these plain ones are a choice: GET planos, POST autorizacoes, GET autorizacoes/{n},
''' POST autorizacoes/{n}/devolucao, POST vendas, POST vendas/confirmacao; each call carries the user
''' and password as HTTP Basic authentication and the token in the header "token" (also a choice).
''' A refusal comes back as { codigo, mensagem } or, from the web server itself, as
''' { status, error, message }.
''' </summary>
Public Class clsPrevSaudeWS

    Public Shared _sSecaoCfg As String = "PREVSAUDEWS"
    ''' <summary>The last terminal seen; it tags every log line.</summary>
    Public Shared _sTerminal As String = ""
    Public Shared _oData As New Auxiliares.Data

    Public Enum enumPrevSaudeWS_ADM
        <ComponentModel.Description("Devolução de Itens da Venda")> Devolucao_Itens_Venda
        <ComponentModel.Description("Consultar Autorização")> ConsultarAutorizacao
    End Enum

    Public Shared Sub DisplayMsgPBM(ByVal wTela As IWin32Window, ByVal sMsg1 As String, ByVal sMsg2 As String)
        clsElloMais.DisplayMsgPBM(wTela, sMsg1, sMsg2)
    End Sub

    ''' <summary>The settings as the configuration screen starts them for a new store.</summary>
    Public Shared Sub DefaultDadosWC(ByRef oDados As WC.WSCfg)
        oDados.sURL = ""
        oDados.sUsuario = ""
        oDados.sSenha = ""
        oDados.sToken = ""
    End Sub

    ''' <summary>Reads ("R") or writes ("W") the service settings of the section.</summary>
    Public Shared Sub BuscarDadosWC(ByVal wTela As IWin32Window, ByRef oDados As WC.WSCfg, ByVal sSecao As String, ByVal tpConexao As Auxiliares.Auxiliar.TipoConexao, ByVal sModo As String)
        Almevik.ProPublicas.Configuracao(wTela, sSecao, "URL", oDados.sURL, Almevik.ProPublicas.ConfiguracaoEnum.Geral, String.Empty, Almevik.ProPublicas.sCodLoja, tpConexao, sModo)
        Almevik.ProPublicas.Configuracao(wTela, sSecao, "Usuario", oDados.sUsuario, Almevik.ProPublicas.ConfiguracaoEnum.Geral, String.Empty, Almevik.ProPublicas.sCodLoja, tpConexao, sModo)
        Almevik.ProPublicas.Configuracao(wTela, sSecao, "Senha", oDados.sSenha, Almevik.ProPublicas.ConfiguracaoEnum.Geral, String.Empty, Almevik.ProPublicas.sCodLoja, tpConexao, sModo)
        Almevik.ProPublicas.Configuracao(wTela, sSecao, "Token", oDados.sToken, Almevik.ProPublicas.ConfiguracaoEnum.Geral, String.Empty, Almevik.ProPublicas.sCodLoja, tpConexao, sModo)
    End Sub

    ''' <summary>Shows the waiting screen with the operation's message, keeps the terminal the caller names and starts the client from the settings.</summary>
    Private Shared Sub Iniciar(ByVal oAguarde As FormAguarde, ByVal sMsgPadrao As String, ByVal sDisplay As String, ByVal sCodTerminal As String)
        oAguarde._iTimeOut = -999
        oAguarde._sMsgPadrao = sMsgPadrao
        oAguarde.sTpMsg = "999"
        oAguarde.Display(sDisplay)
        oAguarde.Start()
        If (Not String.IsNullOrEmpty(sCodTerminal)) Then _sTerminal = sCodTerminal.Trim
        WC.IniciarWC(oAguarde)
    End Sub

    ''' <summary>
    ''' Plans, then the plan screen (which sends the items through WC_ValidarProdutos), then the
    ''' authorised items for the operator to accept with F12. Leaving either screen answers "-2".
    ''' </summary>
    Public Shared Function PreAutorizacao(ByVal wTela As IWin32Window, ByVal strPar As ClassPBM.Solicitacao, ByRef strRetorno As ClassPBM.ConfirmacaoAutorizacao, ByVal oAguarde As FormAguarde) As Boolean
        Dim oFormPlanos As FormPSBuscarClienteExibir = Nothing
        Dim oFormItens As FormPSAutorizarVendaExibir = Nothing
        Dim oPlanos As List(Of clsPSWS_PLANOS_RET.Rootobject)
        Dim sJSON As String
        Dim bRet As Boolean = False

        Try
            strRetorno.bTrnOk = False
            Iniciar(oAguarde, "Aguardando Informações do Beneficiário", "Buscando Planos (PrevSaudeWS)", strPar.sCodTerminal)
            sJSON = WC.Comunicar(Method.GET, "planos", Nothing, strRetorno.sMsg)
            If (sJSON Is Nothing) Then Exit Try
            oPlanos = WC._oJSON.GerarJSonToClass(Of List(Of clsPSWS_PLANOS_RET.Rootobject))(sJSON)
            If (oPlanos Is Nothing OrElse oPlanos.Count = 0) Then
                strRetorno.sMsg = "Nenhum Plano Disponível (PrevSaudeWS)"
                Exit Try
            End If

            oFormPlanos = New FormPSBuscarClienteExibir
            oFormPlanos._oAguarde = oAguarde
            oFormPlanos._oPlanos = oPlanos
            oFormPlanos._strEnvio = strPar
            oFormPlanos._strResposta = strRetorno
            Dim eResultado As DialogResult = oFormPlanos.ShowDialog(oAguarde)
            ' The screen works on its own copies of both structures.
            strRetorno = oFormPlanos._strResposta
            If (eResultado <> DialogResult.OK) Then
                strRetorno.bTrnOk = False
                If (String.IsNullOrEmpty(strRetorno.sMsg)) Then strRetorno.sMsg = "-2 - Abandonado Pelo Usuário"
                Exit Try
            End If
            strPar = oFormPlanos._strEnvio

            oFormItens = New FormPSAutorizarVendaExibir
            oFormItens._oAguarde = oAguarde
            oFormItens._strPar = strPar
            oFormItens._strRetorno = strRetorno
            If (oFormItens.ShowDialog(oAguarde) = DialogResult.OK) Then
                strRetorno.bTrnOk = True
                bRet = True
            Else
                ' Sair left bDesfazer in the screen's copy.
                strRetorno = oFormItens._strRetorno
                strRetorno.bTrnOk = False
                strRetorno.sMsg = "-2 - Abandonado Pelo Usuário"
            End If
        Catch ex As Exception
            strRetorno.bTrnOk = False
            strRetorno.sMsg = "Erro PreAutorizacao - " & ex.Message
        Finally
            If (oFormPlanos IsNot Nothing) Then oFormPlanos.Dispose()
            If (oFormItens IsNot Nothing) Then oFormItens.Dispose()
            oAguarde.subStop()
            WC.ReiniciarWC()
        End Try
        Return bRet
    End Function

    ''' <summary>Closes the sale and, only once it is closed, confirms it.</summary>
    Public Shared Function FecharVenda(ByVal wTela As IWin32Window, ByVal strPar As ClassPBM.Recebimento, ByRef strRetorno As ClassPBM.ConfirmacaoRecebimento, ByVal oAguarde As FormAguarde) As Boolean
        Dim bRet As Boolean = False

        Try
            strRetorno.bTrnOk = False
            Iniciar(oAguarde, "Aguardando Envio de Fechamento de Venda", "Verificando Configurações Para PrevSaudeWS", strPar.sCodTerminal)
            If (WC_FecharVenda(strPar, strRetorno, oAguarde)) Then
                bRet = WC_ConfirmarVenda(strPar, strRetorno, oAguarde)
            End If
        Catch ex As Exception
            strRetorno.bTrnOk = False
            strRetorno.sMsg = "Erro FecharVenda - " & ex.Message
        Finally
            oAguarde.subStop()
            WC.ReiniciarWC()
        End Try
        Return bRet
    End Function

    ''' <summary>
    ''' Returns items of a sale already made under the authorisation. The number and the items the
    ''' caller hands in skip their screens; otherwise the operator gives them.
    ''' </summary>
    Public Shared Function ADM_Devolucao_Itens_Venda(ByVal sQuemChama As String, ByVal strPar As ClassPBM.Solicitacao, ByRef strRetorno As ClassPBM.ConfirmacaoAutorizacao, ByVal oAguarde As FormAguarde) As Boolean
        Dim oEnvio As New clsPSWS_CANCELAR_PRODUTOS.Rootobject
        Dim oRet As clsPSWS_CANCELAR_PRODUTOS_RET.Rootobject
        Dim sJSON As String
        Dim bRet As Boolean = False

        Try
            strRetorno.bTrnOk = False
            Iniciar(oAguarde, "Aguardando Informações Para Devolução", "Verificando Configurações Para PrevSaudeWS", strPar.sCodTerminal)
            If (String.IsNullOrEmpty(strPar.sNroAutorizacao) AndAlso Not PegarNroAutorizacao(oAguarde, strPar.sNroAutorizacao, strRetorno.sMsg)) Then Exit Try

            oEnvio.itens = New List(Of clsPSWS_CANCELAR_PRODUTOS.Iten)
            If (strPar.strItemPadrao IsNot Nothing AndAlso strPar.strItemPadrao.Count > 0) Then
                For Each oItem As ClassPBM.MedicamentoPadrao In strPar.strItemPadrao
                    oEnvio.itens.Add(New clsPSWS_CANCELAR_PRODUTOS.Iten With {.ean = CLng(oItem.sCodEAN), .qtdeDevolvida = CInt(Int(oItem.dQtdSolicitada))})
                Next
            Else
                Dim oProdutos As List(Of clsCANCELAR_PRODUTOS.Produto) = Nothing
                Dim sValor As String = ""
                If (Not clsElloMais.PegarProdTrans(oAguarde, sValor, oProdutos, strRetorno)) Then Exit Try
                For Each oProduto As clsCANCELAR_PRODUTOS.Produto In If(oProdutos, New List(Of clsCANCELAR_PRODUTOS.Produto))
                    oEnvio.itens.Add(New clsPSWS_CANCELAR_PRODUTOS.Iten With {.ean = CLng(oProduto.ean), .qtdeDevolvida = oProduto.quantidade_cancelada})
                Next
                strRetorno.bTrnOk = False
            End If

            oAguarde.Display("Enviando Devolução (PrevSaudeWS)")
            sJSON = WC.Comunicar(Method.POST, "autorizacoes/" & strPar.sNroAutorizacao.Trim & "/devolucao", oEnvio, strRetorno.sMsg)
            If (sJSON IsNot Nothing) Then
                oRet = WC._oJSON.GerarJSonToClass(Of clsPSWS_CANCELAR_PRODUTOS_RET.Rootobject)(sJSON)
                strRetorno.sNroAutorizacao = strPar.sNroAutorizacao.Trim
                strRetorno.sMsg = If(String.IsNullOrEmpty(oRet.mensagem), "Devolução da Autorização [" & strRetorno.sNroAutorizacao & "] Registrada", oRet.mensagem)
                strRetorno.bTrnOk = True
                bRet = True
            End If
        Catch ex As Exception
            strRetorno.bTrnOk = False
            strRetorno.sMsg = "Erro ADM_Devolucao_Itens_Venda - " & ex.Message
        Finally
            oAguarde.subStop()
            WC.ReiniciarWC()
        End Try
        Return bRet
    End Function

    ''' <summary>Shows an authorisation with its items (FormPSMGridGenerica).</summary>
    Public Shared Function ADM_ConsultarAutorizacao(ByVal sQuemChama As String, ByVal strPar As ClassPBM.Solicitacao, ByRef strRetorno As ClassPBM.ConfirmacaoAutorizacao, ByVal oAguarde As FormAguarde) As Boolean
        Dim oForm As FormPSMGridGenerica = Nothing
        Dim oRet As clsPSWS_CONSULTA_AUTORIZACOES_RET.Rootobject
        Dim sJSON As String
        Dim bRet As Boolean = False

        Try
            strRetorno.bTrnOk = False
            Iniciar(oAguarde, "Aguardando Informações da Autorização", "Verificando Configurações Para PrevSaudeWS", strPar.sCodTerminal)
            If (String.IsNullOrEmpty(strPar.sNroAutorizacao) AndAlso Not PegarNroAutorizacao(oAguarde, strPar.sNroAutorizacao, strRetorno.sMsg)) Then Exit Try

            sJSON = WC.Comunicar(Method.GET, "autorizacoes/" & strPar.sNroAutorizacao.Trim, Nothing, strRetorno.sMsg)
            If (sJSON Is Nothing) Then Exit Try
            oRet = WC._oJSON.GerarJSonToClass(Of clsPSWS_CONSULTA_AUTORIZACOES_RET.Rootobject)(sJSON)
            ' The grid walks the items without checking for an absent list.
            If (oRet.itens Is Nothing) Then oRet.itens = New List(Of clsPSWS_CONSULTA_AUTORIZACOES_RET.Iten)
            strRetorno.sNroAutorizacao = CStr(oRet.codigoAutorizacao)
            strRetorno.sBeneficiario = oRet.beneficiario
            strRetorno.bTrnOk = True
            strRetorno.sMsg = ""
            bRet = True

            oForm = New FormPSMGridGenerica
            oForm._oAguarde = oAguarde
            oForm._enumFNC = clsUltraCard.enumUltraCard_ADM.Consultar_Autorizacao
            oForm._oAutorizacao = oRet
            oForm.ShowDialog(oAguarde)
        Catch ex As Exception
            strRetorno.bTrnOk = False
            strRetorno.sMsg = "Erro ADM_ConsultarAutorizacao - " & ex.Message
            bRet = False
        Finally
            If (oForm IsNot Nothing) Then oForm.Dispose()
            oAguarde.subStop()
            WC.ReiniciarWC()
        End Try
        Return bRet
    End Function

    ''' <summary>
    ''' Sends the items for authorisation under the plan and beneficiary the plan screen left in
    ''' strPar, and rebuilds strRetorno.strItemPadrao from the answer, one entry per item matched to
    ''' the request by EAN (so each keeps the sale's product code and sequence). An item the service
    ''' authorised gets status "0" and this program's code as administrator; a refused one keeps the
    ''' service's situation as status. With no item authorised the whole authorisation fails.
    ''' </summary>
    Public Shared Function WC_ValidarProdutos(ByVal strPar As ClassPBM.Solicitacao, ByRef strRetorno As ClassPBM.ConfirmacaoAutorizacao, ByVal oAguarde As FormAguarde) As Boolean
        Dim oEnvio As New clsPSWS_AUTORIZACOES.Rootobject
        Dim oRet As clsPSWS_AUTORIZACOES_RET.Rootobject
        Dim sJSON As String
        Dim sNegados As String = ""
        Dim bRet As Boolean = False

        Try
            strRetorno.bTrnOk = False
            Iniciar(oAguarde, "Aguardando Validação Produtos", "Enviando Produtos (PrevSaudeWS)", strPar.sCodTerminal)

            oEnvio.plano = CInt(Val(strPar.strDadosPadrao.sCOD_CONVENIO))
            oEnvio.matricula = If(strPar.sCartao, "").Trim
            oEnvio.dtNascimento = DataServico(strPar.strDadosPadrao.sDtNascto_Beneficiario)
            oEnvio.descontoFolha = (strPar.strDadosPadrao.sFLG_PROGRAMA = "s")
            oEnvio.itens = New List(Of clsPSWS_AUTORIZACOES.Itens)
            For Each oItem As ClassPBM.MedicamentoPadrao In strPar.strItemPadrao
                ' A prescriber without a council type is a physician (CRM).
                oEnvio.itens.Add(New clsPSWS_AUTORIZACOES.Itens With {
                    .ean = CLng(oItem.sCodEAN), .qtde = CInt(Int(oItem.dQtdSolicitada)),
                    .pmc = oItem.dVlrPrcAtUnit, .pvf = oItem.dVlrPrdDscUnit,
                    .usoContinuo = oItem.bUsoContinuoProlongado,
                    .dtReceita = If(oItem.strReceita.sDATARECEITA, ""),
                    .codigoNoCR = If(oItem.strReceita.sNUMPRESCRITOR, ""),
                    .CR = If(String.IsNullOrEmpty(oItem.strReceita.sNUMPRESCRITOR), "", If(String.IsNullOrEmpty(oItem.strReceita.sTIPOPRESCRITOR), "CRM", oItem.strReceita.sTIPOPRESCRITOR)),
                    .ufCR = If(oItem.strReceita.sUFPRESCRITOR, "")})
            Next

            sJSON = WC.Comunicar(Method.POST, "autorizacoes", oEnvio, strRetorno.sMsg)
            If (sJSON Is Nothing) Then Exit Try
            oRet = WC._oJSON.GerarJSonToClass(Of clsPSWS_AUTORIZACOES_RET.Rootobject)(sJSON)

            strRetorno.sNroAutorizacao = CStr(oRet.codigoAutorizacao)
            strRetorno.sBeneficiario = oRet.beneficiario
            strRetorno.sCartao = oEnvio.matricula
            strRetorno.strDadosPadrao = strPar.strDadosPadrao
            strRetorno.strDadosPadrao.sCartao = oEnvio.matricula
            strRetorno.dValorVenda = 0
            strRetorno.dVlrPbm = 0
            strRetorno.strItemPadrao = New List(Of ClassPBM.MedicamentoPadrao)
            For Each oResp As clsPSWS_AUTORIZACOES_RET.Iten In If(oRet.itens, New List(Of clsPSWS_AUTORIZACOES_RET.Iten))
                Dim iPedido As Integer = strPar.strItemPadrao.FindIndex(Function(o) CLng(o.sCodEAN) = oResp.ean)
                Dim oPedido As ClassPBM.MedicamentoPadrao = If(iPedido >= 0, strPar.strItemPadrao(iPedido), Nothing)
                Dim oItem As ClassPBM.MedicamentoPadrao = Nothing
                oItem.sCodEAN = If(iPedido >= 0, oPedido.sCodEAN, CStr(oResp.ean))
                oItem.sCodPrd = oItem.sCodEAN
                oItem.iSequencial = oPedido.iSequencial
                oItem.sDscPrd = If(String.IsNullOrEmpty(oResp.descricao), oPedido.sDscPrd, oResp.descricao)
                oItem.strReceita = oPedido.strReceita
                oItem.sMedico = oResp.medico
                oItem.sMensagem01 = If(oResp.mensagem, "")
                oItem.dQtdSolicitada = oResp.qtdeSolicitada
                oItem.dQtdAutorizada = oResp.qtdeAutorizada
                oItem.dVlrPrcAtUnit = If(oResp.pmc > 0, oResp.pmc, oPedido.dVlrPrcAtUnit)
                If (oResp.qtdeAutorizada > 0) Then
                    oItem.sStatus = "0"
                    oItem.sCOD_ADMINISTRADOR = ClassPBM.PREVSAUDEWS
                    oItem.dVlrPrdBruto = Arredondar("V", oItem.dVlrPrcAtUnit, oResp.qtdeAutorizada, "", "S")
                    oItem.dVlrPrdLiq = Arredondar("V", oResp.precoVenda, oResp.qtdeAutorizada, "", "S")
                    oItem.dDescontoValorUnit = oItem.dVlrPrcAtUnit - oResp.precoVenda
                    oItem.dDescontoValor = oItem.dVlrPrdBruto - oItem.dVlrPrdLiq
                    If (oItem.dVlrPrcAtUnit > 0) Then
                        oItem.dDescontoPercentual = Arredondar("V", 1, (1 - (oResp.precoVenda / oItem.dVlrPrcAtUnit)) * 100, "", "S")
                    End If
                    ' What the beneficiary does not pay at the counter the plan pays the store.
                    oItem.dVlrReembolso = oItem.dVlrPrdLiq - oResp.valorAPagarBeneficiario
                    strRetorno.dValorVenda += oItem.dVlrPrdLiq
                    strRetorno.dVlrPbm += oItem.dVlrReembolso
                Else
                    oItem.sStatus = If(String.IsNullOrEmpty(oResp.situacao), "1", oResp.situacao)
                    sNegados &= vbCrLf & oItem.sCodEAN.PadRight(14) & " " & oItem.sMensagem01
                End If
                strRetorno.strItemPadrao.Add(oItem)
            Next

            strRetorno.bTrnOk = (oRet.codigoAutorizacao > 0 AndAlso strRetorno.strItemPadrao.Exists(Function(o) o.sStatus = "0"))
            If (strRetorno.bTrnOk) Then
                strRetorno.sMsg = ""
            Else
                strRetorno.sMsg = If(String.IsNullOrEmpty(oRet.mensagem), "Autorização Negada", oRet.mensagem) &
                                  If(sNegados = "", "", vbCrLf & "Produtos Não Autorizados" & sNegados)
            End If
            bRet = strRetorno.bTrnOk
        Catch ex As Exception
            strRetorno.bTrnOk = False
            strRetorno.sMsg = "Erro WC_ValidarProdutos - " & ex.Message
        End Try
        Return bRet
    End Function

    ''' <summary>
    ''' Sells the authorised items under the authorisation: those the service gave an administrator
    ''' code, by the quantity it authorised (or, from the sale's grid, the quantity sold). The
    ''' receipt it answers is the one to print.
    ''' </summary>
    Private Shared Function WC_FecharVenda(ByVal strPar As ClassPBM.Recebimento, ByRef strRetorno As ClassPBM.ConfirmacaoRecebimento, ByVal oAguarde As FormAguarde) As Boolean
        Dim oEnvio As New clsPSWS_FECHAR_VENDA.Rootobject
        Dim oCupom As New clsPSWS_FECHAR_VENDA.DadosCupom
        Dim oRet As clsPSWS_FECHAR_VENDA_RET.Rootobject
        Dim sJSON As String

        oAguarde.Display("Fechando Venda (PrevSaudeWS)")
        oEnvio.autorizacao = CInt(strPar.sNroAutorizacao)
        oEnvio.pdv = If(strPar.sCodTerminal, "")
        oEnvio.nsu = CInt(Val(strPar.strDadosPadrao.sNroVda))
        ' An NFC-e or CF-e goes by its access key, a fiscal printer's receipt by its number.
        oCupom.cupomESAT = New List(Of clsPSWS_FECHAR_VENDA.DadosSAT)
        If (Not String.IsNullOrEmpty(strPar.sChaveAcesso)) Then
            oCupom.cupomESAT.Add(New clsPSWS_FECHAR_VENDA.DadosSAT With {.chave = strPar.sChaveAcesso, .codigo = If(strPar.sNroCupom, "")})
            oCupom.cupomECF = ""
        Else
            oCupom.cupomECF = If(strPar.sNroCupom, "")
        End If
        oEnvio.cupom = New List(Of clsPSWS_FECHAR_VENDA.DadosCupom) From {oCupom}
        oEnvio.itens = New List(Of clsPSWS_FECHAR_VENDA.Itens)
        For Each oItem As ClassPBM.MedicamentoPadrao In strPar.strItemPadrao
            If (Not String.IsNullOrEmpty(oItem.sCOD_ADMINISTRADOR)) Then
                oEnvio.itens.Add(New clsPSWS_FECHAR_VENDA.Itens With {.ean = CLng(oItem.sCodEAN), .qtdeVendida = CInt(Int(If(oItem.dQtdAutorizada > 0, oItem.dQtdAutorizada, oItem.dQtdSolicitada)))})
            End If
        Next

        sJSON = WC.Comunicar(Method.POST, "vendas", oEnvio, strRetorno.sMsg)
        If (sJSON Is Nothing) Then Return False
        oRet = WC._oJSON.GerarJSonToClass(Of clsPSWS_FECHAR_VENDA_RET.Rootobject)(sJSON)
        strRetorno.sNroAutorizacao = strPar.sNroAutorizacao
        strRetorno.sNroCupom = strPar.sNroCupom
        strRetorno.sCodTerminal = strPar.sCodTerminal
        strRetorno.sComprovante = If(oRet.cupomVinculado, "")
        strRetorno.bTrnOk = True
        strRetorno.sMsg = ""
        Return True
    End Function

    ''' <summary>Confirms the closed sale for the beneficiary, with the fiscal document it went out on.</summary>
    Private Shared Function WC_ConfirmarVenda(ByVal strPar As ClassPBM.Recebimento, ByRef strRetorno As ClassPBM.ConfirmacaoRecebimento, ByVal oAguarde As FormAguarde) As Boolean
        Dim oEnvio As New clsPSWS_CONFIRMAR_VENDA.Rootobject

        oAguarde.Display("Confirmando Venda " & strPar.sNroAutorizacao)
        strRetorno.bTrnOk = False
        oEnvio.acesso = New clsPSWS_CONFIRMAR_VENDA.Acesso With {.usuario = WC._strWSCfg.sUsuario}
        oEnvio.cartao = If(strPar.strDadosPadrao.sCartao, "")
        oEnvio.cpf = ""
        oEnvio.data_hora_local = _oData.DToST(Date.Now, False).Replace(" ", "").Replace(":", "")
        oEnvio.autorizacao = CInt(strPar.sNroAutorizacao)
        oEnvio.terminal = If(strPar.sCodTerminal, "")
        oEnvio.documento = If(String.IsNullOrEmpty(strPar.sChaveAcesso), If(strPar.sNroCupom, ""), strPar.sChaveAcesso)
        oEnvio.tipodocumento = CInt(Val(strPar.strDadosPadrao.sTipoDocumento))

        If (WC.Comunicar(Method.POST, "vendas/confirmacao", oEnvio, strRetorno.sMsg) Is Nothing) Then Return False
        strRetorno.bTrnOk = True
        strRetorno.sMsg = ""
        Return True
    End Function

    ''' <summary>The birth date as the plan screen's mask gives it (dd/MM/yyyy) in the service's form (yyyyMMdd); blank stays blank.</summary>
    Private Shared Function DataServico(ByVal sData As String) As String
        sData = If(sData, "").Trim
        If (sData.Replace("/", "").Trim = "") Then Return ""
        If (sData.Length = 10) Then Return sData.Substring(6, 4) & sData.Substring(3, 2) & sData.Substring(0, 2)
        Return sData
    End Function

    Private Shared Function PegarNroAutorizacao(ByVal wTela As IWin32Window, ByRef sNroAutorizacao As String, ByRef sMsg As String) As Boolean
        Using oForm As New FormGetAutorizacao
            oForm.Text = "PrevSaude WS"
            If (oForm.ShowDialog(wTela) = DialogResult.OK) Then
                sNroAutorizacao = oForm.AutorizacaoMaskedTextBox.Text.Replace(" ", "")
                Return True
            End If
        End Using
        sMsg = "-2 - Abandonado Pelo Usuário"
        Return False
    End Function

    Public Class WC
        Friend Shared _strWSCfg As WSCfg
        Friend Shared _hrPrevSaudeWS As RestClient = Nothing
        Friend Shared _oJSON As New Auxiliares.clsXMLJSonClass

        Public Structure WSCfg
            Public sURL As String
            Public sUsuario As String
            Public sSenha As String
            Public sToken As String
        End Structure

        ''' <summary>Reads the settings and builds the client once; ReiniciarWC drops it, so the next operation reads them again.</summary>
        Public Shared Function IniciarWC(ByVal wTela As IWin32Window) As Boolean
            Try
                If (_hrPrevSaudeWS Is Nothing) Then
                    System.Net.ServicePointManager.SecurityProtocol = (SecurityProtocolType.Tls Or SecurityProtocolType.Tls11 Or SecurityProtocolType.Tls12)
                    _strWSCfg = Nothing
                    BuscarDadosWC(wTela, _strWSCfg, _sSecaoCfg, Auxiliares.Auxiliar.TipoConexao.SgdAuxiliar, "R")
                    _hrPrevSaudeWS = New RestClient(New Uri(_strWSCfg.sURL))
                    _hrPrevSaudeWS.Authenticator = New HttpBasicAuthenticator(_strWSCfg.sUsuario, _strWSCfg.sSenha)
                    ClassPBM.CriaLog("IniciarWC (" & _oData.DToCT(Date.Now) & ")" & vbCrLf &
                                     "   URL  : " & _strWSCfg.sURL & vbCrLf &
                                     "   USU  : " & _strWSCfg.sUsuario & vbCrLf &
                                     "   PWD  : ********" & vbCrLf, "Y", _sTerminal, "D")
                End If
                Return True
            Catch ex As Exception
                ReiniciarWC()
                Throw New Exception("WC-IniciarWC - " & vbCrLf & ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' One call: oEnvio (if any) goes as its JSON. Returns the answer's text when the service
        ''' took the request; otherwise Nothing, with the service's reason in sMsg.
        ''' </summary>
        Public Shared Function Comunicar(ByVal eMetodo As Method, ByVal sCaminho As String, ByVal oEnvio As Object, ByRef sMsg As String) As String
            Dim oRequest As New RestRequest(sCaminho, eMetodo)
            Dim oResposta As IRestResponse
            Dim sDados As String = ""
            Dim sRet As String

            oRequest.AddHeader("Accept", "application/json")
            oRequest.AddHeader("token", If(_strWSCfg.sToken, ""))
            If (oEnvio IsNot Nothing) Then
                sDados = _oJSON.GerarClassToJSON(oEnvio)
                oRequest.AddParameter("application/json", sDados, ParameterType.RequestBody)
            End If
            ClassPBM.CriaLog("AC >> WC (" & _oData.DToCT(Date.Now) & ") - " & eMetodo.ToString & " " & sCaminho & vbCrLf & "   " & sDados, "Y", _sTerminal, "D")
            oResposta = _hrPrevSaudeWS.Execute(oRequest)
            sRet = If(oResposta.Content, "")
            ClassPBM.CriaLog("WC >> AC (" & _oData.DToCT(Date.Now) & ") - " & CInt(oResposta.StatusCode).ToString & vbCrLf & "   " & sRet & vbCrLf, "Y", _sTerminal, "D")
            If (oResposta.IsSuccessful) Then
                sMsg = ""
                Return sRet
            End If
            sMsg = MensagemErro(sRet, oResposta)
            Return Nothing
        End Function

        ''' <summary>The service's refusal: "codigo - mensagem", else "(status) message", else the raw answer, else the transport's error.</summary>
        Private Shared Function MensagemErro(ByVal sJSON As String, ByVal oResposta As IRestResponse) As String
            Dim oErro As clsPSWS_CANCELAR_PRODUTOS_RET.Rootobject = Nothing
            Try
                If (sJSON.TrimStart.StartsWith("{")) Then oErro = _oJSON.GerarJSonToClass(Of clsPSWS_CANCELAR_PRODUTOS_RET.Rootobject)(sJSON)
            Catch ex As Exception
            End Try
            If (oErro IsNot Nothing AndAlso Not String.IsNullOrEmpty(oErro.mensagem)) Then
                Return If(String.IsNullOrEmpty(oErro.codigo), "", oErro.codigo & " - ") & oErro.mensagem
            ElseIf (oErro IsNot Nothing AndAlso Not String.IsNullOrEmpty(oErro.message)) Then
                Return "(" & oErro.status.ToString & ") " & oErro.message
            ElseIf (sJSON.Trim <> "") Then
                Return sJSON
            End If
            Return "(" & CInt(oResposta.StatusCode).ToString & ") " & If(String.IsNullOrEmpty(oResposta.ErrorMessage), oResposta.StatusDescription, oResposta.ErrorMessage)
        End Function

        Friend Shared Sub ReiniciarWC()
            _hrPrevSaudeWS = Nothing
        End Sub
    End Class

End Class
