' Event handlers for the function-key buttons and input fields of the FormAtendimento service
' screen. F10 and F11 attach prescription data and an observation text to the order. F12
' re-derives line values, validates the grid and either opens the total-discount field or confirms
' the order. PbmButton asks FuncoesClass.Pbm for an authorization, then saves or clears it in the
' local database. Shared state in _strOrcamento, _strOrcPbm, _strPbmAut, _dtReceita, _dtF3 and
' _oComandoLocal links these handlers. Most buttons disable themselves on entry and re-enable on
' exit so a repeated click cannot re-enter while a dialog or database call runs.
Imports Conexao.GenericAction
Imports Conexao.GenericConexao
Imports Almevik.ProPublicas
Imports PBM.ClassPBM
Imports Almevik.ClassEstrutura
Imports Conexao
Imports TorneRia
Imports Auxiliares

Partial Public Class FormAtendimento
    Inherits System.Windows.Forms.Form

#Region "Variaveis"

#End Region

#Region "Botoes"

    ''' <summary>
    ''' Delegates prescription handling to FuncoesClass.Receita, passing the grid, the trimmed promo
    ''' label text and _dtReceita, _iRec and _bConfirmaPbm. A True result marks the button
    ''' (MediumBlue, Popup) and sets _bReceitaIde; False resets both.
    ''' </summary>
    Private Sub F10Button_Click(sender As Object, e As EventArgs) Handles F10Button.Click

        Try
            ' The disabled check plus immediate disable keeps a second click from starting another
            ' Receita call while the first is still open.
            If F10Button.Enabled = False Then Exit Sub
            F10Button.Enabled = False
            If FuncoesClass.Receita(Me, ProdutoDataGridView, PromoLabel.Text.Trim, _dtReceita, _iRec, _bConfirmaPbm) = True Then
                F10Button.ForeColor = Color.MediumBlue
                F10Button.FlatStyle = FlatStyle.Popup
                _bReceitaIde = True
            Else
                _bReceitaIde = False
                F10Button.ForeColor = Color.Black
                F10Button.FlatStyle = FlatStyle.Standard
            End If
            F10Button.Enabled = True
        Catch ex As Exception
            F10Button.Enabled = True
            MessageBox.Show(Me, ex.Message, "Erro F10Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Whatever the outcome, focus returns to the product entry, but only when that box is
            ' enabled.
            If ProdutoTextBox.Enabled = True Then
                ProdutoTextBox.Select()
                ProdutoTextBox.SelectAll()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Edits the order observation (sDSC_OBSERVACAO) in a modal FormObs. The text is seeded before
    ''' ShowDialog and read back afterwards.
    ''' </summary>
    Private Sub F11Button_Click(sender As Object, e As EventArgs) Handles F11Button.Click
        Dim _FrmObs As FormObs = Nothing
        Try
            If F11Button.Enabled = False Then Exit Sub
            F11Button.Select()
            F11Button.Enabled = False

            _FrmObs = New TorneRia.FormObs
            _FrmObs._sTexto = _strOrcamento.sDSC_OBSERVACAO
            _FrmObs._sTitulo = "Mensagem"
            ' ShowDialog blocks until the form closes, and its _sTexto then overwrites the
            ' observation even if the user changed nothing. A form shown with ShowDialog is not
            ' disposed on close, so the Finally block disposes it.
            _FrmObs.ShowDialog(Me)
            _strOrcamento.sDSC_OBSERVACAO = _FrmObs._sTexto
            F11Button.Enabled = True

        Catch ex As Exception
            F11Button.Enabled = True
            MessageBox.Show(Me, ex.Message, "Erro F11Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' F11 is re-enabled in the Try and Catch paths, not on the early exit.
            If _FrmObs IsNot Nothing Then _FrmObs.Dispose()
            If ProdutoTextBox.Enabled = True Then
                ProdutoTextBox.Select()
                ProdutoTextBox.SelectAll()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Closes the order in stages: guards (empty grid, closed connection, zero total, already
    ''' finished by a cashier), then recalculation of line values from the table price, then
    ''' VerificaGrid, then either the total-discount step or ConfirmaOrcamento.
    ''' </summary>
    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        ' _cVlrDigit holds the value currently in the row, and _cOrcValor is the value rebuilt
        ' from table price, extras and quantity for comparison.
        Dim _cOrcValor, _cVlrDigit, _cTotalDesc As Decimal
        Dim _cCodUsu As New String(String.Empty)
        Dim _cNome As New String(String.Empty)
        Dim _cDta As New String(String.Empty)
        Dim _lFecha As Boolean

        Dim _bProsseguir As Boolean
        Dim _bRet As Boolean
        Try

            If F12Button.Enabled = False Then Exit Sub
            F12Button.Enabled = False

            ' With no rows there is nothing to close, so the button is re-enabled and nothing else
            ' runs.
            If ProdutoDataGridView.RowCount <= 0 Then
                F12Button.Enabled = True
                Exit Sub
            End If

            'Atualiza a conexão caso seja necessário de uma thread
            If Not FuncoesClass.ConectarLocal(_oComandoLocal) Then
                MessageBox.Show(Me, "Conexão Com o Base Fechada .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                F12Button.Enabled = True
                Exit Sub
            End If

            ' Convert.ToDecimal throws if the label text is not numeric. The Catch block then
            ' shows the message and re-enables F12.
            If Convert.ToDecimal(TotalFinalLabel.Text) <= 0 Then
                MessageBox.Show(Me, "Valor Do Orçamento Menor ou Igual Zero !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                F12Button.Enabled = True
                Exit Sub
            End If

            ' Only the first 8 characters of sDTA_ORCAMENTO are passed, so the date string must be
            ' at least 8 long or Substring throws. _lFecha, _cCodUsu, _cDta and _cNome are filled
            ' by the call and read below.
            FuncoesClass.VerificaStatus(_strOrcamento.sNRO_ORCAMENTO, _strOrcamento.sDTA_ORCAMENTO.Substring(0, 8), _oComandoLocal, Almevik.ProPublicas.sUser, _lFecha, _cCodUsu, _cDta, _cNome)
            ' When the order was already finished elsewhere, the screen is closed through
            ' EncerraTelaOrcamento and F12 is left disabled on this path.
            If _lFecha = True Then
                MessageBox.Show(Me, "Venda Finalizada pelo Caixa " & _cNome & " !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                EncerraTelaOrcamento(True, False)
                Exit Sub
            End If

            _bRet = False
            _bProsseguir = True
            ' An exchange calculated earlier is undone before the values are rebuilt, so its
            ' effects do not mix into the recalculation.
            If _bCalcTroca = True Then DesfazTroca(False)
            ' Recalculation runs only when _dtF3 has rows. Rows whose FaturarReceita is "C" keep
            ' their typed value untouched.
            If _dtF3 IsNot Nothing AndAlso _dtF3.Rows.Count > 0 Then
                For Each _drProdGrid As DataGridViewRow In ProdutoDataGridView.Rows
                    If _drProdGrid.Cells(FaturarReceita).Value <> "C" Then 'Produto Consultor
                        _cVlrDigit = _drProdGrid.Cells(ValorColumn).Value
                        _cOrcValor = CDec(_drProdGrid.Cells(VlrVenda).Value) 'Pego o Valor de Tabela
                        ' The table price is first rounded to iCasasVlr decimal places before
                        ' extras and quantity are applied.
                        _cOrcValor = CDec(Auxiliares.Publicas.objAUX.FormatDec(_cOrcValor, iCasasVlr, True))
                        ' "T" rows are forced negative. Extras are added, the sign is made
                        ' negative and the result is multiplied by the absolute quantity. Example:
                        ' VlrVenda 10, ColVlrAcresc 1, frete and seguro 0, Quanti -2 gives 11,
                        ' then -11, then -11 × 2 = -22.
                        If _drProdGrid.Cells(FaturarReceita).Value = "T" Then
                            _cOrcValor += _drProdGrid.Cells(ColVlrAcresc).Value + _drProdGrid.Cells(ColVlrFrete).Value + _drProdGrid.Cells(ColVlrSeguro).Value
                            If _cOrcValor > 0 Then _cOrcValor = _cOrcValor * -1
                            If _drProdGrid.Cells(Quanti).Value < 0 Then
                                _cOrcValor = _cOrcValor * (_drProdGrid.Cells(Quanti).Value * -1)
                            Else
                                _cOrcValor = _cOrcValor * _drProdGrid.Cells(Quanti).Value
                            End If
                        Else
                            ' Other rows subtract the extras and multiply by the signed quantity.
                            ' Example: VlrVenda 10, ColVlrAcresc 1, Quanti 3 gives (10 - 1) × 3 =
                            ' 27.
                            _cOrcValor = _cOrcValor - (_drProdGrid.Cells(ColVlrAcresc).Value + _drProdGrid.Cells(ColVlrFrete).Value + _drProdGrid.Cells(ColVlrSeguro).Value)
                            _cOrcValor = _cOrcValor * _drProdGrid.Cells(Quanti).Value
                        End If

                        ' The rebuilt value replaces the cell, formatted to 2 decimals, only when
                        ' it differs from what was there.
                        If _cOrcValor <> _cVlrDigit Then
                            _drProdGrid.Cells(ValorColumn).Value = (Auxiliares.Publicas.objAUX.FormatDec(_cOrcValor, 2, False))
                        End If
                        ' Every non-"C" row then passes through Arredondar, whether or not its
                        ' value was replaced above.
                        _drProdGrid.Cells(ValorColumn).Value = Arredondar("V", CDec(_drProdGrid.Cells(ValorColumn).Value), 1, "", "S"c)

                    End If
                Next
            End If

            ' _bRet starts False and is read after this call, so the discount step below runs only
            ' if VerificaGrid sets it. A False return leaves the order open and re-enables F12.
            If VerificaGrid(True, _bRet, False) Then
                'Desabilita os botoes
                AtivaBotoes(False)

                'Limpa os campos
                LimpaCamposProduto()

                ' The subtotal label takes the total before any total discount is entered.
                VlrSubTotalLabel.Text = TotalFinalLabel.Text

                _cTotalDesc = Convert.ToDecimal(TotalFinalLabel.Text)

                ' The total is checked again because VerificaGrid and the recalculation can change
                ' it after the first check.
                If _cTotalDesc <= 0 Then
                    MessageBox.Show(Me, "Valor Do Orçamento Menor ou Igual Zero !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    F12Button.Enabled = True
                    Exit Sub
                End If

                If _bRet Then

                    'Exibe o desconto total na tela
                    PerDescTotTextBox.Text = Auxiliares.Publicas.objAUX.FormatDec("0", 2, True)
                    ' The discount percentage was just reset to zero, and Refresh repaints it
                    ' before the permission check. That check opens the discount field if the
                    ' seller's LIM_DESC_DIGITADO is numeric and above zero, or if the current
                    ' client row has a numeric DESCONTO above zero.
                    Me.Refresh()
                    'Verifica se o vendedor atual possui liberacao para desconto

                    If ((Auxiliares.Publicas.objAUX.TestNumero(_drVendedor("LIM_DESC_DIGITADO")) AndAlso _drVendedor("LIM_DESC_DIGITADO") > 0)) OrElse _
                    (Not TorneRia.publica.oCliDataRow Is Nothing AndAlso TorneRia.publica.oCliDataRow("DESCONTO") IsNot DBNull.Value AndAlso (Auxiliares.Publicas.objAUX.TestNumero(CStr(TorneRia.publica.oCliDataRow("DESCONTO")))) _
                     AndAlso Convert.ToDecimal(TorneRia.publica.oCliDataRow("DESCONTO")) > 0) Then
                        'Habilita o Desconto Total
                        PerDescTotTextBox.Enabled = True
                        PerDescTotTextBox.Select()

                        ' With discount allowed, confirmation is deferred to the discount field.
                        ' F12 stays disabled and ConfirmaOrcamento is not called here.
                        _bProsseguir = False

                        'Exibe o desconto caso tenha sido inserido neste item 

                        If _strOrcamento.dPER_DESCONTO > 0 Then
                            ' If the order already has a discount percentage, the first row with
                            ' PerDesc above zero supplies the value shown; later rows are not
                            ' examined.
                            For Each oWrkRow As DataGridViewRow In ProdutoDataGridView.Rows
                                If oWrkRow.Cells(PerDesc).Value > 0 Then
                                    PerDescTotTextBox.Text = Auxiliares.Publicas.objAUX.FormatDec(oWrkRow.Cells(PerDesc).Value, 2, True)
                                    PerDescTotTextBox.Select()
                                    PerDescTotTextBox.SelectAll()
                                    Exit For
                                End If
                            Next
                        End If

                    End If
                End If

                ' Without a discount step (no permission, or _bRet False), the order is confirmed
                ' directly with the total read above.
                If _bProsseguir Then ConfirmaOrcamento(_cTotalDesc, False)

            Else
                F12Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F12Button.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Delegates the shortage action to FuncoesClass.FaltaButton_Click, then re-checks the local
    ''' connection, because this screen cannot continue without it.
    ''' </summary>
    Private Sub FaltaButton_Click(sender As Object, e As EventArgs) Handles FaltaButton.Click
        Try
            If FaltaButton.Enabled = False Then Exit Sub
            FaltaButton.Enabled = False
            Call FuncoesClass.FaltaButton_Click(Me, sender, _drVendedor)

            If Not FuncoesClass.ConectarLocal(_oComandoLocal) Then
                MessageBox.Show(Me, "Conexão Com o Base Local Fechada .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ' _bFecha is set before Sair so that the closing path knows the exit was forced by
                ' the lost connection.
                _bFecha = True
                Sair()
            End If

            'Volta o foco para a caixa de produtos
            ProdutoTextBox.Select()
            FaltaButton.Enabled = True
        Catch ex As Exception
            FaltaButton.Enabled = True
            MessageBox.Show(Me, ex.Message, "Erro FaltaButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Requests or reverses an authorization through FuncoesClass.Pbm. A confirmed authorization is
    ''' written to both _strOrcamento and _strOrcPbm and saved. A reversal clears both and saves. An
    ''' emptied grid with a single returned sale reloads that sale.
    ''' </summary>
    Private Sub PbmButton_Click(sender As Object, e As EventArgs) Handles PbmButton.Click
        Dim _strPbmTmp As ConfirmacaoAutorizacao
        Dim _drVenda As New DataTable
        Try

            If PbmButton.Enabled = False Then Exit Sub
            PbmButton.Enabled = False

            ' _strPbmAut is reset and given a fresh item list, so an authorization from an earlier
            ' click does not survive a failed request.
            _strPbmAut = Nothing
            _strPbmAut.strItem = New List(Of Medicamento)

            ' A Nothing PBM code is normalized to empty so later comparisons and string use do not
            ' meet Nothing.
            If _strOrcamento.sCOD_PBM Is Nothing Then _strOrcamento.sCOD_PBM = String.Empty

            ' The order keys are copied into _strOrcPbm. The request is then seeded from the
            ' authorization data _strOrcPbm already holds, plus the seller's code and CPF/CNPJ.
            _strOrcPbm.sCOD_LOJA = _strOrcamento.sCOD_LOJA
            _strOrcPbm.sDTA_ORCAMENTO = _strOrcamento.sDTA_ORCAMENTO
            _strOrcPbm.sNRO_ORCAMENTO = _strOrcamento.sNRO_ORCAMENTO

            _strPbmTmp.sCodPbm = _strOrcPbm.sCOD_PBM
            _strPbmTmp.sNroAutorizacao = _strOrcPbm.sNRO_AUTORIZACAO
            _strPbmTmp.sCartao = _strOrcPbm.sNRO_CARTAO
            _strPbmTmp.strDadosPadrao.sFLG_FIDELIDADE = _strOrcPbm.sFLG_FIDELIDADE
            _strPbmTmp.strDadosPadrao.sFLG_PROGRAMA = _strOrcPbm.sFLG_PROGRAMA
            _strPbmTmp.strDadosPadrao.sFLG_SENHA = _strOrcPbm.sFLG_SENHA
            _strPbmTmp.strDadosPadrao.dQTD_PONTOS = _strOrcPbm.dQTD_PONTOS
            _strPbmTmp.strDadosPadrao.sCOD_CONVENIO = _strOrcPbm.sCOD_CONVENIO
            ' _drVendedor must contain COD_USUARIO_SISTEMA and NRO_CGCPF_USUARIO, or the indexer
            ' throws and the Catch block handles it.
            _strPbmTmp.sVendedor = _drVendedor("COD_USUARIO_SISTEMA").ToString.Trim
            _strPbmTmp.sCPFVendedorSistema = _drVendedor("NRO_CGCPF_USUARIO").ToString.Trim

            If ProdutoDataGridView.Rows.Count > 0 Then
                'Caso clique para aplicar o PBM no item alterado limpa o F3

                FuncoesClass.Pbm(Me, ProdutoDataGridView, _dtReceita, String.Empty, _strPbmTmp, False, _drVenda, _oComandoLocal, _oData.SToDT(_strOrcamento.sDTA_ORCAMENTO), _strOrcamento.sNRO_ORCAMENTO.ToString, _drVendedor)

                ' The row count is checked again because the Pbm call can leave the grid empty;
                ' that case falls to the branch that reloads a sale from _drVenda.
                If ProdutoDataGridView.Rows.Count > 0 Then

                    ' Only a successful transaction with a non-empty authorization number is
                    ' adopted and saved. A successful one without a number changes nothing.
                    If _strPbmTmp.bTrnOk Then
                        _strPbmAut = _strPbmTmp

                        If _strPbmAut.sNroAutorizacao <> String.Empty Then

                            ' Clearing _dtF3 makes the F12 recalculation loop skip all rows
                            ' afterwards, so the authorized values are not rebuilt from table
                            ' prices.
                            _dtF3 = Nothing
                            'Alteracoes PBM

                            _strOrcamento.sCOD_PBM = _strPbmAut.sCodPbm
                            _strOrcamento.sNRO_AUTORIZACAO = _strPbmAut.sNroAutorizacao
                            _strOrcamento.sNRO_CARTAO = _strPbmAut.sCartao

                            _strOrcPbm.sCOD_PBM = _strPbmAut.sCodPbm
                            _strOrcPbm.sNRO_AUTORIZACAO = _strPbmAut.sNroAutorizacao
                            _strOrcPbm.sNRO_CARTAO = _strPbmAut.sCartao
                            _strOrcPbm.sFLG_FIDELIDADE = _strPbmAut.strDadosPadrao.sFLG_FIDELIDADE
                            _strOrcPbm.sFLG_PROGRAMA = _strPbmAut.strDadosPadrao.sFLG_PROGRAMA
                            _strOrcPbm.sFLG_SENHA = _strPbmAut.strDadosPadrao.sFLG_SENHA
                            _strOrcPbm.dQTD_PONTOS = _strPbmAut.strDadosPadrao.dQTD_PONTOS
                            _strOrcPbm.sCOD_CONVENIO = _strPbmAut.strDadosPadrao.sCOD_CONVENIO

                            ' The authorization fields are persisted with UpdateOrcamentoPbm
                            ' before the label and the confirmation.
                            _oComandoLocal.CommandText = ComandoClass.UpdateOrcamentoPbm(_strOrcPbm)
                            _oAdo.GenericExecSqlNonQuery(_oComandoLocal, False, False, True, True)

                            PbmLabel.Text = _strPbmAut.sDscPbm & " - " & _strOrcamento.sNRO_AUTORIZACAO

                            ' After authorization the order goes straight to ConfirmaOrcamento
                            ' with True, without the total-discount step that F12 may open.
                            If VerificaGrid(True, False, False) Then
                                'Desabilita os botoes
                                AtivaBotoes(False)

                                'Limpa os campos
                                LimpaCamposProduto()

                                VlrSubTotalLabel.Text = TotalFinalLabel.Text

                                ConfirmaOrcamento(Convert.ToDecimal(TotalFinalLabel.Text), True)
                            End If


                        End If

                    ElseIf _strPbmTmp.bDesfazer Then
                        ' A reversal clears fields only if the order actually had an authorization
                        ' number, and it saves through UpdateOrcPbm instead of the builder used on
                        ' the success path.
                        If Not String.IsNullOrEmpty(_strOrcamento.sNRO_AUTORIZACAO) Then

                            _strOrcamento.sCOD_PBM = ""
                            _strOrcamento.sNRO_AUTORIZACAO = ""
                            _strOrcamento.sNRO_CARTAO = ""

                            _strOrcPbm.sCOD_PBM = ""
                            _strOrcPbm.sNRO_AUTORIZACAO = ""
                            _strOrcPbm.sNRO_CARTAO = ""
                            _strOrcPbm.sFLG_FIDELIDADE = ""
                            _strOrcPbm.sFLG_PROGRAMA = ""
                            _strOrcPbm.sFLG_SENHA = ""
                            _strOrcPbm.dQTD_PONTOS = 0
                            _strOrcPbm.sCOD_CONVENIO = ""
                            PbmLabel.Text = ""
                            _oComandoLocal.CommandText = ComandoClass.UpdateOrcPbm(_strOrcPbm)
                            _oAdo.GenericExecSqlNonQuery(_oComandoLocal, False, False, True, True)
                        End If
                    End If

                Else

                    ' When Pbm emptied the grid and returned exactly one sale, PreencheF3 loads
                    ' it. On failure the screen is cleared and a new order is started.
                    If _drVenda.Rows.Count = 1 Then
                        If Not PreencheF3(_drVenda.Rows(0)) Then
                            MessageBox.Show(Me, "Não Foi Possível Carregar Vendas Não Impressas / Orçamentos ." & vbCrLf, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            LimpaTela(True, True)
                            ' IniciaTelaOrcamento runs only if IniciaOrcamento succeeds. Either
                            ' way the handler returns here, skipping the button styling below,
                            ' while Finally still runs.
                            If IniciaOrcamento() Then
                                IniciaTelaOrcamento(True)
                            End If
                            Exit Sub
                        End If

                    End If

                End If

                ' The PBM button style follows whether the order now holds an authorization
                ' number, whatever branch ran above.
                If _strOrcamento.sNRO_AUTORIZACAO IsNot Nothing AndAlso _strOrcamento.sNRO_AUTORIZACAO <> String.Empty Then
                    PbmButton.ForeColor = Color.MediumBlue
                    PbmButton.FlatStyle = FlatStyle.Popup
                    'Alterações PBM
                    PbmLabel.Text = _strPbmAut.sDscPbm & " - " & _strOrcamento.sNRO_AUTORIZACAO
                Else
                    PbmButton.ForeColor = System.Drawing.Color.Black
                    PbmButton.FlatStyle = FlatStyle.Standard
                End If
                ' F10's style and _bReceitaIde are re-synced from _dtReceita, since the Pbm call
                ' receives that table too.
                If ((_dtReceita IsNot Nothing) AndAlso (_dtReceita.Rows.Count > 0)) Then

                    F10Button.ForeColor = Color.MediumBlue
                    F10Button.FlatStyle = FlatStyle.Popup
                    _bReceitaIde = True
                Else
                    _bReceitaIde = False
                    F10Button.ForeColor = Color.Black
                    F10Button.FlatStyle = FlatStyle.Standard
                End If
            Else
                ' With no products in the grid, Pbm is never called.
                MessageBox.Show(Me, "Por Favor Adicione Produto No Orçamento!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            PbmButton.Enabled = True

        Catch ex As Exception
            PbmButton.Enabled = True
            MessageBox.Show(Me, ex.Message, "Erro PbmButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' FechaShow runs on every path, including the early exits, to close the message held
            ' in _oMsg.
            FechaShow(_oMsg)
        End Try
    End Sub

#End Region

#Region "Outros"

    ''' <summary>
    ''' A click on the grid sends focus back to product entry, except while _bF6 is set.
    ''' </summary>
    Private Sub ProdutoDataGridView_Click(sender As Object, e As EventArgs) Handles ProdutoDataGridView.Click
        Try
            If _bF6 = False Then
                ProdutoTextBox.Focus()
                ProdutoTextBox.Select()
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ProdutoDataGridView_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub SubsDetalheButton_Click(sender As Object, e As EventArgs) Handles SubsDetalheButton.Click
        Try
            ' Substitute details are available only while both the sale number and seller boxes
            ' are disabled. In any other state the click does nothing.
            If NroVendaTextBox.Enabled = False AndAlso VendedorTextBox.Enabled = False Then
                If Not SubsDetalheButton.Enabled Then Exit Sub
                SubsDetalheButton.Enabled = False

                ' The screen is refilled only when SubsDetalhe returns True.
                If FuncoesClass.SubsDetalhe(Me, _drProd, Nothing, False, _oComandoLocal) Then PreencheTela()

                SubsDetalheButton.Enabled = True
            End If
        Catch ex As Exception
            SubsDetalheButton.Enabled = True
            MessageBox.Show(Me, ex.Message, "Erro SubsDetalheButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Runs an exchange through FuncoesClass.TrocaButton_Click, which also reports through
    ''' _bTrocaProdNegativo whether a negative exchange product was added.
    ''' </summary>
    Private Sub TrocaButton_Click(sender As Object, e As EventArgs) Handles TrocaButton.Click
        Dim _bTrocaProdNegativo As Boolean
        Try
            If TrocaButton.Enabled = False Then Exit Sub
            TrocaButton.Enabled = False

            ' The grid is tested before the exchange, so an exchange that adds the first rows also
            ' starts the order screen with IniciaTelaOrcamento(False).
            Dim _bIniciaOrcamento As Boolean = (ProdutoDataGridView.Rows.Count = 0)
            FuncoesClass.TrocaButton_Click(Me, TrocaButton, ProdutoDataGridView, _oComandoLocal, _strOrcamento, _bTrocaProdNegativo)

            If _bIniciaOrcamento AndAlso ProdutoDataGridView.Rows.Count > 0 Then IniciaTelaOrcamento(False)

            ' After a negative exchange the button is marked, the grid is rechecked and the PBM
            ' button is disabled.
            If _bTrocaProdNegativo Then
                TrocaButton.ForeColor = Color.MediumBlue
                TrocaButton.FlatStyle = FlatStyle.Popup
                VerificaGrid(False, False, False)
                PbmButton.Enabled = False
            End If

            ProdutoTextBox.Select()
            ProdutoTextBox.SelectAll()
            TrocaButton.Enabled = True

        Catch ex As Exception
            TrocaButton.Enabled = True
            MessageBox.Show(Me, ex.Message, "Erro TrocaButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Focus and text selection return to the product box on every path when it is enabled.
            If ProdutoTextBox.Enabled Then
                ProdutoTextBox.Focus()
                ProdutoTextBox.SelectAll()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' sender is typed Object, so BackColor and SelectAll are resolved at run time. All the
    ''' controls listed here are text boxes, which share the blue focus highlight.
    ''' </summary>
    Private Sub Campos_GotFocus(sender As Object, e As EventArgs) Handles NroVendaTextBox.GotFocus, _
                                                           ProdutoTextBox.GotFocus, _
                                                           QtdTextBox.GotFocus, _
                                                           ValorTextBox.GotFocus, _
                                                           PerDescTotTextBox.GotFocus, _
                                                           PerDescTextBox.GotFocus, _
                                                           VendedorTextBox.GotFocus
        Try
            sender.BackColor = Color.CornflowerBlue
            sender.SelectAll()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Campos_GotFocus", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' The first key pressed in any listed box turns the highlight back to white, so the blue marks
    ''' only a freshly focused field.
    ''' </summary>
    Private Sub Campos_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles NroVendaTextBox.KeyPress, _
                                                                                    ProdutoTextBox.KeyPress, _
                                                                                    QtdTextBox.KeyPress, _
                                                                                    ValorTextBox.KeyPress, _
                                                                                    PerDescTotTextBox.KeyPress, _
                                                                                    PerDescTextBox.KeyPress, _
                                                                                    VendedorTextBox.KeyPress


        Try
            If sender.BackColor <> Color.White Then sender.BackColor = Color.White
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Campos_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Leaving a listed box restores white, so a highlight not cleared by typing does not stay
    ''' behind.
    ''' </summary>
    Private Sub Campos_LostFocus(sender As Object, e As EventArgs) Handles NroVendaTextBox.LostFocus, _
                                                               ProdutoTextBox.LostFocus, _
                                                               QtdTextBox.LostFocus, _
                                                               ValorTextBox.LostFocus, _
                                                               PerDescTotTextBox.LostFocus, _
                                                               PerDescTextBox.LostFocus, _
                                                               VendedorTextBox.LostFocus

        Try
            If sender.BackColor <> Color.White Then sender.BackColor = Color.White
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Campos_LostFocus", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#End Region

End Class
