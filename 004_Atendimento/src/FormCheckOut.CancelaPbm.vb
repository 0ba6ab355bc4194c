' Backs the checkout form's discount percentage display and the undoing of PBM authorizations tied
' to the current quote. AnulaPbm takes the quote and authorization as arguments, while CancelaPBM
' reads the form's shared fields _strOrcamento, _strPbmAut, _drVendedor, _drCaixa and drEmpresa.
' Both open a wait alert in _oMsg, call ClassPBM synchronously, and on success write the returned
' authorization number back to the quote through UpdateAutorizacaoOrcamento on _oComandoLocal,
' executed by _oAdo. Both return True when there is no PBM code to undo, and both close the alert
' in Finally.
Imports Auxiliares
Imports Auxiliares.Publicas
Imports System.IO
Imports ImpressoraFiscal
Imports Conexao.ADOSeven
Imports Conexao
Imports Almevik
Imports Almevik.ClassEstrutura
Imports Identificacao
Imports PBM
Imports ClassNota


Partial Public Class FormCheckOut
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shows the cashier discount as a percentage of TotalFinalLabel, rounded to two decimals, for
    ''' example 5 over 200 gives 5 / 200 * 100 = "2.5 %".
    ''' </summary>
    Private Sub VlrDescCxTextBox_Leave(sender As Object, e As EventArgs) Handles VlrDescCxTextBox.Leave
        Try
            ' A blank, zero or negative discount clears the label instead of showing a percentage.
            If VlrDescCxTextBox.Text.Trim <> String.Empty AndAlso objAUX.IXROVELStrToFloat(VlrDescCxTextBox.Text.Trim) > 0 Then
                Dim dVlrDesc As Decimal = CDec(objAUX.IXROVELStrToFloat(VlrDescCxTextBox.Text.Trim))

                ' The label styling is reapplied on every valid value, so it only takes this look
                ' once a percentage is shown.
                LabelPerDescCxDin.BorderStyle = BorderStyle.Fixed3D
                LabelPerDescCxDin.Padding = New Padding(0)
                LabelPerDescCxDin.TextAlign = ContentAlignment.MiddleRight
                ' A total of zero or non-numeric total text throws here; the empty Catch leaves
                ' the label with its previous text.
                LabelPerDescCxDin.Text = Math.Round((dVlrDesc / Convert.ToDecimal(TotalFinalLabel.Text) * 100), 2) & " %"
                LabelPerDescCxDin.Refresh()
            Else
                LabelPerDescCxDin.Text = ""
            End If
        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Returns True when strPbmAut has no PBM code. For code "T" it returns True only if the
    ''' provider call succeeds and the database update also succeeds. Any other non-empty code
    ''' returns False without contacting a provider.
    ''' </summary>
    Private Function AnulaPbm(sNroCupom As String,
                              strOrcamento As TB_ORCAMENTOS,
                              strPbmAut As ClassPBM.ConfirmacaoAutorizacao) As Boolean

        Dim oPBM As New ClassPBM
        Dim strAnula As New ClassPBM.Anula
        Dim strConfirm As New ClassPBM.ConfirmacaoAnula

        Try
            ' Starts as False, so an early Exit Function or a failed provider call reports
            ' failure.
            AnulaPbm = False

            If Not strPbmAut.sCodPbm Is Nothing AndAlso strPbmAut.sCodPbm <> String.Empty Then

                ' Procura Dados da Operadora
                Call Auxiliar.FechaShow(_oMsg)
                ' Any earlier alert is closed first so that only one wait box exists. The Refresh
                ' calls paint the message before the synchronous provider call that follows.
                _oMsg = New FrmShowAlert
                _oMsg.lblMSG.Text = "Aguarde Anulando Autorização..."
                _oMsg.Show(Me)
                _oMsg.lblMSG.Refresh()
                _oMsg.Refresh()
                ' Procura Dados da Operadora
                Select Case strPbmAut.sCodPbm
                    Case "T"  ' Veriika  --- Vidalink
                        ' The request reuses the original NSU and movement date from the
                        ' authorization, and it sends the quote number as the store NSU.
                        strAnula.sNroAutorizacao = strPbmAut.sNroAutorizacao
                        strAnula.sNroCupom = sNroCupom
                        strAnula.strDados.sCnpjLoja = drEmpresa("NRO_CNPJ").ToString.Trim
                        strAnula.strDados.sNsuLoja = strOrcamento.sNRO_ORCAMENTO
                        strAnula.strDados.sNsuAdm = strPbmAut.sNsu
                        strAnula.strDados.sDtMov = strPbmAut.sDtMov
                        strAnula.strDados.sTerminal = _drCaixa("COD_TERMINAL").ToString.Trim
                        strAnula.strDados.sOperadora = strPbmAut.sDscOperadora
                        ' If the provider call fails, nothing is shown to the user and the
                        ' function returns False.
                        If oPBM.AnulaPbm(Me, strPbmAut.sCodPbm, strAnula, strConfirm) Then
                            ' The number returned by the provider replaces the quote's
                            ' authorization and is saved with the text "PBM ANULADO !".
                            strOrcamento.sNRO_AUTORIZACAO = strConfirm.sNroAutorizacao
                            ' Update
                            _oComandoLocal.CommandText = PBM.ClassComando.UpdateAutorizacaoOrcamento(strOrcamento.sNRO_AUTORIZACAO, _
                                                                                                 strOrcamento.sNRO_ORCAMENTO, _
                                                                                                 strOrcamento.sDTA_ORCAMENTO, _
                                                                                                 strOrcamento.sCOD_LOJA, _
                                                                                                 "PBM ANULADO !")
                            ' The result of the update becomes the function's return value, so a
                            ' provider success that cannot be saved still returns False.
                            AnulaPbm = _oAdo.GenericExecSqlNonQuery(_oComandoLocal, False, False, True, True)
                            If Not AnulaPbm Then
                                MessageBox.Show(Me, "Não Foi Possível Atualiza Autorização De Cancelamento .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                Exit Function
                            Else
                                MessageBox.Show(Me, "001 - Operação anterior cancelada com sucesso", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If
                        End If
                        ' Anulado
                End Select
            Else
                AnulaPbm = True
            End If
        Catch ex As Exception
            ' The error is rethrown as a plain Exception whose message is prefixed with the
            ' function name. The caller must catch it.
            Throw New Exception("AnulaPbm" & vbNewLine & ex.Message)
        Finally
            ' Fecha Tela de Messagem
            Call Auxiliar.FechaShow(_oMsg)
        End Try

    End Function

    ''' <summary>
    ''' Works on the form's current quote and _strPbmAut rather than on arguments. The entry check
    ''' reads the quote's PBM code, while the Select reads _strPbmAut.sCodPbm. Code "F" reverses
    ''' through the provider. Codes "4" and "T" only tell the operator to cancel elsewhere, and
    ''' codes "M" and "B" jump to CancelaMedive. Exceptions are shown to the user rather than
    ''' rethrown.
    ''' </summary>
    Private Function CancelaPBM(sNroCupom As String) As Boolean

        Dim oPBM As New ClassPBM
        Dim strEstorno As New ClassPBM.Estorno
        Dim strConfirm As New ClassPBM.ConfirmacaoEstorno

        Try

            ' Autorização
            If String.IsNullOrEmpty(_strOrcamento.sCOD_PBM) OrElse String.IsNullOrEmpty(_strOrcamento.sNRO_AUTORIZACAO) Then
                ' A quote without a PBM code or without an authorization number has nothing to
                ' cancel, so it counts as success.
                CancelaPBM = True
                Exit Function
            End If

            ' Efetua Cancelamento 
            CancelaPBM = False
            Auxiliar.FechaShow(_oMsg)
            _oMsg = New FrmShowAlert
            _oMsg.lblMSG.Text = "Aguarde Cancelando Autorização..."
            _oMsg.Show(Me)
            _oMsg.lblMSG.Refresh()
            _oMsg.Refresh()

            ' Procura Dados da Operadora
            Select Case _strPbmAut.sCodPbm
                Case "F"  ' Consinco
                    ' The PBM value must be numeric and positive; otherwise the function leaves
                    ' with False and the alert is closed in Finally.
                    If Not objAUX.TestNumero(_strPbmAut.dVlrPbm) Then
                        Exit Function
                    ElseIf _strPbmAut.dVlrPbm <= 0 Then
                        Exit Function
                    End If
                    strEstorno.strItem = _strPbmAut.strItem
                    strEstorno.sNroAutorizacao = _strPbmAut.sNroAutorizacao
                    strEstorno.sNroCupom = sNroCupom
                    strEstorno.sCodVendedorSistema = _drVendedor("COD_USUARIO_SISTEMA").ToString.Trim
                    strEstorno.sCPFVendedorSistema = _drVendedor("NRO_CGCPF_USUARIO").ToString.Trim
                    strEstorno.strPopular.sFCnpj = String.Empty
                    ' The field is emptied first so that only a value read from debug.ini in the
                    ' current directory overrides the store CNPJ used below.
                    objINI.VarIni("Farmacia Popular", "CNPJ TESTE", strEstorno.strPopular.sFCnpj, Directory.GetCurrentDirectory & "\debug.ini", "R")
                    If strEstorno.strPopular.sFCnpj = String.Empty Then
                        strEstorno.strPopular.sFCnpj = drEmpresa("NRO_CNPJ").ToString.Trim
                    End If
                    strEstorno.sCodTerminal = _drCaixa("COD_TERMINAL").ToString.Trim
                    ' On failure the provider's own message is shown with its return code when one
                    ' is given, and the function returns False.
                    If Not oPBM.EstornoPbm(Me, _strPbmAut.sCodPbm, strEstorno, strConfirm) Then
                        If strConfirm.sMsg = String.Empty Then
                            MessageBox.Show(Me, "Não Foi Possível Cancelar Venda Entre em Contato Com o Seu Suporte .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            Exit Function
                        Else
                            MessageBox.Show(Me, strConfirm.sMsg & " (" & strConfirm.strPopular.sFCodigoRet.Trim & ")", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            Exit Function
                        End If
                    Else
                        ' The result is set to True before the update, so a failed update shows a
                        ' warning but still reports the reversal as done.
                        CancelaPBM = True
                        ' The confirmation's number replaces the quote's authorization before
                        ' saving, so the success message shows the new number.
                        _strOrcamento.sNRO_AUTORIZACAO = strConfirm.sNroAutorizacao
                        ' Update
                        _oComandoLocal.CommandText = PBM.ClassComando.UpdateAutorizacaoOrcamento(_strOrcamento.sNRO_AUTORIZACAO, _
                                                                                            _strOrcamento.sNRO_ORCAMENTO, _
                                                                                            _strOrcamento.sDTA_ORCAMENTO, _
                                                                                            _strOrcamento.sCOD_LOJA, _
                                                                                            "PBM CANCELADO!")
                        If Not _oAdo.GenericExecSqlNonQuery(_oComandoLocal, False, False, True, True) Then
                            MessageBox.Show(Me, "Não Foi Possível Atualiza Autorização De Cancelamento .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            Exit Function
                        Else
                            MessageBox.Show(Me, "Autorização " & _strOrcamento.sNRO_AUTORIZACAO & " Cancelada com Sucesso .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    End If
                ' Consinco

                Case "4"  ' Verifica Vidalink
                    ' Returns True without calling the provider; the operator must cancel through
                    ' the other authorizer.
                    CancelaPBM = True
                    MessageBox.Show(Me, "Para Cancelar a Venda no PBM Necessário Utilizar o Autorizador VidaLink .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Function

                Case "T"  ' Verifica VeriKey 
                    ' This also returns True without a provider call; the transaction must be
                    ' cancelled on the administrator's site.
                    CancelaPBM = True
                    MessageBox.Show(Me, "É Necessário Cancelar a Transação PBM no Site da Administradora!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Function

                Case "M"  ' Verifica ConectInterpar 
                    ' Codes "M" and "B" share the reversal block at CancelaMedive.
                    GoTo CancelaMedive

                Case "B" ' Verifica FarmaciIn 
                    GoTo CancelaMedive

            End Select

            ' Only the "F" path and codes with no Case arrive here. Codes with no Case return
            ' False.
            Exit Function      ' Finaliza Farmacia Popular


' Unlike the "F" path, this block sends the quote's own authorization number, sends no item or
' CNPJ, skips the value check, and keeps the authorization number unchanged when saving.
CancelaMedive:           ' Cancelamento autorizações Medive 
            strEstorno.sNroAutorizacao = _strOrcamento.sNRO_AUTORIZACAO
            strEstorno.sNroCupom = sNroCupom
            strEstorno.sCodVendedorSistema = _drVendedor("COD_USUARIO_SISTEMA").ToString.Trim
            strEstorno.sCPFVendedorSistema = _drVendedor("NRO_CGCPF_USUARIO").ToString.Trim
            strEstorno.sCodTerminal = _drCaixa("COD_TERMINAL").ToString.Trim
            If Not oPBM.EstornoPbm(Me, _strPbmAut.sCodPbm, strEstorno, strConfirm) Then
                ' A failure with a provider message shows nothing here and returns False.
                If strConfirm.sMsg = String.Empty Then
                    MessageBox.Show(Me, "Não foi Possível Cancelar Venda, " & vbCr & "Entre em Contato com o seu Suporte.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            Else
                CancelaPBM = True
                Dim bResult As Boolean
                ' Update
                _oComandoLocal.CommandText = PBM.ClassComando.UpdateAutorizacaoOrcamento(_strOrcamento.sNRO_AUTORIZACAO, _
                                                                                    _strOrcamento.sNRO_ORCAMENTO, _
                                                                                    _strOrcamento.sDTA_ORCAMENTO, _
                                                                                    _strOrcamento.sCOD_LOJA, _
                                                                                    "PBM CANCELADO!")
                bResult = _oAdo.GenericExecSqlNonQuery(_oComandoLocal, False, False, True, True)

                If Not bResult Then
                    MessageBox.Show(Me, "Não foi Possível Atualizar Dados de Cancelamento do PBM.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Else
                    MessageBox.Show(Me, "Autorização " & _strOrcamento.sNRO_AUTORIZACAO & " Cancelada com Sucesso.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If

            ' The alert is closed here and again in Finally.
            Call Auxiliar.FechaShow(_oMsg)

        Catch ex As Exception
            ' Any exception is reported to the operator and turns the result into False, even
            ' after a successful provider reversal.
            MessageBox.Show(Me, ex.Message, "Erro CancelaPBM", MessageBoxButtons.OK, MessageBoxIcon.Error)
            CancelaPBM = False
        Finally
            Call Auxiliar.FechaShow(_oMsg)
        End Try

    End Function

End Class
