' Loads a purchase invoice header into the form's controls and keeps its item grid consistent as
' the user edits it. PreencheNota copies an invoice DataRow into the header boxes. The grid's
' CellLeave handler reformats edited numbers, recalculates totals, updates lot and expiry data,
' and applies taxation and CFOP rules, using pending-change state kept in form fields such as
' bRec, bSubs, sSubs, sCfop and bGridCfop. PreencheStruct copies one grid row into the form-level
' strProd, and VerAlteracao compares the grid with the originally loaded item table dtNotaProd to
' list each quantity change as an entry or an exit. Each routine catches its own exceptions and
' shows them in a message box instead of passing them to the caller.
Imports Almevik.ProPublicas
Imports Auxiliares.Publicas
Imports Auxiliares.FormatVal
Partial Public Class FormCpa011
    Inherits System.Windows.Forms.Form

#Region " Declarações "

    ''' <summary>
    ''' Fills the invoice header controls from one invoice row. Money fields are formatted with
    ''' iCasasVlr decimal places.
    ''' </summary>
    Private Sub PreencheNota(ByVal drpedido As DataRow)
        Try
            ' Cleared first, so if any earlier field fails and the Catch runs, the manufacturer
            ' code stays empty rather than keeping the previous invoice's value.
            _manufacturerCode = String.Empty
            With drpedido
                FabricanteTextBox.Text = .Item("DSC_FANTASIA").ToString
                ' The invoice date may be missing and then leaves the mask empty; the issue date
                ' on the next branch has no such check and is always converted.
                If .Item("DTA_HRA_NOTA") Is DBNull.Value Then
                    DataMaskedTextBox.Text = String.Empty
                Else
                    DataMaskedTextBox.Text = oData.DToC(CDate(.Item("DTA_HRA_NOTA").ToString), True)
                End If
                EmissaoMaskedTextBox.Text = oData.DToC(CDate(.Item("DTA_EMISSAO").ToString), True)
                NotaTextBox.Text = .Item("NRO_NOTA").ToString
                SerieTextBox.Text = .Item("NRO_SERIE").ToString
                ModeloTextBox.Text = .Item("NRO_MODELO").ToString
                UFComboBox.Text = .Item("UF_NOTA").ToString
                CnpjTextBox.Text = .Item("CNPJCPF").ToString
                InscricaoTextBox.Text = .Item("INSCRICAO_ESTADUAL").ToString
                RetidoTextBox.Text = objAUX.FormatDec(.Item("VLR_ICMS"), iCasasVlr, True)
                VlrBrutoTextBox.Text = objAUX.FormatDec(.Item("VLR_BRUTO_NOTA"), iCasasVlr, True)
                VlrDescTextBox.Text = objAUX.FormatDec(.Item("VLR_DESCONTO"), iCasasVlr, True)
                VlrRepasseTextBox.Text = objAUX.FormatDec(.Item("VLR_REPASSE_NOTA"), iCasasVlr, True)
                VlrLiquidoTextBox.Text = objAUX.FormatDec(.Item("VLR_LIQUIDO_NOTA"), iCasasVlr, True)
                VlrSubsTextBox.Text = objAUX.FormatDec(.Item("VLR_SUBSTITUICAO_NOTA"), iCasasVlr, True)
                VlrIPITextBox.Text = objAUX.FormatDec(.Item("VLR_IPI"), iCasasVlr, True)
                SubstituidoTextBox.Text = objAUX.FormatDec(.Item("VLR_SUBSTITUIDO"), iCasasVlr, True)
                VlrOutrosTextBox.Text = objAUX.FormatDec(.Item("VLR_OUTROS_NOTA"), iCasasVlr, True)
                ModeloFreteTextBox.Text = .Item("COD_FRETE").ToString
                FreteNotaTextBox.Text = objAUX.FormatDec(.Item("VLR_FRETE_NOTA"), iCasasVlr, True)
                ' Set last, so it only holds a code when every header field above was filled
                ' without error.
                _manufacturerCode = .Item("COD_RELACIONA")
            End With
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro PreencheNota ", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Copies grid row iCount into strProd, ready for a stock movement; sMov becomes the operation
    ''' flag and defaults to an empty string.
    ''' </summary>
    Private Sub PreencheStruct(ByVal iCount As Integer, Optional ByVal sMov As String = "")
        Dim sTrib As String = String.Empty
        Try
            With ProdutoNotaDataGridView.Rows(iCount)
                strProd.sCodProd = .Cells("CODIGO").Value.ToString.Trim
                strProd.dPerDesc = Convert.ToDecimal(.Cells("DESCONTO").Value)
                strProd.dPertri = Convert.ToDecimal(.Cells("TRIBUTACAO").Value)
                strProd.sNroCfop = .Cells("CFOP").Value.ToString.Trim
                strProd.dQtdMov = .Cells("RECEBIDO").Value
                strProd.dVlrItem = Convert.ToDecimal(.Cells("UNITARIO").Value)
                sTrib = GetCodTab(.Cells("TRIBUTADO").Value, "TRIBUTACAO", "", Nothing)
                sTrib = sTrib.ToUpper
                If sTrib <> "F" AndAlso sTrib <> "I" Then
                    strProd.dVlrBase = .Cells("LIQUIDO").Value
                Else
                    strProd.dVlrBase = 0
                End If
                strProd.dVlrSubs = Convert.ToDecimal(.Cells("SUBSTITUICAO").Value)
                strProd.dVlrIpi = Convert.ToDecimal(.Cells("IPI").Value)
                strProd.sCodTrib = sTrib
                strProd.dPertri = Convert.ToDecimal(.Cells("TRIBUTACAO").Value)
                strProd.sDscProd = Trim(.Cells("DESCRICAO").Value)
                strProd.sCodSit = .Cells("SITUACAO").Value.ToString.Trim
                strProd.dVlrLiq = Convert.ToDecimal(.Cells("LIQUIDO").Value)
                strProd.dVlrIcms = Convert.ToDecimal(.Cells("ICMS").Value)
                strProd.dVlrMVA = 0
                strProd.iSeq = .Cells("ORDEM").Value
                ' Stock after entry is previous stock plus received packages times package size.
                ' For example, stock 10 with 3 received packages of 12 gives an entry of 36 and a
                ' new stock of 46.
                strProd.dQtdEst = Convert.ToDecimal(.Cells("ESTOQUE").Value + (.Cells("RECEBIDO").Value * .Cells("EMBALAGEM").Value))
                strProd.dQtdEmb = Convert.ToDecimal(.Cells("EMBALAGEM").Value)
                strProd.dEstAnt = Convert.ToDecimal(.Cells("ESTOQUE").Value)
                strProd.dEntrada = Convert.ToDecimal(.Cells("RECEBIDO").Value * .Cells("EMBALAGEM").Value)
                strProd.sFlgOpe = sMov
                ' The movement timestamp combines the company's billing date with the current
                ' clock time, not today's date.
                strProd.sDtMov = drEmpresa.Item("DTA_FATURAMENTO") & " " & oData.DToHS(Date.Now)
            End With
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro PreencheStruct", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Runs when the user leaves a grid cell and applies the edit that cell needs, depending on
    ''' which column it belongs to.
    ''' </summary>
    Private Sub ProdutoNotaDataGridView_CellLeave(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles ProdutoNotaDataGridView.CellLeave
        ' An unshown TextBox is used only as a carrier, so the cell value can pass through Valor,
        ' which formats it to the given number of decimals.
        Dim oTexto As New TextBox
        Dim iCol As Integer = -1
        Dim iRow As Integer = -1
        Dim sTrib As String = String.Empty
        Dim dImp As Decimal = 0
        Dim iRowDesp As Integer = -1
        Try
            ' Numeric editable columns are handled only while the cell is still selected, so
            ' leaving a cell by other means skips reformatting.
            If ProdutoNotaDataGridView.Enabled AndAlso (ProdutoNotaDataGridView.CurrentCell.ColumnIndex = Coluns.RECEBIDO OrElse ProdutoNotaDataGridView.CurrentCell.ColumnIndex = Coluns.DESCONTO OrElse ProdutoNotaDataGridView.CurrentCell.ColumnIndex = Coluns.UNITARIO OrElse ProdutoNotaDataGridView.CurrentCell.ColumnIndex = Coluns.LIQUIDO OrElse ProdutoNotaDataGridView.CurrentCell.ColumnIndex = Coluns.TRIBUTACAO) AndAlso ProdutoNotaDataGridView.CurrentRow.Cells(ProdutoNotaDataGridView.CurrentCell.ColumnIndex).Selected Then
                iRow = ProdutoNotaDataGridView.CurrentCell.RowIndex
                iCol = ProdutoNotaDataGridView.CurrentCell.ColumnIndex
                oTexto.Text = ProdutoNotaDataGridView.Rows(iRow).Cells(iCol).Value
                ' An empty cell is treated as zero so Convert.ToDecimal below cannot fail on it.
                If CStr(oTexto.Text) = String.Empty Then oTexto.Text = "0"
                If ProdutoNotaDataGridView.CurrentCell.ColumnIndex = Coluns.RECEBIDO Then
                    Call Valor(Nothing, oTexto, True, iCasasQtd)
                    Call AtuValor()
                    ' A zero received quantity also zeroes the line's net value and clears the lot
                    ' table named after the product code, so no lots remain for an item that was
                    ' not received.
                    If Convert.ToDecimal(oTexto.Text) = 0 Then
                        ProdutoNotaDataGridView.Rows(iRow).Cells("LIQUIDO").Value = (Convert.ToDecimal(oTexto.Text))
                        If dsLote.Tables.Count > 0 Then
                            For iCont As Integer = 0 To (dsLote.Tables.Count - 1)
                                If dsLote.Tables(iCont).TableName = ProdutoNotaDataGridView.Rows(iRow).Cells("CODIGO").Value Then
                                    dsLote.Tables(iCont).Rows.Clear()
                                End If
                            Next
                        End If
                    End If
                    ' bRec makes the received quantity count once toward the item total dItens;
                    ' the flag is cleared right after so leaving the cell again does not add it
                    ' twice.
                    If bRec AndAlso Convert.ToDecimal(oTexto.Text) > 0 Then
                        dItens += Convert.ToDecimal(oTexto.Text)
                        ItensLabel.Text = objAUX.FormatDec(CStr(dItens), iCasasQtd, True)
                        bRec = False
                    End If
                    ' With expiry control on and lot tables present, the expiry dialog opens for
                    ' this product and quantity, and the lots it returns are added before it is
                    ' disposed.
                    If VencimentoCheckBox.Checked Then
                        If Not dsLote Is Nothing Then
                            If dsLote.Tables.Count > 0 Then
                                oVenc = New Almevik.FormPrVcto
                                oVenc.sCodProd = ProdutoNotaDataGridView.Rows(iRow).Cells("CODIGO").Value
                                oVenc.dQtd = ProdutoNotaDataGridView.Rows(iRow).Cells("RECEBIDO").Value
                                oVenc.dsLote = dsLote
                                oVenc.ShowDialog()
                                AdicionaLote(oVenc.dtLote, False, "", "")
                                oVenc.Dispose()
                            End If
                        End If
                    End If
                Else
                    ' Discount and taxation percentages use 2 decimals; unit and net values use
                    ' iCasasVlr.
                    If ProdutoNotaDataGridView.CurrentCell.ColumnIndex = Coluns.DESCONTO OrElse ProdutoNotaDataGridView.CurrentCell.ColumnIndex = Coluns.TRIBUTACAO Then
                        Call Valor(Nothing, oTexto, True, 2)
                    Else
                        Call Valor(Nothing, oTexto, True, iCasasVlr)
                    End If
                End If
                ProdutoNotaDataGridView.Rows(iRow).Cells(iCol).Value = Convert.ToDecimal(oTexto.Text)
                ' Calcula runs only after the formatted value is written back, so totals use the
                ' new value.
                Call Calcula()
            ElseIf ProdutoNotaDataGridView.Enabled AndAlso ProdutoNotaDataGridView.CurrentCell.ColumnIndex = Coluns.SUBSTITUICAO OrElse (ProdutoNotaDataGridView.CurrentCell.ColumnIndex = Coluns.IPI OrElse ProdutoNotaDataGridView.CurrentCell.ColumnIndex = Coluns.ICMS) Then
                iRow = ProdutoNotaDataGridView.CurrentCell.RowIndex
                iCol = ProdutoNotaDataGridView.CurrentCell.ColumnIndex
                oTexto.Text = ProdutoNotaDataGridView.Rows(iRow).Cells(iCol).Value
                If CStr(oTexto.Text) = String.Empty Then oTexto.Text = "0"
                Call Valor(Nothing, oTexto, True, iCasasVlr)
                ProdutoNotaDataGridView.Rows(iRow).Cells(iCol).Value = Convert.ToDecimal(oTexto.Text)
            ElseIf ProdutoNotaDataGridView.Enabled AndAlso ProdutoNotaDataGridView.CurrentCell.ColumnIndex = Coluns.TRIBUTADO Then
                ' sSubs is a ";"-separated value whose field 1 is a row index and field 2 the taxation
                ' before the edit; the pending change runs at most once because bSubs and sSubs are
                ' cleared first.
                If bSubs AndAlso sSubs <> String.Empty AndAlso ProdutoNotaDataGridView.CurrentCell.RowIndex = objSTR.RetString(sSubs, ";", 1) AndAlso ProdutoNotaDataGridView.Rows(objSTR.RetString(sSubs, ";", 1)).Cells("TRIBUTADO").Value <> objSTR.RetString(sSubs, ";", 2) Then
                    bSubs = False
                    sSubs = String.Empty
                    ' Pending messages are processed and the grid repainted before the new
                    ' taxation is read.
                    Application.DoEvents()
                    ProdutoNotaDataGridView.Refresh()
                    ' EditedFormattedValue gives the value the user just picked in the cell, even
                    ' if it is not yet committed to Value.
                    sTrib = GetCodTab(ProdutoNotaDataGridView.Rows(ProdutoNotaDataGridView.CurrentCell.RowIndex).Cells("TRIBUTADO").EditedFormattedValue, "TRIBUTACAO", "", Nothing)
                    If ProdutoNotaDataGridView.Rows(ProdutoNotaDataGridView.CurrentCell.RowIndex).Cells("RECEBIDO").Value > 0 AndAlso (sTrib = "F" OrElse sTrib = "I" OrElse sTrib = "N") Then
                        ProdutoNotaDataGridView.Rows(ProdutoNotaDataGridView.CurrentCell.RowIndex).Cells("TRIBUTACAO").Value = Convert.ToDecimal(objAUX.FormatDec("0,000", iCasasVlr, True))
                        ProdutoNotaDataGridView.Rows(ProdutoNotaDataGridView.CurrentCell.RowIndex).Cells("ICMS").Value = Convert.ToDecimal(objAUX.FormatDec("0,000", iCasasVlr, True))
                        ' For code F, substitution is the net value times the note's substitution
                        ' percentage. For example, a net of 200 at 12.5 percent gives 25, rounded
                        ' to iCasasVlr.
                        If sTrib = "F" AndAlso strNota.dPerSubs > 0 Then
                            dImp = CDec(ProdutoNotaDataGridView.Rows(ProdutoNotaDataGridView.CurrentCell.RowIndex).Cells("liquido").Value)
                            dImp = (dImp * strNota.dPerSubs) / 100
                            dImp = Convert.ToDecimal(objAUX.FormatDec(CStr(dImp), iCasasVlr, True))
                            ProdutoNotaDataGridView.Rows(ProdutoNotaDataGridView.CurrentCell.RowIndex).Cells("SUBSTITUICAO").Value = dImp
                        ElseIf sTrib = "F" AndAlso strNota.dPerSubs = 0 Then
                            dImp = CDec(ProdutoNotaDataGridView.Rows(ProdutoNotaDataGridView.CurrentCell.RowIndex).Cells("UNITARIO").Value)
                            ProdutoNotaDataGridView.Rows(ProdutoNotaDataGridView.CurrentCell.RowIndex).Cells("SUBSTITUICAO").Value = dImp
                        End If
                    End If
                ElseIf bSubs AndAlso ProdutoNotaDataGridView.CurrentCell.RowIndex = objSTR.RetString(sSubs, ";", 1) Then
                    ' Left as it was: nothing is recalculated, and the next edit records its own row.
                    bSubs = False
                    sSubs = String.Empty
                End If
            ElseIf ProdutoNotaDataGridView.Enabled AndAlso ProdutoNotaDataGridView.CurrentCell.ColumnIndex = Coluns.CFOP AndAlso ProdutoNotaDataGridView.CurrentRow.Cells(ProdutoNotaDataGridView.CurrentCell.ColumnIndex).Selected Then
                If bGridCfop AndAlso VerificaCfopB(ProdutoNotaDataGridView.Rows(ProdutoNotaDataGridView.CurrentCell.RowIndex).Cells("CODIGO").Value, ProdutoNotaDataGridView.Rows(ProdutoNotaDataGridView.CurrentCell.RowIndex).Cells("CFOP").EditedFormattedValue, ProdutoNotaDataGridView.CurrentCell.RowIndex) Then
                    If MessageBox.Show("Produto Com CFOP ja Existente. Deseja Continuar Mesmo Assim?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                        ' On Yes, this row's received quantity, net value and ICMS are added to
                        ' the matching row found by VerificaCfopI, then zeroed here, and this
                        ' row's CFOP goes back to the value saved in sCfop.
                        iRowDesp = VerificaCfopI(ProdutoNotaDataGridView.Rows(ProdutoNotaDataGridView.CurrentCell.RowIndex).Cells("CODIGO").Value, ProdutoNotaDataGridView.Rows(ProdutoNotaDataGridView.CurrentCell.RowIndex).Cells("CFOP").EditedFormattedValue, ProdutoNotaDataGridView.CurrentCell.RowIndex)
                        ProdutoNotaDataGridView.Rows(iRowDesp).Cells("RECEBIDO").Value += ProdutoNotaDataGridView.Rows(ProdutoNotaDataGridView.CurrentCell.RowIndex).Cells("RECEBIDO").Value
                        ProdutoNotaDataGridView.Rows(iRowDesp).Cells("LIQUIDO").Value += ProdutoNotaDataGridView.Rows(ProdutoNotaDataGridView.CurrentCell.RowIndex).Cells("LIQUIDO").Value
                        ProdutoNotaDataGridView.Rows(iRowDesp).Cells("ICMS").Value += ProdutoNotaDataGridView.Rows(ProdutoNotaDataGridView.CurrentCell.RowIndex).Cells("ICMS").Value
                        ProdutoNotaDataGridView.Rows(ProdutoNotaDataGridView.CurrentCell.RowIndex).Cells("RECEBIDO").Value = Convert.ToDecimal(objAUX.FormatDec("0,00", iCasasQtd, True))
                        ProdutoNotaDataGridView.Rows(ProdutoNotaDataGridView.CurrentCell.RowIndex).Cells("ICMS").Value = Convert.ToDecimal(objAUX.FormatDec("0,00", iCasasVlr, True))
                        ProdutoNotaDataGridView.Rows(ProdutoNotaDataGridView.CurrentCell.RowIndex).Cells("LIQUIDO").Value = Convert.ToDecimal(objAUX.FormatDec("0,00", iCasasVlr, True))
                        ProdutoNotaDataGridView.Rows(ProdutoNotaDataGridView.CurrentCell.RowIndex).Cells("CFOP").Value = sCfop
                        ProdutoNotaDataGridView.Rows(ProdutoNotaDataGridView.CurrentCell.RowIndex).Cells("CFOP").Dispose()
                        ProdutoNotaDataGridView.RefreshEdit()
                        sCfop = String.Empty
                        bGridCfop = False
                    Else
                        ' On No, only the CFOP is reverted to the saved value; quantities stay
                        ' where they are.
                        ProdutoNotaDataGridView.Rows(ProdutoNotaDataGridView.CurrentCell.RowIndex).Cells("CFOP").Value = sCfop
                        ProdutoNotaDataGridView.Rows(ProdutoNotaDataGridView.CurrentCell.RowIndex).Cells("CFOP").Dispose()
                        ProdutoNotaDataGridView.RefreshEdit()
                        sCfop = String.Empty
                        bGridCfop = False
                    End If
                Else
                    ' When no duplicate is found, the pending CFOP check is simply dropped.
                    If bGridCfop Then
                        bGridCfop = False
                    End If
                End If
            End If
            ' Reached after any branch that did not throw, so each cell leave resets these two
            ' fields.
            _hasSelection = True
            iPosicao = 0
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Cell Leave", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Refreshes the detail for the newly current row while the grid is enabled, and records that
    ''' row in the form-level iRow. CellLeave declares its own local iRow, so it does not change
    ''' this field.
    ''' </summary>
    Private Sub ProdutoNotaDataGridView_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProdutoNotaDataGridView.SelectionChanged
        Dim iCodtab As Integer = -1

        Try
            iCodtab = ProdutoNotaDataGridView.CurrentRow.Index
            If ProdutoNotaDataGridView.Enabled Then
                AtualizaGridNota(iCodtab)
            End If
            iRow = ProdutoNotaDataGridView.CurrentCell.RowIndex
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro ProdutoNotaDataGridView_SelectionChanged", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the state combo from the UF list and then appends an empty entry, so the combo can
    ''' also show no state.
    ''' </summary>
    Private Sub UF()
        Try
            FillCombo(UFComboBox, "UF", True, "", Nothing)
            UFComboBox.Items.Add(String.Empty)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Uf", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Shows red text while expiry entry is on; CellLeave opens the expiry dialog for received
    ''' quantities only while this box is checked.
    ''' </summary>
    Private Sub VencimentoCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles VencimentoCheckBox.CheckedChanged
        Try
            If VencimentoCheckBox.Checked Then
                VencimentoCheckBox.ForeColor = Color.Red
            Else
                VencimentoCheckBox.ForeColor = Color.Black
            End If
            ' Focus returns to the received quantity box, with its text selected, only when that
            ' box is enabled and a product is loaded; otherwise it goes to the description box if
            ' that one is enabled.
            If RecebidoTextBox.Enabled AndAlso Not drProduto Is Nothing Then
                RecebidoTextBox.Select()
                RecebidoTextBox.SelectAll()
            Else
                If DscProdutoTextBox.Enabled Then
                    DscProdutoTextBox.Select()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Inicia VencimentoCheckBox_CheckedChanged", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when the grid differs from the loaded items in dtNotaProd, and fills dtAux with
    ''' one row per change. dtAux must not already have these five columns, or Columns.Add throws
    ''' and the result is False.
    ''' </summary>
    Private Function VerAlteracao(ByRef dtAux As DataTable) As Boolean
        Dim dQtd As Decimal = 0
        Dim sMov As String = String.Empty
        Try
            VerAlteracao = False
            dtAux.Columns.Add("CODIGO")
            dtAux.Columns.Add("RECEBIDO")
            dtAux.Columns.Add("ISEQ")
            dtAux.Columns.Add("QTDE")
            dtAux.Columns.Add("MOVIMENTACAO")
            ' Rows are matched by position, not by product code, and the loop stops at the end of
            ' the shorter list.
            For iCont As Integer = 0 To ProdutoNotaDataGridView.Rows.Count - 1
                If dtNotaProd.Rows.Count <= iCont Then Exit For
                If dtNotaProd.Rows(iCont).Item("QTD_PEDIDO") <> ProdutoNotaDataGridView.Rows(iCont).Cells("RECEBIDO").Value Then
                    VerAlteracao = True
                    ' The difference is received minus ordered. For example, 10 ordered and 7
                    ' received gives -3 and S (exit); 12 received gives +2 and E (entry).
                    dQtd = CDec(ProdutoNotaDataGridView.Rows(iCont).Cells("RECEBIDO").Value - dtNotaProd.Rows(iCont).Item("QTD_PEDIDO"))
                    If dQtd < 0 Then
                        sMov = "S"
                    Else
                        sMov = "E"
                    End If
                    dtAux.Rows.Add(ProdutoNotaDataGridView.Rows(iCont).Cells("CODIGO").Value, ProdutoNotaDataGridView.Rows(iCont).Cells("RECEBIDO").Value, ProdutoNotaDataGridView.Rows(iCont).Cells("ORDEM").Value, dQtd, sMov)
                End If
            Next
            ' Any difference in row count marks the note as new. Extra grid rows are listed as
            ' entries with a quantity difference of 0; when the grid has fewer rows the loop runs
            ' zero times, but the flags are still set.
            If ProdutoNotaDataGridView.Rows.Count <> dtNotaProd.Rows.Count Then
                bNovo = True
                VerAlteracao = True
                For iCont As Integer = dtNotaProd.Rows.Count To ProdutoNotaDataGridView.Rows.Count - 1
                    dtAux.Rows.Add(ProdutoNotaDataGridView.Rows(iCont).Cells("CODIGO").Value, ProdutoNotaDataGridView.Rows(iCont).Cells("RECEBIDO").Value, ProdutoNotaDataGridView.Rows(iCont).Cells("ORDEM").Value, 0, "E")
                Next
            End If
        Catch ex As Exception
            ' Any error reports no change, so the caller does not act on a partly filled dtAux.
            VerAlteracao = False
            MessageBox.Show(ex.Message, "Erro VerAlteracao", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Function

#End Region

End Class
