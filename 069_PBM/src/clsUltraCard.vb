' Connects the point-of-sale benefit flow to a SOAP authorization service. It covers
' pre-authorization (customer lookup, product authorization, product review), payment preparation
' (subsidy value, customer password, installments), sale confirmation and closing, and three
' administrative functions: cancel, query and product groups. Each public entry point sets up the
' shared FormAguarde wait window, records the terminal code, and calls WS.IniciarWS, which builds
' the shared client and establishment identity from stored configuration on first use. A COM*
' method then serializes and logs the request with passwords masked, calls the service, and logs
' the response. Results come back through ByRef ConfirmacaoAutorizacao or ConfirmacaoRecebimento
' structures, using bTrnOk plus an sMsg of the form "code - text". The outermost entry points call
' WS.ReiniciarWS in Finally, so the next operation re-reads configuration.
Imports System
Imports System.IO
Imports System.Web
Imports System.Text
Imports System.Xml
Imports System.Runtime.Serialization.Json
Imports System.Collections.Generic
Imports System.Security.Cryptography.X509Certificates
Imports System.ComponentModel

Imports System.Xml.Serialization
Imports System.Security.Cryptography
Imports System.IO.Stream
Imports System.Text.RegularExpressions
Public Class clsUltraCard
    ''' <summary>
    ''' Terminal code attached to every CriaLog entry. Each entry point overwrites it only when its
    ''' input carries a non-empty code, so an empty code keeps whatever the previous operation
    ''' stored.
    ''' </summary>
    Public Shared _sTerminal As String = ""

    Public Shared _strWSCfg As WSCfg00
    ''' <summary>
    ''' Date helper shared by all methods. DToCT formats the timestamp of each log entry, and SToD
    ''' parses the prescription date in COMSolicitarAutorizacao.
    ''' </summary>
    Public Shared _oData As New Auxiliares.Data

#Region "Enumeradores"
    ''' <summary>
    ''' Each administrative function is declared twice: once with a Description label for display,
    ''' and once as an alias that takes the same underlying value (0, 1 and 2). Either name
    ''' therefore converts to the same number.
    ''' </summary>
    Enum enumUltraCard_ADM
        <DescriptionAttribute("Cancelamento TOTAL")> Cancelamento_TOTAL
        <DescriptionAttribute("Consultar Autorização")> Consultar_Autorizacao
        <DescriptionAttribute("Grupos de Produtos")> Grupos_de_Produtos
        ' The names FormAguarde reads the functions under.
        CancelamentoTOTAL = Cancelamento_TOTAL
        ConsultarTransacao = Consultar_Autorizacao
        ObterGruposProd = Grupos_de_Produtos
    End Enum
#End Region
#Region "Estruturas"
    Public Structure GeralRetorno
        Public sNOMECREDENCIADO As String
        Public sNOMECONVENIADO As String
        Public sRET_LISTA_DESC_POR_QTD As String
        Public sPONTOSTRANS As String
        Public sMSGFID As String
    End Structure

    Public Structure WSCfg00
        Public sURL As String
        Public sPublicacaoWS As String
        Public sCadCartoes As String
        Public sURLToken As String
        Public Servico As String
        Public PassWord As String
        Public UserName As String
        Public Port As String
        Public TimeOut As Integer
        Public sConnectionType As String
        Public sProxy As String
        Public sProxyConnection As String
        Public sProxyPassWord As String
        Public sProxyPort As String
        Public sProxyUserName As String
    End Structure
#End Region
#Region "Geral"

    ''' <summary>
    ''' Does nothing. All state and behaviour in this class is Shared, so callers use the type
    ''' directly and never need an instance.
    ''' </summary>
    Sub New()

    End Sub

    ''' <summary>
    ''' Configuration section name passed to BuscarDadosWS. DefaultDadosWS also compares it
    ''' case-insensitively with "OMEGA" to pick that section's endpoint and administrator name. Any
    ''' other value gets the standard defaults.
    ''' </summary>
    Public Shared _sSecaoCfg As String = "UltraCard"

    ''' <summary>
    ''' Passes each of the four connection fields ByRef to ProPublicas.Configuracao, together with
    ''' the section, store code, connection type and the sGravarLer mode ("RW" when called from
    ''' IniciarWS). Whatever that routine does with the store therefore lands back in strCfg.
    ''' IniciarWS calls DefaultDadosWS first, so the fields carry their defaults into this call.
    ''' </summary>
    Public Shared Sub BuscarDadosWS(ByVal wTela As System.Windows.Forms.IWin32Window,
                                    ByRef strCfg As clsUltraCard.WS.WSCfg01,
                                    ByVal sSecao As String,
                                    ByVal sTipoConexao As Auxiliares.Auxiliar.TipoConexao,
                                    ByVal sGravarLer As String)

        'URL - destino
        Almevik.ProPublicas.Configuracao(wTela, sSecao, "URL", strCfg.sURL, Almevik.ProPublicas.ConfiguracaoEnum.Gravar, "", Almevik.ProPublicas.sCodLoja, sTipoConexao, sGravarLer)

        'Parametros para Montar o Token
        Almevik.ProPublicas.Configuracao(wTela, sSecao, "Nome Administradora", strCfg.sNomeAdministradora, Almevik.ProPublicas.ConfiguracaoEnum.Gravar, "", Almevik.ProPublicas.sCodLoja, sTipoConexao, sGravarLer)
        ' The establishment code must end up numeric. IniciarWS converts it with CInt, which
        ' throws on an empty or non-numeric value and aborts initialization.
        Almevik.ProPublicas.Configuracao(wTela, sSecao, "Codigo Estabelecimento", strCfg.sCodigoEstabelecimento, Almevik.ProPublicas.ConfiguracaoEnum.Gravar, "", Almevik.ProPublicas.sCodLoja, sTipoConexao, sGravarLer)
        Almevik.ProPublicas.Configuracao(wTela, sSecao, "Senha Estabelecimento", strCfg.sSenhaEstabelecimento, Almevik.ProPublicas.ConfiguracaoEnum.Gravar, "", Almevik.ProPublicas.sCodLoja, sTipoConexao, sGravarLer)
    End Sub
    ''' <summary>
    ''' Used only to build log text. It encodes the string as UTF-16, converts those bytes to UTF-8,
    ''' and decodes them with the system default code page. It then masks password elements, so
    ''' every logged request and response goes through OcultarSenhas.
    ''' </summary>
    Private Shared Function ConverterToUTF8(ByVal dados As String) As String
        Dim Unicode() As Byte = Encoding.Unicode.GetBytes(dados)
        Dim UTF8() As Byte = Encoding.Convert(Encoding.Unicode, Encoding.UTF8, Unicode)
        Return OcultarSenhas(Encoding.Default.GetString(UTF8))
    End Function
    ''' <summary>
    ''' Replaces the content of any element whose name starts with "senha" (case-insensitive), and
    ''' requires a closing tag with the same name through the \1 backreference. For example,
    ''' &lt;senhaCliente&gt;1234&lt;/senhaCliente&gt; becomes
    ''' &lt;senhaCliente&gt;****&lt;/senhaCliente&gt;. An element with attributes or child elements
    ''' does not match and stays as it is. Null or empty input is returned unchanged.
    ''' </summary>
    Private Shared Function OcultarSenhas(ByVal sXml As String) As String
        If String.IsNullOrEmpty(sXml) Then
            Return sXml
        End If
        Return Regex.Replace(sXml, "<(senha\w*)>[^<]*</\1>", "<$1>****</$1>", RegexOptions.IgnoreCase)
    End Function
    ''' <summary>
    ''' Sets the endpoint and administrator name according to _sSecaoCfg, then blanks the
    ''' establishment code and password. These blanks only become usable after BuscarDadosWS
    ''' supplies stored values. With an empty code, CInt in IniciarWS throws.
    ''' </summary>
    Public Shared Sub DefaultDadosWS(ByRef strCfg As WS.WSCfg01)
        Select Case _sSecaoCfg.ToUpper()
            Case "OMEGA"
                strCfg.sURL = "http://omega.ultramax.com.br:8080/ultracard/services/AutorizadorV2WS?wsdl"
                strCfg.sNomeAdministradora = "OMEGA"

            Case Else
                strCfg.sURL = "http://ultralink.ultramax.com.br:8080/ultracard/services/AutorizadorV2WS?wsdl"
                strCfg.sNomeAdministradora = "FARMAECIA"

        End Select

        strCfg.sCodigoEstabelecimento = ""
        strCfg.sSenhaEstabelecimento = ""

        ' The relative path resolves only when the process runs from a source tree two folders
        ' below the project. Only in that case are fixed test credentials put in place of the
        ' blanks.
        If System.IO.File.Exists("..\..\FormEvteVik.vb") = True Then
            'Ambiente de desenvolvimento
            strCfg.sCodigoEstabelecimento = "900"
            strCfg.sSenhaEstabelecimento = "SENHA_TESTE"
        End If
    End Sub
    ''' <summary>
    ''' Shows both messages joined with no separator, and falls back to a fixed text only when both
    ''' are null or empty. Exceptions are swallowed, so a failure to show the dialog never reaches
    ''' the caller. DoEvents after Dispose lets pending paint messages run before control returns.
    ''' </summary>
    Public Shared Sub DisplayMsgPBM(ByVal wTela As System.Windows.Forms.IWin32Window, ByVal sMsg1 As String, ByVal sMsg2 As String)
        Dim Ofrm As FormMsg = Nothing

        Try
            Ofrm = New FormMsg

            If String.IsNullOrEmpty(sMsg1) AndAlso String.IsNullOrEmpty(sMsg2) Then
                sMsg1 = "(PBM) Sem Resposta"
            End If

            Ofrm.rtMensagem.Text = sMsg1 & sMsg2
            Ofrm.ShowDialog(wTela)

        Catch ex As Exception

        Finally
            If Not Ofrm Is Nothing Then
                Ofrm.Dispose()
                Application.DoEvents()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Shows the products returned by the pre-authorization for the operator to review. The owner
    ''' window is also handed to the form as its wait window (PreAutorizacao passes oAguarde here).
    ''' On OK, the caller's strRetorno is kept as it was and only bTrnOk is set. On any other
    ''' result, the form's _strRetorno replaces it before the abandon message is written.
    ''' </summary>
    Private Shared Function ExibirProdutosConsultados(ByVal wTela As System.Windows.Forms.IWin32Window,
                     ByVal strPar As ClassPBM.Solicitacao,
                     ByRef strRetorno As ClassPBM.ConfirmacaoAutorizacao) As Boolean

        Dim bRetorno As Boolean = False
        Dim oForm As FormExibirProdutos = Nothing

        ' Resets the outcome first, so an exception before the dialog closes still leaves a failed
        ' result with the message set in Catch.
        bRetorno = False
        strRetorno.bTrnOk = False
        strRetorno.sMsg = ""

        Try
            oForm = New FormExibirProdutos

            oForm._oAguarde = wTela
            oForm._strPar = strPar
            oForm._strRetorno = strRetorno

            If oForm.ShowDialog(wTela) = Windows.Forms.DialogResult.OK Then
                bRetorno = True
                strRetorno.bTrnOk = True
            Else
                strRetorno = oForm._strRetorno
                strRetorno.sMsg = "-2 - Abandonado Pelo Usuário"
            End If

        Catch ex As Exception
            bRetorno = False
            strRetorno.bTrnOk = False
            strRetorno.sMsg = "UltraCard.ExibirProdutosConsultados: " & ex.Message

        Finally
            If Not oForm Is Nothing Then
                oForm.Dispose()
                oForm = Nothing
            End If

        End Try

        ExibirProdutosConsultados = bRetorno

    End Function
#End Region
#Region "Beneficiário"
    ''' <summary>
    ''' Normalizes dVlrPbm with FormatDec and the sale total to 2 decimals. When no value was
    ''' computed (zero), it asks the operator for the covered amount, showing the sale total as
    ''' reference. WS_SolicitarAutorizacao leaves dVlrPbm at zero, so unless the caller sets it in
    ''' between, this dialog appears during IniciarPagamento.
    ''' </summary>
    Private Shared Function PegarSubsidio(ByVal wTela As System.Windows.Forms.IWin32Window,
                              ByRef strRetorno As ClassPBM.ConfirmacaoAutorizacao) As Boolean

        Dim oForm As FormValorSubsidio = Nothing
        Dim bRetorno As Boolean = True

        Try
            strRetorno.dVlrPbm = Auxiliares.Publicas.objAUX.FormatDec(strRetorno.dVlrPbm, 2, True)
            strRetorno.dValorVenda = System.Math.Round(strRetorno.dValorVenda, 2)

            ' Either branch ends with dValorAutorizado equal to dVlrPbm. COMConfirmarVenda later
            ' sends that field as valorTotalVenda.
            If strRetorno.dVlrPbm = 0 Then
                oForm = New FormValorSubsidio("UltraCard", "Valor Convênio", strRetorno.dValorVenda)

                bRetorno = (oForm.ShowDialog(wTela) = Windows.Forms.DialogResult.OK)

                If bRetorno = True Then
                    strRetorno.dVlrPbm = Auxiliares.Publicas.objAUX.FormatDec(oForm.TextBoxDesc_Campo.Text, 2, True)

                    strRetorno.strDadosPadrao.dValorAutorizado = strRetorno.dVlrPbm

                Else
                    strRetorno.sMsg = "-2 - Abandonado Pelo Usuário"
                End If
            Else
                strRetorno.strDadosPadrao.dValorAutorizado = strRetorno.dVlrPbm
            End If

        Catch ex As Exception
            bRetorno = False
            strRetorno.sMsg = "UltraCard.PegarSubsidio"

        Finally
            ' Finally makes bTrnOk mirror the return value on every path, and clears sMsg only on
            ' success. A failure message set above or in Catch therefore survives for
            ' IniciarPagamento.
            strRetorno.bTrnOk = bRetorno

            If strRetorno.bTrnOk = True Then
                strRetorno.sMsg = ""
            End If

            If Not oForm Is Nothing Then
                oForm.Dispose()

                oForm.Refresh()
                oForm = Nothing
            End If
        End Try

        PegarSubsidio = bRetorno

    End Function
    ''' <summary>
    ''' The first step of a sale. It initializes the client, lets the operator identify the customer
    ''' in FormConsultarCliente, and requests authorization for strPar's items through
    ''' WS_SolicitarAutorizacao. It then shows the returned products for confirmation. It returns
    ''' True only when the service call succeeded and the operator confirmed the products. In that
    ''' case the flags in strDadosPadrao are normalized to "S"/"N".
    ''' </summary>
    Public Shared Function PreAutorizacao(ByVal wTela As System.Windows.Forms.IWin32Window,
                         ByVal strPar As ClassPBM.Solicitacao,
                         ByRef strRetorno As ClassPBM.ConfirmacaoAutorizacao,
                         ByVal oAguarde As FormAguarde) As Boolean
        Dim oForm As FormConsultarCliente = Nothing
        Dim bRetorno As Boolean = False
        Dim sCartao As String = New String("")
        Dim sCPF As String = New String("")

        Try
            oAguarde._iTimeOut = -999
            oAguarde._sMsgPadrao = "Aguardando Informações do Beneficiário"
            oAguarde.sTpMsg = "999"

            oAguarde.Display("Verificando Configurações Para UltraCard")
            oAguarde.Start()

            strRetorno.bTrnOk = False

            If Not String.IsNullOrEmpty(strPar.sCodTerminal) Then
                _sTerminal = strPar.sCodTerminal.Trim()
            End If

            oAguarde.Display("Iniciando Serviço (UltraCard)")
            ' Every failure branch below sets bTrnOk False with a distinct sMsg, so the caller can
            ' tell a configuration failure from a customer abandon or a service failure.
            If clsUltraCard.WS.IniciarWS(wTela) Then
                oForm = New FormConsultarCliente

                oForm._oAguarde = oAguarde
                oForm._oCliente = Nothing
                oForm._strEnvio = strPar

                If oForm.ShowDialog(wTela) = Windows.Forms.DialogResult.OK Then

                    ' Replaces only the local ByVal parameter with the form's edited request. The
                    ' customer's card, dependants and item data from the form flow into the
                    ' authorization call, but the caller's variable is not updated.
                    strPar = oForm._strEnvio

                    'Essa linha passa os valores definidos pelo convenio
                    strRetorno.strDadosPadrao.sFLG_FIDELIDADE = strPar.strDadosPadrao.sFLG_FIDELIDADE
                    ' The customer form supplies the loyalty flag, the maximum installment count
                    ' and the available balance. WS_SolicitarAutorizacao later caps the authorized
                    ' value by dSaldoDisponivel.
                    strRetorno.strDadosPadrao.dNrMaxParcelas = strPar.strDadosPadrao.dNrMaxParcelas
                    strRetorno.strDadosPadrao.dSaldoDisponivel = strPar.strDadosPadrao.dSaldoDisponivel

                    sCartao = strPar.sCartao

                    sCPF = ""

                    ' Presets failure so that, if the authorization call returns without reaching
                    ' its success path, the caller still sees a specific error instead of an empty
                    ' message.
                    strRetorno.bTrnOk = False
                    strRetorno.sMsg = "-888 - (I) Erro ao Validar Produto"

                    ' WS_SolicitarAutorizacao calls IniciarWS again. Because _wsr is already built
                    ' here, it reuses the same client and identity and does not reset them.
                    WS_SolicitarAutorizacao(sCartao, sCPF, strPar, strRetorno, oAguarde)

                    If strRetorno.bTrnOk Then
                        bRetorno = ExibirProdutosConsultados(oAguarde, strPar, strRetorno)
                    End If

                    If bRetorno = True Then
                        ' sFLG_SENHA was filled from a Boolean's ToString ("True"/"False"), hence
                        ' the lower-case comparison. Any other text, including "S", maps to "N".
                        ' SolicitarSenha accepts both "true" and "s", so either form still
                        ' triggers the password prompt.
                        strRetorno.strDadosPadrao.sFLG_FIDELIDADE = IIf(strRetorno.strDadosPadrao.sFLG_FIDELIDADE.ToLower = "true", "S", "N")
                        strRetorno.strDadosPadrao.sFLG_PROGRAMA = ""
                        strRetorno.strDadosPadrao.sFLG_SENHA = IIf(strRetorno.strDadosPadrao.sFLG_SENHA.ToLower = "true", "S", "N")
                        ' dQTD_PONTOS is reused to carry the maximum installment count.
                        ' ValidarParcelamento reads it as the upper bound, and COMConfirmarVenda
                        ' sends it as numeroParcelas.
                        strRetorno.strDadosPadrao.dQTD_PONTOS = strRetorno.strDadosPadrao.dNrMaxParcelas
                    End If
                Else
                    strRetorno.bTrnOk = False
                    strRetorno.sMsg = "-2 - Abandonado Pelo Usuário"
                End If
            Else
                strRetorno.bTrnOk = False
                strRetorno.sMsg = "Erro [IniciarWS]"
            End If

            oAguarde.subStop()

        Catch ex As Exception
            strRetorno.bTrnOk = False
            strRetorno.sMsg = "Erro Pre_autorizacao - " & ex.Message

        Finally
            ' Resets the client even after an exception, so the next entry point rebuilds it and
            ' re-reads configuration.
            WS.ReiniciarWS()
        End Try

        PreAutorizacao = bRetorno

    End Function
    ''' <summary>
    ''' Prompts only when the password flag is "true" or "s" in any case. Without the flag it
    ''' returns True and leaves the stored password untouched. The wait window is hidden while the
    ''' dialog is up and shown again in Finally. The trimmed password is later sent by
    ''' COMEncerrarTransacao and COMConfirmarVenda.
    ''' </summary>
    Private Shared Function SolicitarSenha(ByVal oAguarde As FormAguarde,
                                           ByRef strRetorno As ClassPBM.ConfirmacaoAutorizacao) As Boolean
        Dim oForm As FormSenhaCliente = Nothing
        Dim bRetorno As Boolean = True

        Try
            If strRetorno.strDadosPadrao.sFLG_SENHA.ToLower = "true" OrElse strRetorno.strDadosPadrao.sFLG_SENHA.ToLower = "s" Then
                oAguarde.Hide()

                oForm = New FormSenhaCliente("UltraCard", "Senha Beneficiário")

                bRetorno = (oForm.ShowDialog(oAguarde) = Windows.Forms.DialogResult.OK)


                If bRetorno = True Then
                    strRetorno.strDadosPadrao.sSenha_Beneficiario = oForm.TextBoxDesc_Campo.Text.Trim()
                Else
                    strRetorno.sMsg = "-2 - Abandonado Pelo Usuário"
                End If
            End If

        Catch ex As Exception
            bRetorno = False
            strRetorno.sMsg = "UltraCard.SolicitarSenha: " & ex.Message

        Finally
            ' Same result contract as PegarSubsidio: bTrnOk follows the return value, and sMsg is
            ' cleared only on success.
            strRetorno.bTrnOk = bRetorno

            If strRetorno.bTrnOk = True Then
                strRetorno.sMsg = ""
            End If

            If Not oForm Is Nothing Then
                oForm.Dispose()


                oForm.Refresh()
                oForm = Nothing
            End If

            If oAguarde.Visible = False Then
                oAguarde.Show()
            End If
        End Try

        SolicitarSenha = bRetorno

    End Function
#End Region
#Region "Serviços Administrativos"
    ''' <summary>
    ''' Cancels an authorization by number. It uses strPar.sNroAutorizacao when present; otherwise
    ''' it prompts through PegarNroAutorizacao, which also collects the reason. It returns True only
    ''' when the service reports sucesso. The form-driven path fills the local ByVal copy of strPar,
    ''' which is then passed on to COMCancelamentoTOTAL.
    ''' </summary>
    Public Shared Function ADM_CancelamentoTOTAL(ByVal sQuemChama As String,
                                                ByVal strPar As ClassPBM.Solicitacao,
                                                ByRef strRetorno As ClassPBM.ConfirmacaoAutorizacao,
                                                ByVal oAguarde As FormAguarde) As Boolean

        Dim oDadosCancelamento As wsUltraCardV2.CancelarTransacaoRequest = Nothing
        Dim bRetorno As Boolean = False
        Dim sCodTrn As String = New String("")

        Try
            oAguarde._iTimeOut = -999
            oAguarde._sMsgPadrao = "Aguardando Informações da Transacao"
            oAguarde.sTpMsg = "999"

            oAguarde.Display("Verificando Configurações Para UltraCard")
            oAguarde.Start()


            If Not String.IsNullOrEmpty(strPar.sCodTerminal) Then
                _sTerminal = strPar.sCodTerminal.Trim()
            End If


            oAguarde.Display("Iniciando Serviço (UltraCard)")
            If clsUltraCard.WS.IniciarWS(oAguarde) Then
                oDadosCancelamento = New wsUltraCardV2.CancelarTransacaoRequest

                ' OrElse short-circuits, so the prompt appears only when no number was supplied.
                ' In that supplied case, the reason sent is whatever strPar.strDadosPadrao.sMotivo
                ' already holds.
                If Not String.IsNullOrEmpty(strPar.sNroAutorizacao) OrElse PegarNroAutorizacao(FormAguarde._wMe, strPar, strRetorno) Then


                    ' A non-Nothing result only means the call completed. Whether the cancellation
                    ' was accepted is read from bTrnOk, which COMCancelamentoTOTAL takes from the
                    ' response's sucesso.
                    If clsUltraCard.COMCancelamentoTOTAL(oAguarde, strPar, strRetorno) IsNot Nothing Then

                        oAguarde.sTpMsg = "4"

                        If strRetorno.bTrnOk = True Then
                            oAguarde.Display("Cancelamento OK")
                            strRetorno.sMsg = "Transação [" & strPar.sNroAutorizacao & "], Cancelada com Sucesso"


                            bRetorno = True

                        Else
                            oAguarde.Display("Erro no Cancelamento")

                            ' A refused cancellation arrives with an empty sMsg (status -410), so
                            ' a message naming the authorization is filled in here. A message from
                            ' an exception is kept.
                            If String.IsNullOrEmpty(strRetorno.sMsg) Then
                                strRetorno.sMsg = "Erro ao Cancelar Transação [" & strPar.sNroAutorizacao & "]"
                            End If
                        End If

                    End If
                End If
            Else
                strRetorno.bTrnOk = False
                strRetorno.sMsg = "Erro [IniciarWS]"
            End If

            oAguarde.subStop()

        Catch ex As Exception
            strRetorno.bTrnOk = False
            strRetorno.sMsg = "Erro ADM_CancelamentoTOTAL - " & ex.Message

        Finally
            WS.ReiniciarWS()
        End Try

        ADM_CancelamentoTOTAL = bRetorno

    End Function
    ''' <summary>
    ''' Opens the transaction query form after initializing the client, and leaves any lookups to
    ''' that form. The result is True whenever the form closed without an exception, whatever button
    ''' the operator used.
    ''' </summary>
    Public Shared Function ADM_ConsultarTransacao(ByVal sQuemChama As String,
                                                ByVal strPar As ClassPBM.Solicitacao,
                                                ByRef strRetorno As ClassPBM.ConfirmacaoAutorizacao,
                                                ByVal oAguarde As FormAguarde) As Boolean

        Dim oDadosConsulta As wsUltraCardV2.ConsultaAutorizacaoRequest = Nothing
        Dim bRetorno As Boolean = False
        Dim sCodTrn As String = New String("")

        Try
            oAguarde._iTimeOut = -999
            oAguarde._sMsgPadrao = "Aguardando Informações da Transacao"
            oAguarde.sTpMsg = "999"

            oAguarde.Display("Verificando Configurações Para UltraCard")
            oAguarde.Start()


            If Not String.IsNullOrEmpty(strPar.sCodTerminal) Then
                _sTerminal = strPar.sCodTerminal.Trim()
            End If


            oAguarde.Display("Iniciando Serviço (UltraCard)")
            If clsUltraCard.WS.IniciarWS(oAguarde) Then
                oAguarde.sTpMsg = "4"

                oAguarde.Display("Aguardando Operador")

                bRetorno = PegarDadosConsultaTrn(oAguarde, strRetorno)

            Else
                strRetorno.bTrnOk = False
                strRetorno.sMsg = "Erro [IniciarWS]"
            End If

            oAguarde.subStop()

        Catch ex As Exception
            strRetorno.bTrnOk = False
            strRetorno.sMsg = "Erro ADM_ConsultarTransacao - " & ex.Message

        Finally
            WS.ReiniciarWS()
        End Try

        ADM_ConsultarTransacao = bRetorno

    End Function
    ''' <summary>
    ''' Fetches the product group table and shows it in UCFormMObterGruposProd. The storage
    ''' connection type passed to IniciarWS depends on the wait window's caller code. It returns
    ''' True when the service returned a response, whatever the operator does in the form.
    ''' </summary>
    Public Shared Function ADM_ObterGruposProd(ByVal sQuemChama As String,
                                       ByVal strPar As ClassPBM.Solicitacao,
                                       ByRef strRetorno As ClassPBM.ConfirmacaoAutorizacao,
                                       ByVal oAguarde As FormAguarde) As Boolean

        Dim oRetorno As Object = Nothing
        Dim bRetorno As Boolean = False
        Dim sNroAutorizacao As String = New String("")
        Dim sTpConexao As Auxiliares.Auxiliar.TipoConexao = Auxiliares.Auxiliar.TipoConexao.MySQL

        Try
            oAguarde._iTimeOut = -999
            oAguarde._sMsgPadrao = "Aguardando Informações do Grupo de Produtos"
            oAguarde.sTpMsg = "999"

            oAguarde.Display("Verificando Configurações Para UltraCard")
            oAguarde.Start()


            If Not String.IsNullOrEmpty(strPar.sCodTerminal) Then
                _sTerminal = strPar.sCodTerminal.Trim()
            End If


            ' The caller code "M" selects MSSQL; every other value keeps MySQL. IniciarWS uses
            ' this only when it has to build a new client, because BuscarDadosWS is not called
            ' again while _wsr exists.
            If oAguarde._sQuemChama = "M" Then
                sTpConexao = Auxiliares.Auxiliar.TipoConexao.MSSQL

            End If

            oAguarde.Display("Iniciando Serviço (UltraCard)")
            If clsUltraCard.WS.IniciarWS(oAguarde, sTpConexao) Then
                oRetorno = clsUltraCard.COMObterGruposProd(oAguarde, strRetorno)

                If Not oRetorno Is Nothing Then
                    oAguarde.sTpMsg = "4"

                    oAguarde.Display("Aguardando Operador")

                    ' The form receives the caller identifier from the parameter, while the
                    ' connection type above came from oAguarde._sQuemChama. The two can differ.
                    Dim oForm As New UCFormMObterGruposProd() With {
                        ._sQuemChama = sQuemChama,
                        ._oGruposProduto = DirectCast(oRetorno, wsUltraCardV2.ConsultarTabelaGruposProdutoResponse).gruposProduto
                    }

                    oForm.ShowDialog(oAguarde)
                    oForm.Dispose()

                    strRetorno.bTrnOk = True
                    strRetorno.sMsg = ""

                    bRetorno = True

                End If
            Else
                strRetorno.bTrnOk = False
                strRetorno.sMsg = "Erro [IniciarWS]"
            End If

            oAguarde.subStop()

        Catch ex As Exception
            strRetorno.bTrnOk = False
            strRetorno.sMsg = "Erro ADM_ObterGruposProd - " & ex.Message

        Finally
            WS.ReiniciarWS()
        End Try

        ADM_ObterGruposProd = bRetorno

    End Function
#End Region
#Region "Operações"

    ''' <summary>
    ''' Collects the payment details that FecharVenda later sends, all through local dialogs and
    ''' without calling the service or initializing the client. The steps run in a fixed order, and
    ''' each one writes bTrnOk and sMsg itself.
    ''' </summary>
    Public Shared Function IniciarPagamento(ByVal wTela As System.Windows.Forms.IWin32Window,
                               ByRef strRetorno As ClassPBM.ConfirmacaoAutorizacao,
                               ByVal oAguarde As FormAguarde) As Boolean

        Dim bRetorno As Boolean = False
        Try
            oAguarde._iTimeOut = -999
            oAguarde._sMsgPadrao = "Aguardando Envio de Fechamento de Venda"
            oAguarde.sTpMsg = "999"

            oAguarde.Display("Verificando Configurações Para UltraCard")
            oAguarde.Start()


            strRetorno.bTrnOk = False


            If Not String.IsNullOrEmpty(strRetorno.sCodTerminal) Then
                _sTerminal = strRetorno.sCodTerminal.Trim()
            End If


            oAguarde.Display("Iniciando Serviço (UltraCard)")
            ' AndAlso runs a step only if the previous one returned True. For example, if the
            ' operator cancels the password dialog, the installment dialog is skipped and sMsg
            ' keeps "-2 - Abandonado Pelo Usuário" from SolicitarSenha.
            bRetorno = PegarSubsidio(wTela, strRetorno) AndAlso SolicitarSenha(oAguarde, strRetorno) AndAlso ValidarParcelamento(oAguarde, strRetorno)
            bRetorno = bRetorno AndAlso strRetorno.bTrnOk

            oAguarde.subStop()

        Catch ex As Exception
            strRetorno.bTrnOk = False
            strRetorno.sMsg = "Erro IniciarPagamento - " & ex.Message
        End Try

        IniciarPagamento = bRetorno
    End Function


#Region "WebServices"
    ''' <summary>
    ''' Wraps WS_FecharVenda with client initialization and a reset in Finally. WS_FecharVenda calls
    ''' IniciarWS again and reuses the client built here, then leaves the reset to this method.
    ''' </summary>
    Public Shared Function FecharVenda(ByVal wTela As System.Windows.Forms.IWin32Window,
                              ByVal strPar As ClassPBM.Recebimento,
                              ByRef strRetorno As ClassPBM.ConfirmacaoRecebimento, ByVal oAguarde As FormAguarde) As Boolean
        Dim bRetorno As Boolean = False
        Try

            oAguarde._iTimeOut = -999
            oAguarde._sMsgPadrao = "Aguardando Envio de Fechamento de Venda"
            oAguarde.sTpMsg = "999"

            oAguarde.Display("Verificando Configurações Para UltraCard")
            oAguarde.Start()
            strRetorno.bTrnOk = False


            If Not String.IsNullOrEmpty(strPar.sCodTerminal) Then
                _sTerminal = strPar.sCodTerminal.Trim()
            End If


            oAguarde.Display("Iniciando Serviço (UltraCard)")
            If clsUltraCard.WS.IniciarWS(wTela) Then

                bRetorno = WS_FecharVenda(strPar, strRetorno, oAguarde)

            Else
                strRetorno.bTrnOk = False
                strRetorno.sMsg = "Erro [IniciarWS]"
            End If

            oAguarde.subStop()

        Catch ex As Exception
            strRetorno.bTrnOk = False
            strRetorno.sMsg = "Erro FecharVenda - " & ex.Message
        Finally
            WS.ReiniciarWS()
        End Try

        FecharVenda = bRetorno
    End Function
    ''' <summary>
    ''' Closes the pre-authorized transaction with COMEncerrarTransacao. On success it replaces
    ''' strRetorno.sNroAutorizacao with the NSU the service returns. The request is built from
    ''' strRetorno alone (printed flag, NSU and customer password), so strRecebimento is only passed
    ''' through.
    ''' </summary>
    Public Shared Function WS_ConfirmarTransacao(ByRef strRecebimento As ClassPBM.Recebimento,
                                                 ByRef strRetorno As ClassPBM.ConfirmacaoAutorizacao,
                                                 ByVal oAguarde As FormAguarde) As Boolean
        Dim oRetorno As Object = Nothing
        Dim bRetorno As Boolean = False

        Try
            oAguarde._iTimeOut = -999
            oAguarde._sMsgPadrao = "Aguardando Abrir Transação"
            oAguarde.sTpMsg = "999"

            oAguarde.Display("Verificando Configurações Para UltraCard")
            oAguarde.Start()

            If Not String.IsNullOrEmpty(strRetorno.sCodTerminal) Then
                _sTerminal = strRetorno.sCodTerminal.Trim()
            End If

            oAguarde.Display("Iniciando Serviço (UltraCard)")
            If clsUltraCard.WS.IniciarWS(oAguarde) Then
                oRetorno = COMEncerrarTransacao(oAguarde, strRecebimento, strRetorno)

                If Not oRetorno Is Nothing Then
                    oAguarde.sTpMsg = "4"

                    ' The NSU is shown on the wait window before being copied, so the operator
                    ' sees the same number that is stored in strRetorno.
                    oAguarde.Display("Venda Confirmada " & CType(oRetorno, wsUltraCardV2.EncerrarTransacaoResponse).nsuAutorizacao)

                    With CType(oRetorno, wsUltraCardV2.EncerrarTransacaoResponse)
                        strRetorno.sNroAutorizacao = .nsuAutorizacao
                    End With

                    strRetorno.bTrnOk = True
                    strRetorno.sMsg = ""

                    bRetorno = True
                End If
            Else
                strRetorno.bTrnOk = False
                strRetorno.sMsg = "Erro [IniciarWS]"
            End If

            oAguarde.subStop()

        Catch ex As Exception
            strRetorno.bTrnOk = False
            strRetorno.sMsg = "Erro WS_ConfirmarTransacao - " & ex.Message

        Finally
            WS.ReiniciarWS()
        End Try

        WS_ConfirmarTransacao = bRetorno

    End Function
    ''' <summary>
    ''' Confirms the sale with COMConfirmarVenda and extends the receipt text. COMConfirmarVenda has
    ''' already written the local product section, and here each service receipt line is appended
    ''' with CRLF. It does not reset the client; FecharVenda does that.
    ''' </summary>
    Public Shared Function WS_FecharVenda(ByVal strPar As ClassPBM.Recebimento,
                                          ByRef strRetorno As ClassPBM.ConfirmacaoRecebimento,
                                          ByVal oAguarde As FormAguarde) As Boolean
        Dim oRetorno As Object = Nothing
        Dim bRetorno As Boolean = False

        Try
            oAguarde._iTimeOut = -999
            oAguarde._sMsgPadrao = "Aguardando Fechar Venda"
            oAguarde.sTpMsg = "999"

            oAguarde.Display("Verificando Configurações Para UltraCard")
            oAguarde.Start()

            If Not String.IsNullOrEmpty(strPar.sCodTerminal) Then
                _sTerminal = strPar.sCodTerminal.Trim()
            End If

            oAguarde.Display("Iniciando Serviço (UltraCard)")
            If clsUltraCard.WS.IniciarWS(oAguarde) Then
                oRetorno = COMConfirmarVenda(oAguarde, strPar, strRetorno)

                If Not oRetorno Is Nothing Then
                    With CType(oRetorno, wsUltraCardV2.ConfirmarVendaResponseV2)
                        ' COMConfirmarVenda assigns sComprovante before calling the service, so
                        ' this guard matters only if that assignment did not happen.
                        If strRetorno.sComprovante Is Nothing Then
                            strRetorno.sComprovante = ""
                        End If

                        If .linhasComprovante IsNot Nothing AndAlso .linhasComprovante.Count() > 0 Then
                            For i As Integer = 0 To .linhasComprovante.Count() - 1
                                strRetorno.sComprovante &= .linhasComprovante(i) & vbCrLf
                            Next
                        End If

                        strRetorno.sNroAutorizacao = .nsuAutorizacao
                    End With

                    strRetorno.bTrnOk = True
                    strRetorno.sMsg = ""

                    bRetorno = True
                End If
            Else
                strRetorno.bTrnOk = False
                strRetorno.sMsg = "Erro [IniciarWS]"
            End If

            oAguarde.subStop()

        Catch ex As Exception
            strRetorno.bTrnOk = False
            strRetorno.sMsg = "Erro WS_FecharVenda - " & ex.Message
        End Try

        WS_FecharVenda = bRetorno

    End Function
    ''' <summary>
    ''' Sends the authorization request and turns the response products into MedicamentoPadrao
    ''' items. The response product at index i is paired with strPar.strItemPadrao(i), so the
    ''' service must return products in request order, with no more entries than were sent. It also
    ''' sums the covered value, applies the customer's percentage and balance rules, and stores the
    ''' result as the reimbursement on the first item.
    ''' </summary>
    Public Shared Function WS_SolicitarAutorizacao(ByVal sCartao As String,
                                                   ByVal sCPF As String,
                                                   ByVal strPar As ClassPBM.Solicitacao,
                                                   ByRef strRetorno As ClassPBM.ConfirmacaoAutorizacao,
                                                   ByVal oAguarde As FormAguarde) As Boolean
        Dim oRetorno As Object = Nothing
        Dim oItemPadrao As ClassPBM.MedicamentoPadrao = New ClassPBM.MedicamentoPadrao
        Dim bRetorno As Boolean = False

        Try
            oAguarde._iTimeOut = -999
            oAguarde._sMsgPadrao = "Aguardando Validação Produtos"
            oAguarde.sTpMsg = "999"

            oAguarde.Display("Verificando Configurações Para UltraCard")
            oAguarde.Start()

            If Not String.IsNullOrEmpty(strPar.sCodTerminal) Then
                _sTerminal = strPar.sCodTerminal.Trim()
            End If

            oAguarde.Display("Iniciando Serviço (UltraCard)")
            If clsUltraCard.WS.IniciarWS(oAguarde) Then
                oRetorno = COMSolicitarAutorizacao(oAguarde, sCartao, "", strRetorno.sNroAutorizacao, strPar, strRetorno)

                If Not oRetorno Is Nothing Then
                    oAguarde.sTpMsg = "4"

                    oAguarde.Display("Retorno UltraCard - OK ")

                    ' Starts each call from an empty item list and a zero total, so a repeated
                    ' authorization does not add to values from an earlier response.
                    strRetorno.dVlrPbm = 0
                    strRetorno.strItemPadrao = New List(Of ClassPBM.MedicamentoPadrao)

                    With CType(oRetorno, wsUltraCardV2.AutorizacaoResponseV2)
                        strRetorno.sNroAutorizacao = .nsuPreAutorizacao
                        ' pedirSenha is a Boolean, so this stores "True" or "False".
                        ' PreAutorizacao later converts that to "S"/"N".
                        strRetorno.strDadosPadrao.sFLG_SENHA = .pedirSenha.ToString()

                        For i As Integer = 0 To .produtos.Length - 1
                            oItemPadrao = New ClassPBM.MedicamentoPadrao

                            ' Status "1" or "4" leaves the administrator code empty; every other
                            ' status marks the item "U". Status "3" additionally sets
                            ' bForcaDescontoZero.
                            If .produtos(i).statusProduto = "1" OrElse .produtos(i).statusProduto = "4" Then
                                oItemPadrao.sCOD_ADMINISTRADOR = ""
                            Else
                                oItemPadrao.sCOD_ADMINISTRADOR = "U"
                            End If

                            oItemPadrao.sCodEAN = .produtos(i).codigoBarra
                            oItemPadrao.sCodPrd = oItemPadrao.sCodEAN
                            oItemPadrao.sDscPrd = .produtos(i).descricao
                            oItemPadrao.dDescontoPercentual = .produtos(i).porcentagemDesconto
                            oItemPadrao.dVlrPrcAtUnit = .produtos(i).precoBrutoLoja
                            oItemPadrao.dQtdAutorizada = .produtos(i).quantidade
                            oItemPadrao.sStatus = .produtos(i).statusProduto
                            oItemPadrao.bForcaDescontoZero = (oItemPadrao.sStatus = "3")
                            oItemPadrao.dVlrPrdLiq = .produtos(i).subTotalLiquidoFinal
                            ' The gross value is computed by Arredondar from the returned unit
                            ' price and the authorized quantity. The discount branches below
                            ' compare against it.
                            oItemPadrao.dVlrPrdBruto = Almevik.ProPublicas.Arredondar("V", oItemPadrao.dVlrPrcAtUnit, oItemPadrao.dQtdAutorizada, "", "S"c)

                            ' When the service gives an administrator subtotal, the discount
                            ' becomes the absolute gap to the gross value. For example, a gross of
                            ' 50.00 with an administrator subtotal of 35.00 gives a discount of
                            ' 15.00.
                            If .produtos(i).subTotalLiquidoAdministradora <> 0 Then
                                oItemPadrao.dDescontoValor = .produtos(i).subTotalLiquidoAdministradora
                                oItemPadrao.dDescontoValor = Math.Abs(CDbl(oItemPadrao.dVlrPrdBruto - oItemPadrao.dDescontoValor))
                            End If

                            ' If the store's unit price was higher than the price the service
                            ' returned, the discount is rebuilt from that drop. Example: 20.00
                            ' sent, 16.00 returned, quantity 2 gives a percentage of 4/20*100 =
                            ' 20, a unit discount of 4.00 and a total discount of 8.00. Each is
                            ' rounded to 2 decimals with FormatDec.
                            If strPar.strItemPadrao(i).dVlrPrcAtUnit > oItemPadrao.dVlrPrcAtUnit Then
                                oItemPadrao.dDescontoPercentual = ((strPar.strItemPadrao(i).dVlrPrcAtUnit - oItemPadrao.dVlrPrcAtUnit) / strPar.strItemPadrao(i).dVlrPrcAtUnit) * 100
                                oItemPadrao.dDescontoValorUnit = strPar.strItemPadrao(i).dVlrPrcAtUnit - oItemPadrao.dVlrPrcAtUnit
                                oItemPadrao.dDescontoValor = oItemPadrao.dDescontoValorUnit * oItemPadrao.dQtdAutorizada

                                oItemPadrao.dDescontoPercentual = Auxiliares.Publicas.objAUX.FormatDec(oItemPadrao.dDescontoPercentual.ToString(), 2, True)
                                oItemPadrao.dDescontoValorUnit = Auxiliares.Publicas.objAUX.FormatDec(oItemPadrao.dDescontoValorUnit.ToString(), 2, True)
                                oItemPadrao.dDescontoValor = Auxiliares.Publicas.objAUX.FormatDec(oItemPadrao.dDescontoValor.ToString(), 2, True)
                            ' Status "1" with no price drop keeps the store's own subtotal and
                            ' unit price, and takes the discount values as they were sent in the
                            ' request.
                            ElseIf .produtos(i).statusProduto = "1" Then
                                oItemPadrao.dVlrPrdLiq = .produtos(i).subTotalLiquidoLoja
                                oItemPadrao.dVlrPrdBruto = .produtos(i).precoBrutoLoja
                                oItemPadrao.dDescontoPercentual = strPar.strItemPadrao(i).dDescontoPercentualEnviado
                                oItemPadrao.dDescontoValor = Almevik.ProPublicas.Arredondar("V", strPar.strItemPadrao(i).dDescontoValorEnviado, oItemPadrao.dQtdAutorizada, "", "S"c)
                                oItemPadrao.dDescontoValorUnit = strPar.strItemPadrao(i).dDescontoValorEnviado
                            Else
                                oItemPadrao.dDescontoValorUnit = Auxiliares.Publicas.objAUX.FormatDec((oItemPadrao.dDescontoValor / oItemPadrao.dQtdAutorizada).ToString(), 2, True)
                            End If

                            ' The covered total adds the final net subtotal when it is positive,
                            ' and otherwise the store's net subtotal. Example: 30.00 and 0 (with a
                            ' store subtotal of 12.50) add up to 42.50.
                            If .produtos(i).subTotalLiquidoFinal > 0 Then
                                strRetorno.dVlrPbm += .produtos(i).subTotalLiquidoFinal
                            Else
                                strRetorno.dVlrPbm += .produtos(i).subTotalLiquidoLoja
                            End If

                            ' The requested quantity, the sequence number and the prescription
                            ' data come from the matching request item. The pairing by index links
                            ' each result back to the sale line.
                            oItemPadrao.dQtdSolicitada = strPar.strItemPadrao(i).dQtdSolicitada
                            oItemPadrao.iSequencial = strPar.strItemPadrao(i).iSequencial
                            oItemPadrao.strReceita.sDATARECEITA = strPar.strItemPadrao(i).strReceita.sDATARECEITA
                            oItemPadrao.strReceita.sNUMPRESCRITOR = strPar.strItemPadrao(i).strReceita.sNUMPRESCRITOR
                            oItemPadrao.strReceita.sNUMRECEITA = strPar.strItemPadrao(i).strReceita.sNUMRECEITA
                            oItemPadrao.strReceita.sTIPOPRESCRITOR = strPar.strItemPadrao(i).strReceita.sTIPOPRESCRITOR
                            oItemPadrao.strReceita.sUFPRESCRITOR = strPar.strItemPadrao(i).strReceita.sUFPRESCRITOR

                            strRetorno.strItemPadrao.Add(oItemPadrao)
                        Next
                    End With

                    ' The requested dValorAutorizado is read as a percentage rule. A value of 0
                    ' authorizes the full total. A value of 100 zeroes dVlrPbm. A value strictly
                    ' between 0 and 100 removes that share: 42.50 with 20 gives 42.50 - 8.50 =
                    ' 34.00, which is then rounded into dVlrPbm by Arredondar. Any other value
                    ' leaves the total unchanged.
                    If strPar.strDadosPadrao.dValorAutorizado = 0 Then
                        strRetorno.strDadosPadrao.dValorAutorizado = strRetorno.dVlrPbm
                    ElseIf strPar.strDadosPadrao.dValorAutorizado = 100 Then
                        strRetorno.dVlrPbm = 0
                    ElseIf strPar.strDadosPadrao.dValorAutorizado > 0 AndAlso strPar.strDadosPadrao.dValorAutorizado < 100 Then
                        strRetorno.strDadosPadrao.dValorAutorizado = strRetorno.dVlrPbm - (strRetorno.dVlrPbm * (strPar.strDadosPadrao.dValorAutorizado / 100))
                        strRetorno.dVlrPbm = Almevik.ProPublicas.Arredondar("V", strRetorno.strDadosPadrao.dValorAutorizado, 1, "", "S"c)
                    End If

                    ' A positive available balance caps the covered value. For example, a balance
                    ' of 30.00 against a computed 34.00 sets both fields to 30.00. A balance of
                    ' zero or less means no cap.
                    If strRetorno.strDadosPadrao.dSaldoDisponivel > 0 AndAlso strRetorno.dVlrPbm > strRetorno.strDadosPadrao.dSaldoDisponivel Then
                        strRetorno.dVlrPbm = Math.Round(strRetorno.strDadosPadrao.dSaldoDisponivel, 2)
                        strRetorno.strDadosPadrao.dValorAutorizado = strRetorno.dVlrPbm
                    End If

                    With strRetorno.strItemPadrao
                        ' The final covered value is stored only on the first item, as its
                        ' reimbursement, so the response must contain at least one product.
                        ' Passing Item(0) ByRef makes VB write the updated element back through
                        ' the list indexer.
                        UpdateMedicamentoDouble(.Item(0), "VLRREEMBOLSO", strRetorno.dVlrPbm)

                        ' Both totals are cleared after being stored on the item. Unless they are
                        ' set again, PegarSubsidio therefore finds dVlrPbm at zero and asks the
                        ' operator.
                        strRetorno.strDadosPadrao.dValorAutorizado = 0
                        strRetorno.dVlrPbm = 0
                        strRetorno.sCartao = sCartao
                        strRetorno.bTrnOk = True
                        strRetorno.sMsg = ""

                        bRetorno = True
                    End With
                End If
            Else
                strRetorno.bTrnOk = False
                strRetorno.sMsg = "Erro [IniciarWS]"
            End If

            oAguarde.subStop()

        Catch ex As Exception
            strRetorno.bTrnOk = False
            strRetorno.sMsg = "Erro WS_SolicitarAutorizacao - " & ex.Message
        End Try

        WS_SolicitarAutorizacao = bRetorno

    End Function
#End Region

#Region "Auxiliares"


#Region "UltraCard"
    ''' <summary>
    ''' Hashes the UTF-8 bytes of the input and writes each of the 16 digest bytes as two upper-case
    ''' hex digits, giving a 32-character string. A Nothing input makes GetBytes throw.
    ''' </summary>
    Public Shared Function GetMD5(ByVal theInput As String) As String
        Using md5Hash As MD5 = MD5.Create()
            Dim bytes() As Byte = md5Hash.ComputeHash(Encoding.UTF8.GetBytes(theInput))
            Dim sBuilder As StringBuilder = New StringBuilder()
            For Each be As Byte In bytes
                sBuilder.Append(be.ToString("X2"))
            Next
            Return sBuilder.ToString()
        End Using
    End Function
    ''' <summary>
    ''' Serializes any object with XmlSerializer into memory and reloads it as an XElement. It then
    ''' removes the root's xsi/xsd declarations and flattens the result with LimpaXML. Any failure
    ''' yields an empty string. The COM* methods treat an empty request XML as "-400 - Erro ao Gerar
    ''' XML" and skip the service call.
    ''' </summary>
    Private Shared Function Gerar(Of T)(ByVal objeto As T) As String
        Dim xElem As XElement = Nothing

        Try
            Dim oSerializer As XmlSerializer = New XmlSerializer(GetType(T))

            Using oStream As New MemoryStream()
                Using xmlstream As TextReader = New StreamReader(oStream, Encoding.UTF8)
                    oSerializer.Serialize(oStream, objeto)

                    ' The stream must be rewound after Serialize, because the reader shares the
                    ' same MemoryStream and would otherwise start at its end.
                    oStream.Position = 0
                    xElem = XElement.Load(xmlstream)
                    ' Only the root element's attributes are inspected. The declarations removed
                    ' here are the xmlns:xsi and xmlns:xsd that XmlSerializer adds.
                    xElem.Attributes().Where(Function(x) x.Name.LocalName.Equals("xsi") OrElse x.Name.LocalName.Equals("xsd")).Remove()
                End Using
            End Using

        Catch ex As Exception
            xElem = Nothing
        End Try

        If Not xElem Is Nothing Then
            Gerar = LimpaXML(xElem.ToString())
        Else
            Gerar = String.Empty
        End If
    End Function
    ''' <summary>
    ''' Decodes the text as ISO-8859-1 bytes and deserializes it using the runtime type of the
    ''' object passed in, not T. The callers therefore pass a fresh instance of the expected
    ''' response class. A Nothing objeto, malformed XML or a type mismatch all end in Catch and
    ''' return Nothing.
    ''' </summary>
    Private Shared Function GerarClasse(Of T)(ByVal sXML As String, ByRef objeto As T) As Object
        Dim oStream As Stream = Nothing
        Dim oSerializer As XmlSerializer = Nothing

        Try
            oStream = New MemoryStream(System.Text.Encoding.GetEncoding("iso-8859-1").GetBytes(sXML))
            oSerializer = New XmlSerializer(objeto.GetType())

            Return CType(oSerializer.Deserialize(oStream), T)

        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Turns indented XML into a single line. Removing CR, LF and tab first leaves the indentation
    ''' spaces sitting directly between tags. Gaps of 2 to 18 spaces are then collapsed:
    ''' "&lt;a&gt;\r\n  &lt;b&gt;" becomes "&lt;a&gt;  &lt;b&gt;" and then "&lt;a&gt;&lt;b&gt;". The
    ''' patterns use even counts, which matches the two-space indentation of XElement.ToString. Tabs
    ''' and line breaks inside element text are removed too.
    ''' </summary>
    Private Shared Function LimpaXML(ByVal sXml As String) As String
        Dim lista As String() = {vbLf, vbTab, vbCr, ">  <", ">    <", ">      <", ">        <", ">          <", ">            <", ">              <", ">                <", ">                  <"}

        LimpaXML = sXml.Trim()
        For i As Integer = 0 To lista.Length - 1
            ' The While loop repeats each replacement until no occurrence is left, because a
            ' single Replace pass could leave new matches behind.
            While LimpaXML.Contains(lista(i))
                LimpaXML = LimpaXML.Replace(lista(i), If(lista(i).IndexOf(">"c) <> -1, "><", ""))
            End While
        Next
    End Function
#End Region

    ''' <summary>
    ''' Lets a saved response file stand in for a live call. A debug flag is read from online.ini in
    ''' the current directory, and only when it is "S" and the named file exists is the trimmed file
    ''' content returned. COMConsultarCliente and COMSolicitarAutorizacao deserialize a non-empty
    ''' result instead of calling the service. Any error returns an empty string, which means a live
    ''' call.
    ''' </summary>
    Private Shared Function DebugConteudo(ByVal sFile As String) As String
        Dim sRetorno As String = ""

        Try
            Dim sDebug As String = "N"

            Auxiliares.Publicas.objINI.VarInis("Debug", "PBM UltraCard", sDebug, Path.Combine(CurDir(), "online.ini"), "RW")
            sDebug = If(sDebug, "N").Trim()

            If sDebug = "S" AndAlso File.Exists(sFile) Then
                sRetorno = File.ReadAllText(sFile)
                sRetorno = If(sRetorno, "").Trim()
            End If

        Catch ex As Exception
            sRetorno = ""
        End Try

        Return sRetorno
    End Function
    ''' <summary>
    ''' Shows FormConsultarTransacoes with the given window as its wait window. It reports success
    ''' whenever the dialog returns without an exception, because the DialogResult is not checked.
    ''' </summary>
    Private Shared Function PegarDadosConsultaTrn(ByVal wTela As System.Windows.Forms.IWin32Window,
                                                  ByRef strRetorno As ClassPBM.ConfirmacaoAutorizacao) As Boolean

        Dim bRetorno As Boolean = False
        Dim oForm As FormConsultarTransacoes = Nothing

        bRetorno = False
        strRetorno.bTrnOk = False
        strRetorno.sMsg = ""

        Try

            oForm = New FormConsultarTransacoes

            oForm._oAguarde = wTela


            oForm.ShowDialog(wTela)


            bRetorno = True
            strRetorno.bTrnOk = True


        Catch ex As Exception
            bRetorno = False
            strRetorno.bTrnOk = False
            strRetorno.sMsg = "UltraCard.PegarDadosConsultaTrn: " & ex.Message

        Finally

            If Not oForm Is Nothing Then
                oForm.Dispose()
                oForm = Nothing
            End If

        End Try

        PegarDadosConsultaTrn = bRetorno

    End Function
    ''' <summary>
    ''' Asks the operator for the authorization number and cancellation reason, and writes both into
    ''' strPar ByRef. All spaces are removed from the number, so "123 456 " becomes "123456". The
    ''' reason is only trimmed. Cancel leaves strPar untouched and sets the abandon message.
    ''' </summary>
    Private Shared Function PegarNroAutorizacao(ByVal wTela As System.Windows.Forms.IWin32Window,
                                                ByRef strPar As ClassPBM.Solicitacao,
                                                ByRef strRetorno As ClassPBM.ConfirmacaoAutorizacao) As Boolean

        Dim bRetorno As Boolean = False
        Dim oForm As FormCancelarTransacao = Nothing

        bRetorno = False
        strRetorno.bTrnOk = False
        strRetorno.sMsg = ""
        Try

            oForm = New FormCancelarTransacao


            If oForm.ShowDialog(wTela) = Windows.Forms.DialogResult.OK Then


                strPar.sNroAutorizacao = oForm.TextBoxAutorizacao.Text.Replace(" ", "").Trim()
                strPar.strDadosPadrao.sMotivo = oForm.TextBoxMotivo.Text.Trim()
                bRetorno = True
                strRetorno.bTrnOk = True
            Else

                strRetorno.sMsg = "-2 - Abandonado Pelo Usuário"
            End If


        Catch ex As Exception
            bRetorno = False
            strRetorno.bTrnOk = False
            strRetorno.sMsg = "UltraCard.PegarNroAutorizacao: " & ex.Message

        Finally

            If Not oForm Is Nothing Then
                oForm.Dispose()
                oForm = Nothing
            End If

        End Try

        PegarNroAutorizacao = bRetorno

    End Function
    ''' <summary>
    ''' Sets a numeric field on an item by name. The name is trimmed and upper-cased, so "
    ''' vlrReembolso" also matches. Only VLRREEMBOLSO is recognized; any other name is ignored
    ''' silently. The value is converted with CDec.
    ''' </summary>
    Public Shared Sub UpdateMedicamentoDouble(ByRef oMedicamento As ClassPBM.MedicamentoPadrao, ByVal sCampo As String, ByVal dConteudo As Double)
        Select Case sCampo.Trim().ToUpper()
            Case "VLRREEMBOLSO"
                oMedicamento.dVlrReembolso = CDec(dConteudo)
        End Select
    End Sub
    ''' <summary>
    ''' Sets a text field on an item by name, with the same trimmed, case-insensitive matching. Only
    ''' the three names listed are recognized; any other name changes nothing.
    ''' </summary>
    Public Shared Sub UpdateMedicamentoString(ByRef oMedicamento As ClassPBM.MedicamentoPadrao, ByVal sCampo As String, ByVal sConteudo As String)
        Select Case sCampo.Trim().ToUpper()
            Case "STATUSPROD"
                oMedicamento.sStatus = sConteudo
            Case "TIPOPRESCRITOR"
                oMedicamento.strReceita.sTIPOPRESCRITOR = sConteudo
            Case "UFPRESCRITOR"
                oMedicamento.strReceita.sUFPRESCRITOR = sConteudo
        End Select
    End Sub

    ''' <summary>
    ''' Lets the operator choose an installment count when more than one is allowed. dQTD_PONTOS
    ''' goes in as the maximum (set by PreAutorizacao) and comes back as the chosen count, which
    ''' COMConfirmarVenda sends as numeroParcelas. For example, a maximum of 3 shows the dialog, and
    ''' picking 2 leaves 2. A maximum of 1 or 0 skips the dialog and returns True.
    ''' </summary>
    Private Shared Function ValidarParcelamento(ByVal oAguarde As FormAguarde,
                                           ByRef strRetorno As ClassPBM.ConfirmacaoAutorizacao) As Boolean
        Dim oForm As FormParcelamento = Nothing
        Dim bRetorno As Boolean = True

        Try
            If strRetorno.strDadosPadrao.dQTD_PONTOS > 1 Then
                oAguarde.Hide()

                oForm = New FormParcelamento

                oForm._iQtMaxParcelas = strRetorno.strDadosPadrao.dQTD_PONTOS

                bRetorno = (oForm.ShowDialog(oAguarde) = Windows.Forms.DialogResult.OK)

                If bRetorno = True Then
                    strRetorno.strDadosPadrao.dQTD_PONTOS = oForm._iQtMaxParcelas
                Else
                    strRetorno.sMsg = "-2 - Abandonado Pelo Usuário"
                End If
            End If

        Catch ex As Exception
            bRetorno = False
            strRetorno.sMsg = "UltraCard.ValidarParcelamento: " & ex.Message

        Finally
            ' Same result contract as the other dialog steps: bTrnOk follows the return value, and
            ' sMsg is cleared only on success. The wait window is shown again whenever it is still
            ' hidden.
            strRetorno.bTrnOk = bRetorno

            If strRetorno.bTrnOk = True Then
                strRetorno.sMsg = ""
            End If

            If Not oForm Is Nothing Then
                oForm.Dispose()

                oForm.Refresh()
                oForm = Nothing
            End If

            If oAguarde.Visible = False Then
                oAguarde.Show()
            End If
        End Try

        ValidarParcelamento = bRetorno

    End Function
    ''' <summary>
    ''' Checks a generic XML reply in stages. sStatus moves from -500 (no text) to -501
    ''' (deserialization) to -502 (loaded). It becomes -509 when STATUS is empty, and otherwise the
    ''' reply's own STATUS. Only a STATUS of "0" returns True, and then Finally clears both outputs.
    ''' STATUS and MSG are read late-bound. GerarClasse takes the target type from objeto's runtime
    ''' type, so the caller must pass an instance of the expected class.
    ''' </summary>
    Private Shared Function VerificaRetorno(ByVal sXml As String, ByRef objeto As Object,
                                            ByRef sStatus As String, ByRef sMsg As String) As Boolean
        Dim bRetorno As Boolean = False
        Try
            sStatus = "-500"
            sMsg = "Sem Resposta"

            If Not String.IsNullOrEmpty(sXml) Then
                sStatus = "-501"
                sMsg = "Erro Lendo XML (Retorno)"

                objeto = GerarClasse(Of Object)(sXml, objeto)


                If Not objeto Is Nothing Then
                    sStatus = "-502"
                    sMsg = "Erro Lendo XML (Carregando)"


                    If String.IsNullOrEmpty(objeto.STATUS) Then
                        sStatus = "-509"
                        sMsg = "LayOut XML Inválido"
                    Else
                        sStatus = objeto.STATUS.ToString()
                    End If

                    If sStatus = "0" Then
                        bRetorno = True
                    Else
                        sMsg = objeto.MSG.ToString()
                    End If
                End If

            End If

        Catch ex As Exception
            sStatus = "-999"
            sMsg = ex.Message

        Finally
            If bRetorno = True Then
                sStatus = ""
                sMsg = ""
            End If

        End Try

        VerificaRetorno = bRetorno

    End Function
    ''' <summary>
    ''' Shortens service error text to the part after the "ValidacaoException" marker. The search
    ''' ignores case, and one extra character (the separator) is skipped before trimming. For
    ''' example, "x.ValidacaoException: Cartao bloqueado" becomes "Cartao bloqueado". Text without
    ''' the marker is returned unchanged.
    ''' </summary>
    Private Shared Function PegarMensagemEx(ByVal sMsg As String) As String
        Dim sRetorno As String = sMsg
        Dim iPos As Integer = -1

        If Not String.IsNullOrEmpty(sMsg) Then
            iPos = sMsg.IndexOf("ValidacaoException", StringComparison.InvariantCultureIgnoreCase)

            If iPos >= 0 Then
                sRetorno = sMsg.Substring(iPos + "ValidacaoException".Length + 1).Trim()
            End If
        End If

        Return sRetorno
    End Function
#End Region

#Region "Com_metodos"
    ''' <summary>
    ''' Friend, so it can be called from elsewhere in the assembly. It logs the establishment
    ''' identity and the query request, calls the authorization query, logs the response, and
    ''' returns the raw response object. Nothing is returned after an exception. Success here means
    ''' only that the call completed.
    ''' </summary>
    Friend Shared Function COMConsultarTransacao(ByVal oAguarde As FormAguarde, ByRef oDadosConsulta As wsUltraCardV2.ConsultaAutorizacaoRequest, ByRef strRetorno As ClassPBM.ConfirmacaoAutorizacao) As Object
        Dim oRetorno As Object = Nothing
        Dim stRetorno As String = ""
        Dim oXML As XmlElement = New XmlDocument().CreateElement("XML")

        Try
            oRetorno = Nothing
            oAguarde.sTpMsg = "999"

            oAguarde.Display("Aguardando Resposta do UltraCard")

            ' Establishment fields named senha* are masked by ConverterToUTF8 before logging. The
            ' log buffer doubles as a check that the XML was built.
            oXML.InnerXml = Gerar(WS._estabelecimento)
            If Not String.IsNullOrEmpty(oXML.InnerXml) Then
                stRetorno = ConverterToUTF8(oXML.InnerXml)
            Else
                stRetorno = ""
            End If

            oXML.InnerXml = Gerar(oDadosConsulta)
            If Not String.IsNullOrEmpty(oXML.InnerXml) Then
                stRetorno &= ControlChars.CrLf & "      " & ConverterToUTF8(oXML.InnerXml)
            Else
                ' Only an empty request XML clears the buffer and blocks the call. If just the
                ' identity fails to serialize, the buffer still holds the CRLF prefix, and the
                ' call proceeds.
                stRetorno = ""
            End If

            ClassPBM.CriaLog("AC >> WS (" & _oData.DToCT(Date.Now) & ")" & ControlChars.CrLf & _
                       "   >> executarConsultarAutorizacao" & ControlChars.CrLf & _
                   "      " & stRetorno, "Y", _sTerminal, "U")

            If Not String.IsNullOrEmpty(stRetorno) Then
                oRetorno = WS._wsr.executarConsultarAutorizacao(WS._estabelecimento, oDadosConsulta)

                oAguarde.sTpMsg = "999"

                oAguarde.Display("Verificando Retorno do UltraCard")

                oXML.InnerXml = Gerar(CType(oRetorno, wsUltraCardV2.ConsultaAutorizacaoResponse))
                If Not String.IsNullOrEmpty(oXML.InnerXml) Then
                    stRetorno = ConverterToUTF8(oXML.InnerXml)
                Else
                    stRetorno = ""
                End If

                ClassPBM.CriaLog("WS >> AC (" & _oData.DToCT(Date.Now) & ")" & ControlChars.CrLf & _
                   "   " & stRetorno, "Y", _sTerminal, "U")

                strRetorno.bTrnOk = True
                strRetorno.sStatus = "0"
                strRetorno.sMsg = ""

            Else
                strRetorno.bTrnOk = False
                strRetorno.sMsg = "-400 - Erro ao Gerar XML"
            End If

        Catch ex As Exception
            strRetorno.bTrnOk = False
            ' The exception text is shortened by PegarMensagemEx for the operator, while the log
            ' keeps the full message.
            strRetorno.sMsg = "(-999) - Exception" & ControlChars.Cr & ControlChars.Cr & PegarMensagemEx(ex.Message)
            oRetorno = Nothing
            ClassPBM.CriaLog("WS >> AC (" & _oData.DToCT(Date.Now) & ")" & ControlChars.CrLf & _
                       "      (Exception: " & ex.Message & ")", "Y", _sTerminal, "U")

        End Try

        COMConsultarTransacao = oRetorno
    End Function
    ''' <summary>
    ''' Builds a cancellation request from strPar's authorization number and reason, logs it, and
    ''' calls the cancel operation. bTrnOk comes from the response's sucesso. A refusal gets status
    ''' -410 with an empty message, which ADM_CancelamentoTOTAL then fills in.
    ''' </summary>
    Private Shared Function COMCancelamentoTOTAL(ByVal oAguarde As FormAguarde,
                                                 ByVal strPar As ClassPBM.Solicitacao,
                                                 ByRef strRetorno As ClassPBM.ConfirmacaoAutorizacao) As Object
        Dim oDados As wsUltraCardV2.CancelarTransacaoRequest = New wsUltraCardV2.CancelarTransacaoRequest
        Dim oXML As XmlElement = New XmlDocument().CreateElement("XML")
        Dim oRetorno As Object = Nothing
        Dim stRetorno As String = ""

        oRetorno = Nothing

        Try
            oAguarde.sTpMsg = "999"

            oAguarde.Display("Aguardando Resposta do UltraCard")

            oDados.nsuAutorizacao = strPar.sNroAutorizacao
            oDados.motivo = strPar.strDadosPadrao.sMotivo

            ' Same logging pattern as COMConsultarTransacao: identity first, then the request on a
            ' new line. The call is skipped only when the request XML came out empty.
            oXML.InnerXml = Gerar(WS._estabelecimento)
            If Not String.IsNullOrEmpty(oXML.InnerXml) Then
                stRetorno = ConverterToUTF8(oXML.InnerXml)
            Else
                stRetorno = ""
            End If

            oXML.InnerXml = Gerar(oDados)
            If Not String.IsNullOrEmpty(oXML.InnerXml) Then
                stRetorno &= ControlChars.CrLf & "      " & ConverterToUTF8(oXML.InnerXml)
            Else
                stRetorno = ""
            End If


            ClassPBM.CriaLog("AC >> WS (" & _oData.DToCT(Date.Now) & ")" & ControlChars.CrLf & _
           "   >> executarCancelarTransacao" & ControlChars.CrLf & _
                       "      " & stRetorno, "Y", _sTerminal, "U")


            If Not String.IsNullOrEmpty(stRetorno) Then
                oRetorno = WS._wsr.executarCancelarTransacao(WS._estabelecimento, oDados)

                oAguarde.sTpMsg = "4"

                oAguarde.Display("Verificando Retorno do UltraCard")

                oXML.InnerXml = Gerar(CType(oRetorno, wsUltraCardV2.CancelarTransacaoResponse))
                If Not String.IsNullOrEmpty(oXML.InnerXml) Then
                    stRetorno = ConverterToUTF8(oXML.InnerXml)
                Else
                    stRetorno = ""
                End If

                ClassPBM.CriaLog("WS >> AC (" & _oData.DToCT(Date.Now) & ")" & ControlChars.CrLf & _
                       "   " & stRetorno, "Y", _sTerminal, "U")

                strRetorno.bTrnOk = CType(oRetorno, wsUltraCardV2.CancelarTransacaoResponse).sucesso
                If strRetorno.bTrnOk = True Then
                    strRetorno.sStatus = "0"
                    strRetorno.sMsg = ""

                Else
                    strRetorno.sStatus = "-410"
                    strRetorno.sMsg = ""
                End If
            Else
                strRetorno.bTrnOk = False
                strRetorno.sMsg = "-400 - Erro ao Gerar XML"
            End If

        Catch ex As Exception
            strRetorno.bTrnOk = False
            strRetorno.sMsg = "(-999) - Exception" & ControlChars.Cr & ControlChars.Cr & PegarMensagemEx(ex.Message)
            oRetorno = Nothing
            ClassPBM.CriaLog("WS >> AC (" & _oData.DToCT(Date.Now) & ")" & ControlChars.CrLf & _
                       "      (Exception: " & ex.Message & ")", "Y", _sTerminal, "U")

        Finally
            oAguarde.sTpMsg = "3"

        End Try

        COMCancelamentoTOTAL = oRetorno

    End Function
    ''' <summary>
    ''' Requests the product group table. Only the establishment identity is sent, so the call is
    ''' skipped only when that identity cannot be serialized.
    ''' </summary>
    Private Shared Function COMObterGruposProd(ByVal oAguarde As FormAguarde,
                                      ByRef strRetorno As ClassPBM.ConfirmacaoAutorizacao) As Object
        Dim oXML As XmlElement = New XmlDocument().CreateElement("XML")
        Dim oRetorno As Object = Nothing
        Dim stRetorno As String = ""

        oRetorno = Nothing

        Try
            oAguarde.sTpMsg = "999"

            oAguarde.Display("Aguardando Resposta do UltraCard")

            oXML.InnerXml = Gerar(WS._estabelecimento)
            If Not String.IsNullOrEmpty(oXML.InnerXml) Then
                stRetorno = ConverterToUTF8(oXML.InnerXml)
            Else
                stRetorno = ""
            End If

            ClassPBM.CriaLog("AC >> WS (" & _oData.DToCT(Date.Now) & ")" & ControlChars.CrLf & _
                       "   >> executarConsultarTabelaGruposProduto" & ControlChars.CrLf & _
                       "      " & stRetorno, "Y", _sTerminal, "U")


            If Not String.IsNullOrEmpty(stRetorno) Then
                oRetorno = WS._wsr.executarConsultarTabelaGruposProduto(WS._estabelecimento)

                oAguarde.sTpMsg = "4"

                oAguarde.Display("Verificando Retorno do UltraCard")

                oXML.InnerXml = Gerar(CType(oRetorno, wsUltraCardV2.ConsultarTabelaGruposProdutoResponse))
                If Not String.IsNullOrEmpty(oXML.InnerXml) Then
                    stRetorno = ConverterToUTF8(oXML.InnerXml)
                Else
                    stRetorno = ""
                End If


                ClassPBM.CriaLog("WS >> AC (" & _oData.DToCT(Date.Now) & ")" & ControlChars.CrLf & _
                       "      (" & stRetorno & ")", "Y", _sTerminal, "U")

                strRetorno.bTrnOk = True
                strRetorno.sStatus = "0"
                strRetorno.sMsg = ""
            Else
                strRetorno.bTrnOk = False
                strRetorno.sMsg = "-400 - Erro ao Gerar XML"
            End If

        Catch ex As Exception
            strRetorno.bTrnOk = False
            strRetorno.sMsg = "(-999) - Exception" & ControlChars.Cr & ControlChars.Cr & PegarMensagemEx(ex.Message)
            oRetorno = Nothing
            ClassPBM.CriaLog("WS >> AC (" & _oData.DToCT(Date.Now) & ")" & ControlChars.CrLf & _
                       "      (Exception: " & ex.Message & ")", "Y", _sTerminal, "U")

        Finally
            oAguarde.sTpMsg = "3"

        End Try

        COMObterGruposProd = oRetorno

    End Function
    ''' <summary>
    ''' Looks a customer up by code when one is given, and otherwise by the name or identification
    ''' text. Unlike the other COM* methods, it reports errors through sMsg rather than a result
    ''' structure. The response object, or Nothing on failure, is returned to the caller.
    ''' </summary>
    Public Shared Function COMConsultarCliente(ByVal oAguarde As FormAguarde,
                                               ByVal sNome As String,
                                               ByVal sCodigoCliente As String,
                                               ByRef sMsg As String) As Object
        Dim oDados As wsUltraCardV2.ConsultaClienteRequest = New wsUltraCardV2.ConsultaClienteRequest
        Dim oXML As XmlElement = New XmlDocument().CreateElement("XML")
        Dim oRetorno As Object = Nothing
        Dim stRetorno As String = ""

        oRetorno = Nothing

        Try
            sMsg = ""

            oAguarde.sTpMsg = "999"

            oAguarde.Display("Aguardando Resposta do UltraCard")

            If Not String.IsNullOrEmpty(sCodigoCliente) Then
                oDados.codigoCliente = sCodigoCliente
            Else
                oDados.identificacaoCliente = sNome
            End If

            oXML.InnerXml = Gerar(WS._estabelecimento)
            If Not String.IsNullOrEmpty(oXML.InnerXml) Then
                stRetorno = ConverterToUTF8(oXML.InnerXml)
            Else
                stRetorno = ""
            End If

            oXML.InnerXml = Gerar(oDados)
            If Not String.IsNullOrEmpty(oXML.InnerXml) Then
                stRetorno &= ControlChars.CrLf & "      " & ConverterToUTF8(oXML.InnerXml)
            Else
                stRetorno = ""
            End If


            ClassPBM.CriaLog("AC >> WS (" & _oData.DToCT(Date.Now) & ")" & ControlChars.CrLf & _
           "   >> executarConsultarCliente" & ControlChars.CrLf & _
                       "      " & stRetorno, "Y", _sTerminal, "U")


            If Not String.IsNullOrEmpty(stRetorno) Then
                ' The buffer that held the logged request is reused for the debug file's content.
                ' An empty result means no debug substitution, so the live service is called.
                stRetorno = DebugConteudo("ultracard_executarConsultarCliente.xml")
                If stRetorno <> String.Empty Then
                    oRetorno = New wsUltraCardV2.ConsultaClienteResponse()
                    oRetorno = GerarClasse(Of wsUltraCardV2.ConsultaClienteResponse)(stRetorno, oRetorno)
                Else
                    oRetorno = WS._wsr.executarConsultarCliente(WS._estabelecimento, oDados)
                End If
                oAguarde.sTpMsg = "4"

                oAguarde.Display("Verificando Retorno do UltraCard")

                oXML.InnerXml = Gerar(CType(oRetorno, wsUltraCardV2.ConsultaClienteResponse))
                If Not String.IsNullOrEmpty(oXML.InnerXml) Then
                    stRetorno = ConverterToUTF8(oXML.InnerXml)
                Else
                    stRetorno = ""
                End If


                ClassPBM.CriaLog("WS >> AC (" & _oData.DToCT(Date.Now) & ")" & ControlChars.CrLf & _
                       "   " & stRetorno, "Y", _sTerminal, "U")

                sMsg = ""

            Else
                sMsg = "-400 - Erro ao Gerar XML"
            End If

        Catch ex As Exception
            sMsg = "(-999) - Exception" & ControlChars.Cr & ControlChars.Cr & PegarMensagemEx(ex.Message)
            oRetorno = Nothing
            ClassPBM.CriaLog("WS >> AC (" & _oData.DToCT(Date.Now) & ")" & ControlChars.CrLf & _
                       "      (Exception: " & ex.Message & ")", "Y", _sTerminal, "U")

        Finally
            oAguarde.sTpMsg = "3"

        End Try

        COMConsultarCliente = oRetorno

    End Function
    ''' <summary>
    ''' Builds the authorization request from strPar. This includes the customer code, an optional
    ''' dependant and subsidy code, the delivery flag, version 2, and one product per sale item. It
    ''' then logs the request, calls the service (or reads the debug file), and logs the response.
    ''' It sets status "0" but not bTrnOk; WS_SolicitarAutorizacao sets that after it has processed
    ''' the response.
    ''' </summary>
    Public Shared Function COMSolicitarAutorizacao(ByVal oAguarde As FormAguarde,
                                                   ByVal sCartao As String,
                                                   ByVal sCPF As String,
                                                   ByVal sID As String,
                                                   ByVal strPar As ClassPBM.Solicitacao,
                                                   ByRef strRetorno As ClassPBM.ConfirmacaoAutorizacao) As Object
        Dim oDados As wsUltraCardV2.AutorizacaoRequestV2 = New wsUltraCardV2.AutorizacaoRequestV2
        Dim oValidarProdutos As M_VALIDAR_PRODUTOS.VALIDAR_PRODUTOS = New M_VALIDAR_PRODUTOS.VALIDAR_PRODUTOS
        Dim oCredenciado As M_VALIDAR_PRODUTOS.CREDENCIADO = New M_VALIDAR_PRODUTOS.CREDENCIADO
        Dim oXML As XmlElement = New XmlDocument().CreateElement("XML")
        Dim oRetorno As Object = Nothing
        Dim stRetorno As String = ""
        Dim iQtde As Integer

        oRetorno = Nothing

        Try
            oAguarde.sTpMsg = "0"

            oAguarde.Display("Aguardando Resposta do UltraCard")

            With oDados
                .codigoCliente = strPar.sCartao

                ' Dependant and subsidy codes go through CInt only when present. A non-numeric
                ' value throws, which the Catch reports as -999.
                If Not String.IsNullOrEmpty(strPar.strDadosPadrao.sCOD_DEPENDENTE) Then
                    .codigoDependente = CInt(strPar.strDadosPadrao.sCOD_DEPENDENTE)
                End If

                If Not String.IsNullOrEmpty(strPar.strDadosPadrao.sCOD_SUBSIDIO) Then
                    .codigoSubsidio = CInt(strPar.strDadosPadrao.sCOD_SUBSIDIO)
                End If

                .vendaEntrega = strPar.strDadosPadrao.bEntrega
                .versao = 2

                ' The product array grows by one slot per item, so 3 items give lengths 1, 2 and
                ' 3, and each new product sits at index iQtde - 1. If there are no items, produtos
                ' stays Nothing.
                For Each ItemPadrao As ClassPBM.MedicamentoPadrao In strPar.strItemPadrao
                    If .produtos Is Nothing Then
                        iQtde = 1
                    Else
                        iQtde = .produtos.Length + 1
                    End If

                    Array.Resize(.produtos, iQtde)
                    .produtos(iQtde - 1) = New wsUltraCardV2.ProdutoV2

                    With .produtos(iQtde - 1)
                        ' Prescription data is sent only under subsidy code 200, which needs an
                        ' explicit sCOD_SUBSIDIO because the default is 0. It is taken from the
                        ' first item processed, since later items find conselhoPrescritor already
                        ' filled. Type "1" maps to CRM, "2" to CRO, and every other value to CRMV.
                        If oDados.codigoSubsidio = 200 AndAlso String.IsNullOrEmpty(oDados.conselhoPrescritor) Then
                            oDados.conselhoPrescritor = ItemPadrao.strReceita.sTIPOPRESCRITOR

                            If oDados.conselhoPrescritor = "1" Then
                                oDados.conselhoPrescritor = "CRM"
                            ElseIf oDados.conselhoPrescritor = "2" Then
                                oDados.conselhoPrescritor = "CRO"
                            Else
                                oDados.conselhoPrescritor = "CRMV"
                            End If

                            oDados.dataReceita = _oData.SToD(ItemPadrao.strReceita.sDATARECEITA)
                            oDados.estadoConselhoPrescritor = ItemPadrao.strReceita.sUFPRESCRITOR
                            oDados.numeroRegistroPrescritor = CInt(ItemPadrao.strReceita.sNUMPRESCRITOR)
                        End If

                        ' The EAN and the group code are converted with CLng and CInt. An empty or
                        ' non-numeric value throws, the whole request is abandoned, and the result
                        ' is -999.
                        .codigoBarra = CLng(ItemPadrao.sCodEAN)
                        .descricao = ItemPadrao.sDscPrd

                        If Not String.IsNullOrEmpty(ItemPadrao.sCodFab) Then
                            .codigoFabricante = CInt(ItemPadrao.sCodFab)
                            .fabricante = ItemPadrao.sDscFab
                        End If

                        .idGrupoProduto = CInt(ItemPadrao.sGrupo)
                        .precoBrutoLoja = CDbl(ItemPadrao.dVlrPrcAtUnit)
                        .precoLiquidoLoja = CDbl(ItemPadrao.dVlrPrdDscUnit)
                        .quantidade = CDbl(ItemPadrao.dQtdSolicitada)
                        ' The store subtotal is computed by Arredondar from the net unit price and
                        ' the requested quantity. This is the same helper WS_SolicitarAutorizacao
                        ' uses for the gross value.
                        .subTotalLiquidoLoja = CDbl(Almevik.ProPublicas.Arredondar("V", .precoLiquidoLoja, .quantidade, "", "S"c))
                        .porcentagemDesconto = CDbl(ItemPadrao.dDescontoPercentualEnviado)
                    End With
                Next
            End With

            oXML.InnerXml = Gerar(WS._estabelecimento)
            If Not String.IsNullOrEmpty(oXML.InnerXml) Then
                stRetorno = ConverterToUTF8(oXML.InnerXml)
            Else
                stRetorno = ""
            End If

            ' A fresh element is created before serializing the request, so the identity XML set
            ' just above cannot mix with it.
            oXML = New XmlDocument().CreateElement("XML")
            oXML.InnerXml = Gerar(oDados)
            If Not String.IsNullOrEmpty(oXML.InnerXml) Then
                stRetorno &= ControlChars.CrLf & "      " & ConverterToUTF8(oXML.InnerXml)
            Else
                stRetorno = ""
            End If

            ClassPBM.CriaLog("AC >> WS (" & _oData.DToCT(Date.Now) & ")" & ControlChars.CrLf & _
           "   >> executarSolicitarAutorizacao" & ControlChars.CrLf & _
                       "      " & stRetorno, "Y", _sTerminal, "U")


            If Not String.IsNullOrEmpty(stRetorno) Then
                stRetorno = DebugConteudo("ultracard_executarSolicitarAutorizacao.xml")
                If stRetorno <> String.Empty Then
                    oRetorno = New wsUltraCardV2.AutorizacaoResponseV2()
                    oRetorno = GerarClasse(Of wsUltraCardV2.AutorizacaoResponseV2)(stRetorno, oRetorno)
                Else
                    oRetorno = WS._wsr.executarSolicitarAutorizacao(WS._estabelecimento, oDados)
                End If

                oAguarde.sTpMsg = "4"

                oAguarde.Display("Verificando Retorno do UltraCard")

                oXML.InnerXml = Gerar(CType(oRetorno, wsUltraCardV2.AutorizacaoResponseV2))
                If Not String.IsNullOrEmpty(oXML.InnerXml) Then
                    stRetorno = ConverterToUTF8(oXML.InnerXml)
                Else
                    stRetorno = ""
                End If

                ClassPBM.CriaLog("WS >> AC (" & _oData.DToCT(Date.Now) & ")" & ControlChars.CrLf & _
                       "   " & stRetorno, "Y", _sTerminal, "U")

                strRetorno.sStatus = "0"
                strRetorno.sMsg = ""

            Else
                strRetorno.bTrnOk = False
                strRetorno.sMsg = "-400 - Erro ao Gerar XML"
            End If

        Catch ex As Exception
            strRetorno.bTrnOk = False
            strRetorno.sMsg = "(-999) - Exception" & ControlChars.Cr & ControlChars.Cr & PegarMensagemEx(ex.Message)
            oRetorno = Nothing
            ClassPBM.CriaLog("WS >> AC (" & _oData.DToCT(Date.Now) & ")" & ControlChars.CrLf & _
                       "      (Exception: " & ex.Message & ")", "Y", _sTerminal, "U")

        Finally
            oAguarde.sTpMsg = "3"

        End Try

        COMSolicitarAutorizacao = oRetorno

    End Function

#Region "WS_Metodos"
    ''' <summary>
    ''' Closes the transaction. It sends whether the receipt was printed, the authorization NSU and
    ''' the customer password, all taken from strRetorno, and returns the service response.
    ''' WS_ConfirmarTransacao reads the final NSU from that response.
    ''' </summary>
    Private Shared Function COMEncerrarTransacao(ByVal oAguarde As FormAguarde,
                                                ByRef strRecebimento As ClassPBM.Recebimento,
                                                ByRef strRetorno As ClassPBM.ConfirmacaoAutorizacao) As Object
        Dim oDados As wsUltraCardV2.EncerrarTransacaoRequestV2 = New wsUltraCardV2.EncerrarTransacaoRequestV2
        Dim oXML As XmlElement = New XmlDocument().CreateElement("XML")
        Dim oRetorno As Object = Nothing
        Dim stRetorno As String = ""

        oRetorno = Nothing

        Try
            oAguarde.sTpMsg = "999"

            oAguarde.Display("Aguardando Resposta do UltraCard")

            oDados.impressoComSucesso = strRetorno.bImprimiuCpv
            oDados.nsuAutorizacao = strRetorno.sNroAutorizacao
            oDados.senhaCliente = strRetorno.strDadosPadrao.sSenha_Beneficiario

            oXML.InnerXml = Gerar(WS._estabelecimento)
            If Not String.IsNullOrEmpty(oXML.InnerXml) Then
                stRetorno = ConverterToUTF8(oXML.InnerXml)
            Else
                stRetorno = ""
            End If

            oXML.InnerXml = Gerar(oDados)
            If Not String.IsNullOrEmpty(oXML.InnerXml) Then
                stRetorno &= ControlChars.CrLf & "      " & ConverterToUTF8(oXML.InnerXml)
            Else
                stRetorno = ""
            End If

            ClassPBM.CriaLog("AC >> WS (" & _oData.DToCT(Date.Now) & ")" & ControlChars.CrLf & _
           "   >> executarEncerrarTransacao" & ControlChars.CrLf & _
                      "      " & stRetorno, "Y", _sTerminal, "U")


            If Not String.IsNullOrEmpty(stRetorno) Then
                oRetorno = WS._wsr.executarEncerrarTransacao(WS._estabelecimento, oDados)

                oAguarde.sTpMsg = "4"

                oAguarde.Display("Verificando Retorno do UltraCard")

                oXML.InnerXml = Gerar(CType(oRetorno, wsUltraCardV2.EncerrarTransacaoResponse))
                If Not String.IsNullOrEmpty(oXML.InnerXml) Then
                    stRetorno = ConverterToUTF8(oXML.InnerXml)
                Else
                    stRetorno = ""
                End If

                ClassPBM.CriaLog("WS >> AC (" & _oData.DToCT(Date.Now) & ")" & ControlChars.CrLf & _
                       "   " & stRetorno, "Y", _sTerminal, "U")

                strRetorno.bTrnOk = True
                strRetorno.sStatus = "0"
                strRetorno.sMsg = ""

            Else
                strRetorno.bTrnOk = False
                strRetorno.sMsg = "-400 - Erro ao Gerar XML"
            End If

        Catch ex As Exception
            strRetorno.bTrnOk = False
            strRetorno.sMsg = "(-999) - Exception" & ControlChars.Cr & ControlChars.Cr & PegarMensagemEx(ex.Message)
            oRetorno = Nothing
            ClassPBM.CriaLog("WS >> AC (" & _oData.DToCT(Date.Now) & ")" & ControlChars.CrLf & _
                       "      (Exception: " & ex.Message & ")", "Y", _sTerminal, "U")

        Finally
            oAguarde.sTpMsg = "3"

        End Try

        COMEncerrarTransacao = oRetorno

    End Function
    ''' <summary>
    ''' Confirms the sale with the customer code, pre-authorization NSU, coupon number, installment
    ''' count, total value and password taken from strEnvio. Before the call it writes a 40-column
    ''' product section into sComprovante. That section is therefore present even when the service
    ''' call fails, and WS_FecharVenda appends the service's lines after it.
    ''' </summary>
    Private Shared Function COMConfirmarVenda(ByVal oAguarde As FormAguarde, ByRef strEnvio As ClassPBM.Recebimento, ByRef strRetorno As ClassPBM.ConfirmacaoRecebimento) As Object
        Dim oDados As wsUltraCardV2.ConfirmarVendaRequestV2 = New wsUltraCardV2.ConfirmarVendaRequestV2
        Dim oXML As XmlElement = New XmlDocument().CreateElement("XML")
        Dim oRetorno As Object = Nothing
        Dim stRetorno As String = ""

        oRetorno = Nothing

        Try
            oAguarde.sTpMsg = "999"

            oAguarde.Display("Aguardando Resposta do UltraCard")

            oDados.codigoCliente = strEnvio.strDadosPadrao.sCartao
            oDados.nsuPreAutorizacao = strEnvio.sNroAutorizacao
            ' The coupon number must be numeric. CInt throws otherwise, and the Catch reports -999
            ' before the service is called.
            oDados.numeroCupomFiscal = CInt(strEnvio.sNroCupom)
            oDados.numeroParcelas = strEnvio.strDadosPadrao.dQTD_PONTOS
            oDados.valorTotalVenda = strEnvio.strDadosPadrao.dValorAutorizado
            oDados.senhaCliente = strEnvio.strDadosPadrao.sSenha_Beneficiario

            strRetorno.sComprovante = Auxiliares.Publicas.objSTR.PadC(">> P R O D U T O S <<", 40, " "c) & vbCrLf
            strRetorno.sComprovante &= Auxiliares.Publicas.objSTR.Replicate("-", 40) & vbCrLf
            ' The column header is 15 + 10 + 15 = 40 characters wide, matching the centered title
            ' and the dashed rules.
            strRetorno.sComprovante &= "Descricao".PadRight(15) & " Desc (%) " & "Valor".PadLeft(15) & vbCrLf
            strRetorno.sComprovante &= Auxiliares.Publicas.objSTR.Replicate("-", 40) & vbCrLf

            For Each ItemPadrao As ClassPBM.MedicamentoPadrao In strEnvio.strItemPadrao
                ' Each product row is also 40 columns. The description is padded to 30 and cut to
                ' 15 characters, so "DIPIRONA 500MG 10 COMP" becomes "DIPIRONA 500MG ". It is
                ' followed by the discount percentage padded to 8 and the line value (Arredondar
                ' of net unit price and quantity, 2 decimals) padded to 15.
                strRetorno.sComprovante &= ItemPadrao.sDscPrd.Trim.PadRight(30).Substring(0, 15).PadRight(15) & " " & _
                                    Auxiliares.Publicas.objAUX.FormatDec(ItemPadrao.dDescontoPercentualEnviado.ToString(), 2, True).PadLeft(8) & " " & _
                                    Auxiliares.Publicas.objAUX.FormatDec(Almevik.ProPublicas.Arredondar("V", ItemPadrao.dVlrPrdDscUnit.ToString(), ItemPadrao.dQtdSolicitada, "", "S"c), 2, True).PadLeft(15) & vbCrLf
            Next

            strRetorno.sComprovante &= " " & vbCrLf & vbCrLf

            oXML.InnerXml = Gerar(WS._estabelecimento)
            If Not String.IsNullOrEmpty(oXML.InnerXml) Then
                stRetorno = ConverterToUTF8(oXML.InnerXml)
            Else
                stRetorno = ""
            End If

            oXML.InnerXml = Gerar(oDados)
            If Not String.IsNullOrEmpty(oXML.InnerXml) Then
                stRetorno &= ControlChars.CrLf & "      " & ConverterToUTF8(oXML.InnerXml)
            Else
                stRetorno = ""
            End If

            ClassPBM.CriaLog("AC >> WS (" & _oData.DToCT(Date.Now) & ")" & ControlChars.CrLf & _
                      "   >> executarConfirmarVenda" & ControlChars.CrLf & _
                 "      " & stRetorno, "Y", _sTerminal, "U")


            If Not String.IsNullOrEmpty(stRetorno) Then
                oRetorno = WS._wsr.executarConfirmarVenda(WS._estabelecimento, oDados)

                oAguarde.sTpMsg = "4"

                oAguarde.Display("Verificando Retorno do UltraCard")

                oXML.InnerXml = Gerar(CType(oRetorno, wsUltraCardV2.ConfirmarVendaResponseV2))
                If Not String.IsNullOrEmpty(oXML.InnerXml) Then
                    stRetorno = ConverterToUTF8(oXML.InnerXml)
                Else
                    stRetorno = ""
                End If

                ClassPBM.CriaLog("WS >> AC (" & _oData.DToCT(Date.Now) & ")" & ControlChars.CrLf & _
                           "   " & stRetorno, "Y", _sTerminal, "U")

                strRetorno.bTrnOk = True
                strRetorno.sStatus = "0"
                strRetorno.sMsg = ""

            Else
                strRetorno.bTrnOk = False
                strRetorno.sMsg = "-400 - Erro ao Gerar XML"
            End If

        Catch ex As Exception
            strRetorno.bTrnOk = False
            strRetorno.sMsg = "(-999) - Exception" & ControlChars.Cr & ControlChars.Cr & PegarMensagemEx(ex.Message)
            oRetorno = Nothing
            ClassPBM.CriaLog("WS >> AC (" & _oData.DToCT(Date.Now) & ")" & ControlChars.CrLf & _
                       "      (Exception: " & ex.Message & ")", "Y", _sTerminal, "U")

        Finally
            oAguarde.sTpMsg = "3"

        End Try

        COMConfirmarVenda = oRetorno

    End Function

#End Region
#End Region

#End Region

#Region "WS"
    ''' <summary>
    ''' Holds the single shared service client, the establishment identity and the loaded
    ''' configuration. IniciarWS creates them on first use, and ReiniciarWS discards the client.
    ''' Every operation in clsUltraCard sends _estabelecimento with each call.
    ''' </summary>
    Public Class WS
        Private Shared _bHomol As Boolean = False
        ''' <summary>
        ''' Nothing here means "not initialized". IniciarWS checks only this field to decide whether
        ''' to rebuild everything.
        ''' </summary>
        Friend Shared _wsr As wsUltraCardV2.AutorizadorV2WSService = Nothing
        Friend Shared _estabelecimento As wsUltraCardV2.IdentificacaoEstabelecimento = Nothing
        Friend Shared _strCfg01 As WSCfg01
        Private Shared oBinding As System.ServiceModel.BasicHttpBinding = Nothing

        ''' <summary>
        ''' When _wsr already exists, it returns True at once, and wTela and tpConexao are ignored.
        ''' Otherwise it applies the defaults, loads stored configuration over them, points the
        ''' client at the configured URL and fills the identity. A failure, such as a non-numeric
        ''' establishment code, resets the client and is rethrown with a prefix. Callers catch it
        ''' and report it in sMsg.
        ''' </summary>
        Public Shared Function IniciarWS(ByVal wTela As System.Windows.Forms.IWin32Window,
                                         Optional ByVal tpConexao As Auxiliares.Auxiliar.TipoConexao = Auxiliares.Auxiliar.TipoConexao.MySQL) As Boolean
            Dim bRetorno As Boolean = False

            Try
                If _wsr Is Nothing Then
                    clsUltraCard.DefaultDadosWS(_strCfg01)
                    clsUltraCard.BuscarDadosWS(wTela, _strCfg01, clsUltraCard._sSecaoCfg, tpConexao, "RW")

                    _wsr = New wsUltraCardV2.AutorizadorV2WSService
                    _estabelecimento = New wsUltraCardV2.IdentificacaoEstabelecimento

                    _wsr.Url = _strCfg01.sURL

                    _estabelecimento.nomeAdministradora = _strCfg01.sNomeAdministradora
                    _estabelecimento.codigo = CInt(_strCfg01.sCodigoEstabelecimento)
                    _estabelecimento.senha = _strCfg01.sSenhaEstabelecimento

                    ' The log records the URL, administrator and code, but writes a fixed mask in
                    ' place of the password.
                    ClassPBM.CriaLog("IniciarWS (" & clsUltraCard._oData.DToCT(Date.Now) & ")" & ControlChars.CrLf & _
                                     "   URL  : " & _strCfg01.sURL & ControlChars.CrLf & _
                                     "   ADM  : " & _strCfg01.sNomeAdministradora & ControlChars.CrLf & _
                                     "   COD  : " & _strCfg01.sCodigoEstabelecimento & ControlChars.CrLf & _
                                     "   PWD  : " & "****" & ControlChars.CrLf, "Y", clsUltraCard._sTerminal, "U")
                End If

            Catch ex As Exception
                bRetorno = False
                ReiniciarWS()
                Throw New Exception("WS-IniciarWS - " & ControlChars.CrLf & ex.Message)

            Finally
                ' The result is derived from whether a client exists. On the exception path the
                ' rethrow wins anyway, so callers see the exception, not False.
                bRetorno = Not _wsr Is Nothing
            End Try

            IniciarWS = bRetorno
        End Function

        ''' <summary>
        ''' Clears only the client. The identity and configuration stay in memory but are rebuilt by
        ''' the next IniciarWS, because that method tests _wsr alone.
        ''' </summary>
        Friend Shared Sub ReiniciarWS()
            _wsr = Nothing
        End Sub

        ''' <summary>
        ''' Accepts a server certificate only when no SSL policy errors were reported. Its signature
        ''' fits RemoteCertificateValidationCallback.
        ''' </summary>
        Public Shared Function ValidateServerCertificate(ByVal sender As Object,
                                                         ByVal certificate As X509Certificate,
                                                         ByVal chain As X509Chain,
                                                         ByVal sslPolicyErrors As System.Net.Security.SslPolicyErrors) As Boolean
            Return sslPolicyErrors = System.Net.Security.SslPolicyErrors.None
        End Function

        ''' <summary>
        ''' DefaultDadosWS and BuscarDadosWS fill only the first four fields; IniciarWS then uses
        ''' them for the URL and the establishment identity.
        ''' </summary>
        Public Structure WSCfg01
            Public sURL As String
            Public sNomeAdministradora As String
            Public sCodigoEstabelecimento As String
            Public sSenhaEstabelecimento As String
            Public TimeOut As Integer
            Public sConnectionType As String
            Public sProxy As String
            Public sProxyConnection As String
            Public sProxyPassWord As String
            Public sProxyPort As String
            Public sProxyUserName As String
        End Structure
    End Class
#End Region

End Class
