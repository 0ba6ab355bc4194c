' Confirms a PBM authorization obtained earlier in checkout, once the sale's fiscal document
' exists, then records it and prints its receipt. ConfirmaPBM reads the pending authorization from
' the form field _strPbmAut and picks a document type from the cash-register row. It then branches
' on the PBM code to fill the ClassPBM request objects; some codes confirm a pre-authorization
' before confirming the receipt. On success it appends update commands to the caller's sComando
' and prints the receipt through the ECF, SAT or NFC-e routine; code "T" sends its own
' confirmation only after that printing. When code "T" fails, the authorization is annulled and
' the sale cancelled, and a running trace is logged whenever the result ends False.
Option Strict Off
Option Explicit On

Imports System.Threading
Imports Auxiliares
Imports Auxiliares.Publicas
Imports Conexao
Imports Almevik
Imports Almevik.ProPublicas
Imports ImpressoraFiscal
Imports ImpressoraFiscal.Fiscal
Imports PBM
Imports PBM.Transaction
Imports PBM.FPopular

Partial Public Class FormCheckOut
    Inherits Form

#Region "Metodos"


#Region "PBM"


    ''' <summary>
    ''' sNroCupom is the fiscal coupon number, used only when the document is neither NFC-e nor
    ''' CF-e. sComando is ByRef so the item and budget update commands built here reach the caller.
    ''' lstFPGeral supplies the ECF payments used to pick the payment label for the TEF-style
    ''' receipt.
    ''' </summary>
    Private Function ConfirmaPBM(sNroCupom As String, ByRef sComando As String, lstFPGeral As clsFormasPagamentoCFCFe) As Boolean

        Dim strPBM As New ClassPBM
        Dim strAutorizacao As New ClassPBM.Autorizacao
        Dim strRecebimento As New ClassPBM.Recebimento
        Dim strConfirmaAutorizacao As New ClassPBM.ConfirmacaoAutorizacao
        Dim strConfirmaRecebimento As New ClassPBM.ConfirmacaoRecebimento
        ' strProdutoFopular is declared but never read in this method; strProdComunicaco is
        ' replaced by a new instance for each grid row in the "T" branch.
        Dim strProdutoFopular As New PBM.wsFPopular.MedicamentoDTO
        Dim strProdComunicaco As New Transaction.ProdComunicacao

        Dim dValorPagto As Decimal
        Dim sNotaTipo As String = New String(String.Empty)
        Dim sComprovante As String = New String(String.Empty)
        Dim sMAProduto As String = New String(String.Empty)
        Dim sFornecedor As String = New String(String.Empty)
        Dim sSecao As String = New String(String.Empty)
        ' Despite its name, sValorTotalPBM holds no value: in the "T" branch it collects product
        ' codes, each followed by ";", to find repeated products.
        Dim sValorTotalPBM As String = New String(String.Empty)
        ' sProduto collects a step-by-step trace of this method. It is written to the occurrence
        ' log in the Finally block only when the result is False.
        Dim sProduto As String = New String(String.Empty)
        Dim sMostraCPV As String = New String(String.Empty)
        Dim bOK As Boolean
        Dim iVias As Integer = 0
        ' Filled by the ECF printing routines; its COO, CCF, CDC, GRG and GNF counters are read
        ' afterwards to record the coupon when running under PAF.
        Dim stcDados As New ImpressoraFiscal.Fiscal.DadosCupom

        ' Stays False unless a branch succeeds; every failure path below relies on this default.
        Dim bResultado As Boolean = False
        Try

            sProduto = "Iniciando ConfirmaPBM" & vbNewLine
            ' Without a PBM code there is nothing to confirm, and control jumps to the Else near
            ' the end, which returns True.
            If Not _strPbmAut.sCodPbm Is Nothing AndAlso _strPbmAut.sCodPbm <> String.Empty Then
                objLogERR.LogSimples(">> ConfirmaPBM")
                sProduto &= " Codigo Pbm: " & _strPbmAut.sCodPbm & vbNewLine

                ' The alert form stays open across the service calls as a progress message. It is
                ' closed in the Finally block, so an exception cannot leave it on screen.
                _oMsg = New FrmShowAlert
                _oMsg.lblMSG.Text = "Aguarde Verificando Pbm..."
                _oMsg.Show(Me)
                _oMsg.lblMSG.Refresh()
                _oMsg.Refresh()

                ' Document type: "1" when the register has a fiscal printer (COD_IMPRESSORA_FISCAL
                ' other than "0"). Without one, "3" for a terminal flagged "S" (CF-e, per the
                ' comments below) and "2" otherwise (NFC-e). The same value decides whether an
                ' access key or the coupon number is sent.
                sNotaTipo = "1"
                If _drCaixa("COD_IMPRESSORA_FISCAL").ToString.ToUpper = "0" Then
                    If _drCaixa("FLG_TIPO_TERMINAL").ToString.Trim.ToUpper = "S" Then
                        sNotaTipo = "3"
                    Else
                        sNotaTipo = "2"
                    End If
                End If
                sProduto &= " Tipo Emissao: " & sNotaTipo & vbNewLine

                Select Case _strPbmAut.sCodPbm
                    ' Code "E" makes a single receipt confirmation. Only the document reference
                    ' varies: an NFC-e or CF-e access key, or the coupon number for type "1".
                    Case "E"
                        strRecebimento.sCodTerminal = _drCaixa("COD_TERMINAL").ToString.Trim
                        strRecebimento.sNroAutorizacao = _strPbmAut.sNroAutorizacao
                        strRecebimento.strEPharma.sNOTA_TIPO = sNotaTipo
                        strRecebimento.sChaveAcesso = String.Empty
                        strRecebimento.sNroCupom = String.Empty
                        If sNotaTipo = "2" Then ' NFCe
                            strRecebimento.sChaveAcesso = _strNfce.sChaveAcesso.Trim
                            strRecebimento.sNroCupom = String.Empty
                        ElseIf sNotaTipo = "3" Then ' CFe
                            strRecebimento.sChaveAcesso = _strCfec.sChAcesso.Trim
                            ' The CF-e access key is upper-cased and every "CFE" substring is
                            ' removed. For example, "CFe3519..." becomes "3519...".
                            strRecebimento.sChaveAcesso = strRecebimento.sChaveAcesso.ToUpper.Replace("CFE", "")
                            strRecebimento.sNroCupom = String.Empty
                        Else
                            strRecebimento.sNroCupom = sNroCupom
                        End If
                        bResultado = strPBM.ConfirmaRecebimento(Me, _strPbmAut.sCodPbm, strRecebimento, strConfirmaRecebimento)


                    ' Code "F" takes two steps: confirm the pre-authorization, then confirm the
                    ' receipt with the item list returned by the pre-authorization.
                    Case "F"

                        ' "2" is the fallback for the number of receipt copies if the "Farmacia
                        ' Popular"/"Vias" setting does not replace it. Integer.TryParse sets iVias
                        ' to 0 for non-numeric text.
                        sSecao = "2"
                        ProPublicas.Configuracao(Me, "Farmacia Popular", "Vias", sSecao, ProPublicas.ConfiguracaoEnum.BANCO, , sCodLoja)
                        Integer.TryParse(sSecao, iVias)

                        strAutorizacao.sNroAutorizacao = _strPbmAut.sNroAutorizacao
                        strAutorizacao.sNroCupom = sNroCupom
                        ' The budget date becomes a 12-digit timestamp, two digits each for year,
                        ' month, day, hour, minute and second.
                        strAutorizacao.strPopular.sFCodigoFar = _oData.SToDT(_strOrcamento.sDTA_ORCAMENTO).ToString("yyMMddHHmmss")
                        strAutorizacao.sCodTerminal = _drCaixa("COD_TERMINAL").ToString.Trim
                        strAutorizacao.sCodVendedorSistema = _drVendedor("COD_USUARIO_SISTEMA").ToString.Trim
                        strAutorizacao.sCPFVendedorSistema = _drVendedor("NRO_CGCPF_USUARIO").ToString.Trim
                        _oMsg.lblMSG.Text = "Confirmando Pré Autorização."
                        _oMsg.lblMSG.Refresh()
                        _oMsg.Refresh()
                        If strPBM.ConfirmaPreAutorizacao(Me, _strPbmAut.sCodPbm, strAutorizacao, strConfirmaAutorizacao) = True Then

                            strRecebimento.sNroAutorizacao = _strPbmAut.sNroAutorizacao
                            strRecebimento.sNroCupom = sNroCupom
                            ' The receipt carries the items confirmed by the pre-authorization
                            ' response, not the grid rows.
                            strRecebimento.strItem = strConfirmaAutorizacao.strItem
                            strRecebimento.sCodTerminal = _drCaixa("COD_TERMINAL").ToString.Trim
                            strRecebimento.sCodVendedorSistema = _drVendedor("COD_USUARIO_SISTEMA").ToString.Trim
                            strRecebimento.sCPFVendedorSistema = _drVendedor("NRO_CGCPF_USUARIO").ToString.Trim
                            _oMsg.lblMSG.Text = "Confirmando Recebimento."
                            _oMsg.lblMSG.Refresh()
                            _oMsg.Refresh()
                            If strPBM.ConfirmaRecebimento(Me, _strPbmAut.sCodPbm, strRecebimento, strConfirmaRecebimento) = True Then
                                bResultado = True
                            Else
                                ' If the receipt cannot be confirmed, the user is told, and
                                ' CancelaPBM then cancels the already confirmed pre-authorization.
                                ' The return code is shown next to the service message when one
                                ' exists.
                                If strConfirmaRecebimento.sMsg = String.Empty Then
                                    MessageBox.Show(Me, "Não Foi Possível Confirmar Recebimento de Venda ." & vbCrLf & "Autorização Será Cancelada .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                Else
                                    MessageBox.Show(Me, strConfirmaRecebimento.sMsg & " (" & strConfirmaRecebimento.strPopular.sFCodigoRet.Trim & ")" & vbCrLf & "Autorização Será Cancelada .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                End If
                                CancelaPBM(sNroCupom)
                            End If
                        Else
                            ' A failed pre-authorization only shows a message, and bResultado
                            ' stays False.
                            If strConfirmaAutorizacao.sMsg = String.Empty Then
                                MessageBox.Show(Me, "Não Foi Possível Confirmar Pré-Autorização Venda Entre em Contato Com o Seu Suporte .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            Else
                                MessageBox.Show(Me, strConfirmaAutorizacao.sMsg & " (" & strConfirmaAutorizacao.strPopular.sFCodigoRet.Trim & ")", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            End If
                        End If

                    ' Code "N" sets the copy count to -1 and sends function 3 with the sequence
                    ' number stored in the VidaLink part of the authorization. The items come from
                    ' the FuncionalCard part.
                    Case "N"
                        iVias = -1
                        strRecebimento.sCodTerminal = _drCaixa("COD_TERMINAL").ToString.Trim
                        strRecebimento.sNroAutorizacao = _strPbmAut.sNroAutorizacao
                        strRecebimento.sNroCupom = sNroCupom
                        strRecebimento.strFuncionalCard.sIdeFuncao = 3
                        strRecebimento.strFuncionalCard.sNroSeq = _strPbmAut.strVidaLink.s4NroSeq
                        strRecebimento.strItem = _strPbmAut.strFuncionalCard.strItem
                        bResultado = strPBM.ConfirmaRecebimento(Me, _strPbmAut.sCodPbm, strRecebimento, strConfirmaRecebimento)

                    ' Code "C" reads its copy count from the INI section named by
                    ' clsFuncionalCardWS._sSecaoCfg. sSecao is still empty here, so a missing
                    ' setting makes TryParse leave iVias at 0.
                    Case "C"

                        ProPublicas.Configuracao(Me, clsFuncionalCardWS._sSecaoCfg, "Vias", sSecao, ProPublicas.ConfiguracaoEnum.INI, , sCodLoja)
                        Integer.TryParse(sSecao, iVias)

                        strRecebimento.sCodTerminal = _drCaixa("COD_TERMINAL").ToString.Trim
                        strRecebimento.sNroAutorizacao = _strPbmAut.sNroAutorizacao
                        strRecebimento.strItemPadrao = _strPbmAut.strItemPadrao

                        strRecebimento.strDadosPadrao.sCartao = _strPbmAut.sCartao
                        strRecebimento.strDadosPadrao.sData = _strPbmAut.strDadosPadrao.sData

                        ' Same choice of document reference as code "E": an access key for NFC-e
                        ' and CF-e, or the coupon number otherwise.
                        If sNotaTipo = "2" Then ' NFCe
                            strRecebimento.sChaveAcesso = _strNfce.sChaveAcesso.Trim
                            strRecebimento.sNroCupom = String.Empty
                        ElseIf sNotaTipo = "3" Then ' CFe
                            strRecebimento.sChaveAcesso = _strCfec.sChAcesso.Trim
                            strRecebimento.sChaveAcesso = strRecebimento.sChaveAcesso.ToUpper.Replace("CFE", "")
                            strRecebimento.sNroCupom = String.Empty
                        Else
                            strRecebimento.sNroCupom = sNroCupom
                        End If

                        bResultado = strPBM.ConfirmaRecebimento(Me, _strPbmAut.sCodPbm, strRecebimento, strConfirmaRecebimento)

                    ' Code "S" confirms a pre-authorization first. If that fails, no message is
                    ' shown and the result stays False.
                    Case "S"
                        strAutorizacao.sNroAutorizacao = _strPbmAut.sNroAutorizacao
                        strAutorizacao.sNroCupom = sNroCupom
                        strAutorizacao.strPopular.sFCodigoFar = _oData.SToDT(_strOrcamento.sDTA_ORCAMENTO).ToString("yyMMddHHmmss")
                        strAutorizacao.sCodTerminal = _drCaixa("COD_TERMINAL").ToString.Trim

                        ' The progress message is switched through the Auxiliar helper here rather
                        ' than by setting the label directly.
                        Auxiliar.IniciaShow(_oMsg, "Confirmando Pré Autorização.", Me, 0, False)

                        If strPBM.ConfirmaPreAutorizacao(Me, _strPbmAut.sCodPbm, strAutorizacao, strConfirmaAutorizacao) = True Then
                            strRecebimento.sCodTerminal = _strPbmAut.sCodTerminal
                            strRecebimento.sNroAutorizacao = _strPbmAut.sNroAutorizacao
                            strRecebimento.sNroCupom = sNroCupom
                            strRecebimento.strPrevSaude.sIdeFuncao = 3
                            strRecebimento.strPrevSaude.sNOTA_TIPO = sNotaTipo
                            ' The access key is chosen inline: the NFC-e key for type "2", the
                            ' CF-e key without "CFE" for type "3", and empty for type "1".
                            strRecebimento.sChaveAcesso = If(sNotaTipo = "2", _strNfce.sChaveAcesso, If(sNotaTipo = "3", _strCfec.sChAcesso.ToUpper.Replace("CFE", ""), String.Empty))
                            strRecebimento.strPrevSaude.sNroSeq = _strPbmAut.strPrevSaude.sNroSeq
                            strRecebimento.strItem = _strPbmAut.strPrevSaude.strItem
                            bResultado = strPBM.ConfirmaRecebimento(Me, _strPbmAut.sCodPbm, strRecebimento, strConfirmaRecebimento)
                        End If

                    ' Code "4" sends VidaLink function 13 with the stored sequence number and
                    ' items, and the coupon number always.
                    Case "4"
                        strRecebimento.sCodTerminal = _drCaixa("COD_TERMINAL").ToString.Trim
                        strRecebimento.sNroAutorizacao = _strPbmAut.sNroAutorizacao
                        strRecebimento.sNroCupom = sNroCupom
                        strRecebimento.strVidaLink.s4IdeFuncao = 13
                        strRecebimento.strVidaLink.s4NroSeq = _strPbmAut.strVidaLink.s4NroSeq
                        strRecebimento.strItem = _strPbmAut.strItem
                        bResultado = strPBM.ConfirmaRecebimento(Me, _strPbmAut.sCodPbm, strRecebimento, strConfirmaRecebimento)

                    ' Code "T" makes no service call here. It prepares the request data and sets
                    ' bResultado to True. The actual receipt confirmation for "T" runs only after
                    ' the receipt has been printed, further down.
                    Case "T"
                        sProduto &= "Transaction" & vbNewLine

                        ' The copy count for "T" comes from the form field _iViasTrn, not from
                        ' configuration.
                        iVias = _iViasTrn

                        strRecebimento.sNroCupom = sNroCupom
                        strAutorizacao.strDados = New Transaction.Dados
                        ' The transaction data is mapped from the numbered fields of the
                        ' authorization: 012 is the administrator NSU, 040 the operator, 941 the
                        ' terminal, 015 the movement date, 942 the store CNPJ, and the optional
                        ' 953 the card. The store NSU is the sale number typed on the form.
                        strAutorizacao.strDados.sNsuAdm = _strPbmAut.strDados.s012_000.ToString
                        strAutorizacao.strDados.sNsuLoja = NroVendaTextBox.Text.Trim
                        strAutorizacao.strDados.sOperadora = _strPbmAut.strDados.s040_000.ToString
                        strAutorizacao.strDados.sTerminal = _strPbmAut.strDados.s941_000.ToString
                        strAutorizacao.strDados.sNroDocFiscal = sNroCupom
                        strAutorizacao.strDados.sDtMov = _strPbmAut.strDados.s015_000.ToString
                        strAutorizacao.strDados.sCnpjLoja = _strPbmAut.strDados.s942_000.ToString
                        If Not _strPbmAut.strDados.s953_000 Is Nothing Then
                            strAutorizacao.strDados.sCartao = _strPbmAut.strDados.s953_000.ToString
                        End If

                        strAutorizacao.strProd = New List(Of Transaction.ProdComunicacao)
                        Dim iCont1 As Integer
                        ' Builds one product entry per distinct product code, and only for rows
                        ' whose COD_ADMINISTRADOR is not empty. Repeated codes are merged into the
                        ' entry already in the list.
                        For iCont1 = 0 To ProdutoDataGridView.RowCount - 1

                            strProdComunicaco = New Transaction.ProdComunicacao
                            bOK = False

                            With ProdutoDataGridView.Rows(iCont1)

                                ' bOK is True when the code has not been seen yet. Both sides are
                                ' wrapped in ";" so only whole codes match. With a list "123;",
                                ' the search is ";123;" against ";123;" and finds it. A search for
                                ' ";23;" does not match part of "123".
                                bOK = ((";" & sValorTotalPBM).IndexOf(";" & ProdutoDataGridView.Rows(iCont1).Cells("COD_PRODUTO").Value & ";") < 0)

                                If .Cells("COD_ADMINISTRADOR").Value.ToString <> String.Empty Then

                                    If bOK = True Then

                                        strProdComunicaco.s902_000 = ProdutoDataGridView.Rows(iCont1).Cells("COD_PRODUTO").Value
                                        ' Quantity is formatted with no decimals. The 3-wide space
                                        ' padding is removed again by Trim.
                                        strProdComunicaco.s905_000 = objSTR.PadL(objAUX.FormatDec(ProdutoDataGridView.Rows(iCont1).Cells("QTD_PEDIDO").Value, 0, True), 3, " "c).Trim
                                        strProdComunicaco.s906_000 = "U"
                                        ' The unit price goes to two decimals with the comma
                                        ' removed and is zero-padded to 7 characters. If FormatDec
                                        ' yields "10,50", the field becomes "0001050".
                                        strProdComunicaco.s910_000 = objSTR.PadL(objAUX.FormatDec(ProdutoDataGridView.Rows(iCont1).Cells("VALOR_VENDA").Value, 2, True).Replace(",", ""), 7, "0"c)
                                        ' Line total is price × quantity minus the three per-unit
                                        ' discounts × quantity. For price 10.50, quantity 2 and
                                        ' discounts 1.00, 0.50 and 0, that is 21.00 - 3.00 =
                                        ' 18.00, stored as "0001800".
                                        strProdComunicaco.s911_000 = objSTR.PadL(objAUX.FormatDec((ProdutoDataGridView.Rows(iCont1).Cells("VALOR_VENDA").Value * ProdutoDataGridView.Rows(iCont1).Cells("QTD_PEDIDO").Value) - (ProdutoDataGridView.Rows(iCont1).Cells("VLR_DESC_1").Value + ProdutoDataGridView.Rows(iCont1).Cells("VLR_DESC_2").Value + ProdutoDataGridView.Rows(iCont1).Cells("VLR_DESC_3").Value) * ProdutoDataGridView.Rows(iCont1).Cells("QTD_PEDIDO").Value, 2, True).Replace(",", ""), 7, "0"c)

                                        strAutorizacao.strProd.Add(strProdComunicaco)
                                        ' Records the code so later rows with the same product
                                        ' take the merge branch below.
                                        sValorTotalPBM &= ProdutoDataGridView.Rows(iCont1).Cells("COD_PRODUTO").Value & ";"

                                    Else

                                        ' Merge for a repeated product: the quantities are added.
                                        ' This row's net total is added to the stored total, which
                                        ' is read back by dividing its cents string by 100
                                        ' ("0001800" gives 18).
                                        For iCont2 As Integer = 0 To strAutorizacao.strProd.Count - 1

                                            If strAutorizacao.strProd(iCont2).s902_000 = ProdutoDataGridView.Rows(iCont1).Cells("COD_PRODUTO").Value Then

                                                strProdComunicaco = strAutorizacao.strProd(iCont2)
                                                strProdComunicaco.s905_000 = objSTR.PadL(objAUX.FormatDec(ProdutoDataGridView.Rows(iCont1).Cells("QTD_PEDIDO").Value + Convert.ToDecimal(strProdComunicaco.s905_000), 0, True), 3, " "c).Trim
                                                strProdComunicaco.s911_000 = objSTR.PadL(objAUX.FormatDec((ProdutoDataGridView.Rows(iCont1).Cells("VALOR_VENDA").Value * ProdutoDataGridView.Rows(iCont1).Cells("QTD_PEDIDO").Value) - ((ProdutoDataGridView.Rows(iCont1).Cells("VLR_DESC_1").Value + ProdutoDataGridView.Rows(iCont1).Cells("VLR_DESC_2").Value + ProdutoDataGridView.Rows(iCont1).Cells("VLR_DESC_3").Value) * ProdutoDataGridView.Rows(iCont1).Cells("QTD_PEDIDO").Value) + (Convert.ToDecimal(strProdComunicaco.s911_000) / 100), 2, True).Replace(",", ""), 7, "0"c)
                                                ' The updated entry is assigned back into the list
                                                ' by index.
                                                strAutorizacao.strProd(iCont2) = strProdComunicaco

                                            End If

                                        Next

                                    End If

                                End If

                            End With

                        Next

                        ' For "T" the receipt text is the one already carried by the
                        ' authorization.
                        sComprovante = _strPbmAut.sComprovante

                        strConfirmaRecebimento.sNroAutorizacao = _strPbmAut.sNroAutorizacao

                        ' The receipt confirmation sent after printing needs the same identifying
                        ' data as the authorization, copied field by field.
                        strRecebimento.strDados = New Transaction.Dados
                        With strRecebimento.strDados
                            .sCnpjLoja = strAutorizacao.strDados.sCnpjLoja
                            .sNsuAdm = strAutorizacao.strDados.sNsuAdm
                            .sNsuLoja = strAutorizacao.strDados.sNsuLoja
                            .sOperadora = strAutorizacao.strDados.sOperadora
                            .sTerminal = strAutorizacao.strDados.sTerminal
                            .sDtMov = strAutorizacao.strDados.sDtMov
                        End With

                        bResultado = True

                    ' All other codes use the standard request. Their copy count comes from an INI
                    ' section chosen by code; sComprovante briefly holds that section name.
                    Case Else
                        sSecao = "2"
                        sComprovante = ""
                        Select Case _strPbmAut.sCodPbm
                            Case "M" : sComprovante = "ElloMais"
                            Case "D" : sComprovante = clsPrevSaudeWS._sSecaoCfg
                            Case "B" : sComprovante = "WSConvenio"
                            ' For "U" and "O", the shared field clsUltraCard._sSecaoCfg is
                            ' switched to that program's section before use, so it reflects the
                            ' last such code handled.
                            Case "U"
                                clsUltraCard._sSecaoCfg = "UltraCard"
                                sComprovante = clsUltraCard._sSecaoCfg
                            Case "O"
                                clsUltraCard._sSecaoCfg = "Omega"
                                sComprovante = clsUltraCard._sSecaoCfg
                        End Select

                        ' Codes with no section keep iVias at 0, the value it was declared with.
                        If Not String.IsNullOrEmpty(sComprovante) Then
                            ProPublicas.Configuracao(Me, sComprovante, "Vias", sSecao, ProPublicas.ConfiguracaoEnum.INI, , sCodLoja)
                            Integer.TryParse(sSecao, iVias)
                        End If

                        strRecebimento.sCodTerminal = _drCaixa("COD_TERMINAL").ToString.Trim
                        strRecebimento.sNroAutorizacao = _strPbmAut.sNroAutorizacao
                        strRecebimento.strDadosPadrao.sCartao = _strPbmAut.sCartao
                        ' The standard data carries the sale number, document type, the program
                        ' and password flags, authorized value, points and payment code copied
                        ' from the authorization.
                        strRecebimento.strDadosPadrao.sNroVda = NroVendaTextBox.Text.Trim
                        strRecebimento.strDadosPadrao.sTipoDocumento = sNotaTipo
                        strRecebimento.strDadosPadrao.sFLG_FIDELIDADE = _strPbmAut.strDadosPadrao.sFLG_FIDELIDADE
                        strRecebimento.strDadosPadrao.sFLG_PROGRAMA = _strPbmAut.strDadosPadrao.sFLG_PROGRAMA
                        strRecebimento.strDadosPadrao.sFLG_SENHA = _strPbmAut.strDadosPadrao.sFLG_SENHA
                        strRecebimento.strDadosPadrao.sCOD_CONVENIO = _strPbmAut.strDadosPadrao.sCOD_CONVENIO
                        strRecebimento.strDadosPadrao.dValorAutorizado = _strPbmAut.strDadosPadrao.dValorAutorizado
                        strRecebimento.strDadosPadrao.dQTD_PONTOS = _strPbmAut.strDadosPadrao.dQTD_PONTOS
                        strRecebimento.strDadosPadrao.sSenha_Beneficiario = _strPbmAut.strDadosPadrao.sSenha_Beneficiario
                        strRecebimento.strDadosPadrao.sCod_FormaPagto = _strPbmAut.strDadosPadrao.sCod_FormaPagto
                        strRecebimento.sCodVendedorSistema = _drVendedor("COD_USUARIO_SISTEMA").ToString.Trim
                        strRecebimento.sCPFVendedorSistema = _drVendedor("NRO_CGCPF_USUARIO").ToString.Trim

                        strRecebimento.sChaveAcesso = String.Empty
                        ' Here the coupon number is always sent. An access key is added for NFC-e
                        ' and CF-e.
                        strRecebimento.sNroCupom = sNroCupom
                        If sNotaTipo = "2" Then ' NFCe
                            strRecebimento.sChaveAcesso = _strNfce.sChaveAcesso.Trim
                        ElseIf sNotaTipo = "3" Then ' CFe
                            strRecebimento.sChaveAcesso = _strCfec.sChAcesso.Trim
                            strRecebimento.sChaveAcesso = strRecebimento.sChaveAcesso.ToUpper.Replace("CFE", "")
                        End If

                        ' This overload also receives the product grid and the prescription table
                        ' _dtReceita.
                        bResultado = strPBM.ConfirmaRecebimento(Me, _strPbmAut.sCodPbm, ProdutoDataGridView, _dtReceita, strRecebimento, strConfirmaRecebimento)

                        ' For "U" and "O", the number returned by the confirmation replaces the
                        ' stored authorization number. The item updates and EncerrarTransacao
                        ' below then use the new number.
                        If bResultado = True AndAlso (_strPbmAut.sCodPbm = "U" OrElse _strPbmAut.sCodPbm = "O") Then
                            _strPbmAut.sNroAutorizacao = strConfirmaRecebimento.sNroAutorizacao
                        End If

                End Select
                sProduto &= " Atualizando Banco: " & bResultado & vbNewLine

                ' Success path: update records, print the receipt, then finish code-specific
                ' steps. The Else further down handles failure.
                If bResultado = True Then

                    _oMsg.lblMSG.Text = "Atualizando Banco!"
                    _oMsg.lblMSG.Refresh()
                    _oMsg.Refresh()

                    ' Null fields become empty strings before they are passed to UpdateItemPbm.
                    If _strPbmAut.sDscOperadora Is Nothing Then _strPbmAut.sDscOperadora = String.Empty
                    If _strPbmAut.sCartao Is Nothing Then _strPbmAut.sCartao = String.Empty
                    If _strPbmAut.sNsu Is Nothing Then _strPbmAut.sNsu = String.Empty
                    If _strPbmAut.sStatus Is Nothing Then _strPbmAut.sStatus = String.Empty
                    If _strPbmAut.sDtMov Is Nothing Then _strPbmAut.sDtMov = String.Empty
                    If _strPbmAut.sNroAutorizacao Is Nothing Then _strPbmAut.sNroAutorizacao = String.Empty
                    ' Receipt text precedence: the text in the authorization, then the text
                    ' returned by the confirmation, otherwise empty.
                    If Not _strPbmAut.sComprovante Is Nothing AndAlso _strPbmAut.sComprovante <> String.Empty Then
                        sComprovante = _strPbmAut.sComprovante
                    ElseIf Not strConfirmaRecebimento.sComprovante Is Nothing AndAlso strConfirmaRecebimento.sComprovante <> String.Empty Then
                        sComprovante = strConfirmaRecebimento.sComprovante
                    Else
                        sComprovante = String.Empty
                    End If
                    sProduto &= " Comprovante: " & sComprovante & vbNewLine
                    If sComprovante <> String.Empty Then
                        ' The budget is updated with the receipt text only when there is some.
                        sComando &= ComandoClass.UpdateOrcPbm(_strOrcamento.sNRO_ORCAMENTO, _strOrcamento.sCOD_LOJA, sComprovante, _strOrcamento.sDTA_ORCAMENTO)
                    End If

                    ' Each grid row with a non-empty value in column 32 gets an item update. It is
                    ' keyed by column 23 and carries column 2, together with the authorization's
                    ' operator, card, NSU, status, date and number.
                    For iCont As Integer = 0 To ProdutoDataGridView.RowCount - 1
                        With ProdutoDataGridView.Rows(iCont)

                            If .Cells(32).Value IsNot Nothing AndAlso .Cells(32).Value <> String.Empty Then
                                sComando &= ComandoClass.UpdateItemPbm(.Cells(23).Value, _strOrcamento.sNRO_ORCAMENTO, _strOrcamento.sCOD_LOJA,
                                    _strPbmAut.sDscOperadora, _strPbmAut.sCartao, _strPbmAut.sNsu, _strPbmAut.sStatus,
                                    _strPbmAut.sDtMov, _strPbmAut.sNroAutorizacao, .Cells(2).Value, _strOrcamento.sDTA_ORCAMENTO)
                            End If

                        End With

                    Next

                    sProduto &= " Imprimindo Cupom PBM" & vbNewLine

                    _oMsg.lblMSG.Text = "Imprimindo Cupom PBM."
                    _oMsg.lblMSG.Refresh()
                    _oMsg.Refresh()

                    sMostraCPV = "N"
                    ' The PBM/Comprovante key in online.ini, in the current directory, defaults to
                    ' "N". With "S" the receipt text, or a notice that none exists, is shown
                    ' before printing.
                    objINI.VarIni("PBM", "Comprovante", sMostraCPV, CurDir() & "\online.ini", "RW")
                    sProduto &= " Mostra: " & sMostraCPV
                    If sMostraCPV.ToUpper = "S" Then
                        If sComprovante <> String.Empty Then
                            MessageBox.Show(Me, sComprovante, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Else
                            MessageBox.Show(Me, "Não Existe Comprovante!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    End If

                    Auxiliar.FechaShow(_oMsg)

                    sProduto &= " Ecf: " & _bEcf & vbNewLine

                    ' A blank receipt skips printing and counts as success (the Else sets True).
                    If Not String.IsNullOrEmpty(sComprovante.Trim) Then

                        objLogERR.LogSimples(vbTab & "Comprovante")

                        sProduto &= " CupomGerencialEcf" & vbNewLine

                        ' ECF branch: choose which payment the receipt is tied to before printing.
                        If _bEcf Then
                            sMAProduto = ""
                            dValorPagto = 0

                            ' A payment whose code equals sCodPBMECF wins outright when the
                            ' reimbursement total is positive, and the reimbursement amount is
                            ' used. Otherwise the last non-cash payment is kept. With cash 20 and
                            ' card 30, the card and 30 are used; with only cash, the label stays
                            ' empty.
                            For Each itmPgto As ImpressoraFiscal.Fiscal.Pagamento In lstFPGeral.ECF
                                If itmPgto.iCdFPSis = lstFPGeral.sCodPBMECF AndAlso lstFPGeral.dTotalReembolso > 0 Then
                                    sMAProduto = itmPgto.sPagamento
                                    dValorPagto = lstFPGeral.dTotalReembolso
                                    Exit For
                                Else
                                    If itmPgto.sPagamento.ToUpper <> MeioPagamentoSeven.Dinheiro.ToString.ToUpper Then
                                        sMAProduto = itmPgto.sPagamento
                                        dValorPagto = itmPgto.dValor
                                    End If
                                End If
                            Next

                            ' With a non-cash payment the receipt is printed through CupomTef,
                            ' tied to that payment. Otherwise a management report is printed
                            ' through CupomGerencialEcf.
                            If sMAProduto <> String.Empty Then

                                ' gera cupom CPF
                                If _strPbmAut.sCodPbm = "T" Then
                                    Thread.Sleep(2000)
                                End If

                                sProduto &= " CupomTef" & vbNewLine
                                bResultado = CupomTef(strRecebimento.sNroCupom, dValorPagto, sMAProduto,
                                                      RTrim(sComprovante), stcDados, iVias)

                                ' Under PAF, and only when the printer returned a COO, the coupon
                                ' counters are recorded. CInt throws on a non-numeric counter, and
                                ' the Catch wraps that exception.
                                If _bPaf AndAlso stcDados.sCOO IsNot Nothing AndAlso stcDados.sCOO <> String.Empty Then
                                    sProduto &= " GravaCupom" & vbNewLine
                                    FuncoesClass.GravaCupom(sCodLoja, _drCaixa("COD_TERMINAL").ToString, _strVenda.sDTA_HRA_VENDA, "RG", sMAProduto, _strVenda.sNRO_VENDA, _strVenda.sDTA_HRA_VENDA, CInt(stcDados.sCOO), CInt(stcDados.sCCF), CInt(stcDados.sCDC), CInt(stcDados.sGRG), CInt(stcDados.sGNF), , , dValorPagto)
                                End If
                            Else
                                ' gera cupom CPF

                                If _strPbmAut.sCodPbm = "T" Then
                                    Thread.Sleep(2000)
                                End If
                                sProduto &= " CupomGerencialEcf" & vbNewLine
                                bResultado = CupomGerencialEcf("T", stcDados, 0, RTrim(sComprovante), iVias)

                                If _bPaf AndAlso stcDados.sCOO IsNot Nothing AndAlso stcDados.sCOO <> String.Empty Then
                                    sProduto &= " GravaCupom" & vbNewLine
                                    FuncoesClass.GravaCupom(sCodLoja, _drCaixa("COD_TERMINAL").ToString, _strVenda.sDTA_HRA_VENDA, "RG", "PBM", _strVenda.sNRO_VENDA, _strVenda.sDTA_HRA_VENDA, CInt(stcDados.sCOO), CInt(stcDados.sCCF), CInt(stcDados.sCDC), CInt(stcDados.sGRG), CInt(stcDados.sGNF))
                                End If
                            End If

                            ' Cleared after any ECF printing attempt, whether or not it succeeded.
                            _bCpvVinculado = False

                        ElseIf _drCaixa("FLG_TIPO_TERMINAL").ToString.Trim.ToUpper = "S" Then

                            sProduto &= " CupomGerenciaSat" & vbNewLine
                            ' gera cupom CPF
                            bResultado = CupomGerencialSat("T", 0, RTrim(sComprovante), iVias)

                        Else ' NFCe
                            bResultado = CupomGerencialNfce("T", 0, RTrim(sComprovante), iVias)
                        End If
                    Else
                        bResultado = True
                    End If

                    sProduto &= " ConfirmaRecebimento: " & bResultado & vbNewLine

                    ' Only when printing succeeded does code "T" send its receipt confirmation. If
                    ' that returns a receipt and none was printed before, the text is saved to the
                    ' budget and printed on the same kind of device.
                    If bResultado = True Then

                        Select Case _strPbmAut.sCodPbm

                            Case "T" 'Se Tiver Cpv Imprime Novamente Fecha o Comprovante
                                bResultado = strPBM.ConfirmaRecebimento(Me, _strPbmAut.sCodPbm, strRecebimento, strConfirmaRecebimento)

                                If sComprovante = String.Empty AndAlso Not strConfirmaRecebimento.sComprovante Is Nothing AndAlso strConfirmaRecebimento.sComprovante <> String.Empty Then

                                    sComprovante = strConfirmaRecebimento.sComprovante

                                    If sComprovante <> String.Empty Then
                                        sComando &= ComandoClass.UpdateOrcPbm(_strOrcamento.sNRO_ORCAMENTO, _strOrcamento.sCOD_LOJA, sComprovante, _strOrcamento.sDTA_ORCAMENTO)
                                    End If

                                    If _bEcf Then
                                        sProduto &= " CupomGerenciaecf2" & vbNewLine
                                        bResultado = CupomGerencialEcf("T", stcDados, 0, RTrim(sComprovante), iVias)

                                        If _bPaf AndAlso stcDados.sCOO IsNot Nothing AndAlso stcDados.sCOO <> String.Empty Then
                                            sProduto &= " GravaCupom" & vbNewLine
                                            FuncoesClass.GravaCupom(sCodLoja, _drCaixa("COD_TERMINAL").ToString, _strVenda.sDTA_HRA_VENDA, "RG", "PBM", _strVenda.sNRO_VENDA, _strVenda.sDTA_HRA_VENDA, CInt(stcDados.sCOO), CInt(stcDados.sCCF), CInt(stcDados.sCDC), CInt(stcDados.sGRG), CInt(stcDados.sGNF))
                                        End If
                                    Else
                                        If _drCaixa("FLG_TIPO_TERMINAL").ToString.Trim.ToUpper = "S" Then
                                            sProduto &= " CupomGerenciaSat2" & vbNewLine
                                            bResultado = CupomGerencialSat("T", 0, RTrim(sComprovante), iVias)
                                        Else
                                            sProduto &= " CupomGerencialNfce2" & vbNewLine
                                            bResultado = CupomGerencialNfce("T", 0, RTrim(sComprovante), iVias)
                                        End If
                                    End If
                                End If
                        End Select
                    End If
                    objLogERR.LogSimples(vbTab & "Encerrar")
                    ' For "B", "U" and "O" the print outcome is stored in bImprimiuCpv and the
                    ' transaction is closed, whether printing succeeded or not.
                    Select Case _strPbmAut.sCodPbm
                        Case "B", "U", "O"

                            sProduto &= " Enviar Resultado da Impressao: " & IIf(bResultado = True, "Impressao OK", "Erro Na Impressao") & " - Autoriz: " _
                                & _strPbmAut.sNroAutorizacao & vbNewLine

                            _strPbmAut.bImprimiuCpv = bResultado
                            ClassPBM.EncerrarTransacao(Me, strRecebimento, _strPbmAut)

                    End Select

                    sProduto &= " Sai ConfirmaRecebimento: " & bResultado & vbNewLine

                    ' For "T", a failure after authorization (printing or the late confirmation)
                    ' annuls the authorization using field 002 and then cancels the sale. A
                    ' message appears if either step fails.
                    If bResultado = False AndAlso _strPbmAut.sCodPbm = "T" Then

                        If AnulaPbm(_strPbmAut.strDados.s002_000, _strOrcamento, _strPbmAut) Then

                            If Cancelamento(NroVendaTextBox.Text.Trim, _strOrcamento.sDTA_HRA_VENDA, False, String.Empty) = False Then

                                MessageBox.Show(Me, "Não Foi Possível Cancelar Venda No Sistema !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)

                            End If

                        Else

                            MessageBox.Show(Me, "Não Foi Possível Anular Autorização!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)

                        End If

                    End If

                Else

                    ' Confirmation failed. Only code "T" is annulled and the sale cancelled here;
                    ' other codes just return False to the caller.
                    sProduto &= " AnulandoPbm" & vbNewLine

                    If _strPbmAut.sCodPbm = "T" Then

                        If AnulaPbm(_strPbmAut.strDados.s002_000, _strOrcamento, _strPbmAut) Then

                            If Cancelamento(NroVendaTextBox.Text.Trim, _strOrcamento.sDTA_HRA_VENDA, False, String.Empty) = False Then

                                MessageBox.Show(Me, "Não Foi Possível Cancelar Venda No Sistema !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)

                            End If

                        Else

                            MessageBox.Show(Me, "Não Foi Possível Anular Autorização!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)


                        End If

                    End If
                End If

                objLogERR.LogSimples("<< ConfirmaPBM: " & bResultado.ToString)

            Else

                ' No PBM on this sale, so the caller sees success.
                bResultado = True

            End If

        Catch ex As Exception
            ' Callers receive a new exception whose message is prefixed with the method name.
            Throw New Exception("ConfirmaPBM - " & vbNewLine & ex.Message)

        Finally
            ' Runs on every exit, including exceptions, so the progress form is always closed.
            Auxiliar.FechaShow(_oMsg)

            ' A False result, including one still False when an exception occurred, is logged with
            ' the trace, sale number and coupon number under category "K". The billing date comes
            ' from drEmpresa.
            If bResultado = False Then
                Util.Registra_Ocor("ConfimraPbm " & sProduto & " Venda: " & NroVendaTextBox.Text & " Cupom: " & sNroCupom, _oData.DToS(drEmpresa("DTA_FATURAMENTO")), sCodLoja, "K", sCodLoja, sUser, _oComandoLocal.Connection)
            End If

        End Try

        Return bResultado

    End Function
#End Region


#End Region

End Class
