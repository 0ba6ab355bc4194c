' Confirms a PBM benefit pre-authorization during checkout and undoes PBM authorizations that must
' not stand, as part of the checkout form. EfetivaPbm sends the grid's products to the "T"
' provider and compares the authorized quantities and prices with the grid. It records the per-row
' reimbursement and the PBM total, and on refusal or divergence it annuls the authorization and
' cancels the sale. VerificaPbm either annuls the authorization of the sale in progress or sweeps
' pending authorizations from the local database, cancelling each sale and, where possible, its
' fiscal coupon. The shared form state is _strPbmAut, _strOrcamento, _bEcf and _drCaixa.
Imports System.Windows.Forms
Imports Auxiliares
Imports Auxiliares.Auxiliar
Imports Auxiliares.Publicas
Imports Almevik
Imports Almevik.ProPublicas
Imports Conexao.ADOSeven
Imports Conexao.Util
Imports System.Data
Imports System.Data.SqlClient

Imports PBM
Imports Conexao
Imports System.Drawing.Drawing2D
Imports System.Security.Cryptography
Imports Boleto
Imports ClassNota
Imports ImpressoraFiscal
Imports clsTEF

Partial Public Class FormCheckOut
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True when the PBM code is anything other than "T", or when the "T" provider confirms
    ''' every product in full quantity. On refusal or divergence it annuls the authorization and
    ''' cancels the sale in the system if the annulment succeeded, then returns False. sNroCupom is
    ''' sent as the fiscal document number.
    ''' </summary>
    Private Function EfetivaPbm(ByVal sNroCupom As String) As Boolean

        Dim oPbm As New ClassPBM
        Dim strPbmAut As ClassPBM.Autorizacao = New ClassPBM.Autorizacao
        Dim strPbmAtiv As ClassPBM.ConfirmacaoRecebimento = New ClassPBM.ConfirmacaoRecebimento
        Dim strPbmConfirma As ClassPBM.ConfirmacaoAutorizacao = New ClassPBM.ConfirmacaoAutorizacao
        Dim bAprovado As Boolean
        Dim bAchou As Boolean

        Dim dQtdPbm As Decimal
        Dim dQtdGrid As Decimal
        Dim dValorFicha As Decimal
        Dim dValorVenda As Decimal

        Dim sMsgPendente As String = New String(String.Empty)

        Dim sCodProduto As String = New String(String.Empty)

        ' sCodigos collects product codes already sent, each followed by ";", so a code repeated
        ' in the grid is merged into one entry instead of being sent twice.
        Dim sCodigos As String = New String(String.Empty)
        Dim sLinhasGrid As String = New String(String.Empty)

        Dim strProd As PBM.Transaction.ProdComunicacao = New PBM.Transaction.ProdComunicacao

        Try
            EfetivaPbm = False

            Select Case _strPbmAut.sCodPbm

                Case "T"

                    ' The request header is copied from the pre-authorization data held in
                    ' _strPbmAut, with the store-side NSU taken from the sale number box.
                    strPbmAut.strDados = New PBM.Transaction.Dados

                    strPbmAut.strDados.sNsuAdm = _strPbmAut.strDados.s012_000.ToString
                    strPbmAut.strDados.sNsuLoja = NroVendaTextBox.Text.Trim
                    strPbmAut.strDados.sOperadora = _strPbmAut.strDados.s040_000.ToString
                    strPbmAut.strDados.sTerminal = _strPbmAut.strDados.s941_000.ToString
                    strPbmAut.strDados.sNroDocFiscal = sNroCupom
                    strPbmAut.strDados.sDtMov = _strPbmAut.strDados.s015_000.ToString
                    strPbmAut.strDados.sCnpjLoja = _strPbmAut.strDados.s942_000.ToString
                    ' The card field is filled only when the pre-authorization carried one;
                    ' otherwise it keeps whatever the new Dados holds.
                    If _strPbmAut.strDados.s953_000 IsNot Nothing Then
                        strPbmAut.strDados.sCartao = _strPbmAut.strDados.s953_000.ToString
                    End If

                    strPbmAut.strProd = New System.Collections.Generic.List(Of PBM.Transaction.ProdComunicacao)

                    For i = 0 To ProdutoDataGridView.RowCount - 1

                        strProd = New Transaction.ProdComunicacao

                        bAchou = False

                        With ProdutoDataGridView.Rows(i)

                            ' A leading ";" is added so the first code also matches the ";code;"
                            ' pattern. bAchou is True when the code has not been sent yet: list
                            ' "A1;B2;" becomes ";A1;B2;", so a row with B2 gives False.
                            bAchou = (";" & sCodigos).IndexOf(";" & .Cells("COD_PRODUTO").Value & ";") < 0

                            ' Only rows with a non-empty COD_ADMINISTRADOR take part in the
                            ' request; all other rows are skipped.
                            Select Case .Cells("COD_ADMINISTRADOR").Value.ToString

                                Case Is <> String.Empty

                                    If bAchou Then
                                        strProd.s902_000 = .Cells("COD_PRODUTO").Value
                                        ' Quantity is formatted without decimals; the left padding
                                        ' is trimmed away again, so the field ends up as the bare
                                        ' number.
                                        strProd.s905_000 = objSTR.PadL(objAUX.FormatDec(.Cells("QTD_PEDIDO").Value, 0, True), 3, " ").Trim
                                        strProd.s906_000 = "U"
                                        ' Prices go as whole cents in seven digits: 12,50 becomes
                                        ' "1250" once the comma is removed, then "0001250" after
                                        ' zero padding.
                                        strProd.s910_000 = objSTR.PadL(objAUX.FormatDec(.Cells("VALOR_VENDA").Value, 2, True).Replace(",", ""), 7, "0")
                                        ' The second price is the sale value minus the three
                                        ' discount columns, encoded the same way.
                                        strProd.s911_000 = objSTR.PadL(objAUX.FormatDec(.Cells("VALOR_VENDA").Value - (.Cells("VLR_DESC_1").Value + .Cells("VLR_DESC_2").Value + .Cells("VLR_DESC_3").Value), 2, True).Replace(",", ""), 7, "0")
                                        strPbmAut.strProd.Add(strProd)
                                        sCodigos += .Cells("COD_PRODUTO").Value + ";"
                                    Else
                                        ' For a code already sent, the matching entry's quantity
                                        ' is raised by this row's quantity and written back into
                                        ' the list; its prices stay those of the first row.
                                        For x = 0 To strPbmAut.strProd.Count - 1

                                            If strPbmAut.strProd(x).s902_000 = .Cells("COD_PRODUTO").Value Then
                                                strProd = strPbmAut.strProd(x)
                                                strProd.s905_000 = objSTR.PadL(objAUX.FormatDec(.Cells("QTD_PEDIDO").Value + Convert.ToDecimal(strProd.s905_000), 0, True), 3, " ").Trim
                                                strPbmAut.strProd(x) = strProd
                                            End If

                                        Next

                                    End If

                            End Select

                        End With

                    Next

                    ' strPbmConfirma receives the provider's answer; a False return takes the
                    ' annul-and-cancel path at the end.
                    If oPbm.ConfirmaPreAutorizacao(Me, _strPbmAut.sCodPbm, strPbmAut, strPbmConfirma) Then

                        bAprovado = True
                        ' The PBM total is rebuilt from zero, from the confirmed products only.
                        _strPbmAut.dVlrPbm = 0

                        For z = 0 To strPbmConfirma.strDados.strProduto.Count - 1

                            sCodProduto = strPbmConfirma.strDados.strProduto(z).s902_000

                            ' Returned prices are in cents and are divided by 100, so "0001250"
                            ' gives 12.50.
                            dQtdPbm = Convert.ToInt32(strPbmConfirma.strDados.strProduto(z).s905_000)
                            dValorFicha = Convert.ToInt32(strPbmConfirma.strDados.strProduto(z).s911_000) / 100
                            dValorVenda = Convert.ToInt32(strPbmConfirma.strDados.strProduto(z).s912_000) / 100

                            dQtdGrid = 0

                            sLinhasGrid = String.Empty
                            ' Gathers the grid rows for this product whose column 32 is not blank.
                            ' Column 14 is summed into dQtdGrid, and the row indexes are kept in
                            ' sLinhasGrid as text such as "0;3;".
                            For y = 0 To ProdutoDataGridView.RowCount - 1

                                With ProdutoDataGridView.Rows(y)

                                    If sCodProduto = .Cells(2).Value Then

                                        If .Cells(32).Value.ToString.Trim <> String.Empty Then
                                            sLinhasGrid += y & ";"
                                            dQtdGrid += .Cells(14).Value
                                        End If

                                    End If

                                End With

                            Next

                            ' Authorizing less than the grid holds rejects the whole sale, but the
                            ' loop goes on so every divergence ends up in one message.
                            If dQtdPbm < dQtdGrid Then

                                bAprovado = False

                                sMsgPendente += "Divergência no Produto " & sCodProduto & " Quantidade Enviada " &
                                       "(" & dQtdGrid & ") e a Quantidade Autorizada (" & dQtdPbm & ")!" + vbNewLine

                            Else

                                ' The per-unit price difference times the grid quantity is added
                                ' to the PBM total. For example, a ficha price of 20.00, a sale
                                ' price of 15.00 and a grid quantity of 2 add 10.00.
                                If dValorFicha <> dValorVenda Then

                                    _strPbmAut.dVlrPbm += (dValorFicha - dValorVenda) * dQtdGrid

                                    ' The count of ";" equals the number of stored rows, and each
                                    ' entry is turned back into a row index. Each row gets (ficha
                                    ' − venda) / dQtdGrid times its QTD_PEDIDO. With the numbers
                                    ' above and two rows of quantity 1, each row receives 2.50.
                                    For y = 0 To objSTR.Occurs(sLinhasGrid, ";") - 1

                                        With ProdutoDataGridView.Rows(objSTR.RetString(sLinhasGrid, ";", y + 1).Replace(";", ""))

                                            .Cells("VLR_REEMBOLSO").Value = ((dValorFicha - dValorVenda) / dQtdGrid) * .Cells("QTD_PEDIDO").Value

                                        End With

                                    Next

                                End If


                            End If

                        Next

                        ' The user sees every divergence at once. The authorization is then
                        ' annulled using s002_000, and the sale is cancelled in the system only if
                        ' that annulment succeeded.
                        If Not bAprovado Then

                            MessageBox.Show(Me, sMsgPendente, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)

                            If Not AnulaPbm(_strPbmAut.strDados.s002_000, _strOrcamento, _strPbmAut) Then

                                MessageBox.Show(Me, "Não Foi Possível Anular Autorização!", "Atenção", MessageBoxButtons.OK,
                                                           MessageBoxIcon.Warning)

                            Else

                                If Not Cancelamento(NroVendaTextBox.Text.Trim,
                                                        _strOrcamento.sDTA_HRA_VENDA,
                                                        False,
                                                        String.Empty) Then

                                    MessageBox.Show(Me, "Não Foi Possível Cancelar Venda No Sistema !", "Atenção", MessageBoxButtons.OK,
                                                           MessageBoxIcon.Warning)

                                End If

                            End If

                            EfetivaPbm = False

                            Exit Function

                        Else

                            EfetivaPbm = True

                            ' The receipt text and authorization number are kept in _strPbmAut.
                            ' VerificaPbm(True) treats a non-empty authorization number as the
                            ' sign that there is something to annul.
                            _strPbmAut.sComprovante = strPbmConfirma.strDados.s029_000
                            _strPbmAut.sNroAutorizacao = strPbmConfirma.strDados.s013_000

                            strPbmAtiv.sNroAutorizacao = strPbmConfirma.strDados.s013_000

                        End If

                    Else

                        ' When the provider refuses confirmation, the same annul-then-cancel
                        ' sequence runs, without a divergence message.
                        EfetivaPbm = False

                        If Not AnulaPbm(_strPbmAut.strDados.s002_000, _strOrcamento, _strPbmAut) Then

                            MessageBox.Show(Me, "Não Foi Possível Anular Autorização!", "Atenção", MessageBoxButtons.OK,
                                           MessageBoxIcon.Warning)

                        Else

                            If Not Cancelamento(NroVendaTextBox.Text.Trim,
                                        _strOrcamento.sDTA_HRA_VENDA,
                                        False,
                                        String.Empty) Then

                                MessageBox.Show(Me, "Não Foi Possível Cancelar Venda No Sistema !", "Atenção", MessageBoxButtons.OK,
                                           MessageBoxIcon.Warning)

                            End If

                        End If

                    End If

                ' Any other PBM code, including none, needs no confirmation here and counts as
                ' success.
                Case Else

                    EfetivaPbm = True

            End Select

        Catch ex As Exception
            ' Only the message is carried into the new exception, prefixed with the method name.
            Throw New Exception("EfetivaPbm" & vbNewLine & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' With bAtual True, undoes the PBM of the sale in progress; with False, annuls the pending
    ''' authorizations found in the local database. Returns True when there is nothing to undo.
    ''' </summary>
    Private Function VerificaPbm(ByVal bAtual As Boolean) As Boolean

        Dim oComando As GenericCommand = New GenericCommand
        Dim dtPbm As DataTable = New DataTable

        Dim sCodAut As String = New String(String.Empty)

        Dim sMsg As String = New String(String.Empty)

        Dim bCupomFinal As Boolean = False

        Dim strVenda As ClassEstrutura.TB_ORCAMENTOS = Nothing
        Dim strPbmCancela As ClassPBM.ConfirmacaoAutorizacao = Nothing

        Try
            VerificaPbm = False

            If bAtual Then

                If _strPbmAut.sCodPbm IsNot Nothing Then

                    ' Only a "T" authorization with a non-empty authorization number needs
                    ' annulment; any other case returns True.
                    If (_strPbmAut.sCodPbm = "T") AndAlso (_strPbmAut.sNroAutorizacao IsNot Nothing) AndAlso (_strPbmAut.sNroAutorizacao <> String.Empty) Then

                        ' With a fiscal printer, the coupon's COO identifies the document; without
                        ' one, the budget number is used.
                        If _bEcf Then

                            VerificaPbm = AnulaPbm(_strEstFiscal.sCoo, _strOrcamento, _strPbmAut)

                        Else

                            VerificaPbm = AnulaPbm(_strOrcamento.sNRO_ORCAMENTO, _strOrcamento, _strPbmAut)

                        End If

                    Else

                        VerificaPbm = True

                    End If

                Else

                    VerificaPbm = True

                End If

            Else


                ' Any previous alert is closed before a new one is shown non-modally. The Refresh
                ' calls paint the text at once, because the database work below runs on this same
                ' thread.
                FechaShow(_oMsg)

                _oMsg = New FrmShowAlert
                _oMsg.lblMSG.Text = "Verificando Pbm Pendente!"

                _oMsg.Show(Me)

                _oMsg.lblMSG.Refresh()
                _oMsg.Refresh()

                oComando.Connection = _oComandoLocal.Connection

                ' sMsg becomes the user code followed by "-INICIADO PBM" and is passed to the
                ' query builder along with "T" and "U".
                sMsg = _drCaixa.Item("COD_USUARIO_SISTEMA") & "-" & "INICIADO PBM"

                oComando.CommandText = ComandoClass.PbmPendente("T", "U", sMsg)

                ' If the query fails or finds nothing, the method returns True. Otherwise it
                ' returns True once any row gets through both annulment and sale cancellation, and
                ' False if none does.
                If _oAdo.GenericReadSql(dtPbm, oComando, "PBM", Nothing, True) AndAlso (dtPbm.Rows.Count > 0) Then

                    For i = 0 To dtPbm.Rows.Count - 1

                        _oMsg.lblMSG.Text = "Cancelando Pbm " & dtPbm.Rows(i)("NRO_AUTORIZACAO").ToString & "!"

                        ' The cancel request and the sale record are filled from the pending row;
                        ' AnulaPbm receives the row's COO as the document number.
                        strPbmCancela.sCodPbm = "T"
                        strPbmCancela.sNsu = dtPbm.Rows(i)("NRO_AUTORIZACAO").ToString
                        strPbmCancela.sDtMov = _oData.DToST(dtPbm.Rows(i)("DTA_ORCAMENTO"), False)
                        strPbmCancela.sDscOperadora = String.Empty

                        strVenda.sNRO_ORCAMENTO = dtPbm.Rows(i)("NRO_ORCAMENTO").ToString
                        strVenda.sNRO_AUTORIZACAO = dtPbm.Rows(i)("NRO_AUTORIZACAO").ToString
                        strVenda.sDTA_ORCAMENTO = _oData.DToST(dtPbm.Rows(i)("DTA_ORCAMENTO"), False)
                        strVenda.sCOD_LOJA = dtPbm.Rows(i)("COD_LOJA").ToString

                        If Not AnulaPbm(dtPbm.Rows(i)("COO"), strVenda, strPbmCancela) Then

                            MessageBox.Show(Me, "Não Foi Possível Anular Autorização!", "Atenção", MessageBoxButtons.OK,
                                           MessageBoxIcon.Warning)

                            ' A failed annulment is logged with code "K" and the sale is left
                            ' untouched; the loop moves on to the next row.
                            Registra_Ocor("Não Foi Possivel Anular PBM (VerificaPbm) Orçamento: " & strVenda.sNRO_ORCAMENTO & " Data: " & strVenda.sDTA_ORCAMENTO & " Autorização: " & strVenda.sNRO_AUTORIZACAO & " !",
                                          _oData.DToS(drEmpresa.Item("DTA_FATURAMENTO")),
                                                                        sCodLoja,
                                          "K",
                                          sCodLoja,
                                          ProPublicas.sUser,
                                                                        _oComandoLocal.Connection)

                        Else

                            ' The sale is cancelled with the flag True and the " (CANCELADO)"
                            ' suffix, whereas the current-sale path passes False and an empty
                            ' string.
                            If Not Cancelamento(dtPbm.Rows(i)("NRO_ORCAMENTO"),
                                        _oData.DToST(dtPbm.Rows(i)("DTA_ORCAMENTO"), False),
                                        True,
                                        " (CANCELADO)") Then

                                MessageBox.Show(Me, "Não Foi Possível Cancelar Venda No Sistema !", "Atenção", MessageBoxButtons.OK,
                                           MessageBoxIcon.Warning)

                                Registra_Ocor("Não Foi Possivel Canecelar PBM (VerificaPbm) Orçamento: " & strVenda.sNRO_ORCAMENTO & " Data: " & strVenda.sDTA_ORCAMENTO & " Autorização: " & strVenda.sNRO_AUTORIZACAO & " !",
                                              _oData.DToS(drEmpresa.Item("DTA_FATURAMENTO")),
                                             sCodLoja,
                                             "K",
                                             sCodLoja,
                                             ProPublicas.sUser,
                                                                        _oComandoLocal.Connection)

                            Else

                                bCupomFinal = False

                                ' The coupon is cancelled only when the COO read from the printer
                                ' equals the row's COO.
                                If _bEcf Then

                                    If Fiscal.COO(_drCaixa.Item("COD_IMPRESSORA_FISCAL").ToString.ToUpper, _drCaixa.Item("COD_TERMINAL").ToString) = dtPbm.Rows(i)("COO") Then

                                        ' A blank total label is set to "0,00" so
                                        ' Convert.ToDecimal does not fail on an empty string.
                                        If LiquidoLabel.Text = String.Empty Then
                                            LiquidoLabel.Text = "0,00"
                                        End If

                                        bCupomFinal = CancelaCupom(_drCaixa.Item("COD_IMPRESSORA_FISCAL").ToString.ToUpper,
                                                                    dtPbm.Rows(i)("NRO_ORCAMENTO"),
                                                                    _oData.DToST(dtPbm.Rows(i)("DTA_ORCAMENTO"), False),
                                                                    Convert.ToDecimal(LiquidoLabel.Text)
                                                                    )

                                    End If

                                End If

                                ' When the coupon was not cancelled here, the message asks the
                                ' user to check that the sale is cancelled too.
                                If bCupomFinal Then

                                    sMsg = "Autorização " & dtPbm.Rows(i)("NRO_AUTORIZACAO").ToString & "' " & "Cancelada ! "

                                Else

                                    sMsg = "Autorização " & dtPbm.Rows(i)("NRO_AUTORIZACAO").ToString & "' " & "Cancelada ! " & vbNewLine & "Verifique se a Venda " & dtPbm.Rows(i)("NRO_ORCAMENTO").ToString & " Também Está Cancelado !"

                                End If

                                MessageBox.Show(Me, sMsg, "Atenção", MessageBoxButtons.OK,
                                           MessageBoxIcon.Warning)

                                Registra_Ocor(sMsg,
                                                    _oData.DToS(drEmpresa.Item("DTA_FATURAMENTO")),
                                                    sCodLoja,
                                                    "K",
                                                    sCodLoja,
                                                    ProPublicas.sUser,
                                                    _oComandoLocal.Connection)

                                VerificaPbm = True

                            End If
                        End If
                    Next

                Else

                    VerificaPbm = True

                End If

            End If

        Catch ex As Exception

            ' The error is logged with code "K" before being rethrown with the method name
            ' prefixed.
            Registra_Ocor("Erro VerificaPbm " & vbNewLine & ex.Message,
                          _oData.DToS(drEmpresa.Item("DTA_FATURAMENTO")),
                             sCodLoja,
                             "K",
                             sCodLoja,
                             ProPublicas.sUser,
                             _oComandoLocal.Connection)

            Throw New Exception("Erro VerificaPbm" & ex.Message & vbNewLine)

        Finally

            ' Runs on every exit, including the bAtual path, which never opens the alert.
            FechaShow(_oMsg)

        End Try

    End Function

    ''' <summary>
    ''' Asks the fiscal printer to cancel a coupon and returns the printer's result; without a
    ''' fiscal printer nothing is done and True is returned.
    ''' </summary>
    Private Function CancelaCupom(sTipoImp As String, sNroVenda As String, sDtaVenda As String, dValor As Decimal) As Boolean

        Dim sMsg As String = New String(String.Empty)

        Dim sRet As String = New String(String.Empty)

        Dim bRet As Boolean

        Dim strCupom As New Fiscal.DadosCupom

        Try

            If _bEcf Then

                bRet = Fiscal.CancelaCupom(sTipoImp, _drCaixa.Item("COD_TERMINAL").ToString, sMsg, strCupom, sRet)

                ' In PAF mode the cancellation document is recorded whenever the printer returned
                ' a COO, even if bRet is False. sDtaVenda is passed as both dates and dValor as
                ' both values.
                If ProPublicas._bPaf Then

                    If (strCupom.sCOO IsNot Nothing) AndAlso (strCupom.sCOO <> String.Empty) Then

                        FuncoesClass.GravaCupom(sCodLoja,
                           _drCaixa.Item("COD_TERMINAL").ToString,
                           sDtaVenda,
                           "NC",
                           "CANCELAMENTO",
                           sNroVenda,
                           sDtaVenda,
                           strCupom.sCOO,
                           strCupom.sCCF,
                           strCupom.sCDC,
                           strCupom.sGRG,
                           strCupom.sGNF,
                           "S",
                           dValor,
                           dValor)

                    End If

                End If

                ' Logging has its own Try so that a logging failure cannot change the result of a
                ' cancellation already done on the printer.
                Try

                    If bRet Then

                        Registra_Ocor("Cancelamento de cupom de Impressora(" & sTipoImp & ") de coo: " & sRet & "Venda: " & sNroVenda & "!",
                                      _oData.DToS(drEmpresa.Item("DTA_FATURAMENTO")),
                                        sCodLoja,
                                        "K",
                                        sCodLoja,
                                        ProPublicas.sUser,
                                        _oComandoLocal.Connection)

                    End If

                Catch ex As Exception

                End Try

            Else

                bRet = True

            End If

            Return bRet

        Catch ex As Exception
            Throw New Exception("Erro CancelaCupom" & vbNewLine & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Cancels coupon items on the fiscal printer, passing iCount on to Fiscal.CancelaItemCupom.
    ''' Errors are shown to the user together with the printer message and become False instead of
    ''' being rethrown.
    ''' </summary>
    Private Function CancelaItemCupom(sTipoImp As String, iCount As Integer) As Boolean

        Dim sMsg As String = String.Empty

        Try

            Return Fiscal.CancelaItemCupom(sTipoImp, _drCaixa.Item("COD_TERMINAL").ToString, sMsg, iCount)

        Catch ex As Exception

            MessageBox.Show(Me, ex.Message & vbNewLine & sMsg,
                                   "Erro CancelaItemCupom",
                                   MessageBoxButtons.OK,
                                   MessageBoxIcon.Error)

            Return False

        End Try

    End Function

End Class
