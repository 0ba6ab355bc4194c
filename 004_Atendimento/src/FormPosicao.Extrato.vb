' Prints a cash register statement when F2 is clicked. It asks for a date range, reads the sales
' statement rows and the register opening/closing rows for the current store and register, and
' builds a statement text. The terminal's fiscal printer code picks the output: code "0" goes to a
' SAT statement or a free-text NFC-e print, "M" or "N" go to a plain print routine, and any other
' code prints a fiscal printer report whose COO is then recorded. When _bEcf is set, an X reading
' follows. The button stays disabled while this runs and is enabled again at the end or on error.
Imports Conexao.GenericCommand
Imports Auxiliares
Imports System.Data.SqlClient
Imports System.Windows.Forms.VisualStyles.VisualStyleElement

Partial Public Class FormPosicao
    Inherits System.Windows.Forms.Form

    Private Sub F2Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles F2Button.Click

        Dim dsExtratoVenda As DataTable = New DataTable
        Dim dsAberFech As DataTable = New DataTable

        Dim sExtrato As String = (New [String](String.Empty))
        Dim sAviso As String = (New [String](String.Empty))
        Dim sMeioPgto As String = (New [String](String.Empty))

        ' Starts as Nothing so the Finally block can tell whether the dialog was ever created
        ' before disposing it.
        Dim frmFiltro As Almevik.FormDat002 = Nothing
        ' Filled by FechaRelatorio with the counters returned by the fiscal printer.
        Dim NumCupom As ImpressoraFiscal.Fiscal.DadosCupom = New ImpressoraFiscal.Fiscal.DadosCupom

        Try
            ' A click while the button is disabled does nothing, so a second run cannot start
            ' while one is in progress.
            If F2Button.Enabled Then
                F2Button.Enabled = False
                F2Button.Select()

                frmFiltro = New Almevik.FormDat002
                frmFiltro.ShowDialog(Me)

                ' When the dialog's _bF9 flag is set, no query or print runs, but the X reading
                ' below can still run.
                If Not frmFiltro._bF9 Then

                    _oMsg = New Auxiliares.FrmShowAlert
                    _oMsg.lblMSG.Text = "Aguarde..."
                    _oMsg.Show(Me)

                    ' Forces the alert to paint before the blocking database reads start.
                    _oMsg.Refresh()
                    _oMsg.lblMSG.Refresh()


                    ' Both queries share _oComando, so its text is replaced before each read. Both
                    ' use the same store, trimmed register label and the filter's dates converted
                    ' by CToS.
                    _oComando.CommandText = ComandoClass.SelectExtratoVenda(Almevik.ProPublicas.sCodLoja, CaixaLabel.Text.Trim,
                                                             _oData.CToS(frmFiltro.InicioMaskedTextBox.Text), _oData.CToS(frmFiltro.FinalMaskedTextBox.Text))
                    _oAdo.GenericReadSql(dsExtratoVenda, _oComando, "TB_CAIXA")

                    _oComando.CommandText = ComandoClass.SelectAberturaFechamentoCx(Almevik.ProPublicas.sCodLoja, CaixaLabel.Text.Trim,
                                                             _oData.CToS(frmFiltro.InicioMaskedTextBox.Text), _oData.CToS(frmFiltro.FinalMaskedTextBox.Text))
                    _oAdo.GenericReadSql(dsAberFech, _oComando, "TB_CAIXA")


                    ' Only the sales table decides whether there is movement; the opening/closing
                    ' table may be empty.
                    If dsExtratoVenda.Rows.Count > 0 Then

                        Select Case Trim(_drTerminal.Item(("COD_IMPRESSORA_FISCAL")).ToString)
                            Case "0"
                                ' impressora não fiscal
                                If _drCaixa.Item(("FLG_TIPO_TERMINAL")).ToString.ToUpper.Trim = "S" Then
                                    ExtratoSAT(dsExtratoVenda, dsAberFech, CaixaLabel.Text.Trim)
                                Else
                                    ' Lines are joined with "|" for the NFC-e and fiscal printers,
                                    ' but with vbNewLine for the plain printers below.
                                    sExtrato = Extrato(dsExtratoVenda, dsAberFech, CaixaLabel.Text.Trim, "|")

                                    ' An empty or blank statement skips printing, and no warning
                                    ' is shown.
                                    If Not sExtrato.Trim = String.Empty Then
                                        ImpressoraFiscal.Nfce.oTela = Me
                                        ImpressoraFiscal.Nfce._sTerminal = _drCaixa.Item("COD_TERMINAL")
                                        ImpressoraFiscal.Nfce._sNumSerie = _drCaixa.Item("NRO_SERIE").ToString
                                        ' TextoLivre returns any warning through sAviso, which is
                                        ' shown only when it is not empty.
                                        ImpressoraFiscal.Nfce.TextoLivre(sExtrato, sAviso, _drCaixa.Item("IDE_PORTA").ToString)
                                        If Not sAviso = String.Empty Then
                                            MessageBox.Show(Me, sAviso, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                        End If

                                    End If
                                End If
                            Case "M", "N"
                                sExtrato = Extrato(dsExtratoVenda, dsAberFech, CaixaLabel.Text.Trim, vbNewLine)

                                If sExtrato = String.Empty Then
                                    ' Leaves the Select without printing.
                                    Exit Select
                                End If

                                Call Imprimir(CaixaLabel.Text.Trim, sExtrato)

                            Case Else

                                If _bEcf Then

                                    sExtrato = Extrato(dsExtratoVenda, dsAberFech, CaixaLabel.Text.Trim, "|")

                                    If sExtrato.Trim <> String.Empty Then

                                        ' If the printer does not answer, the statement is cleared
                                        ' so the send below is skipped. An open coupon is
                                        ' cancelled first so the report can be printed.
                                        If Not ImpressoraFiscal.Fiscal.VerificaImpressora(_drCaixa.Item(("COD_IMPRESSORA_FISCAL")).ToString.ToUpper) Then
                                            MessageBox.Show(Me, "Impressora Não Responde", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                            sExtrato = String.Empty
                                        Else
                                            If Not ImpressoraFiscal.Fiscal.CupomFechado(_drCaixa.Item(("COD_IMPRESSORA_FISCAL")).ToString.ToUpper) Then
                                                CancelaCupom(_drCaixa.Item(("COD_IMPRESSORA_FISCAL")).ToString.ToUpper)
                                            End If

                                        End If

                                        If Not sExtrato = String.Empty Then
                                            If ImpressoraFiscal.Fiscal.EnviaTextoRelatorio(_drCaixa.Item(("COD_IMPRESSORA_FISCAL")).ToString.ToUpper,
                                                                    sExtrato, "|", _drCaixa.Item("COD_TERMINAL"), 48) Then
                                                ' The report is closed only when the text was
                                                ' accepted.
                                                ImpressoraFiscal.Fiscal.FechaRelatorio(_drCaixa.Item(("COD_IMPRESSORA_FISCAL")).ToString.ToUpper,
                                                _drCaixa.Item("COD_TERMINAL"), NumCupom)

                                                ' The coupon is recorded only when the printer
                                                ' returned a COO.
                                                If NumCupom.sCOO IsNot Nothing AndAlso NumCupom.sCOO <> String.Empty Then

                                                    ' Only the first statement row sets the payment
                                                    ' type. Codes not listed here, such as 4, leave
                                                    ' sMeioPgto empty.
                                                    Select Case dsExtratoVenda.Rows(0).Item(("COD_MEIO_PAGAMENTO")).ToString
                                                        Case 1 : sMeioPgto = "DINHEIRO"
                                                        Case 9, 10, 11 : sMeioPgto = "PRAZO"
                                                        Case 2 : sMeioPgto = "CHEQUE"
                                                        Case 3 : sMeioPgto = "CARTAO"
                                                        Case 5 : sMeioPgto = "OUTROS"
                                                    End Select

                                                    ' Records the report as type "RG", using the date,
                                                    ' movement number and value from the first statement
                                                    ' row.
                                                    FuncoesClass.GravaCupom(Almevik.ProPublicas.sCodLoja, _drCaixa.Item("COD_TERMINAL").ToString,
                                                                            _oData.DToST(dsExtratoVenda.Rows(0).Item("DTA_ATUAL"), False),
                                                                            "RG", sMeioPgto, dsExtratoVenda.Rows(0).Item("NRO_MOVCAIXA").ToString,
                                                                            dsExtratoVenda.Rows(0).Item("DATA"), NumCupom.sCOO, NumCupom.sCCF, NumCupom.sCDC, NumCupom.sGRG,
                                                                            NumCupom.sGNF, "N", 0, Convert.ToDecimal(dsExtratoVenda.Rows(0).Item("VLR_MOVCAIXA")))

                                                End If
                                            End If
                                            ' Runs after every send attempt, whether or not it
                                            ' succeeded.
                                            ImpressoraFiscal.Fiscal.ExibirMensagemErro()
                                        End If
                                    End If
                                End If
                        End Select
                    Else
                        MessageBox.Show(Me, "Não Há Movimentação !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End If
                End If

                ' The alert is also closed in Finally, so it is closed even on the paths that
                ' never opened it.
                Auxiliar.FechaShow(_oMsg)


                ' Runs whenever _bEcf is set, even if the filter was left or there was no
                ' movement.
                If _bEcf Then
                    ImprimeLeituraX(_drTerminal.Item(("COD_IMPRESSORA_FISCAL")).ToString.Trim, _drTerminal.Item(("COD_TERMINAL")).ToString.Trim)
                    ImpressoraFiscal.Fiscal.ExibirMensagemErro()
                End If

                F2Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F2Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' The normal re-enable line is skipped on error, so the button is enabled again here.
            F2Button.Enabled = True
        Finally
            ' Closes the alert again so it does not stay open after an exception.
            Auxiliar.FechaShow(_oMsg)
            If frmFiltro IsNot Nothing Then frmFiltro.Dispose()
        End Try


    End Sub

End Class
