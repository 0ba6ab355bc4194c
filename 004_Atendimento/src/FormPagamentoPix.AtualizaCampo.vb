' Recomputes how much of the net total is still unpaid and writes the total paid with one payment
' method into the sender control, by scanning the payment table.
Imports Auxiliares.Publicas
Imports Almevik.ProPublicas

Partial Public Class FormPagamentoPix
    Inherits System.Windows.Forms.Form

    Private Sub AtualizaCampo(sender As Object, iMeioPagamento As Integer)
        Try
            _dFalta = 0

            Dim dLiquidoAPagar As Decimal = 0
            Dim dTroco As Decimal = 0

            If _dtPagamento.Rows.Count > 0 Then

                For x As Integer = 0 To _dtPagamento.Rows.Count - 1
                    _dFalta += _dtPagamento.Rows(x)("VLR_PAGAMENTO")
                    ' Only rows of the given method feed the displayed amount, while all rows
                    ' count toward _dFalta.
                    If _dtPagamento.Rows(x)("COD_MEIO_PAGAMENTO") = iMeioPagamento Then
                        dLiquidoAPagar += objAUX.FormatDec(_dtPagamento.Rows(x)("VLR_PAGAMENTO"), iCasasVlr, True)
                        dTroco += objAUX.FormatDec(_dtPagamento.Rows(x)("VLR_TROCO"), iCasasVlr, True)
                    End If

                Next

            End If
            _dFalta = _strPgto.dLiquido - _dFalta
            sender.Text = objAUX.FormatDec(dLiquidoAPagar, 2, True)

            _sLog += "- ATUALIZOU CAMPOS" & vbNewLine

        Catch ex As Exception
            ' The rethrown exception keeps only the original message, prefixed with this method's
            ' name.
            Throw New Exception("Erro AtualizaCampo" & vbNewLine & ex.Message)
        End Try

    End Sub

End Class
