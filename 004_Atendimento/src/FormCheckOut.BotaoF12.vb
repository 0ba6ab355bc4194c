' Handles two check-out buttons of this partial form class. The F12 handler validates the sale
' grid and may run the delivery step. It then opens a surcharge dialog, adds stored freight, or
' enables the total-discount box. Any chosen surcharge is written back into _strOrcamento before
' Finaliza receives the new subtotal. The discount path skips Finaliza so the operator can type a
' percentage. The CPF handler reads a terminal access configuration to unlock dialog fields,
' passes in the current identification or customer row, keeps the returned row in _drCgCpf and
' restyles the button to show whether one is set.
Imports Conexao.Util
Imports Auxiliares.Auxiliar
Imports Auxiliares.Publicas
Imports Almevik.ProPublicas
Imports TorneRia.publica

Partial Public Class FormCheckOut : Inherits System.Windows.Forms.Form

#Region "Variáveis publicas"

#Region "Private"

#End Region

#Region "Public"

#End Region

#End Region

#Region "Eventos"

#Region "Botões"

    ''' <summary>
    ''' The button disables itself on entry as a re-entry guard. Every early exit and the error path
    ''' re-enable it, while the normal path does not re-enable it here.
    ''' </summary>
    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        Dim dvalor As Decimal = 0.0
        Dim dSubTotal As Decimal = 0.0
        Dim dAcrescimo As Decimal = 0.0
        Dim dFrete As Decimal = 0.0
        Dim dTaxa As Decimal = 0.0
        Dim _frmAcresc As New Almevik.FormAcrescimo
        Dim _bAutori As Boolean = False
        Dim _bTudoOut As Boolean = True
        Dim _bTela As Boolean = False
        Dim _bAltEntrega As Boolean = False
        Dim _bRemFoco As Boolean = False
        Dim _bAcres As Boolean = False

        ' The Enabled check stops a second click or a programmatic call while a previous run is
        ' still in progress.
        If Not F12Button.Enabled Then Exit Sub
        Try
            F12Button.Enabled = False
            ProdutoTextBox.Focus()

            _bAutori = False
            _bTudoOut = True

            ' An empty grid has nothing to finalize, so the handler returns at once.
            If ProdutoDataGridView.RowCount = 0 Then
                F12Button.Enabled = True
                Exit Sub
            End If

            ' The card-product check runs only when _sInfProd is S in any case and card items are
            ' loaded.
            If _sInfProd.ToUpper = "S" AndAlso _dtICartao.Rows.Count > 0 Then
                If Not VerificaProdCartao(True, String.Empty, 0, 0, False, dTaxa, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty) Then
                    F12Button.Enabled = True
                    Exit Sub
                End If
            End If

            ' _bAutori is reset to False just before this call and is read again later, in the
            ' discount branch.
            If Not VerificaGrid(True, _bAutori, False) Then
                F12Button.Enabled = True
                Exit Sub
            End If

            AtivaBotoes(False)
            LimpaCamposProduto()
            ' The subtotal is parsed from the displayed total text, so that label must hold a
            ' decimal readable in the current culture. Freight is read before the delivery step
            ' can change _strOrcamento.
            VlrSubTotalLabel.Text = TotalFinalLabel.Text
            dSubTotal = Convert.ToDecimal(TotalFinalLabel.Text)
            dFrete = _strOrcamento.dVLR_FRETE

            If _bTelaEntrega Then
                ' _bAcres ends True only when no address existed before the delivery step and that
                ' step sets _bRemFoco. If an address already existed, _bAcres ends False.
                _bAcres = Not (_strEntrega.sDSC_ENDERECO Is Nothing OrElse _strEntrega.sDSC_ENDERECO.ToString.Trim = String.Empty)

                FuncoesClass.Entrega(Me, _strOrcamento, _strEntrega, _bAltEntrega, _sOnline, _bTela, _bRemFoco, _oComandoLocal, True)

                If _bAcres = False Then
                    _bAcres = _bRemFoco
                Else
                    _bAcres = False
                End If
            End If

            ' The surcharge dialog opens when FLG_ACRESCIMO is S and either COD_RAMO is R in any
            ' case, a service value already exists, or a delivery address is set. Otherwise the
            ' else branch adds stored freight or offers discount entry.
            If drEmpresa("FLG_ACRESCIMO").ToString = "S" AndAlso
               (drEmpresa("COD_RAMO").ToString.ToUpper = "R" OrElse
                _strOrcamento.dVLR_SERVICO > 0 OrElse
                Not (_strEntrega.sDSC_ENDERECO Is Nothing OrElse _strEntrega.sDSC_ENDERECO.ToString.Trim = String.Empty)) Then

                ' An existing P or V type preloads the stored percentage or value. With no type, a
                ' stored percentage wins over the company PER_ACRESCIMO.
                If Not (_strOrcamento.sFLG_TIPO_ACRESCIMO Is Nothing OrElse
                   _strOrcamento.sFLG_TIPO_ACRESCIMO.ToString.Trim = String.Empty) Then

                    Select Case _strOrcamento.sFLG_TIPO_ACRESCIMO.ToString.ToUpper
                        Case "P"
                            _frmAcresc._dAcrescimo = _strOrcamento.dPER_SERVICO
                        Case "V"
                            _frmAcresc._dAcrescimo = _strOrcamento.dVLR_SERVICO
                    End Select
                Else
                    If _strOrcamento.dPER_SERVICO > 0 Then
                        _frmAcresc._dAcrescimo = _strOrcamento.dPER_SERVICO
                    Else
                        _frmAcresc._dAcrescimo = drEmpresa("PER_ACRESCIMO")
                    End If
                End If

                ' A budget with no type inherits the company's type: V selects the value radio and
                ' anything else selects the percentage radio. An F type preloads the freight code
                ' and freight value into the dialog.
                If _strOrcamento.sFLG_TIPO_ACRESCIMO Is Nothing OrElse
                   _strOrcamento.sFLG_TIPO_ACRESCIMO.ToString = String.Empty Then

                    _strOrcamento.sFLG_TIPO_ACRESCIMO = drEmpresa("FLG_TIPO_ACRESCIMO").ToString

                    If drEmpresa("FLG_TIPO_ACRESCIMO").ToString = "V" Then
                        _frmAcresc.ValorRadioButton.Checked = True
                        _frmAcresc.PorcentagemRadioButton.Checked = False
                    Else
                        _frmAcresc.ValorRadioButton.Checked = False
                        _frmAcresc.PorcentagemRadioButton.Checked = True
                    End If
                Else
                    Select Case _strOrcamento.sFLG_TIPO_ACRESCIMO.ToString.Trim
                        Case "F"
                            _frmAcresc.ValorRadioButton.Checked = True
                            _frmAcresc.PorcentagemRadioButton.Checked = False
                            _frmAcresc._sCodFrete = _strOrcamento.sCOD_TIPO_FRETE
                            _frmAcresc._dAcrescimo = _strOrcamento.dVLR_FRETE
                        Case "P"
                            _frmAcresc.ValorRadioButton.Checked = False
                            _frmAcresc.PorcentagemRadioButton.Checked = True
                            _frmAcresc._dAcrescimo = _strOrcamento.dPER_SERVICO
                        Case "V"
                            _frmAcresc.ValorRadioButton.Checked = True
                            _frmAcresc.PorcentagemRadioButton.Checked = False
                            _frmAcresc._dAcrescimo = _strOrcamento.dVLR_SERVICO
                    End Select
                End If

                ' This guards the Trim calls below against a Nothing type.
                If _strOrcamento.sFLG_TIPO_ACRESCIMO Is Nothing Then
                    _strOrcamento.sFLG_TIPO_ACRESCIMO = drEmpresa("FLG_TIPO_ACRESCIMO").ToString
                End If

                ' For P or V types a zero starting value is replaced by PER_ACRESCIMO. F keeps its
                ' freight value even when it is zero.
                If _strOrcamento.sFLG_TIPO_ACRESCIMO.ToString.Trim = "P" OrElse
                   _strOrcamento.sFLG_TIPO_ACRESCIMO.ToString.Trim = "V" Then
                    If _frmAcresc._dAcrescimo = 0 Then
                        _frmAcresc._dAcrescimo = drEmpresa("PER_ACRESCIMO")
                    End If
                End If

                ' COD_RAMO is compared here without upper-casing. R forces the dialog's _bAutori
                ' to True; any other value passes _bAcres from the delivery step.
                If drEmpresa("COD_RAMO").ToString = "R" Then
                    _frmAcresc._bAutori = True
                Else
                    _frmAcresc._bAutori = _bAcres
                End If

                _frmAcresc.ShowDialog(Me)

                ' The result is read from the dialog's public fields after it closes.
                dAcrescimo = _frmAcresc._dAcrescimo

                If dAcrescimo > 0 Then
                    ' A non-empty freight code means freight was chosen. The amount is stored as
                    ' freight and the service fields are cleared, so the budget carries either
                    ' freight or a service surcharge, not both.
                    If _frmAcresc._sCodFrete <> String.Empty Then
                        'Acrescimo de Frete:
                        dvalor = dAcrescimo
                        dSubTotal += dvalor
                        LiquidoLabel.Text = objAUX.FormatDec(dSubTotal, 2, True)

                        _strOrcamento.dVLR_SERVICO = 0
                        _strOrcamento.dPER_SERVICO = 0
                        _strOrcamento.sFLG_TIPO_ACRESCIMO = "F"
                        _strOrcamento.dVLR_FRETE = dvalor
                        _strOrcamento.sCOD_TIPO_FRETE = _frmAcresc._sCodFrete
                        _strOrcamento.sDSC_TIPO_FRETE = _frmAcresc._sDscFrete
                    Else
                        ' _bValor False means a percentage. For example, a subtotal of 200 at 10
                        ' percent gives 20, formatted to iCasasVlr places, and the net becomes
                        ' 220. The last FormatDec argument is True unless FLG_ARREDONDAMENTO is S.
                        If Not _frmAcresc._bValor Then
                            'Acrescimo em Porcentagem
                            dvalor = CDec(objAUX.FormatDec((dSubTotal * dAcrescimo) / 100, iCasasVlr, drEmpresa("FLG_ARREDONDAMENTO").ToString.ToUpper <> "S"))
                            dSubTotal += dvalor
                            LiquidoLabel.Text = objAUX.FormatDec(dSubTotal, 2, True)

                            _strOrcamento.dPER_SERVICO = dAcrescimo
                            _strOrcamento.dVLR_SERVICO = dvalor
                            _strOrcamento.sFLG_TIPO_ACRESCIMO = "P"
                        Else
                            'Acrescimo em Valor
                            dvalor = dAcrescimo
                            ' A fixed value is converted back to a percentage of the pre-surcharge
                            ' subtotal so both fields are stored. For example, 15 on 300 gives
                            ' 5.00.
                            dAcrescimo = objAUX.FormatDec((dvalor * 100) / dSubTotal, 2, True)

                            dSubTotal += dvalor
                            LiquidoLabel.Text = objAUX.FormatDec(dSubTotal, 2, True)

                            _strOrcamento.dPER_SERVICO = dAcrescimo
                            _strOrcamento.dVLR_SERVICO = dvalor
                            _strOrcamento.sFLG_TIPO_ACRESCIMO = "V"
                        End If
                    End If
                Else
                    ' A zero or negative result leaves the total and label unchanged and clears
                    ' only the percentage. The stored value and type are kept.
                    dvalor = 0
                    _strOrcamento.dPER_SERVICO = 0
                End If
            Else
                ' Without the surcharge dialog, stored freight is added to the net total. Only
                ' when there is no freight and _bAutori is set can a total discount be entered.
                If dFrete > 0 Then
                    dSubTotal += dFrete
                    LiquidoLabel.Text = objAUX.FormatDec(dSubTotal, 2, True)
                ElseIf _bAutori Then
                    PerDescTotTextBox.Text = objAUX.FormatDec("0", 2, True)
                    ' Discount entry requires that the cash register's FLG_DESCONTO is not N. It
                    ' also requires either a positive numeric LIM_DESC_DIGITADO on the seller or a
                    ' positive numeric DESCONTO on the customer row.
                    If _drCaixa("FLG_DESCONTO").ToString <> "N" AndAlso
                   (objAUX.TestNumero(_drVendedor("LIM_DESC_DIGITADO")) AndAlso
                    _drVendedor("LIM_DESC_DIGITADO") > 0 OrElse oCliDataRow IsNot Nothing AndAlso
                    oCliDataRow.Item("DESCONTO") IsNot DBNull.Value AndAlso
                    objAUX.TestNumero(oCliDataRow.Item("DESCONTO")) AndAlso
                    Convert.ToDecimal(oCliDataRow.Item("DESCONTO")) > 0) Then

                        PerDescTotTextBox.Enabled = True
                        PerDescTotTextBox.Text = objAUX.FormatDec("0", 2, True)
                        PerDescTotTextBox.Select()

                        ' When the budget already has a discount percentage, the first grid row
                        ' with a positive value in column 25 preloads the box, selected for
                        ' overtyping.
                        If _strOrcamento.dPER_DESCONTO > 0 Then
                            For i As Integer = 0 To ProdutoDataGridView.RowCount - 1
                                With ProdutoDataGridView.Rows.Item(i)
                                    If .Cells(25).Value > 0 Then
                                        PerDescTotTextBox.Text = objAUX.FormatDec(.Cells(25).Value, 2, True)
                                        PerDescTotTextBox.Select()
                                        PerDescTotTextBox.SelectAll()
                                        Exit For
                                    End If
                                End With
                            Next
                        End If
                        ' The sale stays open for the operator to type the discount instead of
                        ' being finalized now.
                        _bTudoOut = False
                    End If
                End If
            End If

            If _bTudoOut Then
                F12Button.Focus()
                ' Focus moves to the button before Finaliza receives the subtotal, which includes
                ' any surcharge or freight.
                Finaliza(dSubTotal)
            End If

        Catch ex As Exception
            ' Failures are logged with the sale number and the company's billing date, then shown
            ' to the user, and the button is re-enabled. The surcharge dialog is disposed in every
            ' case.
            Registra_Ocor("F12Button_Click (" & NroVendaTextBox.Text & ")=> " & ex.Message, _oData.DToS(drEmpresa("DTA_FATURAMENTO")), sCodLoja, "K", NroVendaTextBox.Text, ProPublicas.sUser, _oComandoLocal.Connection)
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F12Button.Enabled = True
        Finally
            _frmAcresc.Dispose()
        End Try
    End Sub


    ''' <summary>
    ''' A disabled button exits inside the Try, so the Finally block still refocuses the product
    ''' box.
    ''' </summary>
    Private Sub IdentificaCPFButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IdentificaCPFButton.Click

        Dim _sConfig As String = String.Empty
        Dim _frmIdentCNPJ As FormCnpjCpf
        Dim _dtIdent As New DataTable
        Try
            If Not Me.IdentificaCPFButton.Enabled Then Exit Sub
            IdentificaCPFButton.Enabled = False
            ' This default string is handed to Configuracao, and the string read afterwards
            ' decides which dialog fields are unlocked.
            _sConfig = "N;N;N;"
            Configuracao(Me, "CHECK-OUT", "IDENTIFICACAO DE CPF", _sConfig, ConfiguracaoEnum.Acesso, _sTerminal)

            _frmIdentCNPJ = New FormCnpjCpf

            ' A value of S at character 0 enables the name box, and S at character 2 enables the
            ' address box. A string shorter than five characters leaves the dialog's own defaults.
            If _sConfig.Length >= 5 Then 'verifica se há configuração, caso contrário, deixa tudo habilitado.
                If _sConfig.Substring(0, 1) = "S" Then
                    _frmIdentCNPJ.NomeTextBox.Enabled = True
                End If
                If _sConfig.Substring(2, 1) = "S" Then
                    _frmIdentCNPJ.EnderecoTextBox.Enabled = True
                End If
            End If

            ' An existing identification row takes precedence over the selected customer row as
            ' the dialog's starting data.
            If _drCgCpf IsNot Nothing Then
                _frmIdentCNPJ._drCgCpf = _drCgCpf
            ElseIf oCliDataRow IsNot Nothing Then
                _frmIdentCNPJ._drCliente = oCliDataRow
            End If

            _frmIdentCNPJ.ShowDialog(Me)
            ' _drCgCpf is overwritten with the dialog's field, so a Nothing there clears any
            ' earlier identification.
            _drCgCpf = _frmIdentCNPJ._drCgCpf
            If _drCgCpf IsNot Nothing Then
                If _frmIdentCNPJ.CnpjCpfTextBox.Text IsNot Nothing AndAlso _frmIdentCNPJ.CnpjCpfTextBox.Text <> String.Empty Then
                    MessageBox.Show(Me, _frmIdentCNPJ.CnpjCpfTextBox.Text, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If


            ' The blue popup style marks a sale with an identification and a typed document.
            ' Otherwise the standard look is restored.
            If _drCgCpf IsNot Nothing AndAlso _frmIdentCNPJ.CnpjCpfTextBox.Text IsNot Nothing AndAlso _frmIdentCNPJ.CnpjCpfTextBox.Text <> String.Empty Then
                Me.IdentificaCPFButton.ForeColor = Color.MediumBlue
                Me.IdentificaCPFButton.FlatStyle = FlatStyle.Popup
            Else
                Me.IdentificaCPFButton.ForeColor = Color.Black
                Me.IdentificaCPFButton.FlatStyle = Windows.Forms.FlatStyle.Standard
            End If
            IdentificaCPFButton.Enabled = True
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro IdentificaCPFButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            IdentificaCPFButton.Enabled = True
        Finally
            ' Focus returns to the product entry whether or not the dialog succeeded.
            If _frmIdentCNPJ IsNot Nothing Then _frmIdentCNPJ.Dispose()
            ProdutoTextBox.Focus()
            ProdutoTextBox.Select()
        End Try
    End Sub

#End Region

#End Region

End Class
