' Confirms the order being keyed on the attendance form and saves it through GravaOrcamento,
' either as a pre-sale with status V or as a quote with status O. ConfirmaOrcamento first handles
' the delivery, payment-term and delivery-day prompts. It then adds any surcharge to the caller's
' total and collects payment data into the form's payment tables. The path depends on bAutomatico,
' on flags in the company row drEmpresa and on the user's answer in a custom message box. It reads
' and writes shared form state throughout: _strOrcamento, _strEntrega, the product grid and the
' total labels. After a successful save EncerraTelaOrcamento closes the order, a save that returns
' False clears the screen and starts a new order, and failures are logged through Registra_Ocor.
Imports Auxiliares.Util
Imports Identificacao.FuncoesIdentifica
Imports Conexao.Conexao
Imports Auxiliares
Imports System.Math
Imports Auxiliares.Auxiliar
Partial Public Class FormAtendimento
#Disable Warning IDE1006 ' Naming Styles
    Inherits System.Windows.Forms.Form
#Enable Warning IDE1006 ' Naming Styles
    ''' <summary>
    ''' Returns True when an order was saved, and also when the user backs out through an Exit Try
    ''' or Return path, because eRetorno starts as True and only a failed save or an exception sets
    ''' it to False. dTotal is ByRef, so any surcharge chosen below is added to the caller's
    ''' variable. With bAutomatico True the surcharge and payment dialogs may still appear, but no
    ''' confirmation box is shown and the order is saved straight away as a pre-sale.
    ''' </summary>
    Private Function ConfirmaOrcamento(ByRef dTotal As Decimal, Optional ByVal bAutomatico As Boolean = False) As Boolean

        Dim bEnviaEmail As Boolean
        Dim eRetorno As Boolean
        Dim eResult As System.Windows.Forms.DialogResult
        ' Nothing for an enum is its zero value, DialogResult.None; each branch that reads eResult
        ' assigns it first.
        eResult = Nothing

        ' The custom box receives the button results and their captions as two semicolon-separated
        ' lists. Below, each pair of lists is built in step, one caption per result in the same
        ' position.
        Dim oMsgBox As New Auxiliares.SMessages
        Dim strBtns As String = ""
        Dim strBtnTxt As String = ""
        Dim strMsg As String = ""
        Dim strMsgOrc As String = ""
        Dim strProcura As String = ""
        Dim strObservacao As String = ""

        ' The payment-description dialog is used only in the email branch. It is created up front
        ' so that the Finally block can dispose it on every exit.
        Dim FrmFPgto As New FormFpagto

        ' dPerAcresc receives the surcharge dialog's raw value. dAcrescimo is the amount finally
        ' added to dTotal. In value mode dPerAcresc is then recomputed as a percentage.
        Dim dAcrescimo As Decimal = 0
        Dim dPerAcresc As Decimal = 0
        ' dDesc and dLEncDesc collect grid sums for the payment dialog. dLEncDesc is zeroed only
        ' by this declaration, and the three payment blocks below lie on mutually exclusive paths,
        ' so the grid is summed at most once per call.
        Dim dDesc As Decimal = 0
        Dim dLEncDesc As Decimal = 0
        ' There is one surcharge dialog for the whole method. The surcharge blocks below sit on
        ' mutually exclusive paths, so it is shown at most once per call.
        Dim FrmAcresc As New Almevik.FormAcrescimo
        Dim iPos As Integer

        ' The deadline dialog can be shown twice, once for the payment term and once for delivery
        ' days. Before each use the old instance is disposed and replaced by a fresh one, and the
        ' last instance is disposed in Finally.
        Dim DtpPrazo As New FormPrazo


        Try

            ' eRetorno starts True so that paths ending with Exit Try after a user cancel return
            ' True and skip the screen reset at the end of the Try.
            eRetorno = True
            ' The payment form and the four payment tables are recreated on every call, so nothing
            ' captured by an earlier confirmation stays in these fields. They are replaced only
            ' when the payment dialog returns at least one row.
            _frmPag = New FormPagamentoPix
            _dtPagamento = New DataTable
            _dtCartao = New DataTable
            _dtCheque = New DataTable
            _dtCrediario = New DataTable

            ' When the local connection cannot be opened, the user is warned and _bFecha is set
            ' before Sair is called.
            If Not FuncoesClass.ConectarLocal(_oComandoLocal) Then
                MessageBox.Show(Me, "Conexão Com o Base Local Fechada .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                _bFecha = True
                Call Sair()
            End If

            ' This setting decides which button comes first in the confirmation box: S moves the
            ' quote or account option to the front. N is the value held before the store-level
            ' configuration lookup. The result is trimmed and upper-cased, so a lower-case or
            ' padded s also counts.
            Dim strPrimeiraTecla As String = "N"

            Almevik.ProPublicas.Configuracao(Me, "ATENDIMENTO", "PRIMEIRA TECLA ORCAMENTO", strPrimeiraTecla, Almevik.ProPublicas.ConfiguracaoEnum.Loja, String.Empty, Almevik.ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.Local, "RW")
            strPrimeiraTecla = strPrimeiraTecla.Trim.ToUpper


            ' The delivery screen runs before the address check below, so an address captured
            ' there decides whether the deadline prompts appear.
            If _bEntrega Then
                Call TelaEntrega()
            End If

            ' With a delivery address the deadline prompts may run. Without one, every delivery
            ' and surcharge field of the order is cleared, and sFLG_TIPO_ACRESCIMO becomes an
            ' empty string rather than Nothing. A later surcharge block therefore takes no company
            ' default amount for this order.
            If _strEntrega.sDSC_ENDERECO IsNot Nothing AndAlso _strEntrega.sDSC_ENDERECO.ToString.Trim <> String.Empty Then
                ' _bPrazoPagto enables the payment-term prompt, which opens with tipo P.
                If _bPrazoPagto Then
                    DtpPrazo.Dispose()
                    DtpPrazo = New FormPrazo
                    DtpPrazo._sTipo = "P"
                    ' Days already saved on the order take precedence. Otherwise the deadline is
                    ' recovered from the observation text. Example: "Entregar cedo Pagamento 30
                    ' Dias" gives "30 Dias" after the 10-character marker and 30 as days, and the
                    ' observation is cut back to "Entregar cedo ". The days are taken only when the
                    ' text after the marker contains " Dias".
                    If _strOrcamento.iNRO_DIAS_PRAZO > 0 Then
                        DtpPrazo._iRetorno = _strOrcamento.iNRO_DIAS_PRAZO
                    Else
                        If _strOrcamento.sDSC_OBSERVACAO IsNot Nothing AndAlso _strOrcamento.sDSC_OBSERVACAO <> String.Empty Then
                            strProcura = _strOrcamento.sDSC_OBSERVACAO
                            If strProcura.IndexOf("Pagamento ") >= 0 Then
                                iPos = strProcura.IndexOf("Pagamento ") + 10
                                DtpPrazo._sRetorno = strProcura.Substring(iPos, strProcura.Length - iPos)
                                iPos = DtpPrazo._sRetorno.IndexOf(" Dias")
                                If iPos >= 0 Then
                                    ' Only the text before " Dias" is assigned to _iRetorno; with
                                    ' "30 Dias" that is "30". Without " Dias" the dialog still
                                    ' receives the text in _sRetorno, but no day count.
                                    DtpPrazo._iRetorno = DtpPrazo._sRetorno.Substring(0, iPos)
                                End If
                                iPos = strProcura.IndexOf("Pagamento ")
                                _strOrcamento.sDSC_OBSERVACAO = strProcura.Substring(0, iPos)
                            Else
                                strObservacao = _strOrcamento.sDSC_OBSERVACAO
                            End If
                        End If
                    End If
                    ' strObservacao takes the observation as it stands after any marker text was
                    ' cut off above; a Nothing observation becomes an empty string.
                    strObservacao = If(_strOrcamento.sDSC_OBSERVACAO, String.Empty)
                    ' The dialog's _iRetorno and _sRetorno carry the preset days and text in, and
                    ' the user's answer back out.
                    DtpPrazo.ShowDialog(Me)
                    ' The answers are written back only when _bF9 is False; otherwise the order
                    ' keeps its previous term and observation. Replace removes an earlier copy of
                    ' the same term before the term is appended on a new line, so confirming twice
                    ' does not repeat it. Example: observation "Entregar cedo " with term "30
                    ' Dias" becomes "Entregar cedo ", then CR LF, then "30 Dias".
                    If DtpPrazo._bF9 = False Then
                        _strOrcamento.iNRO_DIAS_PRAZO = DtpPrazo._iRetorno
                        _strOrcamento.sDSC_PAGAMENTO = DtpPrazo._sRetorno
                        _strOrcamento.sDSC_OBSERVACAO = strObservacao.Replace(DtpPrazo._sRetorno, "") & Chr(13) & Chr(10) & DtpPrazo._sRetorno
                    End If

                End If
                ' The delivery-days prompt opens with tipo E and is preset with the saved days
                ' when they are positive. Only the day count is written back, and only when _bF9
                ' is False.
                If _bPrazoEntrega Then
                    DtpPrazo.Dispose()
                    DtpPrazo = New FormPrazo
                    DtpPrazo._sTipo = "E"
                    If _strOrcamento.iNRO_DIAS_ENTREGA > 0 Then
                        DtpPrazo._iRetorno = _strOrcamento.iNRO_DIAS_ENTREGA
                    End If

                    DtpPrazo.ShowDialog(Me)
                    If DtpPrazo._bF9 = False Then
                        _strOrcamento.iNRO_DIAS_ENTREGA = DtpPrazo._iRetorno
                    End If
                End If
            Else
                _strOrcamento.sDSC_PAGAMENTO = String.Empty
                _strOrcamento.iNRO_DIAS_ENTREGA = 0
                _strOrcamento.iNRO_DIAS_PRAZO = 0
                _strOrcamento.sFLG_TIPO_ACRESCIMO = String.Empty
                _strOrcamento.dPER_SERVICO = 0
                _strOrcamento.dVLR_SERVICO = 0
                _strOrcamento.dVLR_FRETE = 0
                _strOrcamento.sCOD_TIPO_FRETE = String.Empty
            End If
            Dim bEmailConf As Boolean
            ' bEmailConf is True only when the branch code is not R and the company row has its
            ' email address, password and SMTP server filled in. For branch R it stays False, so
            ' every loaded, non-automatic order of that branch takes the first non-automatic path
            ' below.
            If drEmpresa.Item("COD_RAMO").ToString.ToUpper <> "R" Then
                bEmailConf = (drEmpresa.Item("DSC_EMAIL").ToString <> String.Empty AndAlso drEmpresa.Item("PWD_EMAIL").ToString <> String.Empty AndAlso drEmpresa.Item("SMTP_EMAIL").ToString <> String.Empty)

            End If

            ' Every save starts with expedition flag V. Only the email branch changes it to E
            ' before its save.
            _strOrcamento.sFLG_EXPEDICAO = "V"

            ' For an exchange credit on an existing order, Troca and VerificaGrid recompute the
            ' screen and LiquidoLabel is left to them. Otherwise the label shows dTotal with two
            ' decimals. LiquidoLabel is later read as the net amount handed to the payment dialog.
            If _bTroca AndAlso _strOrcamento.sNRO_ORCAMENTO IsNot Nothing AndAlso _strOrcamento.dVLR_TROCA > 0 Then
                Call Troca(_strOrcamento.dVLR_TROCA)
                Call VerificaGrid(False, False, True)
            Else
                LiquidoLabel.Text = objAUX.FormatDec(CStr(dTotal), 2, True)
            End If

            ' Both quantity-promotion checks run on the grid before the surcharge and payment
            ' steps read it.
            FuncoesClass.VerificaPromoQtd(_oComandoLocal, ProdutoDataGridView)
            Call VerificaPromoQtd(False)


            If bAutomatico Then
                ' The surcharge dialog runs only when the company flag FLG_ACRESCIMO is S and the
                ' branch code is R or the order has a delivery address.
                If drEmpresa.Item("FLG_ACRESCIMO").ToString = "S" Then
                    If drEmpresa.Item("COD_RAMO").ToString.ToUpper = "R" OrElse (_strEntrega.sDSC_ENDERECO IsNot Nothing AndAlso _strEntrega.sDSC_ENDERECO.ToString.Trim <> String.Empty) Then
                        ' When the order has a saved surcharge type, the dialog is preset from it.
                        ' F and V open in value mode with the saved freight or service value, and
                        ' F also restores the freight code. P opens in percent mode with the saved
                        ' percentage. With no saved type only the mode is set, from the company's
                        ' FLG_TIPO_ACRESCIMO: V means value mode and anything else means percent
                        ' mode.
                        If _strOrcamento.sFLG_TIPO_ACRESCIMO Is Nothing OrElse _strOrcamento.sFLG_TIPO_ACRESCIMO.ToString = String.Empty Then
                            If drEmpresa.Item("FLG_TIPO_ACRESCIMO").ToString = "V" Then
                                FrmAcresc.ValorRadioButton.Checked = True
                                FrmAcresc.PorcentagemRadioButton.Checked = False
                            Else
                                FrmAcresc.ValorRadioButton.Checked = False
                                FrmAcresc.PorcentagemRadioButton.Checked = True
                            End If
                        Else
                            Select Case _strOrcamento.sFLG_TIPO_ACRESCIMO.ToString.Trim
                                Case "F"
                                    FrmAcresc.ValorRadioButton.Checked = True
                                    FrmAcresc.PorcentagemRadioButton.Checked = False
                                    FrmAcresc._dAcrescimo = _strOrcamento.dVLR_FRETE
                                    FrmAcresc._sCodFrete = _strOrcamento.sCOD_TIPO_FRETE
                                Case "P"
                                    FrmAcresc.ValorRadioButton.Checked = False
                                    FrmAcresc.PorcentagemRadioButton.Checked = True
                                    FrmAcresc._dAcrescimo = _strOrcamento.dPER_SERVICO
                                Case "V"
                                    FrmAcresc.ValorRadioButton.Checked = True
                                    FrmAcresc.PorcentagemRadioButton.Checked = False
                                    FrmAcresc._dAcrescimo = _strOrcamento.dVLR_SERVICO
                            End Select
                        End If
                        ' A missing type takes the company default. A P or V type whose preset
                        ' amount is still zero starts from PER_ACRESCIMO. A type left as an empty
                        ' string, and the type F, never get a default amount here.
                        If _strOrcamento.sFLG_TIPO_ACRESCIMO Is Nothing Then
                            _strOrcamento.sFLG_TIPO_ACRESCIMO = drEmpresa.Item("FLG_TIPO_ACRESCIMO").ToString
                        End If
                        If _strOrcamento.sFLG_TIPO_ACRESCIMO.ToString.Trim = "P" OrElse _strOrcamento.sFLG_TIPO_ACRESCIMO.ToString.Trim = "V" Then
                            If FrmAcresc._dAcrescimo = 0 Then
                                FrmAcresc._dAcrescimo = drEmpresa.Item("PER_ACRESCIMO")
                            End If
                        End If

                        ' _bAutori is set before ShowDialog, and the dialog's answers are read
                        ' back from its fields once it closes.
                        FrmAcresc._bAutori = True

                        FrmAcresc.ShowDialog(Me)
                        ' The number of people is copied whatever the dialog returned. A zero or
                        ' negative amount leaves the total and every surcharge field untouched.
                        _strOrcamento.iQTD_PESSOAS = FrmAcresc._iPessoas
                        dPerAcresc = FrmAcresc._dAcrescimo
                        If dPerAcresc > 0 Then
                            ' A freight code from the dialog means freight. The amount is added as
                            ' entered and stored in dVLR_FRETE together with the freight code and
                            ' description, and the service value and percentage are zeroed.
                            If FrmAcresc._sCodFrete <> String.Empty Then
                                dAcrescimo = dPerAcresc
                                dTotal += dAcrescimo
                                LiquidoLabel.Text = objAUX.FormatDec(CStr(dTotal), 2, True)
                                _strOrcamento.dVLR_SERVICO = 0
                                _strOrcamento.dPER_SERVICO = 0
                                _strOrcamento.sFLG_TIPO_ACRESCIMO = "F"
                                _strOrcamento.dVLR_FRETE = dAcrescimo
                                _strOrcamento.sCOD_TIPO_FRETE = FrmAcresc._sCodFrete
                                _strOrcamento.sDSC_TIPO_FRETE = FrmAcresc._sDscFrete
                            Else
                                ' In percent mode the surcharge is dTotal times the percentage
                                ' over 100, formatted to iCasasVlr decimals. The third FormatDec
                                ' argument is True unless FLG_ARREDONDAMENTO is S. Example: a
                                ' total of 200.00 and 10 give a surcharge of 20.00 and a new total
                                ' of 220.00, stored as 10 percent, 20.00 and type P.
                                If Not FrmAcresc._bValor Then
                                    dAcrescimo = objAUX.FormatDec(CStr(dTotal * dPerAcresc / 100), Almevik.ProPublicas.iCasasVlr, drEmpresa.Item("FLG_ARREDONDAMENTO").ToString.ToUpper <> "S")
                                    dTotal += dAcrescimo
                                    LiquidoLabel.Text = objAUX.FormatDec(CStr(dTotal), 2, True)

                                    _strOrcamento.dPER_SERVICO = dPerAcresc
                                    _strOrcamento.dVLR_SERVICO = dAcrescimo
                                    _strOrcamento.sFLG_TIPO_ACRESCIMO = "P"
                                Else
                                    dAcrescimo = dPerAcresc
                                    dPerAcresc = objAUX.FormatDec(CStr((dAcrescimo * 100) / dTotal), 2, True)
                                    dTotal += dAcrescimo
                                    LiquidoLabel.Text = objAUX.FormatDec(CStr(dTotal), 2, True)

                                    _strOrcamento.dPER_SERVICO = dPerAcresc
                                    _strOrcamento.dVLR_SERVICO = dAcrescimo
                                    _strOrcamento.sFLG_TIPO_ACRESCIMO = "V"
                                End If
                            End If
                        End If
                    End If
                End If


                ' The payment dialog opens only when _bPagamento is set and the order has no
                ' sCodPbm. It receives the grid, and _drVendedor as both its cashier and its
                ' vendor row.
                If _bPagamento Then
                    If _strPbmAut.sCodPbm Is Nothing OrElse _strPbmAut.sCodPbm = String.Empty Then
                        _frmPag._ProdutoDataGridView = ProdutoDataGridView
                        _frmPag._drCaixa = _drVendedor
                        _frmPag._drVendedor = _drVendedor
                        _frmPag._dDescEcf = _dDescEcf
                        _frmPag._dArred = 0
                        _frmPag._bEcf = False
                        _frmPag._bAtendimento = True
                        _frmPag._strHabPagto = _strInfo.strHabPagto
                        ' dBruto is set from dTotal only when TotalFinalLabel is empty; otherwise
                        ' the value already held in _strPgto stays.
                        With _frmPag._strPgto
                            .dPerDesconto = 0
                            .dTroco = 0
                            If TotalFinalLabel.Text = String.Empty Then
                                .dBruto = dTotal
                            End If
                            If PerDescTotTextBox.Text <> String.Empty Then
                                .dPerDesconto = Convert.ToDecimal(PerDescTotTextBox.Text)
                            End If
                            dDesc = 0
                            ' Each grid row contributes the product of cells 29 and 14. Rows whose
                            ' trimmed cell 18 is Q add to dLEncDesc, and all other rows add to
                            ' dDesc.
                            For i As Integer = 0 To ProdutoDataGridView.RowCount - 1
                                With ProdutoDataGridView.Rows(i)
                                    If Trim(.Cells(18).Value) = "Q" Then
                                        dLEncDesc += .Cells(29).Value * .Cells(14).Value
                                    Else
                                        dDesc += .Cells(29).Value * .Cells(14).Value
                                    End If
                                End With
                            Next
                            ' dLiquido is read back from LiquidoLabel, which already includes any
                            ' surcharge written above.
                            .dLiquido = Convert.ToDecimal(LiquidoLabel.Text)
                            ' The discount passed to payment is gross plus the Q-row sum, minus
                            ' net plus the other rows' sum. Example: dBruto 100, a Q row of 2
                            ' times 3, another row of 1 times 4 and a net of 90 give (100 + 6)
                            ' minus (90 + 4), which is 12.
                            .dVlrDesconto = (.dBruto + dLEncDesc) - (Convert.ToDecimal(LiquidoLabel.Text) + dDesc)
                            .sStatus = String.Empty
                            .sNroVenda = Trim(NroVendaTextBox.Text)
                            .bDescontoItem = False
                            ' dVlrDescFinal is filled only when VlrDescTLabel has text; otherwise
                            ' it keeps the value already in _strPgto.
                            If VlrDescTLabel.Text <> String.Empty Then
                                .dVlrDescFinal = Convert.ToDecimal(VlrDescTLabel.Text)
                            End If
                        End With

                        ' Results are taken only when _bF9 is False and at least one payment row
                        ' came back. Otherwise the empty tables created at the start stay, and
                        ' _dTroco keeps whatever it held before.
                        _frmPag.ShowDialog(Me)
                        If _frmPag._bF9 = False Then
                            If _frmPag._dtPagamento.Rows.Count() > 0 Then
                                _dtPagamento = _frmPag._dtPagamento
                                _dtCartao = _frmPag._dtDadosCartao
                                _dtCheque = _frmPag._dtCheque

                                _dTroco = _frmPag._strPgto.dTroco
                                _dtCrediario = _frmPag._dtCred
                            End If
                        End If
                    End If
                End If


                ' The order is saved as pre-sale V. On success branch R also runs
                ' VerificaEndereco. The print question is asked only outside _bPaf mode on a
                ' loaded order, and it defaults to No. A failed save is not logged here; it
                ' reaches the screen reset after the branches.
                eRetorno = GravaOrcamento("V")
                If eRetorno Then
                    If drEmpresa.Item("COD_RAMO").ToString = "R" Then
                        Call VerificaEndereco()
                    End If
                    MessageBox.Show(Me, "Pré-Venda " & _strItensOrc.sNRO_ORCAMENTO & "  Gerada com Sucesso!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)

                    If Almevik.ProPublicas._bPaf = False Then
                        If _bCarregado Then
                            If MessageBox.Show(Me, "Imprime Pré-Venda?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                                Call Imprimir()
                            End If
                        End If
                    End If
                    Call EncerraTelaOrcamento(True, False)

                End If
            Else

                ' This path is taken by a loaded order when bEmailConf is False, which for branch
                ' R means every loaded order. Surcharge and payment run first, and then the saved
                ' status decides whether the quote is re-saved or a sale confirmation is asked.
                If bEmailConf = False AndAlso _bCarregado Then 'SENDO A VEZ QUE NAO TEM MAIS EMAIL, CONFERENCIA = SIM.
                    If drEmpresa.Item("FLG_ACRESCIMO").ToString = "S" Then
                        If drEmpresa.Item("COD_RAMO").ToString.ToUpper = "R" OrElse (_strEntrega.sDSC_ENDERECO IsNot Nothing AndAlso _strEntrega.sDSC_ENDERECO.ToString.Trim <> String.Empty) Then
                            If _strOrcamento.sFLG_TIPO_ACRESCIMO Is Nothing OrElse _strOrcamento.sFLG_TIPO_ACRESCIMO.ToString = String.Empty Then
                                If drEmpresa.Item("FLG_TIPO_ACRESCIMO").ToString = "V" Then
                                    FrmAcresc.ValorRadioButton.Checked = True
                                    FrmAcresc.PorcentagemRadioButton.Checked = False
                                Else
                                    FrmAcresc.ValorRadioButton.Checked = False
                                    FrmAcresc.PorcentagemRadioButton.Checked = True
                                End If
                            Else
                                Select Case _strOrcamento.sFLG_TIPO_ACRESCIMO.ToString.Trim
                                    Case "F"
                                        FrmAcresc.ValorRadioButton.Checked = True
                                        FrmAcresc.PorcentagemRadioButton.Checked = False
                                        FrmAcresc._dAcrescimo = _strOrcamento.dVLR_FRETE
                                        FrmAcresc._sCodFrete = _strOrcamento.sCOD_TIPO_FRETE
                                    Case "P"
                                        FrmAcresc.ValorRadioButton.Checked = False
                                        FrmAcresc.PorcentagemRadioButton.Checked = True
                                        FrmAcresc._dAcrescimo = _strOrcamento.dPER_SERVICO
                                    Case "V"
                                        FrmAcresc.ValorRadioButton.Checked = True
                                        FrmAcresc.PorcentagemRadioButton.Checked = False
                                        FrmAcresc._dAcrescimo = _strOrcamento.dVLR_SERVICO
                                End Select
                            End If
                            ' Unlike the other surcharge blocks, a missing type here sets the
                            ' dialog mode again from the company type and applies PER_ACRESCIMO
                            ' whatever that type is, F included. A type that is an empty string
                            ' gets neither.
                            If _strOrcamento.sFLG_TIPO_ACRESCIMO Is Nothing Then
                                _strOrcamento.sFLG_TIPO_ACRESCIMO = drEmpresa.Item("FLG_TIPO_ACRESCIMO").ToString
                                If FrmAcresc._dAcrescimo = 0 Then
                                    FrmAcresc._dAcrescimo = drEmpresa.Item("PER_ACRESCIMO")
                                End If
                                Select Case _strOrcamento.sFLG_TIPO_ACRESCIMO.ToString.Trim
                                    Case "F"
                                        FrmAcresc.ValorRadioButton.Checked = True
                                        FrmAcresc.PorcentagemRadioButton.Checked = False
                                    Case "P"
                                        FrmAcresc.ValorRadioButton.Checked = False
                                        FrmAcresc.PorcentagemRadioButton.Checked = True
                                    Case "V"
                                        FrmAcresc.ValorRadioButton.Checked = True
                                        FrmAcresc.PorcentagemRadioButton.Checked = False
                                End Select
                            End If


                            FrmAcresc._bAutori = True

                            FrmAcresc.ShowDialog(Me)
                            _strOrcamento.iQTD_PESSOAS = FrmAcresc._iPessoas
                            dPerAcresc = FrmAcresc._dAcrescimo
                            If dPerAcresc > 0 Then
                                If FrmAcresc._sCodFrete <> String.Empty Then
                                    dAcrescimo = dPerAcresc
                                    dTotal += dAcrescimo
                                    LiquidoLabel.Text = objAUX.FormatDec(CStr(dTotal), 2, True)
                                    _strOrcamento.dVLR_SERVICO = 0
                                    _strOrcamento.dPER_SERVICO = 0
                                    _strOrcamento.sFLG_TIPO_ACRESCIMO = "F"
                                    _strOrcamento.dVLR_FRETE = dAcrescimo
                                    _strOrcamento.sCOD_TIPO_FRETE = FrmAcresc._sCodFrete
                                    _strOrcamento.sDSC_TIPO_FRETE = FrmAcresc._sDscFrete
                                Else
                                    ' The percent and value arithmetic is the same as on the
                                    ' automatic path. For example, 10 percent on 200.00 adds
                                    ' 20.00, and a value of 15.00 on 150.00 records 10.00 percent.
                                    If Not FrmAcresc._bValor Then
                                        dAcrescimo = objAUX.FormatDec(CStr(dTotal * dPerAcresc / 100), Almevik.ProPublicas.iCasasVlr, drEmpresa.Item("FLG_ARREDONDAMENTO").ToString.ToUpper <> "S")
                                        dTotal += dAcrescimo
                                        LiquidoLabel.Text = objAUX.FormatDec(CStr(dTotal), 2, True)
                                        _strOrcamento.dVLR_SERVICO = dAcrescimo
                                        _strOrcamento.dPER_SERVICO = dPerAcresc
                                        _strOrcamento.sFLG_TIPO_ACRESCIMO = "P"
                                    Else
                                        dAcrescimo = dPerAcresc
                                        dPerAcresc = objAUX.FormatDec(CStr((dAcrescimo * 100) / dTotal), 2, True)
                                        dTotal += dAcrescimo
                                        LiquidoLabel.Text = objAUX.FormatDec(CStr(dTotal), 2, True)

                                        _strOrcamento.dPER_SERVICO = dPerAcresc
                                        _strOrcamento.dVLR_SERVICO = dAcrescimo
                                        _strOrcamento.sFLG_TIPO_ACRESCIMO = "V"
                                    End If
                                End If

                            End If

                        End If
                    End If


                    If _bPagamento Then
                        If _strPbmAut.sCodPbm Is Nothing OrElse _strPbmAut.sCodPbm = String.Empty Then
                            _frmPag._ProdutoDataGridView = ProdutoDataGridView
                            _frmPag._drCaixa = _drVendedor
                            _frmPag._drVendedor = _drVendedor
                            _frmPag._dDescEcf = _dDescEcf
                            _frmPag._dArred = 0
                            _frmPag._bEcf = False
                            _frmPag._bAtendimento = True
                            _frmPag._strHabPagto = _strInfo.strHabPagto
                            With _frmPag._strPgto
                                .dPerDesconto = 0
                                .dTroco = 0
                                If TotalFinalLabel.Text = String.Empty Then
                                    .dBruto = dTotal
                                End If
                                If PerDescTotTextBox.Text <> String.Empty Then
                                    .dPerDesconto = Convert.ToDecimal(PerDescTotTextBox.Text)
                                End If
                                dDesc = 0
                                For i As Integer = 0 To ProdutoDataGridView.RowCount - 1
                                    With ProdutoDataGridView.Rows(i)
                                        If Trim(.Cells(18).Value) = "Q" Then
                                            dLEncDesc += .Cells(29).Value * .Cells(14).Value
                                        Else
                                            dDesc += .Cells(29).Value * .Cells(14).Value
                                        End If
                                    End With
                                Next


                                .dLiquido = Convert.ToDecimal(LiquidoLabel.Text)
                                .dVlrDesconto = (.dBruto + dLEncDesc) - (Convert.ToDecimal(LiquidoLabel.Text) + dDesc)
                                .sStatus = String.Empty
                                .sNroVenda = Trim(NroVendaTextBox.Text)
                                .bDescontoItem = False
                                If VlrDescTLabel.Text <> String.Empty Then
                                    .dVlrDescFinal = Convert.ToDecimal(VlrDescTLabel.Text)
                                End If

                            End With
                            _frmPag.ShowDialog(Me)
                            If _frmPag._bF9 = False Then
                                If _frmPag._dtPagamento.Rows.Count() > 0 Then
                                    _dtPagamento = _frmPag._dtPagamento
                                    _dtCartao = _frmPag._dtDadosCartao
                                    _dtCheque = _frmPag._dtCheque

                                    _dTroco = _frmPag._strPgto.dTroco
                                    _dtCrediario = _frmPag._dtCred

                                End If
                            End If

                        End If
                    End If

                    ' An order already stored with status O is saved again as O, and the reprint
                    ' question defaults to Yes. A failed save is logged through Registra_Ocor with
                    ' the order number, the attendant and the company's billing date.
                    If _strOrcamento.sSTS_ORCAMENTO = "O" Then

                        eRetorno = GravaOrcamento("O")
                        If eRetorno = True Then
                            If MessageBox.Show(Me, "Imprime Novamente o Orçamento ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                                Imprimir()
                            End If
                            MessageBox.Show(Me, "Orcamento " & _strItensOrc.sNRO_ORCAMENTO & " Atualizado com Sucesso!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            EncerraTelaOrcamento(True, False)
                        Else
                            Call Conexao.Util.Registra_Ocor("Não Foi POssível Gravar ORCAMENTO (" & _strOrcamento.sNRO_ORCAMENTO & ")", _oData.DToS(drEmpresa.Item("DTA_FATURAMENTO")), Almevik.ProPublicas.sCodLoja, "Y", _strOrcamento.sNRO_ORCAMENTO, _strOrcamento.sCOD_ATENDENTE, _oComandoLocal.Connection)
                        End If
                    Else


                        ' Sim is paired with OK, Não with Yes and Imprimir with Cancel. Imprimir
                        ' is offered only outside _bPaf mode on a loaded order.
                        If Almevik.ProPublicas._bPaf = False Then
                            If _bCarregado Then
                                strBtns = "OK;Yes;Cancel;"
                                strBtnTxt = "Sim;Não;Imprimir;"

                            Else
                                strBtns = "OK;Yes;"
                                strBtnTxt = "Sim;Não;"


                            End If
                        Else
                            strBtns = "OK;Yes;"
                            strBtnTxt = "Sim;Não;"
                        End If

                        eResult = oMsgBox.SvMsgBox("Atenção", "Confirma Venda ?", MessageBoxIcon.Question, strBtns, strBtnTxt, Me, System.Windows.Forms.DialogResult.OK, ContentAlignment.MiddleCenter)
                        ' Any answer other than OK or Cancel, including the Yes result captioned
                        ' Não, restores the total discount through VoltaDescTot and reopens entry.
                        ' The method then leaves with eRetorno still True.
                        If eResult <> Windows.Forms.DialogResult.OK AndAlso eResult <> Windows.Forms.DialogResult.Cancel Then
                            Call VoltaDescTot()
                            Call EncerraTelaOrcamento(False, True)
                            ProdutoTextBox.Select()
                            Exit Try
                        End If
                        ' OK and Cancel both save as V, and Cancel also prints after the success
                        ' message.
                        eRetorno = GravaOrcamento("V")
                        If eRetorno Then
                            If drEmpresa.Item("COD_RAMO").ToString = "R" Then
                                Call VerificaEndereco()
                            End If

                            MessageBox.Show(Me, "Pré-Venda " & _strItensOrc.sNRO_ORCAMENTO & " Atualizada com Sucesso!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            If eResult = Windows.Forms.DialogResult.Cancel Then
                                Call Imprimir()
                            End If
                            Call EncerraTelaOrcamento(True, False)

                        Else
                            Call Conexao.Util.Registra_Ocor("Não Foi POssível Gravar Venda (" & _strOrcamento.sNRO_ORCAMENTO & ")", _oData.DToS(drEmpresa.Item("DTA_FATURAMENTO")), Almevik.ProPublicas.sCodLoja, "Y", _strOrcamento.sNRO_ORCAMENTO, _strOrcamento.sCOD_ATENDENTE, _oComandoLocal.Connection)
                        End If
                    End If
                Else
                    ' With FLG_CONFIRMA_ORCAMENTO set to S a multi-option box follows. Otherwise
                    ' the order is saved as V at once, with no surcharge or payment dialog.
                    If drEmpresa.Item("FLG_CONFIRMA_ORCAMENTO").ToString.ToUpper = "S" Then
                        ' Branch codes other than R get the surcharge dialog before the box, and
                        ' their quote button is captioned Orçamento. Branch R is captioned Conta
                        ' and gets its surcharge only after a No answer.
                        If drEmpresa.Item("COD_RAMO").ToString <> "R" Then
                            strMsgOrc = "Orçamento"
                            If drEmpresa.Item("FLG_ACRESCIMO").ToString = "S" AndAlso (drEmpresa.Item("COD_RAMO").ToString.ToUpper = "R" OrElse (_strEntrega.sDSC_ENDERECO IsNot Nothing AndAlso _strEntrega.sDSC_ENDERECO.ToString.Trim <> String.Empty)) Then
                                If _strOrcamento.sFLG_TIPO_ACRESCIMO Is Nothing OrElse _strOrcamento.sFLG_TIPO_ACRESCIMO.ToString = String.Empty Then
                                    If drEmpresa.Item("FLG_TIPO_ACRESCIMO").ToString = "V" Then
                                        FrmAcresc.ValorRadioButton.Checked = True
                                        FrmAcresc.PorcentagemRadioButton.Checked = False
                                    Else
                                        FrmAcresc.ValorRadioButton.Checked = False
                                        FrmAcresc.PorcentagemRadioButton.Checked = True
                                    End If
                                Else
                                    Select Case _strOrcamento.sFLG_TIPO_ACRESCIMO.ToString.Trim
                                        Case "F"
                                            FrmAcresc.ValorRadioButton.Checked = True
                                            FrmAcresc.PorcentagemRadioButton.Checked = False
                                            FrmAcresc._dAcrescimo = _strOrcamento.dVLR_FRETE
                                            FrmAcresc._sCodFrete = _strOrcamento.sCOD_TIPO_FRETE
                                        Case "P"
                                            FrmAcresc.ValorRadioButton.Checked = False
                                            FrmAcresc.PorcentagemRadioButton.Checked = True
                                            FrmAcresc._dAcrescimo = _strOrcamento.dPER_SERVICO
                                        Case "V"
                                            FrmAcresc.ValorRadioButton.Checked = True
                                            FrmAcresc.PorcentagemRadioButton.Checked = False
                                            FrmAcresc._dAcrescimo = _strOrcamento.dVLR_SERVICO
                                    End Select
                                End If
                                If _strOrcamento.sFLG_TIPO_ACRESCIMO Is Nothing Then
                                    _strOrcamento.sFLG_TIPO_ACRESCIMO = drEmpresa.Item("FLG_TIPO_ACRESCIMO").ToString
                                End If
                                If _strOrcamento.sFLG_TIPO_ACRESCIMO.ToString.Trim = "P" OrElse _strOrcamento.sFLG_TIPO_ACRESCIMO.ToString.Trim = "V" Then
                                    If FrmAcresc._dAcrescimo = 0 Then
                                        FrmAcresc._dAcrescimo = drEmpresa.Item("PER_ACRESCIMO")
                                    End If
                                End If

                                FrmAcresc._bAutori = True

                                FrmAcresc.ShowDialog(Me)
                                _strOrcamento.iQTD_PESSOAS = FrmAcresc._iPessoas
                                dPerAcresc = FrmAcresc._dAcrescimo
                                If dPerAcresc > 0 Then
                                    If FrmAcresc._sCodFrete <> String.Empty Then
                                        dAcrescimo = dPerAcresc
                                        dTotal += dAcrescimo
                                        LiquidoLabel.Text = objAUX.FormatDec(CStr(dTotal), 2, True)
                                        _strOrcamento.dVLR_SERVICO = 0
                                        _strOrcamento.dPER_SERVICO = 0
                                        _strOrcamento.sFLG_TIPO_ACRESCIMO = "F"
                                        _strOrcamento.dVLR_FRETE = dAcrescimo
                                        _strOrcamento.sCOD_TIPO_FRETE = FrmAcresc._sCodFrete
                                        _strOrcamento.sDSC_TIPO_FRETE = FrmAcresc._sDscFrete
                                    Else
                                        ' Here too 10 percent on 200.00 adds 20.00, and a value of
                                        ' 15.00 on 150.00 is stored as 10.00 percent.
                                        If Not FrmAcresc._bValor Then
                                            dAcrescimo = objAUX.FormatDec(CStr(dTotal * dPerAcresc / 100), Almevik.ProPublicas.iCasasVlr, drEmpresa.Item("FLG_ARREDONDAMENTO").ToString.ToUpper <> "S")
                                            dTotal += dAcrescimo
                                            LiquidoLabel.Text = objAUX.FormatDec(CStr(dTotal), 2, True)
                                            _strOrcamento.dVLR_SERVICO = dAcrescimo
                                            _strOrcamento.dPER_SERVICO = dPerAcresc
                                            _strOrcamento.sFLG_TIPO_ACRESCIMO = "P"
                                        Else
                                            dAcrescimo = dPerAcresc
                                            dPerAcresc = objAUX.FormatDec(CStr((dAcrescimo * 100) / dTotal), 2, True)
                                            dTotal += dAcrescimo
                                            LiquidoLabel.Text = objAUX.FormatDec(CStr(dTotal), 2, True)

                                            _strOrcamento.dPER_SERVICO = dPerAcresc
                                            _strOrcamento.dVLR_SERVICO = dAcrescimo
                                            _strOrcamento.sFLG_TIPO_ACRESCIMO = "V"
                                        End If
                                    End If
                                End If
                            End If
                        Else
                            strMsgOrc = "Conta"
                        End If

                        If _bPagamento Then
                            If _strPbmAut.sCodPbm Is Nothing OrElse _strPbmAut.sCodPbm = String.Empty Then
                                _frmPag._ProdutoDataGridView = ProdutoDataGridView
                                _frmPag._drCaixa = _drVendedor
                                _frmPag._drVendedor = _drVendedor
                                _frmPag._dDescEcf = _dDescEcf
                                _frmPag._dArred = 0
                                _frmPag._bEcf = False
                                _frmPag._bAtendimento = True
                                _frmPag._strHabPagto = _strInfo.strHabPagto
                                With _frmPag._strPgto
                                    .dPerDesconto = 0
                                    .dTroco = 0
                                    If TotalFinalLabel.Text = String.Empty Then
                                        .dBruto = dTotal
                                    End If
                                    If PerDescTotTextBox.Text <> String.Empty Then
                                        .dPerDesconto = Convert.ToDecimal(PerDescTotTextBox.Text)
                                    End If
                                    dDesc = 0
                                    For i As Integer = 0 To ProdutoDataGridView.RowCount - 1
                                        With ProdutoDataGridView.Rows(i)
                                            If Trim(.Cells(18).Value) = "Q" Then
                                                dLEncDesc += .Cells(29).Value * .Cells(14).Value
                                            Else
                                                dDesc += .Cells(29).Value * .Cells(14).Value
                                            End If
                                        End With
                                    Next
                                    .dLiquido = Convert.ToDecimal(LiquidoLabel.Text)
                                    .dVlrDesconto = (.dBruto + dLEncDesc) - (Convert.ToDecimal(LiquidoLabel.Text) + dDesc)
                                    .sStatus = String.Empty
                                    .sNroVenda = Trim(NroVendaTextBox.Text)
                                    .bDescontoItem = False
                                    If VlrDescTLabel.Text <> String.Empty Then
                                        .dVlrDescFinal = Convert.ToDecimal(VlrDescTLabel.Text)
                                    End If
                                End With
                                _frmPag.ShowDialog(Me)
                                If _frmPag._bF9 = False Then
                                    If _frmPag._dtPagamento.Rows.Count() > 0 Then
                                        _dtPagamento = _frmPag._dtPagamento
                                        _dtCartao = _frmPag._dtDadosCartao
                                        _dtCheque = _frmPag._dtCheque

                                        _dTroco = _frmPag._strPgto.dTroco
                                        _dtCrediario = _frmPag._dtCred
                                    End If
                                End If
                            End If
                        End If

                        ' On a loaded non-R order with status O the box offers Não (Yes) and the
                        ' quote option (No) with No preselected, and strPrimeiraTecla S swaps
                        ' their order. Status V offers Sim and Não with OK preselected. Any other
                        ' status on a loaded non-R order leaves the lists empty before the
                        ' additions below. Every other case offers Sim, Não and the quote option;
                        ' with S the quote option moves first and is preselected.
                        eResult = Windows.Forms.DialogResult.OK
                        If _bCarregado AndAlso drEmpresa.Item("COD_RAMO").ToString <> "R" Then
                            If _strOrcamento.sSTS_ORCAMENTO = "O" Then
                                If strPrimeiraTecla <> "S" Then
                                    strBtns = "Yes;No;"
                                    strBtnTxt = "Não;" & strMsgOrc & ";"
                                    eResult = Windows.Forms.DialogResult.No
                                Else
                                    strBtns = "No;Yes;"
                                    strBtnTxt = strMsgOrc & ";Não;"
                                    eResult = Windows.Forms.DialogResult.No
                                End If
                            ElseIf _strOrcamento.sSTS_ORCAMENTO = "V" Then
                                strBtns = "OK;Yes;"
                                strBtnTxt = "Sim;Não;"
                                eResult = Windows.Forms.DialogResult.OK
                            End If
                        ElseIf strPrimeiraTecla <> "S" Then
                            strBtns = "OK;Yes;No;"
                            strBtnTxt = "Sim;Não;" & strMsgOrc & ";"
                            eResult = Windows.Forms.DialogResult.OK
                        Else
                            strBtns = "No;OK;Yes;"
                            strBtnTxt = strMsgOrc & ";Sim;Não;"
                            eResult = Windows.Forms.DialogResult.No
                        End If

                        ' These additions apply only to branches other than R. The Email button
                        ' (Ignore) is appended when bEmailConf is True. Imprimir (Cancel) is
                        ' appended on a loaded order outside _bPaf mode unless the status is O.
                        ' Space(15) pads the prompt when Email is shown and the order is not
                        ' loaded.
                        If drEmpresa.Item("COD_RAMO").ToString <> "R" Then
                            If bEmailConf Then
                                strBtns &= "Ignore;"
                                strBtnTxt &= "Email;"
                                If _bCarregado Then
                                    strMsg = "Confirma Venda?"
                                Else
                                    strMsg = Space(15) & "Confirma Venda?"
                                End If
                            Else
                                strMsg = "Confirma Venda?"
                            End If
                            If _bCarregado AndAlso Not Almevik.ProPublicas._bPaf AndAlso _strOrcamento.sSTS_ORCAMENTO <> "O" Then
                                strBtns &= "Cancel;"
                                strBtnTxt &= "Imprimir;"
                            End If
                        Else
                            strMsg = "Confirma Venda?"
                        End If

                        eResult = oMsgBox.SvMsgBox("Atenção", strMsg, MessageBoxIcon.Question, strBtns, strBtnTxt, Me, eResult, ContentAlignment.MiddleCenter)
                        ' The answer picks the outcome. OK or Cancel save a pre-sale, No saves a
                        ' quote, and Ignore emails the order and then saves a pre-sale. Anything
                        ' else, Yes included, cancels.
                        Select Case eResult
                            Case Windows.Forms.DialogResult.OK, Windows.Forms.DialogResult.Cancel
                                eRetorno = GravaOrcamento("V")
                                If eRetorno Then
                                    If drEmpresa.Item("COD_RAMO").ToString = "R" Then
                                        Call VerificaEndereco()
                                    End If
                                    MessageBox.Show(Me, "Pré-Venda " & _strItensOrc.sNRO_ORCAMENTO & " Gerada com Sucesso!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    If eResult = Windows.Forms.DialogResult.Cancel Then
                                        Call Imprimir()
                                    End If
                                    Call EncerraTelaOrcamento(True, False)
                                Else
                                    Call Conexao.Util.Registra_Ocor("Não Foi POssível Gravar Venda (" & _strOrcamento.sNRO_ORCAMENTO & ")", _oData.DToS(drEmpresa.Item("DTA_FATURAMENTO")), Almevik.ProPublicas.sCodLoja, "Y", _strOrcamento.sNRO_ORCAMENTO, _strOrcamento.sCOD_ATENDENTE, _oComandoLocal.Connection)
                                End If

                            Case Windows.Forms.DialogResult.No
                                ' Branch R with FLG_ACRESCIMO set to S gets its surcharge dialog
                                ' here, with _bPessoas also set. A people count of zero or less is
                                ' stored as 1.
                                If drEmpresa.Item("COD_RAMO").ToString = "R" AndAlso drEmpresa.Item("FLG_ACRESCIMO").ToString = "S" Then
                                    If drEmpresa.Item("COD_RAMO").ToString.ToUpper = "R" OrElse (_strEntrega.sDSC_ENDERECO IsNot Nothing AndAlso _strEntrega.sDSC_ENDERECO.ToString.Trim <> String.Empty) Then
                                        If _strOrcamento.sFLG_TIPO_ACRESCIMO Is Nothing OrElse _strOrcamento.sFLG_TIPO_ACRESCIMO.ToString = String.Empty Then
                                            If drEmpresa.Item("FLG_TIPO_ACRESCIMO").ToString = "V" Then
                                                FrmAcresc.ValorRadioButton.Checked = True
                                                FrmAcresc.PorcentagemRadioButton.Checked = False
                                            Else
                                                FrmAcresc.ValorRadioButton.Checked = False
                                                FrmAcresc.PorcentagemRadioButton.Checked = True
                                            End If
                                        Else
                                            Select Case _strOrcamento.sFLG_TIPO_ACRESCIMO.ToString.Trim
                                                Case "F"
                                                    FrmAcresc.ValorRadioButton.Checked = True
                                                    FrmAcresc.PorcentagemRadioButton.Checked = False
                                                    FrmAcresc._dAcrescimo = _strOrcamento.dVLR_FRETE
                                                    FrmAcresc._sCodFrete = _strOrcamento.sCOD_TIPO_FRETE
                                                Case "P"
                                                    FrmAcresc.ValorRadioButton.Checked = False
                                                    FrmAcresc.PorcentagemRadioButton.Checked = True
                                                    FrmAcresc._dAcrescimo = _strOrcamento.dPER_SERVICO
                                                Case "V"
                                                    FrmAcresc.ValorRadioButton.Checked = True
                                                    FrmAcresc.PorcentagemRadioButton.Checked = False
                                                    FrmAcresc._dAcrescimo = _strOrcamento.dVLR_SERVICO
                                            End Select
                                        End If
                                        If _strOrcamento.sFLG_TIPO_ACRESCIMO Is Nothing Then
                                            _strOrcamento.sFLG_TIPO_ACRESCIMO = drEmpresa.Item("FLG_TIPO_ACRESCIMO").ToString
                                        End If
                                        If _strOrcamento.sFLG_TIPO_ACRESCIMO.ToString.Trim = "P" OrElse _strOrcamento.sFLG_TIPO_ACRESCIMO.ToString.Trim = "V" Then
                                            If FrmAcresc._dAcrescimo = 0 Then
                                                FrmAcresc._dAcrescimo = drEmpresa.Item("PER_ACRESCIMO")
                                            End If
                                        End If

                                        FrmAcresc._bAutori = True
                                        FrmAcresc._bPessoas = True

                                        FrmAcresc.ShowDialog(Me)
                                        If FrmAcresc._iPessoas > 0 Then
                                            _strOrcamento.iQTD_PESSOAS = FrmAcresc._iPessoas
                                        Else
                                            _strOrcamento.iQTD_PESSOAS = 1
                                        End If
                                        dPerAcresc = FrmAcresc._dAcrescimo
                                        If dPerAcresc > 0 Then
                                            If FrmAcresc._sCodFrete <> String.Empty Then
                                                dAcrescimo = dPerAcresc
                                                dTotal += dAcrescimo
                                                LiquidoLabel.Text = objAUX.FormatDec(CStr(dTotal), 2, True)
                                                _strOrcamento.dVLR_SERVICO = 0
                                                _strOrcamento.dPER_SERVICO = 0
                                                _strOrcamento.sFLG_TIPO_ACRESCIMO = "F"
                                                _strOrcamento.dVLR_FRETE = dAcrescimo
                                                _strOrcamento.sCOD_TIPO_FRETE = FrmAcresc._sCodFrete
                                                _strOrcamento.sDSC_TIPO_FRETE = FrmAcresc._sDscFrete
                                            Else
                                                If Not FrmAcresc._bValor Then
                                                    dAcrescimo = objAUX.FormatDec(CStr(dTotal * dPerAcresc / 100), Almevik.ProPublicas.iCasasVlr, drEmpresa.Item("FLG_ARREDONDAMENTO").ToString.ToUpper <> "S")
                                                    dTotal += dAcrescimo
                                                    LiquidoLabel.Text = objAUX.FormatDec(CStr(dTotal), 2, True)
                                                    _strOrcamento.dVLR_SERVICO = dAcrescimo
                                                    _strOrcamento.dPER_SERVICO = dPerAcresc
                                                    _strOrcamento.sFLG_TIPO_ACRESCIMO = "P"
                                                Else
                                                    dAcrescimo = dPerAcresc
                                                    dPerAcresc = objAUX.FormatDec(CStr((dAcrescimo * 100) / dTotal), 2, True)
                                                    dTotal += dAcrescimo
                                                    LiquidoLabel.Text = objAUX.FormatDec(CStr(dTotal), 2, True)

                                                    _strOrcamento.dPER_SERVICO = dPerAcresc
                                                    _strOrcamento.dVLR_SERVICO = dAcrescimo
                                                    _strOrcamento.sFLG_TIPO_ACRESCIMO = "V"
                                                End If
                                            End If
                                        End If
                                    End If
                                End If

                                ' A quote for a branch other than R needs an identified client in
                                ' the shared oCliDataRow. Without one the user is sent back to
                                ' F5Button, and the method returns True without saving.
                                If TorneRia.publica.oCliDataRow Is Nothing AndAlso drEmpresa.Item("COD_RAMO").ToString <> "R" Then
                                    MessageBox.Show(Me, "Para Impressão de Orçamento É Obrigatório a Identificação do Cliente!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    Call EncerraTelaOrcamento(False, True)
                                    F5Button.Select()
                                    Exit Try
                                End If

                                ' The order is saved as quote O and printed without asking.
                                eRetorno = GravaOrcamento("O")
                                If eRetorno Then
                                    MessageBox.Show(Me, "Orcamento " & _strItensOrc.sNRO_ORCAMENTO & "  Gerada com Sucesso!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    Call Imprimir()
                                    Call EncerraTelaOrcamento(True, False)
                                Else
                                    Call Conexao.Util.Registra_Ocor("Não Foi POssível Gravar ORCAMENTO (" & _strOrcamento.sNRO_ORCAMENTO & ")", _oData.DToS(drEmpresa.Item("DTA_FATURAMENTO")), Almevik.ProPublicas.sCodLoja, "Y", _strOrcamento.sNRO_ORCAMENTO, _strOrcamento.sCOD_ATENDENTE, _oComandoLocal.Connection)
                                End If

                            Case Windows.Forms.DialogResult.Ignore
                                ' The email settings are checked again from the company row.
                                ' Without them the user is told and entry reopens.
                                If drEmpresa.Item("DSC_EMAIL").ToString <> String.Empty AndAlso drEmpresa.Item("PWD_EMAIL").ToString <> String.Empty AndAlso drEmpresa.Item("SMTP_EMAIL").ToString <> String.Empty Then
                                    ' A payment description is asked for only when the order has
                                    ' none. When the observation contains "Pagamento ", it is cut
                                    ' at that marker and the text after it presets the dialog,
                                    ' with no " Dias" parsing. Example: "Levar cedo Pagamento a
                                    ' vista" presets "a vista" and leaves "Levar cedo ". An
                                    ' accepted non-empty answer replaces the whole observation and
                                    ' also becomes sDSC_PAGAMENTO.
                                    If _strOrcamento.sDSC_PAGAMENTO Is Nothing OrElse _strOrcamento.sDSC_PAGAMENTO = String.Empty Then
                                        If _strOrcamento.sDSC_OBSERVACAO IsNot Nothing AndAlso _strOrcamento.sDSC_OBSERVACAO <> String.Empty Then
                                            strProcura = _strOrcamento.sDSC_OBSERVACAO
                                            If strProcura.IndexOf("Pagamento ") >= 0 Then
                                                iPos = strProcura.IndexOf("Pagamento ") + 10
                                                FrmFPgto._sPagto = strProcura.Substring(iPos, strProcura.Length - iPos)
                                                iPos = strProcura.IndexOf("Pagamento ")
                                                _strOrcamento.sDSC_OBSERVACAO = strProcura.Substring(0, iPos)
                                            End If
                                        End If
                                        FrmFPgto.ShowDialog(Me)
                                        If FrmFPgto._bF9 = False AndAlso FrmFPgto._sPagto <> String.Empty Then
                                            _strOrcamento.sDSC_OBSERVACAO = FrmFPgto._sPagto
                                        End If
                                        If FrmFPgto._bF9 = False AndAlso FrmFPgto._sPagto <> String.Empty Then
                                            _strOrcamento.sDSC_PAGAMENTO = FrmFPgto._sPagto
                                        End If
                                    End If
                                    ' When EnviaOrc returns True, a space and the payment
                                    ' description are appended to the observation and expedition
                                    ' becomes E. When it returns False, the user is warned, the
                                    ' failure is logged and the method returns with entry
                                    ' reopened. A Return inside the Try still runs the Finally
                                    ' that disposes the dialogs.
                                    Try
                                        If FuncoesClass.EnviaOrc(Me, TorneRia.publica.oCliDataRow, _drVendedor, _strOrcamento, ProdutoDataGridView, bEnviaEmail) Then
                                            _strOrcamento.sDSC_OBSERVACAO &= " " & _strOrcamento.sDSC_PAGAMENTO
                                            _strOrcamento.sFLG_EXPEDICAO = "E"
                                        Else
                                            MessageBox.Show(Me, "Não Foi Possível Enviar Email!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Question)
                                            Call Conexao.Util.Registra_Ocor("Não Foi POssível Enviar Email (" & _strOrcamento.sNRO_ORCAMENTO & ")", _oData.DToS(drEmpresa.Item("DTA_FATURAMENTO")), Almevik.ProPublicas.sCodLoja, "Y", _strOrcamento.sNRO_ORCAMENTO, _strOrcamento.sCOD_ATENDENTE, _oComandoLocal.Connection)
                                            Call EncerraTelaOrcamento(False, True)
                                            ProdutoTextBox.Select()
                                            Return eRetorno
                                        End If
                                    Catch ex As Exception
                                        ' An exception while sending asks whether to go on. Yes
                                        ' appends " Pagamento " and the description, which is the
                                        ' marker the parsing above looks for, and sets expedition
                                        ' E. No reopens entry and returns.
                                        If MessageBox.Show(Me, "Não Foi Possível Enviar Email!" & Chr(13) & Chr(10) & ex.Message & Chr(13) & Chr(10) & "Continua?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                                            _strOrcamento.sDSC_OBSERVACAO &= " Pagamento " & _strOrcamento.sDSC_PAGAMENTO
                                            _strOrcamento.sFLG_EXPEDICAO = "E"
                                        Else
                                            Call EncerraTelaOrcamento(False, True)
                                            ProdutoTextBox.Select()
                                            Return eRetorno
                                        End If
                                    End Try
                                Else
                                    MessageBox.Show(Me, "Não Existe Email Configurado Para Essa Função!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Question)
                                    Call EncerraTelaOrcamento(False, True)
                                    ProdutoTextBox.Select()
                                    Exit Try
                                End If

                                ' After a sent email, or a send error the user chose to pass, the
                                ' order is saved as pre-sale V. VerificaEndereco is not called
                                ' here, since the Email button exists only for branches other than
                                ' R.
                                eRetorno = GravaOrcamento("V")
                                If eRetorno Then
                                    MessageBox.Show(Me, "Pré-Venda " & _strItensOrc.sNRO_ORCAMENTO & " Gerada com Sucesso!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    Call EncerraTelaOrcamento(True, False)
                                Else
                                    Call Conexao.Util.Registra_Ocor("Não Foi POssível Gravar Venda (" & _strOrcamento.sNRO_ORCAMENTO & ")", _oData.DToS(drEmpresa.Item("DTA_FATURAMENTO")), Almevik.ProPublicas.sCodLoja, "Y", _strOrcamento.sNRO_ORCAMENTO, _strOrcamento.sCOD_ATENDENTE, _oComandoLocal.Connection)
                                End If

                            Case Else
                                ' Any other answer restores the total discount, reopens entry and
                                ' leaves with eRetorno still True.
                                Call VoltaDescTot()
                                Call EncerraTelaOrcamento(False, True)
                                ProdutoTextBox.Select()
                                Exit Try
                        End Select
                    Else
                        ' Without the confirmation flag the order is saved directly as V, and a
                        ' failure is logged.
                        eRetorno = GravaOrcamento("V")
                        If eRetorno Then
                            MessageBox.Show(Me, "Pré-Venda " & _strItensOrc.sNRO_ORCAMENTO & "  Gerada com Sucesso!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Call EncerraTelaOrcamento(True, False)
                        Else
                            Call Conexao.Util.Registra_Ocor("Não Foi POssível Gravar Venda (" & _strOrcamento.sNRO_ORCAMENTO & ")", _oData.DToS(drEmpresa.Item("DTA_FATURAMENTO")), Almevik.ProPublicas.sCodLoja, "Y", _strOrcamento.sNRO_ORCAMENTO, _strOrcamento.sCOD_ATENDENTE, _oComandoLocal.Connection)
                        End If
                    End If
                End If


            End If

            ' Only a save that returned False reaches here with eRetorno False. The screen is
            ' cleared and a new order is started, and the order screen is opened only when
            ' IniciaOrcamento succeeds. This reset is inside the Try, so after an exception the
            ' handlers return False without clearing the screen.
            If Not eRetorno Then
                Call LimpaTela(True, True)
                If IniciaOrcamento() Then
                    IniciaTelaOrcamento(True)
                End If
            End If

        Catch ex As SqlClient.SqlException

            ' SQL errors get their own caption. Both handlers show the message, log it with the
            ' order number and billing date, and return False.
            MessageBox.Show(Me, ex.Message, "Erro ConfirmaOrcamento(sql)", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Call Conexao.Util.Registra_Ocor("Não Foi Possível Finalizar ConfirmaOrcamento (" & _strOrcamento.sNRO_ORCAMENTO & ")" & Chr(13) & Chr(10) & ex.Message, _oData.DToS(drEmpresa.Item("DTA_FATURAMENTO")), Almevik.ProPublicas.sCodLoja, "Y", _strOrcamento.sNRO_ORCAMENTO, _strOrcamento.sCOD_ATENDENTE, _oComandoLocal.Connection)
            eRetorno = False

        Catch ex As Exception

            MessageBox.Show(Me, ex.Message, "Erro ConfirmaOrcamento", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Call Conexao.Util.Registra_Ocor("Não Foi Possível Finalizar ConfirmaOrcamento (" & _strOrcamento.sNRO_ORCAMENTO & ")" & Chr(13) & Chr(10) & ex.Message, _oData.DToS(drEmpresa.Item("DTA_FATURAMENTO")), Almevik.ProPublicas.sCodLoja, "Y", _strOrcamento.sNRO_ORCAMENTO, _strOrcamento.sCOD_ATENDENTE, _oComandoLocal.Connection)
            eRetorno = False
        Finally
            ' The three local dialogs are disposed on every exit, the early Returns included.
            FrmFPgto.Dispose()
            FrmAcresc.Dispose()
            DtpPrazo.Dispose()
        End Try

        ' The result is True after a successful save or after a user cancel that exits early, and
        ' False after a failed save or an exception.
        Return eRetorno

    End Function




End Class
