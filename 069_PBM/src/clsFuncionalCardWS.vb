' Drives a card authorization flow against a GraphQL web service in two stages. PreAutorizacao
' collects card, date and time, authorization number and seller from an operator dialog and asks
' the service to price the sale. FecharVenda later confirms that pre-authorized sale and then
' sends the sale data. Each WC_ method starts the shared REST client through WC.IniciarWC, posts a
' query built by Querys.clsquerys through WC.Comunicar, and maps the reply or its first error into
' a ClassPBM return structure. The client, token, configuration and terminal code live in static
' fields, and the public entry points drop the client in their Finally blocks, so the next
' operation reloads its configuration.
Option Explicit On
Imports Auxiliares.Auxiliar
Imports Almevik
Imports RestSharp
Imports RestSharp.Authenticators
Imports System.Collections.Generic
Imports System.Linq
Imports System.IO
Imports System.Security.Cryptography.X509Certificates
Imports System.Net
Imports System.Net.Security
Imports PBM.FuncionalCardWS

Public Class clsFuncionalCardWS
    ''' <summary>
    ''' Shared formatter whose DToCT renders the timestamps written into the log lines of Comunicar
    ''' and IniciarWC.
    ''' </summary>
    Public Shared _oData As New Auxiliares.Data
    ''' <summary>
    ''' Names the configuration section passed to BuscarDadosWC. It also forms the Debug key "PBM
    ''' FuncionalCardWS" that Comunicar reads from online.ini.
    ''' </summary>
    Public Shared ReadOnly _sSecaoCfg As String = "FuncionalCardWS"
    ''' <summary>
    ''' Terminal code used as the log key in each CriaLog call. Each entry point overwrites it only
    ''' when the incoming code is non-blank, so a blank code keeps the previous terminal.
    ''' </summary>
    Public Shared _sTerminal As String = ""
    ''' <summary>
    ''' Passes the URL, Usuario and Senha fields of the given section to ProPublicas.Configuracao,
    ''' using one connection type and mode for all three. IniciarWC calls it with mode "RW" before
    ''' building the client; the token and proxy fields are not touched here.
    ''' </summary>
    Public Shared Sub BuscarDadosWC(ByVal wTela As IWin32Window, ByRef strCfg As WC.WSCfg, ByVal sSecao As String, ByVal sTipoConexao As TipoConexao, ByVal sGravarLer As String)
        Call ProPublicas.Configuracao(wTela, sSecao, "URL", strCfg.sURL, ProPublicas.ConfiguracaoEnum.ModuloSistemaOnLineWC, , , sTipoConexao, sGravarLer)
        Call ProPublicas.Configuracao(wTela, sSecao, "Usuario", strCfg.sUsuario, ProPublicas.ConfiguracaoEnum.ModuloSistemaOnLineWC, , , sTipoConexao, sGravarLer)
        Call ProPublicas.Configuracao(wTela, sSecao, "Senha", strCfg.sSenha, ProPublicas.ConfiguracaoEnum.ModuloSistemaOnLineWC, , , sTipoConexao, sGravarLer)
    End Sub
    ''' <summary>
    ''' Shows both texts joined with no separator in a modal FormMsg owned by wTela; when both are
    ''' null or empty, a fixed text is shown instead. Display exceptions are swallowed, and the
    ''' Finally block disposes the dialog and lets pending window messages run through
    ''' Application.DoEvents.
    ''' </summary>
    Public Shared Sub DisplayMsgPBM(ByVal wTela As IWin32Window, ByVal sMsg1 As String, ByVal sMsg2 As String)
        Dim oDialog As FormMsg = Nothing

        Try
            oDialog = New FormMsg
            If (String.IsNullOrEmpty(sMsg1) AndAlso (String.IsNullOrEmpty(sMsg2))) Then
                sMsg1 = "(PBM) Sem Resposta"
            End If
            oDialog.rtMensagem.Text = sMsg1 & sMsg2
            oDialog.ShowDialog(wTela)
        Catch ex As Exception

        Finally
            If (oDialog IsNot Nothing) Then
                oDialog.Dispose()
                Application.DoEvents()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Resets the configuration to the first endpoint with blank user, password and token. When the
    ''' relative path ..\..\FormEvteVik.vb exists from the current directory, a second endpoint and
    ''' fixed credentials replace those values.
    ''' </summary>
    Public Shared Sub DefaultDadosWC(ByRef strCfg As WC.WSCfg)
        strCfg.sURL = "https://stores.funcionalmais.com/graphql"
        strCfg.sUsuario = ""
        strCfg.sSenha = ""
        strCfg.sToken = ""
        If (System.IO.File.Exists("..\..\FormEvteVik.vb")) Then
            strCfg.sURL = "https://stores-hml.funcionalmais.com/graphql"
            strCfg.sUsuario = "<USUARIO>"
            strCfg.sSenha = "<SENHA>"
        End If
    End Sub

    ''' <summary>
    ''' Closes a pre-authorized sale in two requests: WC_FecharVenda confirms it, and only when that
    ''' returns True does WC_DadosVenda send the sale data, so the result is True only if both
    ''' succeed. bTrnOk is cleared first so that an early exception leaves a failed result. The
    ''' Finally block stops the waiting form and drops the REST client whatever happens.
    ''' </summary>
    Public Shared Function FecharVenda(ByVal oAguarde As FormAguarde, ByVal strPar As ClassPBM.Recebimento, ByRef strRetorno As ClassPBM.ConfirmacaoRecebimento) As Boolean
        Dim sLinhaLog As New String("")
        Dim sMsgLog As New String("")
        Dim bRet As Boolean = False

        Try
            oAguarde._iTimeOut = -999
            oAguarde._sMsgPadrao = "Aguardando Envio de Fechamento de Venda"
            oAguarde.sTpMsg = "999"
            oAguarde.Start()
            strRetorno.bTrnOk = False
            If (Not String.IsNullOrEmpty(strPar.sCodTerminal)) Then
                _sTerminal = strPar.sCodTerminal.Trim
            End If
            bRet = clsFuncionalCardWS.WC_FecharVenda(strPar, strRetorno, oAguarde)
            If (bRet) Then
                bRet = WC_DadosVenda(strPar, strRetorno, oAguarde)
            End If
        Catch ex As Exception
            strRetorno.bTrnOk = False
            strRetorno.sMsg = "Erro FecharVenda - " & ex.Message
        Finally
            Call oAguarde.subStop()
            Call WC.ReiniciarWC()
        End Try
        Return (bRet)
    End Function
    ''' <summary>
    ''' Collapses runs of blanks for the request log line in Comunicar. For each width from 10 down
    ''' to 2, the text from objSTR.Space(j) is replaced by a single space, widest first, so a long
    ''' run is cut down in large steps before narrower widths are tried.
    ''' </summary>
    Public Shared Function LimparSpaces(ByVal sDados As String) As String
        Dim j As Integer
        Dim sRet As String = sDados
        Dim sSpace As String

        For j = 10 To 2 Step -1
            sSpace = Auxiliares.Publicas.objSTR.Space(j)
            sRet = sRet.Replace(sSpace, " ")
        Next
        Return sRet
    End Function
    ''' <summary>
    ''' Asks the operator for card, date and time, authorization number and seller in a dialog owned
    ''' by the waiting form, then copies the trimmed texts into strEnvio and sends them through
    ''' WC_PreAutorizacao. If the dialog ends with anything but OK, Exit Try skips the request. The
    ''' Finally block still stops the waiting form and resets the client, and False is returned with
    ''' strRetorno left as received.
    ''' </summary>
    Public Shared Function PreAutorizacao(ByVal oAguarde As FormAguarde, ByVal strEnvio As ClassPBM.Solicitacao, ByRef strRetorno As ClassPBM.ConfirmacaoAutorizacao) As Boolean
        Dim oDialog As FormFuncionalCardWSCapturaPreAutorizacao = Nothing
        Dim bRet As Boolean = False

        Try
            If (Not String.IsNullOrEmpty(strEnvio.sCodTerminal)) Then
                _sTerminal = strEnvio.sCodTerminal.Trim
            End If
            oAguarde._iTimeOut = -999
            oAguarde._sMsgPadrao = "Aguardando Operador (Dados da Autorização)"
            oAguarde.sTpMsg = "3"
            oAguarde.Start()
            oDialog = New FormFuncionalCardWSCapturaPreAutorizacao
            If (oDialog.ShowDialog(oAguarde) = DialogResult.OK) Then
                With oDialog
                    strEnvio.strDadosPadrao.sCartao = .TextBoxCartao.Text.Trim
                    strEnvio.strDadosPadrao.sData = .MaskedTextBoxDataHoraPV.Text.Trim
                    strEnvio.sNroAutorizacao = .AutorizacaoMaskedTextBox.Text.Trim
                    strEnvio.sCodVendedorSistema = .VendedorTextBox.Text.Trim
                End With
            Else
                Exit Try
            End If
            bRet = WC_PreAutorizacao(strEnvio, strRetorno, oAguarde)
        Catch ex As Exception
            strRetorno.bTrnOk = False
            strRetorno.sMsg = "Erro PreAutorizacao - " & ex.Message
        Finally
            Call oAguarde.subStop()
            Call WC.ReiniciarWC()
        End Try
        Return (bRet)
    End Function
    ''' <summary>
    ''' Sends the Sales_updateInvoiceCode request built from strPar and strRetorno. It succeeds only
    ''' when the reply has no errors, carries that field and reports statusCode 0. A Nothing reply
    ''' leaves bTrnOk unchanged and returns False.
    ''' </summary>
    Public Shared Function WC_DadosVenda(ByVal strPar As ClassPBM.Recebimento, ByRef strRetorno As ClassPBM.ConfirmacaoRecebimento, ByVal oAguarde As FormAguarde) As Boolean
        Dim RetornoOBJ As JSON.cls_Retorno.Rootobject = Nothing
        Dim sLinhaLog As New String("")
        Dim bRet As Boolean = False

        Try
            oAguarde._iTimeOut = -999
            oAguarde._sMsgPadrao = "Aguardando FuncionalCardWS"
            oAguarde.sTpMsg = "999"
            oAguarde.Display("Verificando Configurações Para FuncionalCardWS")
            oAguarde.Start()
            If (Not String.IsNullOrEmpty(strPar.sCodTerminal)) Then
                _sTerminal = strPar.sCodTerminal.Trim
            End If
            oAguarde.Display("Iniciando Serviço (FuncionalCardWS)")
            If (WC.IniciarWC(oAguarde)) Then
                oAguarde.Display("Enviando Solicitação (FuncionalCardWS)")
                RetornoOBJ = WC.Comunicar(enumFuncionalCardWS_METODOS.Sales_updateInvoiceCode, Querys.clsquerys.Sales_updateInvoiceCode(strPar, strRetorno))
                If (RetornoOBJ IsNot Nothing) Then
                    ' The checks run in this order so that each member is read only after its
                    ' parent is known to exist.
                    strRetorno.bTrnOk = ((RetornoOBJ.errors Is Nothing) AndAlso (RetornoOBJ.data IsNot Nothing) AndAlso (RetornoOBJ.data.Sales_updateInvoiceCode IsNot Nothing))
                    If (strRetorno.bTrnOk) Then
                        strRetorno.bTrnOk = (RetornoOBJ.data.Sales_updateInvoiceCode.statusCode = 0)
                        If (Not strRetorno.bTrnOk) Then
                            strRetorno.sMsg = "Não Foi Possível enviar Dados da Venda"
                        End If
                    Else
                        If (RetornoOBJ.errors IsNot Nothing) Then
                            ' Only the first error is reported, with "Erro Desconhecido" when its
                            ' message is null. Errors built by InterpretaRespostaWS have no
                            ' locations, so they show the message alone, without line and column.
                            strRetorno.sMsg = If(RetornoOBJ.errors(0).message, "Erro Desconhecido")
                            If (RetornoOBJ.errors(0).locations IsNot Nothing) Then
                                strRetorno.sMsg &= vbCrLf & "Linha: " & RetornoOBJ.errors(0).locations(0).line.ToString & vbCrLf & "Coluna: " & RetornoOBJ.errors(0).locations(0).column.ToString & vbCrLf
                            End If
                        End If
                    End If
                    bRet = strRetorno.bTrnOk
                End If
            Else
                strRetorno.bTrnOk = False
                strRetorno.sMsg = "Erro [IniciarWC]"
            End If
        Catch ex As Exception
            strRetorno.bTrnOk = False
            strRetorno.sMsg = "Erro WC_DadosVenda - " & ex.Message
        End Try
        Return (bRet)
    End Function
    ''' <summary>
    ''' Confirms the pre-authorized sale. The reply is accepted only when it has no errors, a
    ''' non-empty product list, a totalValue above zero and at least one product with statusCode 0.
    ''' strPar is ByRef because the confirmation time is written back into it, and FecharVenda then
    ''' passes strPar to WC_DadosVenda.
    ''' </summary>
    Public Shared Function WC_FecharVenda(ByRef strPar As ClassPBM.Recebimento, ByRef strRetorno As ClassPBM.ConfirmacaoRecebimento, ByVal oAguarde As FormAguarde) As Boolean
        Dim sRetornoTx As String = Nothing
        Dim ConfirmaVenda As JSON.cls_Retorno.Rootobject = Nothing
        Dim sLinhaLog As New String("")
        Dim bRet As Boolean = False

        Try
            oAguarde._iTimeOut = -999
            oAguarde._sMsgPadrao = "Aguardando Fechar Venda"
            oAguarde.sTpMsg = "999"
            oAguarde.Display("Verificando Configurações Para FuncionalCardWS")
            oAguarde.Start()
            If (Not String.IsNullOrEmpty(strPar.sCodTerminal)) Then
                _sTerminal = strPar.sCodTerminal.Trim
            End If
            oAguarde.Display("Iniciando Serviço (FuncionalCardWS)")
            If (WC.IniciarWC(oAguarde)) Then
                oAguarde.Display("Enviando Solicitação (FuncionalCardWS)")
                ConfirmaVenda = WC.Comunicar(enumFuncionalCardWS_METODOS.Sales_confirmPreAuthorizedSale, Querys.clsquerys.Sales_confirmPreAuthorizedSale(strPar))
                If (ConfirmaVenda IsNot Nothing) Then
                    strRetorno.bTrnOk = ((ConfirmaVenda.errors Is Nothing) AndAlso (ConfirmaVenda.data IsNot Nothing) AndAlso (ConfirmaVenda.data.Sales_confirmPreAuthorizedSale IsNot Nothing) AndAlso (ConfirmaVenda.data.Sales_confirmPreAuthorizedSale.products IsNot Nothing))
                    If (strRetorno.bTrnOk) Then
                        strRetorno.bTrnOk = (ConfirmaVenda.data.Sales_confirmPreAuthorizedSale.products.Count > 0)
                        ' Null becomes empty so the status text below can be appended to a string
                        ' and compared with empty.
                        strRetorno.sMsg = If(strRetorno.sMsg, "")
                        If (Not strRetorno.bTrnOk) Then
                            strRetorno.sMsg = "Não Foi Possível Confirmar Pré-Autorização" & vbCrLf & "(Sem Produtos na Autorização)"
                        Else
                            strRetorno.bTrnOk = CBool(ConfirmaVenda.data.Sales_confirmPreAuthorizedSale.totalValue.HasValue AndAlso ConfirmaVenda.data.Sales_confirmPreAuthorizedSale.totalValue > 0)
                            If (Not strRetorno.bTrnOk) Then
                                strRetorno.sMsg = "Não Foi Possível Confirmar Pré-Autorização" & vbCrLf & "(Total Inválido)"
                            End If
                        End If
                        ' On any failure, a non-blank status message is appended together with its
                        ' code. For example, an empty product list with statusCode 5 and
                        ' statusMessage " X " yields the "(Sem Produtos na Autorização)" text,
                        ' then "Codigo:5" and "Mensagem:X" on their own lines.
                        If (Not strRetorno.bTrnOk) Then
                            ConfirmaVenda.data.Sales_confirmPreAuthorizedSale.statusMessage = If(ConfirmaVenda.data.Sales_confirmPreAuthorizedSale.statusMessage, "").Trim
                            If (ConfirmaVenda.data.Sales_confirmPreAuthorizedSale.statusMessage <> "") Then
                                strRetorno.sMsg &= (If((strRetorno.sMsg <> ""), vbCrLf, "")) & "Codigo:" & ConfirmaVenda.data.Sales_confirmPreAuthorizedSale.statusCode.ToString & vbCrLf & "Mensagem:" & ConfirmaVenda.data.Sales_confirmPreAuthorizedSale.statusMessage
                            End If
                        End If
                    Else
                        If (ConfirmaVenda.errors IsNot Nothing) Then
                            strRetorno.sMsg = If(ConfirmaVenda.errors(0).message, "Erro Desconhecido")
                            If (ConfirmaVenda.errors(0).locations IsNot Nothing) Then
                                strRetorno.sMsg &= vbCrLf & "Linha: " & ConfirmaVenda.errors(0).locations(0).line.ToString & vbCrLf & "Coluna: " & ConfirmaVenda.errors(0).locations(0).column.ToString & vbCrLf
                            End If
                        End If
                    End If
                    ' On success, the authorization id, receipt and sale time are taken from the
                    ' reply. Each "@" in the receipt becomes CRLF, and createdAt is converted with
                    ' DToCT into strPar.
                    If (strRetorno.bTrnOk) Then
                        strRetorno.sNroAutorizacao = ConfirmaVenda.data.Sales_confirmPreAuthorizedSale.authorizationID
                        strPar.strDadosPadrao.sData = Auxiliares.Publicas.objDATA.DToCT(ConfirmaVenda.data.Sales_confirmPreAuthorizedSale.createdAt)
                        strRetorno.sNroAutorizacao = ConfirmaVenda.data.Sales_confirmPreAuthorizedSale.authorizationID
                        strRetorno.sComprovante = If(ConfirmaVenda.data.Sales_confirmPreAuthorizedSale.receipt, "")
                        strRetorno.sComprovante = strRetorno.sComprovante.Replace("@", vbCrLf)

                        ' Even with a valid total, the sale fails when every returned product has
                        ' a non-zero statusCode.
                        Dim iProdutos As Integer = 0
                        For Each oProduto As JSON.cls_Retorno.Product In ConfirmaVenda.data.Sales_confirmPreAuthorizedSale.products
                            If (oProduto.statusCode = 0) Then
                                iProdutos += 1
                            End If
                        Next
                        If (iProdutos = 0) Then
                            strRetorno.bTrnOk = False
                            strRetorno.sMsg = "Autorização Inválida" & vbCrLf & "(Sem Produtos Válidos no Retorno da Confirmação)"
                        End If
                    End If
                    bRet = strRetorno.bTrnOk
                End If
            Else
                strRetorno.bTrnOk = False
                strRetorno.sMsg = "Erro [IniciarWC]"
            End If
        Catch ex As Exception
            strRetorno.bTrnOk = False
            strRetorno.sMsg = "Erro WC_FecharVenda - " & ex.Message
        End Try
        Return bRet
    End Function
    ''' <summary>
    ''' Sends the Sales_transaction request, which makes Comunicar fetch a fresh token, and accepts
    ''' a reply with no errors, a non-empty product list and a totalValue above zero. On success it
    ''' fills the sale totals and one MedicamentoPadrao entry per returned product, and it requires
    ''' at least one product with statusCode 0. Rejected products are listed in sMsg even when the
    ''' result stays True.
    ''' </summary>
    Public Shared Function WC_PreAutorizacao(ByVal strPar As ClassPBM.Solicitacao, ByRef strRetorno As ClassPBM.ConfirmacaoAutorizacao, ByVal oAguarde As FormAguarde) As Boolean
        Dim sRetornoTx As String = Nothing
        Dim PreAuto As JSON.cls_Retorno.Rootobject = Nothing
        Dim sLinhaLog As New String("")
        Dim bRet As Boolean = False

        Try
            oAguarde._iTimeOut = -999
            oAguarde._sMsgPadrao = "Aguardando Buscando Autorização"
            oAguarde.sTpMsg = "999"
            oAguarde.Display("Verificando Configurações Para FuncionalCardWS")
            oAguarde.Start()
            If (Not String.IsNullOrEmpty(strPar.sCodTerminal)) Then
                _sTerminal = strPar.sCodTerminal.Trim
            End If
            oAguarde.Display("Iniciando Serviço (FuncionalCardWS)")
            If (WC.IniciarWC(oAguarde)) Then
                oAguarde.Display("Enviando Solicitação (FuncionalCardWS)")
                PreAuto = WC.Comunicar(enumFuncionalCardWS_METODOS.Sales_transaction, Querys.clsquerys.Sales_transaction(strPar))
                If (PreAuto IsNot Nothing) Then
                    strRetorno.bTrnOk = ((PreAuto.errors Is Nothing) AndAlso (PreAuto.data IsNot Nothing) AndAlso (PreAuto.data.Sales_transaction IsNot Nothing) AndAlso (PreAuto.data.Sales_transaction.products IsNot Nothing))
                    If (strRetorno.bTrnOk) Then
                        strRetorno.bTrnOk = (PreAuto.data.Sales_transaction.products.Count > 0)
                        If (Not strRetorno.bTrnOk) Then
                            strRetorno.sMsg = "Autorização Inválida" & vbCrLf & "(Sem Produtos na Autorização)"
                        Else
                            strRetorno.bTrnOk = CBool(PreAuto.data.Sales_transaction.totalValue.HasValue AndAlso PreAuto.data.Sales_transaction.totalValue > 0)
                            If (Not strRetorno.bTrnOk) Then
                                strRetorno.sMsg = "Autorização Inválida" & vbCrLf & "(Total Inválido)"
                            End If
                        End If
                    Else
                        If (PreAuto.errors IsNot Nothing) Then
                            strRetorno.sMsg = If(PreAuto.errors(0).message, "Erro Desconhecido")
                            If (PreAuto.errors(0).locations IsNot Nothing) Then
                                strRetorno.sMsg &= vbCrLf & "Linha: " & PreAuto.errors(0).locations(0).line.ToString & vbCrLf & "Coluna: " & PreAuto.errors(0).locations(0).column.ToString & vbCrLf
                            End If
                        End If
                    End If
                    If (strRetorno.bTrnOk) Then
                        ' The sale total and the card-paid value come from the reply. The
                        ' authorization number, card, seller and date are copied from the
                        ' operator's input in strPar, not from the service.
                        strRetorno.dValorVenda = CDec(PreAuto.data.Sales_transaction.totalValue)
                        strRetorno.dVlrPbm = CDec(PreAuto.data.Sales_transaction.cardPaidValue)
                        strRetorno.sNroAutorizacao = strPar.sNroAutorizacao
                        strRetorno.sCartao = strPar.strDadosPadrao.sCartao
                        strRetorno.sVendedor = strPar.sCodVendedorSistema
                        strRetorno.strDadosPadrao.sData = strPar.strDadosPadrao.sData
                        ' A new list replaces any items strRetorno already held.
                        strRetorno.strItemPadrao = New List(Of ClassPBM.MedicamentoPadrao)
                        Dim oItem As ClassPBM.MedicamentoPadrao
                        Dim iProdutos As Integer = 0
                        Dim sProdErro As String = ""
                        For Each oProduto As JSON.cls_Retorno.Product In PreAuto.data.Sales_transaction.products
                            oItem = Nothing
                            If (oProduto.statusCode = 0) Then
                                iProdutos += 1
                                oItem.sCodEAN = oProduto.ean
                                oItem.sDscPrd = oProduto.description
                                oItem.sCodVendedorSistema = strPar.sCodVendedorSistema
                                oItem.dQtdAutorizada = CDec(oProduto.quantity)
                                oItem.dVlrPrcAtUnit = oProduto.maxConsumerPrice
                                oItem.dVlrPrdLiq = ProPublicas.Arredondar("V", oProduto.unitPrice, 1, "", "S")
                                ' The gross value uses the max consumer price before it is
                                ' reformatted on the next line. The unit discount and the
                                ' percentage use the value after formatting to
                                ' ProPublicas.iCasasVlr decimals.
                                oItem.dVlrPrdBruto = ProPublicas.Arredondar("V", oItem.dVlrPrcAtUnit, oItem.dQtdAutorizada, "", "S")
                                oItem.dVlrPrcAtUnit = CDec(Auxiliares.Publicas.objAUX.FormatDec(CStr(oItem.dVlrPrcAtUnit), ProPublicas.iCasasVlr, True))
                                ' The discount is the gap between the max consumer price and the
                                ' price charged. For example, maxConsumerPrice 50 and unitPrice 40
                                ' give 10 per unit and (1 - 40/50) * 100 = 20 percent.
                                oItem.dDescontoValorUnit = oItem.dVlrPrcAtUnit - oProduto.unitPrice
                                oItem.dDescontoValor = ProPublicas.Arredondar("V", oItem.dDescontoValorUnit, oItem.dQtdAutorizada, "", "S")
                                oItem.dDescontoPercentual = ProPublicas.Arredondar("V", 1, ((1 - (oProduto.unitPrice / oItem.dVlrPrcAtUnit)) * 100), "", "S")
                                ' Prescription data is filled only when the prescriber has a
                                ' registerNumber above zero. The date text has its hyphens
                                ' removed, and the register number is stored as text.
                                If ((oProduto.medicalPrescription IsNot Nothing) AndAlso (oProduto.medicalPrescription.prescriber IsNot Nothing)) AndAlso (oProduto.medicalPrescription.prescriber.registerNumber > 0) Then
                                    oItem.strReceita = Nothing
                                    oItem.sObrigaReceita = "S"
                                    oItem.dQtdPrescrita = CDec(oProduto.medicalPrescription.quantity)
                                    oItem.strReceita.sDATARECEITA = oProduto.medicalPrescription.date.Replace("-", "")
                                    oItem.strReceita.sNUMPRESCRITOR = CStr(oProduto.medicalPrescription.prescriber.registerNumber)
                                    oItem.strReceita.sTIPOPRESCRITOR = oProduto.medicalPrescription.prescriber.council
                                    oItem.strReceita.sUFPRESCRITOR = oProduto.medicalPrescription.prescriber.stateAbbr
                                End If
                            Else
                                ' The EAN is padded to 14 columns so the description lines up.
                                ' Each rejected product adds its own line to the text.
                                sProdErro &= If(sProdErro <> String.Empty, vbCrLf, "") & If(oProduto.ean, "").PadRight(14) & " " & oProduto.description
                            End If
                            ' Add runs for accepted and rejected products alike, so the list has
                            ' one entry per returned product.
                            strRetorno.strItemPadrao.Add(oItem)
                        Next
                        ' The totals and items above stay filled even when this check turns the
                        ' result to False.
                        If (iProdutos = 0) Then
                            strRetorno.bTrnOk = False
                            strRetorno.sMsg = "Autorização Inválida" & vbCrLf & "(Sem Produtos Válidos na Autorização)"
                        End If
                        ' Rejected products are reported after any failure message. With at least
                        ' one accepted product, the result stays True and sMsg carries only this
                        ' list.
                        If (sProdErro <> String.Empty) Then
                            strRetorno.sMsg &= If(strRetorno.sMsg <> String.Empty, vbCrLf, "") & "Produtos Não Autorizados" & vbCrLf & sProdErro
                        End If
                    End If
                    bRet = strRetorno.bTrnOk
                End If
            Else
                strRetorno.bTrnOk = False
                strRetorno.sMsg = "Erro [IniciarWC]"
            End If
        Catch ex As Exception
            strRetorno.bTrnOk = False
            strRetorno.sMsg = "Erro WC_PreAutorizacao - " & ex.Message
        End Try
        Return bRet
    End Function
    ''' <summary>
    ''' Holds the connection state shared by every request: the configuration loaded by IniciarWC,
    ''' the cached bearer token and the RestClient. ReiniciarWC drops the client but keeps the
    ''' token, so a later operation can reuse a token obtained by an earlier one.
    ''' </summary>
    Public Class WC
        Friend Shared _strWSCfg As WSCfg
        ''' <summary>
        ''' Empty means no token is cached, and Comunicar then requests one before the actual call.
        ''' </summary>
        Public Shared _sTOKEN As String = ""
        Friend Shared _hrFuncionalCardWS As RestClient = Nothing
        Friend Shared _oJSON As New Auxiliares.clsXMLJSonClass
        ''' <summary>
        ''' Connection settings; BuscarDadosWC fills the URL, user and password fields.
        ''' </summary>
        Public Structure WSCfg
            Public sURL As String 'FuncionalCardWS
            Public sUsuario As String 'FuncionalCardWS
            Public sSenha As String 'FuncionalCardWS
            Public sToken As String 'Token
            Public TimeOut As Integer
            Public sConnectionType As String
            Public sProxy As String
            Public sProxyConnection As String
            Public sProxyPassWord As String
            Public sProxyPort As String
            Public sProxyUserName As String
        End Structure
        ''' <summary>
        ''' Posts one GraphQL query as a JSON body with a query property and returns the parsed
        ''' reply, getting a bearer token first when none is cached. When the token call fails, that
        ''' call's reply with its errors is returned and the actual query is never sent. An
        ''' exception becomes a Rootobject with one error through InterpretaRespostaWS.
        ''' </summary>
        Public Shared Function Comunicar(ByVal enumFuncao As enumFuncionalCardWS_METODOS, ByVal sDadosEnvio As String) As JSON.cls_Retorno.Rootobject
            Dim hr As IRestResponse
            Dim request As New RestRequest("/", Method.POST)
            Dim ret As JSON.cls_Retorno.Rootobject = Nothing
            Dim sCaminho As String
            Dim sRet As String = ""

            Try
                Dim sLOG As String = "N"
                ' The Debug flag comes from online.ini in the current directory. It defaults to
                ' "N", and only "S" turns on the reply-file override.
                Call Auxiliares.Publicas.objINI.VarInis("Debug", "PBM " & _sSecaoCfg, sLOG, Path.Combine(Environment.CurrentDirectory, "online.ini"), "R")
                ' Every pre-authorization starts from a fresh token, while the other methods reuse
                ' the one cached in _sTOKEN.
                If (enumFuncao = enumFuncionalCardWS_METODOS.Sales_transaction) Then
                    _sTOKEN = ""
                End If
                If (String.IsNullOrEmpty(_sTOKEN)) Then
                    ' The debug override file for the token call is PBM_C_TOKEN.TXT.
                    sCaminho = "PBM_" & "C".ToString & "_TOKEN.TXT"
                    ' _sTOKEN briefly holds the token query text and is cleared before Execute. It
                    ' is non-empty afterwards only if the reply carries data.createToken.
                    _sTOKEN = Querys.clsquerys.createToken
                    ' For the token exchange, only the method name and the status code are logged,
                    ' so neither the token query nor the returned token reaches the log.
                    Call ClassPBM.CriaLog("Comunicar: " & vbCrLf & "   " & _oData.DToCT(Date.Now) & " >> " & enumFuncionalCardWS_METODOS.createToken.ToString & vbCrLf, "K", _sTerminal, "C")
                    request.AddJsonBody(New With {.query = _sTOKEN})
                    _sTOKEN = ""
                    hr = _hrFuncionalCardWS.Execute(request)
                    sRet = hr.Content
                    Call ClassPBM.CriaLog("   " & _oData.DToCT(Date.Now) & " << (" & hr.StatusCode.ToString & ")" & vbCrLf, "K", _sTerminal, "C")
                    ' With Debug set to "S", an existing PBM_C_<method>.TXT file in the working
                    ' directory replaces the server's reply. The real reply's status has already
                    ' been logged above.
                    If (sLOG = "S") Then
                        If (File.Exists(sCaminho)) Then
                            sRet = File.ReadAllText(sCaminho)
                        End If
                    End If
                    ret = InterpretaRespostaWS(sRet, hr)
                    If ((ret.data IsNot Nothing) AndAlso (ret.data.createToken IsNot Nothing)) Then
                        _sTOKEN = ret.data.createToken.token
                        ' A new request is needed because this one already carries the token query
                        ' body. The method query is then sent alone, with the Authorization
                        ' header.
                        request = New RestRequest("/", Method.POST)
                    End If
                End If
                If (Not String.IsNullOrEmpty(_sTOKEN)) Then
                    ' The override file name uses the enum member name, e.g.
                    ' PBM_C_Sales_transaction.TXT, so renaming a member changes which file is
                    ' read.
                    sCaminho = "PBM_" & "C".ToString & "_" & enumFuncao.ToString & ".TXT"
                    request.AddHeader("Authorization", "Bearer " & _sTOKEN)
                    request.AddJsonBody(New With {.query = sDadosEnvio})
                    ' In the logged body, runs of blanks are collapsed by LimparSpaces, LF becomes
                    ' a space and CR is removed, so the query fits on one log line. The reply
                    ' logged below has its CRLF pairs turned into spaces.
                    Call ClassPBM.CriaLog("Comunicar: " & vbCrLf & "   " & _oData.DToCT(Date.Now) & " >> " & LimparSpaces(sDadosEnvio).Replace(vbLf, " ").Replace(vbCr, "") & vbCrLf, "K", _sTerminal, "C")
                    hr = _hrFuncionalCardWS.Execute(request)
                    sRet = hr.Content
                    Call ClassPBM.CriaLog("   " & _oData.DToCT(Date.Now) & " << " & sRet.Replace(vbCrLf, " ") & vbCrLf, "K", _sTerminal, "C")
                    If (sLOG = "S") Then
                        If (File.Exists(sCaminho)) Then
                            sRet = File.ReadAllText(sCaminho)
                        End If
                    End If
                    ret = InterpretaRespostaWS(sRet, hr)
                End If
            Catch ex As Exception
                ' The exception text is passed in as if it were the reply body; because it is
                ' non-empty, it normally becomes the single error message.
                ret = InterpretaRespostaWS("WC-Comunicar - " & vbCrLf & ex.Message, Nothing)
            End Try
            Return ret
        End Function
        ''' <summary>
        ''' Builds the RestClient only when none exists: it sets TLS 1.0, 1.1 and 1.2, reads the
        ''' section through BuscarDadosWC, and logs the URL and user with the password masked. It
        ''' returns True whenever it does not throw. On failure it clears the client and rethrows
        ''' with a "WC-IniciarWC" prefix, which the callers' Catch blocks put into sMsg.
        ''' </summary>
        Public Shared Function IniciarWC(ByVal wTela As IWin32Window, Optional ByVal tpConexao As TipoConexao = TipoConexao.Normal) As Boolean
            Dim bRet As Boolean = False

            Try
                If (_hrFuncionalCardWS Is Nothing) Then
                    ' SecurityProtocol is process-wide, so this setting also applies to other
                    ' connections made by the application.
                    System.Net.ServicePointManager.SecurityProtocol = (SecurityProtocolType.Tls Or SecurityProtocolType.Tls11 Or SecurityProtocolType.Tls12)
                    BuscarDadosWC(wTela, _strWSCfg, _sSecaoCfg, tpConexao, "RW")
                    _hrFuncionalCardWS = New RestClient(New Uri(_strWSCfg.sURL))
                    Call ClassPBM.CriaLog("IniciarWC" & " (" & _oData.DToCT(Date.Now) & ")" & vbCrLf &
                                          "   URL  : " & _strWSCfg.sURL & vbCrLf &
                                          "   USU  : " & _strWSCfg.sUsuario & vbCrLf &
                                          "   PWD  : " & "********" & vbCrLf &
                                          "", "Y", _sTerminal, "C")
                End If
                bRet = True
            Catch ex As Exception
                ReiniciarWC()
                Throw New Exception("WC-IniciarWC - " & vbCrLf & ex.Message)
            End Try
            Return bRet
        End Function
        ''' <summary>
        ''' Turns a raw reply into a Rootobject whose errors are set whenever no usable reply
        ''' exists. An empty body gives "(status)description", e.g. "(Unauthorized)" plus the
        ''' description for a 401 with no content, or "Erro Desconhecido" when there is no response.
        ''' A body that parses to nothing, or to neither data nor errors, gives the error-shape
        ''' message, or the raw body when that message is blank.
        ''' </summary>
        Friend Shared Function InterpretaRespostaWS(ByVal sJSON As String, ByVal IResponse As IRestResponse) As JSON.cls_Retorno.Rootobject
            Dim Ret As JSON.cls_Retorno.Rootobject
            Dim sErro As String = ""
            Dim erro As JSON.cls_Erro.Rootobject = Nothing

            Ret = _oJSON.GerarJSonToClass(Of JSON.cls_Retorno.Rootobject)(sJSON)
            If (sJSON <> String.Empty) Then
                erro = _oJSON.GerarJSonToClass(Of JSON.cls_Erro.Rootobject)(sJSON)
                If ((Ret Is Nothing) OrElse ((Ret.data Is Nothing) AndAlso (Ret.errors Is Nothing))) Then
                    If (erro IsNot Nothing) Then
                        sErro = If(erro.message, "")
                    End If
                    If (sErro = String.Empty) Then
                        sErro = sJSON
                    End If
                End If
            Else
                If (IResponse IsNot Nothing) Then
                    sErro = "(" & IResponse.StatusCode.ToString & ")" & IResponse.StatusDescription
                Else
                    sErro = "Erro Desconhecido"
                End If
            End If
            ' Any parsed data is discarded here, so callers see only errors(0).message.
            If (sErro <> String.Empty) Then
                Ret = New JSON.cls_Retorno.Rootobject
                ReDim Preserve Ret.errors(0)
                Ret.errors(0) = New JSON.cls_Retorno.Error
                Ret.errors(0).message = sErro
            End If
            Return Ret
        End Function
        ''' <summary>
        ''' Clears only the client; _sTOKEN and _strWSCfg stay, and the next IniciarWC reloads the
        ''' configuration.
        ''' </summary>
        Friend Shared Sub ReiniciarWC()
            _hrFuncionalCardWS = Nothing
        End Sub
        ''' <summary>
        ''' Accepts a server certificate only when SslPolicyErrors reports no problem. Its signature
        ''' fits the RemoteCertificateValidationCallback delegate.
        ''' </summary>
        Public Shared Function ValidateServerCertificate(ByVal sender As [Object], ByVal certificate As X509Certificate, ByVal chain As X509Chain, ByVal sslPolicyErrors As SslPolicyErrors) As Boolean
            Return (sslPolicyErrors = SslPolicyErrors.None)
        End Function ' ValidateServerCertificate
    End Class
    ''' <summary>
    ''' Identifies each call to the service. ToString yields the member name used in log text and
    ''' debug file names, and the Description attributes hold short labels.
    ''' </summary>
    Public Enum enumFuncionalCardWS_METODOS As Integer
        <System.ComponentModel.Description("Token")>
        createToken = 0
        <System.ComponentModel.Description("Pre-Autorizacao")>
        Sales_transaction = 1
        <System.ComponentModel.Description("Confirmar Venda")>
        Sales_confirmPreAuthorizedSale = 2
        <System.ComponentModel.Description("Dados da Venda")>
        Sales_updateInvoiceCode = 3
    End Enum
End Class
