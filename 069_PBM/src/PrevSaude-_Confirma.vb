' Confirms a sale by putting the request fields into the shared _strEnvio and showing
' FormPrevSaude modally. Once the form closes, the shared _strRetorno decides the outcome. On
' success the reply is copied into _strConfirmacaoAutorizacao and into the caller's confirmation,
' and True is returned. Otherwise the caller's confirmation is left as it was and False is
' returned.
Partial Public Class PrevSaude

#Region "Confirma Venda"

    Public Shared Function Confirma(oMe As Form, ByRef strRecebimento As ClassPBM.Recebimento, ByRef strConfirmacaoRecebimento As ClassPBM.ConfirmacaoRecebimento) As Boolean

        Dim bTrnOK As Boolean = False
        Dim _frmPrevSaude As FormPrevSaude = Nothing

        Try

            With _strEnvio
                .sIdeFuncao = IdeFuncao.Venda

                ' Stored in shared state, where the logging calls and the configuration step read
                ' it.
                _sCodTerminal = strRecebimento.sCodTerminal

                .sNUMFISCAL = strRecebimento.sNroCupom

                .sNFCE_CHAV = strRecebimento.sChaveAcesso.Trim
                .sNOTA_TIPO = strRecebimento.strPrevSaude.sNOTA_TIPO

                _frmPrevSaude = New FormPrevSaude

                _frmPrevSaude._bNAguardaOk = True
                _frmPrevSaude.ShowDialog(oMe)

                If _strRetorno.bTrnOk Then

                    _strConfirmacaoAutorizacao = New ClassPBM.ConfirmacaoAutorizacao

                    With _strConfirmacaoAutorizacao
                        .strPrevSaude = _strRetorno

                        .bTrnOk = _strRetorno.bTrnOk
                        .sMsg = _strRetorno.sMsgRet
                    End With

                    strConfirmacaoRecebimento.bTrnOk = _strRetorno.bTrnOk
                    strConfirmacaoRecebimento.sMsg = _strRetorno.sMsgRet
                    strConfirmacaoRecebimento.sCodTerminal = _sCodTerminal
                    strConfirmacaoRecebimento.sComprovante = _strRetorno.sREC_VEN
                    ' The authorization number and the coupon number come from the caller's
                    ' request, not from the reply.
                    strConfirmacaoRecebimento.sNroAutorizacao = strRecebimento.sNroAutorizacao
                    strConfirmacaoRecebimento.sNroCupom = strRecebimento.sNroCupom

                    bTrnOK = True
                End If

            End With

        Catch ex As Exception
            Throw New Exception("Confirma - " & vbNewLine & ex.Message)

        Finally
            ' The form is disposed whether the exchange succeeded, failed or threw.
            If _frmPrevSaude IsNot Nothing Then
                _frmPrevSaude.Dispose()
            End If

        End Try

        Return bTrnOK

    End Function

#End Region

End Class
