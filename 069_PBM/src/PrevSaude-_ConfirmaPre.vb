' Runs the same confirmation flow as Confirma, but driven by an authorization record. Only the
' function and the coupon number are set in _strEnvio, so the NFC-e key and note type keep
' whatever values an earlier call left there. After the modal form closes, a successful
' _strRetorno fills _strConfirmacaoAutorizacao and the caller's strRetorno, and True is returned.
Partial Public Class PrevSaude

#Region "Confirma Autorizacao"

    Public Shared Function ConfirmaPre(oMe As Form, ByRef strPAR As ClassPBM.Autorizacao, ByRef strRetorno As ClassPBM.ConfirmacaoAutorizacao) As Boolean
        Dim bTrnOK As Boolean = False

        Dim _frmPrevSaude As FormPrevSaude = Nothing

        Try

            With _strEnvio
                .sIdeFuncao = IdeFuncao.Venda

                _sCodTerminal = strPAR.sCodTerminal

                .sNUMFISCAL = strPAR.sNroCupom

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

                    strRetorno.bTrnOk = _strRetorno.bTrnOk
                    strRetorno.sMsg = _strRetorno.sMsgRet
                    strRetorno.sCodTerminal = _sCodTerminal
                    strRetorno.sComprovante = _strRetorno.sREC_VEN
                    ' Unlike Confirma, no coupon number is copied back to the caller.
                    strRetorno.sNroAutorizacao = strPAR.sNroAutorizacao

                    bTrnOK = True
                End If

            End With

        Catch ex As Exception
            Throw New Exception("ConfirmaPre - " & vbNewLine & ex.Message)

        Finally
            If _frmPrevSaude IsNot Nothing Then
                _frmPrevSaude.Dispose()
            End If
        End Try

        Return bTrnOK

    End Function

#End Region

End Class
