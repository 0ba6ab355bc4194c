' Merges several budgets into one sale on the checkout form and resets the form's per-sale state.
' The two merge functions build one OR-joined filter from the chosen budget keys and read all
' their items. They then start a new budget, or reuse the current one in the PBM case of the
' second variant, and push each item into the product grid. On success they save the grid and
' reuse the same filter to mark the source budgets against the new budget number; on failure they
' cancel the new receipt and set the budget status to "C". The screen-reset helpers clear the form
' fields that these steps read and write; LimpaTela1 can first cancel a pending fiscal document.
Imports System.Runtime.InteropServices
Imports System.Data.SqlClient
Imports ADODB
Imports System.ComponentModel.TypeConverter
Imports System.IO
Imports System.Math
Imports clsTEF

Partial Public Class FormCheckOut
    Inherits Form

    ''' <summary>
    ''' Returns True only after the merged items are saved and the source budgets are updated. The
    ''' rows of dtOrc must carry NRO_ORCAMENTO, COD_LOJA and DTA_ORCAMENTO. The function finalizes
    ''' the current budget and starts a new one before copying items, so on return the form holds
    ''' the merged sale.
    ''' </summary>
    Private Function JuntaOrcamentos(dtOrc As DataTable) As Boolean
        Dim dtVenda As New DataTable
        Dim bLeuItens As Boolean = False
        ' Assigning Nothing to a Boolean gives False, so these flags start out False.
        Dim bTemControlado As Boolean = Nothing
        Dim bTemTroca As Boolean = Nothing
        Dim bItemIncluido As Boolean = Nothing
        Dim sCaixa As String = String.Empty
        Dim sMsg As String = String.Empty
        Dim sWHERE_ITENS As String = String.Empty
        Dim sTER_ITENS As String = String.Empty

        Try

            ' The Refresh calls force the alert to paint before the blocking database work, since
            ' the UI thread does not process paint messages while it runs.
            _oMsg = New Auxiliares.FrmShowAlert
            _oMsg.lblMSG.Text = "Realizando Junção de Vendas Aguarde. . ."
            _oMsg.Show(Me)
            _oMsg.lblMSG.Refresh()
            _oMsg.Refresh()

            ' The default is False, so the Exit Function after a failed IniciaOrcamento reports
            ' failure.
            JuntaOrcamentos = False

            ' sCaixa stays empty when there is no cash-register row; it is used only when
            ' cancelling the receipt on failure.
            If Not _drCaixa Is Nothing Then
                sCaixa = _drCaixa("COD_IMPRESSORA_FISCAL").ToString.ToUpper
            End If

            'SELECIONA OS ITENS
            For I As Integer = 0 To dtOrc.Rows.Count - 1

                Dim dr2 As DataRow
                dr2 = dtOrc.Rows(I)

                ' The separator goes only between groups. Two budgets give "( ...first... ) OR"
                ' plus a line break plus "( ...second... )".
                If sWHERE_ITENS <> String.Empty Then
                    sWHERE_ITENS &= " OR " & vbCrLf
                End If

                ' Single quotes are doubled so that a value such as O'1 becomes 'O''1' and stays
                ' inside its SQL literal. The "I." alias prefix is stripped later so the same text
                ' can filter the update.
                sWHERE_ITENS &= "( I.NRO_ORCAMENTO = '" & dr2("NRO_ORCAMENTO").ToString.Replace("'", "''") & "' AND " & _
                               "I.COD_LOJA = '" & dr2("COD_LOJA").ToString.Replace("'", "''") & "' AND " & _
                               "I.DTA_ORCAMENTO = '" & _oData.DToST(dr2("DTA_ORCAMENTO"), False) & "')"

                dr2 = Nothing
            Next

            ' The query is built from the combined filter and the company's UF column.
            _oComandoLocal.CommandText = ComandoClass.SelectItensOrc(sWHERE_ITENS, drEmpresa("UF").ToString)
            dtVenda = New DataTable

            ' The alert closes before the read, so the message boxes below are not hidden behind
            ' it.
            _oMsg.Close()

            'LE OS ITENS
            If _oAdo.GenericReadSql(dtVenda, _oComandoLocal, "TB_ITENS_ORCAMENTO", Nothing, True) Then
                If dtVenda.Rows.Count > 0 Then
                    bLeuItens = True
                    ' The current budget is finalized and the screen cleared before a new budget
                    ' is opened. LimpaTela1 with False keeps the customer and card data, but it
                    ' still replaces _strOrcamento, which IniciaOrcamento must then fill.
                    FinalizaOrc(False)
                    LimpaTela1(False, False)

                    'INICIA O CUPOM
                    If Not IniciaOrcamento() Then
                        Exit Function
                    End If

                    ' CPF identification runs again for the new receipt, before any item is added.
                    If _bIdentificacaoCpf Then
                        IdentificaCPFButton_Click(New Object, New EventArgs)
                    End If

                    'PEGA ITENS
                    For I As Integer = 0 To dtVenda.Rows.Count - 1

                        Dim dr2 As DataRow
                        dr2 = dtVenda.Rows(I)

                        ' Items with status "T" are not copied, only flagged, which triggers the
                        ' trade notice at the end. Items with status "C" are skipped. All other
                        ' items go to PreencheProdutoGridF3, positioned after the current last
                        ' grid row.
                        If dr2("STS_ITEM_ORCAMENTO") = "T" Then

                            bTemTroca = True

                        ElseIf dr2("STS_ITEM_ORCAMENTO") = "C" Then

                        Else

                            ' Stays True once any row that is not T or C was added, so after the
                            ' loop it tells whether any item was added.
                            bItemIncluido = PreencheProdutoGridF3(dtVenda.Rows(I), ProdutoDataGridView, True, ProdutoDataGridView.Rows.Count + 1, False, False, False) OrElse bItemIncluido

                            If bItemIncluido Then
                                dr2 = Nothing
                            End If
                        End If

                    Next

                End If
            End If

            ' Success path: AtualizaOrcamento saves the grid into _strOrcamento, then the screen
            ' is re-initialized and VerificaGrid recomputes the grid and totals.
            If bItemIncluido AndAlso ProdutoDataGridView.Rows.Count > 0 Then
                FuncoesClass.AtualizaOrcamento(ProdutoDataGridView, _strOrcamento, _strItensOrc, _strItensRec, _oComandoLocal, _strPbmAut, _strOrcPbm, -1, _sComanda, "", True)

                'LIMPA OS COMPONENTES
                Me.IniciaTelaCheck(False, False)

                'VERIFICA OS ITENS
                VerificaGrid(False, Nothing, False)

            ElseIf Not bItemIncluido Then
                ' Reached when the read fails, returns no rows, or no item was added. When no
                ' items were read the screen is left as it was; otherwise the new sale is cancelled.
                MessageBox.Show(Me, "Não Foi Possível Juntar Orcamento!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                If Not bLeuItens Then
                    Return False
                End If
                ' Convert.ToDecimal would throw on an empty label, so "0,00" stands in as a zero
                ' amount for the cancellation.
                If LiquidoLabel.Text = String.Empty Then
                    LiquidoLabel.Text = "0,00"
                End If
                Me.CancelaCupom(sCaixa, _strOrcamento.sNRO_ORCAMENTO, _strOrcamento.sDTA_ORCAMENTO, Convert.ToDecimal(LiquidoLabel.Text))

                'Update o orçamento para cancelado
                FuncoesClass.AlteraStsOrcamento("C", _strOrcamento.sNRO_ORCAMENTO, _strOrcamento.sDTA_ORCAMENTO, False, _sComanda, True, sUser)
                Return False
            End If

            ' Every "I." is removed so the filter names the budget columns without the alias. The
            ' source budgets are then updated with the new budget number.
            _oComandoLocal.CommandText = ComandoClass.UpdateOrcamentoGerado(_strOrcamento.sNRO_ORCAMENTO, sWHERE_ITENS.Replace("I.", ""))
            _oAdo.GenericExecSqlNonQuery(_oComandoLocal, False, False, True, True)

            If bTemControlado Then
                MessageBox.Show(Me, "Venda Multipla Gerada ." & vbCrLf & "Necessário Identificar Receita Novamente .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            ' Trade items were not copied into the merged sale, so the operator must enter them
            ' again.
            If bTemTroca Then
                MessageBox.Show(Me, "Necessário Identificar Trocas Novamente .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

            ' Focus returns to the product field so the next scan or entry goes straight into the
            ' merged sale.
            ProdutoTextBox.Focus()
            ProdutoTextBox.Select()

            JuntaOrcamentos = True
        Catch ex As Exception
            ' sMsg is still empty at this point, so only the exception text appears. Finally
            ' closes the alert again for paths that left it open.
            MessageBox.Show(Me, sMsg & vbCrLf & ex.Message, "Erro JuntaOrcamentos", MessageBoxButtons.OK, MessageBoxIcon.Error)
            JuntaOrcamentos = False
        Finally
            Auxiliares.Auxiliar.FechaShow(_oMsg)
        End Try
    End Function

    ''' <summary>
    ''' Same flow as JuntaOrcamentos, with one difference. When a PBM authorization code is already
    ''' set, the current budget is not finalized, the screen is not cleared and no new budget is
    ''' started. The items are appended to the open budget, and the PBM data that LimpaTela1 would
    ''' reset is kept.
    ''' </summary>
    Private Function JuntaOrcamentosNovo(dtOrc As DataTable) As Boolean
        Dim dtVenda As New DataTable
        Dim bLeuItens As Boolean = False
        Dim bTemControlado As Boolean = Nothing
        Dim bTemTroca As Boolean = Nothing
        Dim bItemIncluido As Boolean = Nothing
        Dim sCaixa As String = String.Empty
        Dim sMsg As String = String.Empty
        Dim sWHERE_ITENS As String = String.Empty
        Dim sTER_ITENS As String = String.Empty

        Try

            _oMsg = New Auxiliares.FrmShowAlert
            _oMsg.lblMSG.Text = "Realizando Junção de Vendas Aguarde. . ."
            _oMsg.Show(Me)
            _oMsg.lblMSG.Refresh()
            _oMsg.Refresh()

            JuntaOrcamentosNovo = False

            If Not _drCaixa Is Nothing Then
                sCaixa = _drCaixa("COD_IMPRESSORA_FISCAL").ToString.ToUpper
            End If

            'SELECIONA OS ITENS
            For I As Integer = 0 To dtOrc.Rows.Count - 1

                Dim dr2 As DataRow
                dr2 = dtOrc.Rows(I)

                If sWHERE_ITENS <> String.Empty Then
                    sWHERE_ITENS &= " OR " & vbCrLf
                End If

                sWHERE_ITENS &= "( I.NRO_ORCAMENTO = '" & dr2("NRO_ORCAMENTO").ToString.Replace("'", "''") & "' AND " & _
                               "I.COD_LOJA = '" & dr2("COD_LOJA").ToString.Replace("'", "''") & "' AND " & _
                               "I.DTA_ORCAMENTO = '" & _oData.DToST(dr2("DTA_ORCAMENTO"), False) & "')"

                dr2 = Nothing
            Next

            _oComandoLocal.CommandText = ComandoClass.SelectItensOrc(sWHERE_ITENS, drEmpresa("UF").ToString)
            dtVenda = New DataTable

            _oMsg.Close()

            'LE OS ITENS
            If _oAdo.GenericReadSql(dtVenda, _oComandoLocal, "TB_ITENS_ORCAMENTO", Nothing, True) Then
                If dtVenda.Rows.Count > 0 Then
                    bLeuItens = True

                    ' A Nothing or empty sCodPbm means no PBM authorization is active, so the
                    ' normal path of finalize, clear and open a new budget runs.
                    If _strPbmAut.sCodPbm Is Nothing OrElse _strPbmAut.sCodPbm = String.Empty Then
                        FinalizaOrc(False)
                        LimpaTela1(False, False)

                        'INICIA O CUPOM
                        If Not IniciaOrcamento() Then
                            Exit Function
                        End If
                    End If

                    'IDENTIFICA CPF
                    If _bIdentificacaoCpf Then
                        ' CPF identification runs whether or not the budget was restarted.
                        IdentificaCPFButton_Click(New Object, New EventArgs)
                    End If

                    'PEGA ITENS
                    For I As Integer = 0 To dtVenda.Rows.Count - 1

                        Dim dr2 As DataRow
                        dr2 = dtVenda.Rows(I)

                        If dr2("STS_ITEM_ORCAMENTO") = "T" Then

                            bTemTroca = True

                        ElseIf dr2("STS_ITEM_ORCAMENTO") = "C" Then


                        Else
                            ' The accumulation is the same as in JuntaOrcamentos: the flag becomes
                            ' True once any copied item is accepted.
                            bItemIncluido = PreencheProdutoGridF3(dtVenda.Rows(I), ProdutoDataGridView, True, ProdutoDataGridView.Rows.Count + 1, False, False, False) OrElse bItemIncluido

                            If bItemIncluido Then
                                dr2 = Nothing
                            End If
                        End If

                    Next

                End If
            End If

            ' In the PBM case, _strOrcamento is still the budget that was open before the merge,
            ' so the items are saved into it.
            If bItemIncluido AndAlso ProdutoDataGridView.Rows.Count > 0 Then
                FuncoesClass.AtualizaOrcamento(ProdutoDataGridView, _strOrcamento, _strItensOrc, _strItensRec, _oComandoLocal, _strPbmAut, _strOrcPbm, -1, _sComanda, "", True)

                'LIMPA OS COMPONENTES
                Me.IniciaTelaCheck(False, False)

                'VERIFICA OS ITENS
                VerificaGrid(False, Nothing, False)

            ElseIf Not bItemIncluido Then
                MessageBox.Show(Me, "Não Foi Possível Juntar Orcamento!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                If Not bLeuItens Then
                    Return False
                End If
                If LiquidoLabel.Text = String.Empty Then
                    LiquidoLabel.Text = "0,00"
                End If
                ' The cancellation uses _strOrcamento's number and date, which in the PBM case
                ' belong to the previously open budget.
                Me.CancelaCupom(sCaixa, _strOrcamento.sNRO_ORCAMENTO, _strOrcamento.sDTA_ORCAMENTO, Convert.ToDecimal(LiquidoLabel.Text))

                'Update o orçamento para cancelado
                FuncoesClass.AlteraStsOrcamento("C", _strOrcamento.sNRO_ORCAMENTO, _strOrcamento.sDTA_ORCAMENTO, False, _sComanda, True, sUser)
                Return False
            End If

            ' The source budgets are marked with _strOrcamento's number, using the same filter
            ' with the alias stripped.
            _oComandoLocal.CommandText = ComandoClass.UpdateOrcamentoGerado(_strOrcamento.sNRO_ORCAMENTO, sWHERE_ITENS.Replace("I.", ""))
            _oAdo.GenericExecSqlNonQuery(_oComandoLocal, False, False, True, True)

            If bTemControlado Then
                MessageBox.Show(Me, "Venda Multipla Gerada ." & vbCrLf & "Necessário Identificar Receita Novamente .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            If bTemTroca Then
                MessageBox.Show(Me, "Necessário Identificar Trocas Novamente .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

            ProdutoTextBox.Focus()
            ProdutoTextBox.Select()

            JuntaOrcamentosNovo = True
        Catch ex As Exception
            ' The error caption names this variant, which tells the two merge paths apart in
            ' reports.
            MessageBox.Show(Me, sMsg & vbCrLf & ex.Message, "Erro JuntaOrcamentosNovo", MessageBoxButtons.OK, MessageBoxIcon.Error)
            JuntaOrcamentosNovo = False
        Finally
            Auxiliares.Auxiliar.FechaShow(_oMsg)
        End Try
    End Function

    ''' <summary>
    ''' Keeps one text file per sale under a LOGVendas folder. sFuncao "G" writes or overwrites the
    ''' file with sString, "D" removes it, and any other code only makes sure the folder exists.
    ''' Every exception is swallowed, so the call does nothing when, for example, _drCaixa or a
    ''' _strVenda field is Nothing.
    ''' </summary>
    Private Sub LogVendaControle(ByVal sFuncao As String, Optional ByVal sString As String = "")
        Dim sDestino As String = Nothing
        Dim sDestArq As String = ""
        Try
            ' CurDir is the process's current directory, which is not necessarily the executable's
            ' folder.
            sDestino = Path.Combine(CurDir(), "LOGVendas")

            sDestArq = ""

            'VERIFICA SE EXISTE A PASTA
            If Not Directory.Exists(sDestino) Then
                Directory.CreateDirectory(sDestino)

            End If

            ' If(x, "") turns Nothing into an empty string, and trimming plus upper-casing lets
            ' "g" or " d " match.
            sFuncao = If(sFuncao, "").Trim.ToUpper
            sString = If(sString, "")

            ' The name is user_terminal_store_sale_datetime.TXT. Spaces and colons are removed
            ' from the timestamp, so a time part "10:20:30" becomes "102030".
            sDestArq = _drCaixa("COD_USUARIO_SISTEMA").ToString.Trim & "_" & _drCaixa("COD_TERMINAL").ToString.Trim & "_" & _
                       _strVenda.sCOD_LOJA.Trim & "_" & _strVenda.sNRO_VENDA.Trim & "_" & _
                       _strVenda.sDTA_HRA_VENDA.Trim.Replace(" ", "").Replace(":", "") & ".TXT"

            sDestino = Path.Combine(sDestino, sDestArq)

            If sFuncao = "G" Then 'GRAVA O ARQUIVO
                File.WriteAllText(sDestino, sString)
            ElseIf sFuncao = "D" Then 'DELETA O ARQUIVO
                If File.Exists(sDestino) Then
                    File.Delete(sDestino)
                End If

                File.Delete(sDestino)
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Aligns the five total labels under their grid columns. Row index -1 returns the header cell
    ''' rectangle of columns 14, 15, 20, 22 and 30, by position. A column scrolled out of view gives
    ''' an empty rectangle, which puts its label at Left 0 with Width 0. Reordering or inserting
    ''' grid columns shifts these indexes.
    ''' </summary>
    Private Sub LabelTotais()
        Try
            Dim rectQtd As Rectangle = ProdutoDataGridView.GetCellDisplayRectangle(14, -1, False)
            Dim rectVlr As Rectangle = ProdutoDataGridView.GetCellDisplayRectangle(15, -1, False)
            Dim rectDesc As Rectangle = ProdutoDataGridView.GetCellDisplayRectangle(20, -1, False)
            Dim rectVlrDesc As Rectangle = ProdutoDataGridView.GetCellDisplayRectangle(22, -1, False)
            Dim rectLiq As Rectangle = ProdutoDataGridView.GetCellDisplayRectangle(30, -1, False)

            TotalQtdLabel.Left = rectQtd.Left
            TotalQtdLabel.Width = rectQtd.Width
            TotalVlrLabel.Left = rectVlr.Left
            TotalVlrLabel.Width = rectVlr.Width
            TotalPerDescLabel.Left = rectDesc.Left
            TotalPerDescLabel.Width = rectDesc.Width
            TotalVlrDescLabel.Left = rectVlrDesc.Left
            TotalVlrDescLabel.Width = rectVlrDesc.Width
            TotalFinalLabel.Left = rectLiq.Left
            TotalFinalLabel.Width = rectLiq.Width

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub LimpaCamposProduto()
        Try
            'PREPARA ITEM PARA consistência ZERADA
            ProdutoTextBox.Text = String.Empty
            ' The quantity resets to 1 and the value to 0, formatted with the configured quantity
            ' and value decimal places.
            QtdTextBox.Text = objAUX.FormatDec(1, iCasasQtd, True)
            ValorTextBox.Text = objAUX.FormatDec(0, iCasasVlr, True)
            PercPromoLabel.Text = "0,00%"
            PerDescTextBox.Text = "0,00"
            VlrSubTotalLabel.Text = String.Empty

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro LimpaCamposProduto", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Resets the form for a new sale. bVerTerminal first tries to cancel an unfinished fiscal
    ''' document. bLimpaTudo also drops the customer, the F6 flag and the card table. Every call
    ''' clears the per-sale structures, the grid and the labels.
    ''' </summary>
    Private Sub LimpaTela1(ByVal bLimpaTudo As Boolean, Optional ByVal bVerTerminal As Boolean = False)
        Dim sCaixa As String = New String(String.Empty)

        Try
            If bVerTerminal Then

                sCaixa = Trim(_drCaixa("COD_IMPRESSORA_FISCAL").ToString.ToUpper)

                ' ECF terminals cancel only when the printer answers and reports an open receipt;
                ' the cancellation passes no budget and zero as the amount.
                If _bEcf Then

                    If ImpressoraFiscal.Fiscal.VerificaImpressora(sCaixa) Then
                        If Not ImpressoraFiscal.Fiscal.CupomFechado(sCaixa) Then
                            Me.CancelaCupom(sCaixa, String.Empty, String.Empty, Decimal.Zero)
                        End If
                    End If

                ElseIf _bErro AndAlso sCaixa = "0" Then
                    Dim sMsg As String = Nothing

                    If _drCaixa("FLG_TIPO_TERMINAL").ToString.Trim.ToUpper = "S" Then
                        If Not _strCfec.sChAcesso Is Nothing AndAlso _strCfec.sChAcesso.Trim <> String.Empty Then

                            _strVendaCfe.sStReg = "C"
                            sMsg = String.Empty

                            If Me.GravaSat(sMsg, True, Nothing, "", Decimal.Zero) Then

                                ' _sVenda is set to "I" only when the cancellation call succeeds.
                                _sVenda = "I"

                                MessageBox.Show(Me, "Venda " & Trim(NroVendaTextBox.Text) & " Cancelada !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                            End If
                        End If
                    Else
                        If Not _strNfce.sChaveAcesso Is Nothing AndAlso _strNfce.sChaveAcesso.Trim <> String.Empty Then

                            sMsg = String.Empty

                            If Me.GravaNfce(sMsg, True, Nothing, False) Then
                                _sVenda = "I"
                                MessageBox.Show(Me, "Venda " & Trim(NroVendaTextBox.Text) & " Cancelada !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                            End If
                        End If
                    End If

                End If

            End If

            ' Any open alert is closed before the reset; a fresh instance is created below so
            ' later code can show it without a null check.
            Auxiliares.Auxiliar.FechaShow(_oMsg)

            If bLimpaTudo Then
                _drCgCpf = Nothing
                _bF6 = False
                _dtICartao = New DataTable
                _sComanda = String.Empty
            End If
            _drProd = Nothing
            _bErro = False
            _bReceitaIde = False
            _bDescontoItem = False
            _bBloquearEventos = False
            _drPromocao = Nothing
            publica.oCliDataRow = Nothing
            publica.oDepDataRow = Nothing
            publica.oDepDepDataRow = Nothing
            publica.oDadosCli = Nothing
            _dgvTroca = New DataGridView
            _dgvBkp = New DataGridView
            _dtReceita = New DataTable

            _bFixaPromo = False
            _bSobrepoeDescCli = False
            ' The PBM structure is recreated with an empty item list rather than set to Nothing,
            ' so code that reads sCodPbm or adds items keeps working.
            _strPbmAut = New ClassPBM.ConfirmacaoAutorizacao
            _strPbmAut.strItem = New List(Of ClassPBM.Medicamento)
            _strEntrega = Nothing
            _strItensOrc = Nothing
            _strItensRec = Nothing
            _strOrcamento = Nothing
            _strOrcPbm = Nothing
            _strComissao = Nothing
            _strItensCtrl = Nothing
            _strItensMov = Nothing
            _strDadosVda = Nothing
            _strVenda = Nothing
            _strNfce = Nothing
            _strRetornoDesc = New Desconto.strRetorno
            _strCfec = Nothing
            _strImpressora = Nothing
            _strVendaCfe = Nothing
            _oTEF = Nothing
            _lstTEFRET = Nothing
            _oMsg = New Auxiliares.FrmShowAlert
            _dPDescCaixa = Nothing
            _dVDescCaixa = Nothing
            _dDescEcf = Nothing

            DemoLabel.Text = _sDemoLabelFiscal
            ' _sComanda is cleared here whether or not bLimpaTudo is set.
            _sComanda = String.Empty
            Me.bEmitiuFiscal = False
            VlrDescCxTextBox.Enabled = False
            PerDescTextBox.Enabled = False
            ValorTextBox.Enabled = False

            ProdutoDataGridView.Rows.Clear()

            QtdTextBox.Text = objAUX.FormatDec(1, iCasasQtd, True)
            ValorTextBox.Text = objAUX.FormatDec(0, iCasasVlr, True)
            VlrDescCxTextBox.Text = objAUX.FormatDec(0, iCasasVlr, True)
            LabelPerDescCxDin.Text = ""
            PercPromoLabel.Text = "0,00%"
            PerDescTextBox.Text = "0,00"
            PbmLabel.Text = String.Empty
            NroVendaTextBox.Text = String.Empty
            VendedorTextBox.Text = String.Empty
            DscVendedorLabel.Text = String.Empty
            ProdutoTextBox.Text = String.Empty
            PromoLabel.Text = String.Empty
            VlrSubTotalLabel.Text = String.Empty
            PerDescTotTextBox.Text = String.Empty
            VlrDescTLabel.Text = String.Empty
            TotalQtdLabel.Text = String.Empty
            TotalVlrLabel.Text = String.Empty
            TotalPerDescLabel.Text = String.Empty
            TotalVlrDescLabel.Text = String.Empty
            TotalFinalLabel.Text = String.Empty
            _dVlrDescTotalVenda = Nothing

            ' The label combines the company's billing date with the time returned by PegaData on
            ' the local connection.
            DataLabel.Text = _oData.DToC(drEmpresa("DTA_FATURAMENTO")) & " " & _oData.DToHS(Conexao.Util.PegaData(_oComandoLocal.Connection))

            IdentificaCPFButton.ForeColor = Color.Black
            F10Button.ForeColor = Color.Black
            PbmButton.ForeColor = Color.Black
            IdentificaCPFButton.FlatStyle = FlatStyle.Standard
            F10Button.FlatStyle = FlatStyle.Standard
            PbmButton.FlatStyle = FlatStyle.Standard
            ItensLabel.Text = String.Empty
            LiquidoLabel.Text = String.Empty
            TotalLabel.Text = "A Receber"

            ' A non-empty COD_DESCONTO_VENDEDOR from the company row selects the discount rule;
            ' otherwise the default is DescontoMaiorNaoSomaValores.
            If drEmpresa("COD_DESCONTO_VENDEDOR").ToString.Trim <> String.Empty Then
                _EnumTipoDesconto = drEmpresa("COD_DESCONTO_VENDEDOR").ToString.Trim
            Else
                _EnumTipoDesconto = Desconto.TipoDesconto.DescontoMaiorNaoSomaValores
            End If

            _sManual = String.Empty
            _dtPagto = New DataTable
            _bF3Soma = False

            ' Resets the product entry fields last, after the grid and totals are empty.
            LimpaCamposProduto()

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro LimpaTela", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Clears the totals-level discount fields and recomputes. The first VerificaGrid runs only
    ''' when the grid has rows. VoltaInfoProdutos then copies item data back from _dgvBkp into the
    ''' grid, and the second VerificaGrid recomputes totals from the restored rows.
    ''' </summary>
    Private Sub LimpaTotais()
        Try
            VlrDescCxTextBox.Text = objAUX.FormatDec(0, iCasasVlr, True)
            LabelPerDescCxDin.Text = ""
            PerDescTextBox.Text = "0,00"
            PerDescTotTextBox.Text = String.Empty
            VlrDescTLabel.Text = String.Empty
            LiquidoLabel.Text = String.Empty
            _dVlrDescTotalVenda = Nothing

            If ProdutoDataGridView.RowCount > 0 Then
                VerificaGrid(False, Nothing, False)
            End If

            ProdutoTextBox.Focus()
            ProdutoTextBox.Select()

            FuncoesClass.VoltaInfoProdutos(_dgvBkp, ProdutoDataGridView, True)
            VerificaGrid(False, Nothing, False)

        Catch ex As Exception
            ' The caption names the routine so the operator can tell which reset failed.
            MessageBox.Show(Me, ex.Message, "Erro LimpaTotais", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
