' Prints a sales statement for the cashier shown in CaixaLabel over a date range chosen in a
' FormDat002 dialog. It reads sale movements and till opening/closing rows, then picks an output
' path from the terminal's fiscal printer code: SAT or NFC-e free text for "0", a plain printout
' for "M" or "N", and, for other codes when _bEcf is set, a fiscal report whose counters are saved
' through GravaCupom. The Finally block closes the waiting alert and disposes the dialog on every
' path.
Imports Almevik
Imports Almevik.ProPublicas
Imports Auxiliares
Imports Auxiliares.Auxiliar
Imports Conexao
Imports Conexao.ADOSeven
Imports ImpressoraFiscal
Imports ImpressoraFiscal.Fiscal

Partial Public Class FormPosicaoPix
    Inherits System.Windows.Forms.Form

#Region "InstanceVariables"

#End Region
#Region "Event Handlers"


    Private Sub F2Button_Click(sender As Object, e As EventArgs) Handles F2Button.Click

        Dim dtMovimentoVenda As New DataTable
        Dim dtMovimentoCx As New DataTable
        Dim r1 As New String(String.Empty)
        Dim r2 As New String(String.Empty)
        Dim meio As New String(String.Empty)
        Dim form As FormDat002 = Nothing
        Dim oDadosCupom As New Fiscal.DadosCupom()

        Try

            ' The button's Enabled state guards against re-entry. It is cleared here and set again
            ' at the end of the normal path or when an error is caught.
            If F2Button.Enabled Then

                F2Button.Enabled = False

                F2Button.Select()

                form = New FormDat002

                form.ShowDialog(Me)

                ' When the dialog sets _bF9, no query runs; the handler goes straight to closing
                ' the alert and, with _bEcf, to the Leitura X.
                If Not form._bF9 Then

                    _oMsg = New FrmShowAlert

                    _oMsg.lblMSG.Text = "Aguarde..."

                    _oMsg.Show(Me)

                    ' The alert is modeless, so both Refresh calls paint it before the blocking
                    ' database reads that follow.
                    _oMsg.Refresh()

                    _oMsg.lblMSG.Refresh()

                    ' Both queries take the same date bounds from the dialog's masked boxes. The
                    ' shared _oComando is reused, so its CommandText is overwritten before the
                    ' second read.
                    _oComando.CommandText = ComandoClass.SelectExtratoVenda(sCodLoja, CaixaLabel.Text.Trim, _oData.CToS(form.InicioMaskedTextBox.Text), _oData.CToS(form.FinalMaskedTextBox.Text))

                    _oAdo.GenericReadSql(dtMovimentoVenda, _oComando, "TB_CAIXA", Nothing, True)

                    _oComando.CommandText = ComandoClass.SelectAberturaFechamentoCx(sCodLoja, CaixaLabel.Text.Trim, _oData.CToS(form.InicioMaskedTextBox.Text), _oData.CToS(form.FinalMaskedTextBox.Text))

                    _oAdo.GenericReadSql(dtMovimentoCx, _oComando, "TB_CAIXA", Nothing, True)

                    ' Only sale rows decide; with no sales the warning is shown even if till
                    ' opening/closing rows exist.
                    If dtMovimentoVenda.Rows.Count > 0 Then

                        ' The printer code comes from _drTerminal, while the other terminal fields
                        ' below come from _drCaixa.
                        Dim bTipoTerminal As String = Trim(_drTerminal.Item("COD_IMPRESSORA_FISCAL").ToString)

                        Select Case bTipoTerminal
                            Case "0"
                                ' Code "0" with FLG_TIPO_TERMINAL "S" (case and spaces ignored)
                                ' goes to SAT; any other flag uses NFC-e free text.
                                If _drCaixa.Item("FLG_TIPO_TERMINAL").ToString().ToUpper().Trim() = "S" Then
                                    Call ExtratoSAT(dtMovimentoVenda, dtMovimentoCx, CaixaLabel.Text.Trim)
                                    Exit Select
                                Else
                                    ' "|" is the line separator here and on the fiscal path; an
                                    ' all-blank result means there is nothing to print.
                                    r1 = Extrato(dtMovimentoVenda, dtMovimentoCx, CaixaLabel.Text.Trim, "|")
                                    If r1.Trim = String.Empty Then Exit Select
                                    Nfce.oTela = Me 'precisa passar o form
                                    Nfce._sTerminal = CStr(_drCaixa.Item("COD_TERMINAL")) 'carrega para a classe
                                    Nfce._sNumSerie = _drCaixa.Item("NRO_SERIE").ToString 'carrega para a classe
                                    Nfce.TextoLivre(r1, r2, _drCaixa.Item("IDE_PORTA").ToString)
                                    ' r2 is shown only if it is no longer empty after TextoLivre.
                                    If r2 <> String.Empty Then MessageBox.Show(Me, r2, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                End If

                            Case "M", "N"

                                ' This path separates lines with vbNewLine instead of "|".
                                r1 = Extrato(dtMovimentoVenda, dtMovimentoCx, CaixaLabel.Text.Trim, vbNewLine)
                                If r1 = String.Empty Then Exit Select

                                Imprimir(CaixaLabel.Text.Trim, r1)

                            Case Else


                                If _bEcf Then

                                    r1 = Extrato(dtMovimentoVenda, dtMovimentoCx, CaixaLabel.Text.Trim, "|")

                                    If r1.Trim = String.Empty Then Exit Select

                                    ' If the printer does not answer, r1 is cleared, so no report
                                    ' is sent and no coupon is recorded.
                                    If Not VerificaImpressora(_drCaixa("COD_IMPRESSORA_FISCAL").ToString.ToUpper) Then
                                        MessageBox.Show(Me, "Impressora Não Responde", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                        r1 = String.Empty
                                    Else
                                        ' A coupon left open on the printer is cancelled before
                                        ' the report text is sent.
                                        If Not CupomFechado(_drCaixa("COD_IMPRESSORA_FISCAL").ToString.ToUpper) Then CancelaCupom(_drCaixa("COD_IMPRESSORA_FISCAL").ToString.ToUpper)
                                        If r1 <> String.Empty Then
                                            If EnviaTextoRelatorio(_drCaixa("COD_IMPRESSORA_FISCAL").ToString.ToUpper, r1, "|", CStr(_drCaixa("COD_TERMINAL")), 48) Then
                                                FechaRelatorio(_drCaixa("COD_IMPRESSORA_FISCAL").ToString.ToUpper, CStr(_drCaixa("COD_TERMINAL")), oDadosCupom)
                                                ' Counters are saved only when a COO came back. CInt
                                                ' on a blank or non-numeric counter throws and ends
                                                ' in the Catch block.
                                                If oDadosCupom.sCOO IsNot Nothing AndAlso oDadosCupom.sCOO <> String.Empty Then
                                                    ' The payment type comes from the first sale row
                                                    ' only. For example, code "12" gives PIX and "9"
                                                    ' gives PRAZO; an unlisted code such as "4" leaves
                                                    ' meio empty.
                                                    Dim tipos = dtMovimentoVenda.Rows(0).Item("COD_MEIO_PAGAMENTO").ToString
                                                    If tipos = CStr(1) Then
                                                        meio = "DINHEIRO"
                                                    ElseIf tipos = CStr(9) OrElse tipos = CStr(10) OrElse tipos = CStr(11) Then
                                                        meio = "PRAZO"
                                                    ElseIf tipos = CStr(2) Then
                                                        meio = "CHEQUE"
                                                    ElseIf tipos = CStr(3) Then
                                                        meio = "CARTAO"
                                                    ElseIf tipos = CStr(5) Then
                                                        meio = "OUTROS"
                                                    ElseIf tipos = CStr(12) Then
                                                        meio = "PIX"
                                                    End If
                                                    ' The record uses type "RG" and takes its date,
                                                    ' movement number and value from that same first
                                                    ' row.
                                                    FuncoesClass.GravaCupom(sCodLoja, _drCaixa("COD_TERMINAL").ToString, _oData.DToST(CDate(dtMovimentoVenda.Rows(0).Item("DTA_ATUAL")), False), "RG", meio, dtMovimentoVenda.Rows(0).Item("NRO_MOVCAIXA").ToString, CStr(dtMovimentoVenda.Rows(0).Item("DATA")), CInt(oDadosCupom.sCOO), CInt(oDadosCupom.sCCF), CInt(oDadosCupom.sCDC), CInt(oDadosCupom.sGRG), CInt(oDadosCupom.sGNF), "N", 0, Convert.ToDecimal(dtMovimentoVenda.Rows(0).Item("VLR_MOVCAIXA")))
                                                End If
                                            End If
                                            ' This runs whether or not the report text was
                                            ' accepted.
                                            ExibirMensagemErro("")
                                        End If
                                    End If
                                End If
                        End Select
                    Else
                        MessageBox.Show(Me, "Não Há Movimentação !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If

                End If

                FechaShow(_oMsg)


                ' The Leitura X runs whenever _bEcf is set, even after _bF9 or when there was no
                ' movement.
                If _bEcf Then
                    Call ImprimeLeituraX(CStr(_drTerminal.Item("COD_IMPRESSORA_FISCAL").ToString.Trim), CStr(_drTerminal.Item("COD_TERMINAL").ToString.Trim))
                    Call ExibirMensagemErro("")
                End If

                ' This line is reached only on the normal path; the Catch block re-enables the
                ' button after an error.
                F2Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F2Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F2Button.Enabled = True
        Finally
            FechaShow(_oMsg)
            ' form stays Nothing if the exception came before it was created, so the check avoids
            ' a null call.
            If form IsNot Nothing Then form.Dispose()
        End Try


    End Sub

#End Region

End Class
