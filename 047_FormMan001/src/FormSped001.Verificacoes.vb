' Handles editing of the invoice's product grid. When a cell is left, the typed value is
' normalized through a temporary TextBox and FormatVal.Valor, the row is recalculated, tax-code
' rules are applied, and a row can be merged into another row with the same product and CFOP. When
' the selection changes, focus is moved once to the CFOP cell of row _iRows, and after that
' AtualizaGridNota refreshes for the current row. VerAlteracao compares grid quantities with
' _dtNotaProd to build a table of stock movements, and VerificaInformacao totals the lines against
' the note header and asks the user to confirm. Flags set elsewhere (_bRec, _bSubs/_sSubs,
' _bGridCfop/_sCfop, _cfopSearched) are read here and cleared after use, so each pending action
' runs only once.
Imports Almevik
Imports Auxiliares

Partial Public Class FormSped001
    Inherits System.Windows.Forms.Form

#Region "Variaveis"

#End Region

    ''' <summary>
    ''' Picks a branch by the column of the current cell. Any exception is shown in a message box
    ''' and not rethrown, and in that case _hasSelection and _iPosicao are left unchanged.
    ''' </summary>
    Private Sub ProdutoNotaDataGridView_CellLeave(sender As Object, e As DataGridViewCellEventArgs) _
        Handles ProdutoNotaDataGridView.CellLeave
        ' Scratch TextBox, never placed on the form, so that FormatVal.Valor, which works on a
        ' control's Text, can format the cell value in place.
        Dim cet = New TextBox
        Dim iColumn As Integer = -1
        Dim iRow As Integer = -1
        Dim sTrib As String = String.Empty
        Dim dLiquido As Decimal = 0
        Dim iRowCfop As Integer = -1

        Try
            'Grid de Produto
            If ProdutoNotaDataGridView.Enabled _
                AndAlso
                (ProdutoNotaDataGridView.CurrentCell.ColumnIndex = Coluns.RECEBIDO OrElse
                 ProdutoNotaDataGridView.CurrentCell.ColumnIndex = Coluns.DESCONTO OrElse
                 ProdutoNotaDataGridView.CurrentCell.ColumnIndex = Coluns.UNITARIO OrElse
                 ProdutoNotaDataGridView.CurrentCell.ColumnIndex = Coluns.LIQUIDO OrElse
                 ProdutoNotaDataGridView.CurrentCell.ColumnIndex = Coluns.TRIBUTACAO OrElse
                 ProdutoNotaDataGridView.CurrentCell.ColumnIndex = Coluns.REDUCAO) Then

                ' Only acts when the current cell is still selected, so leaving a cell that was
                ' never selected does not reformat it.
                If ProdutoNotaDataGridView.CurrentRow.Cells(ProdutoNotaDataGridView.CurrentCell.ColumnIndex).Selected _
                    Then
                    iRow = ProdutoNotaDataGridView.CurrentCell.RowIndex
                    iColumn = ProdutoNotaDataGridView.CurrentCell.ColumnIndex
                    cet.Text = ProdutoNotaDataGridView.Rows(iRow).Cells(iColumn).Value
                    ' An empty cell is treated as zero so that Convert.ToDecimal further down does
                    ' not fail on an empty string.
                    If cet.Text = String.Empty Then cet.Text = "0"
                    If ProdutoNotaDataGridView.CurrentCell.ColumnIndex = Coluns.RECEBIDO Then
                        ' Received quantity is formatted with the configured quantity decimals,
                        ' and AtuValor runs before the pending-quantity flag is checked.
                        FormatVal.Valor(Nothing, cet, True, ProPublicas.iCasasQtd)
                        AtuValor()
                        ' _bRec is a one-shot flag: the first positive received value after it is
                        ' set is added to the running _quantity and the label, and then the flag
                        ' is cleared so that leaving the cell again does not add twice. Example:
                        ' _quantity 10, typed 3, label shows 13.
                        If _bRec AndAlso Convert.ToDecimal(cet.Text) > 0 Then
                            _quantity += Convert.ToDecimal(cet.Text)
                            QtdeLabel.Text = Publicas.objAUX.FormatDec(_quantity, ProPublicas.iCasasQtd, True)
                            _bRec = False
                        End If
                    ElseIf ProdutoNotaDataGridView.CurrentCell.ColumnIndex = Coluns.DESCONTO _
                        OrElse ProdutoNotaDataGridView.CurrentCell.ColumnIndex = Coluns.TRIBUTACAO Then
                        ' Discount and tax rate are kept to 2 decimals and reduction to 4. Unit
                        ' price and net value fall to the Else branch and use the configured value
                        ' decimals.
                        FormatVal.Valor(Nothing, cet, True, 2)
                    ElseIf ProdutoNotaDataGridView.CurrentCell.ColumnIndex = Coluns.REDUCAO Then
                        FormatVal.Valor(Nothing, cet, True, 4)

                    Else
                        FormatVal.Valor(Nothing, cet, True, ProPublicas.iCasasVlr)
                    End If
                    ' The formatted text is written back as a Decimal so the cell holds a number
                    ' before Calcula recomputes from it.
                    ProdutoNotaDataGridView.Rows(iRow).Cells(iColumn).Value = Convert.ToDecimal(cet.Text)
                    Calcula()
                End If
            ElseIf (ProdutoNotaDataGridView.Enabled _
                AndAlso (ProdutoNotaDataGridView.CurrentCell.ColumnIndex = Coluns.SUBSTITUICAO _
                OrElse ProdutoNotaDataGridView.CurrentCell.ColumnIndex = Coluns.IPI _
                OrElse ProdutoNotaDataGridView.CurrentCell.ColumnIndex = Coluns.ICMS)) Then
                ' Substitution, IPI and ICMS are only normalized to value decimals. Calcula is not
                ' called for them, so editing these columns does not trigger a recalculation.
                iRow = ProdutoNotaDataGridView.CurrentCell.RowIndex
                iColumn = ProdutoNotaDataGridView.CurrentCell.ColumnIndex
                cet.Text = ProdutoNotaDataGridView.Rows(iRow).Cells(iColumn).Value
                If cet.Text = String.Empty Then cet.Text = "0"
                FormatVal.Valor(Nothing, cet, True, ProPublicas.iCasasVlr)
                ProdutoNotaDataGridView.Rows(iRow).Cells(iColumn).Value = Convert.ToDecimal(cet.Text)

            ElseIf (ProdutoNotaDataGridView.Enabled _
                AndAlso ProdutoNotaDataGridView.CurrentCell.ColumnIndex = Coluns.TRIBUTADO) Then
                ' Runs only while a substitution edit is pending: _sSubs must be non-empty, the
                ' current row must equal the row number in field 1 of the semicolon-separated
                ' _sSubs, and that row's TRIBUTADO value must differ from the same field.
                If _bSubs AndAlso Not _sSubs = String.Empty _
                    AndAlso ProdutoNotaDataGridView.CurrentCell.RowIndex = CDbl(Publicas.objSTR.RetString(_sSubs, ";",
                                                                                                          1)) _
                    AndAlso
                    ProdutoNotaDataGridView.Rows(CInt(Publicas.objSTR.RetString(_sSubs, ";", 1))).Cells("TRIBUTADO") _
                    .Value <> Publicas.objSTR.RetString(_sSubs, ";", 1) Then
                    ' The flag and string are cleared before the work below, so this block runs
                    ' once per pending edit.
                    _bSubs = False
                    _sSubs = String.Empty
                    ' Lets pending messages run and repaints the grid before the displayed tax
                    ' text is read through EditedFormattedValue.
                    Application.DoEvents()
                    ProdutoNotaDataGridView.Refresh()
                    sTrib = ProPublicas.GetCodTab(ProdutoNotaDataGridView.Rows(ProdutoNotaDataGridView.CurrentCell.RowIndex).
                                          Cells("TRIBUTADO").EditedFormattedValue, "TRIBUTACAO", "", Nothing)
                    ' For these codes, and only when something was received, the tax rate and ICMS
                    ' of the row are zeroed.
                    If ProdutoNotaDataGridView.Rows(ProdutoNotaDataGridView.CurrentCell.RowIndex).Cells("RECEBIDO").
                        Value > 0 AndAlso (sTrib = "F" OrElse sTrib = "I" OrElse sTrib = "N") Then
                        ProdutoNotaDataGridView.Rows(ProdutoNotaDataGridView.CurrentCell.RowIndex).Cells("TRIBUTACAO").Value =
                            Convert.ToDecimal(Publicas.objAUX.FormatDec("0,000", ProPublicas.iCasasVlr, True))
                        ProdutoNotaDataGridView.Rows(ProdutoNotaDataGridView.CurrentCell.RowIndex).Cells("ICMS").Value =
                            Convert.ToDecimal(Publicas.objAUX.FormatDec("0,000", ProPublicas.iCasasVlr, True))
                        ' Code F with a note substitution percentage: SUBSTITUICAO = net value ×
                        ' percentage / 100, rounded to value decimals. Example: net 200, dPerSubs
                        ' 10 gives 20.
                        If sTrib = "F" AndAlso _strNota.dPerSubs > 0 Then
                            dLiquido = CDec(ProdutoNotaDataGridView.Rows(ProdutoNotaDataGridView.CurrentCell.RowIndex).Cells("liquido").Value)
                            dLiquido = dLiquido * _strNota.dPerSubs / 100
                            dLiquido = Convert.ToDecimal(Publicas.objAUX.FormatDec(dLiquido, ProPublicas.iCasasVlr, True))
                            ProdutoNotaDataGridView.Rows(ProdutoNotaDataGridView.CurrentCell.RowIndex).Cells("SUBSTITUICAO").Value = dLiquido
                        ElseIf sTrib = "F" AndAlso _strNota.dPerSubs = 0 Then
                            ' Code F with no percentage on the note: the unit price is copied into
                            ' SUBSTITUICAO unchanged.
                            dLiquido = CDec(ProdutoNotaDataGridView.Rows(ProdutoNotaDataGridView.CurrentCell.RowIndex).Cells("UNITARIO").Value)
                            ProdutoNotaDataGridView.Rows(ProdutoNotaDataGridView.CurrentCell.RowIndex).Cells("SUBSTITUICAO").Value = dLiquido
                        End If
                    End If
                End If
            ElseIf (ProdutoNotaDataGridView.Enabled AndAlso _
                ProdutoNotaDataGridView.CurrentCell.ColumnIndex = Coluns.CFOP) Then
                If _
                    ProdutoNotaDataGridView.CurrentRow.Cells( _
                        ProdutoNotaDataGridView.CurrentCell.ColumnIndex).Selected Then
                    ' _bGridCfop marks a pending CFOP edit. VerificaCfopB looks for another row,
                    ' excluding the current one, with the same product code and the newly typed
                    ' CFOP.
                    If _bGridCfop AndAlso VerificaCfopB(ProdutoNotaDataGridView.Rows(ProdutoNotaDataGridView.CurrentCell.RowIndex).Cells("CODIGO").Value,
                                                        ProdutoNotaDataGridView.Rows(ProdutoNotaDataGridView.CurrentCell.RowIndex).Cells("CFOP").EditedFormattedValue,
                                                        ProdutoNotaDataGridView.CurrentCell.RowIndex) Then
                        ' Yes merges the current row into the matching row. No only restores the
                        ' old CFOP. Both paths clear the pending flag.
                        If MessageBox.Show("Produto com CFOP já Existente. Continua Mesmo Assim ?", "Atenção",
                                           MessageBoxButtons.YesNo, MessageBoxIcon.Information,
                                           MessageBoxDefaultButton.Button1) = DialogResult.Yes Then
                            ' Same search as VerificaCfopB, but it returns the index of the
                            ' matching row.
                            iRowCfop = VerificaCfopI(ProdutoNotaDataGridView.Rows(ProdutoNotaDataGridView.CurrentCell.RowIndex).Cells("CODIGO").Value,
                                                     ProdutoNotaDataGridView.Rows(ProdutoNotaDataGridView.CurrentCell.RowIndex).Cells("CFOP").EditedFormattedValue,
                                                     ProdutoNotaDataGridView.CurrentCell.RowIndex)
                            ' Received, net and ICMS of the current row are added to the matching
                            ' row, and the current row's values are then zeroed. Example: existing
                            ' received 5 plus current 2 gives 7, and the current row becomes 0.
                            ProdutoNotaDataGridView.Rows(iRowCfop).Cells("RECEBIDO").Value +=
                                ProdutoNotaDataGridView.Rows(ProdutoNotaDataGridView.CurrentCell.RowIndex).Cells("RECEBIDO").Value
                            ProdutoNotaDataGridView.Rows(iRowCfop).Cells("LIQUIDO").Value +=
                                ProdutoNotaDataGridView.Rows(ProdutoNotaDataGridView.CurrentCell.RowIndex).Cells("LIQUIDO").Value
                            ProdutoNotaDataGridView.Rows(iRowCfop).Cells("ICMS").Value +=
                                ProdutoNotaDataGridView.Rows(ProdutoNotaDataGridView.CurrentCell.RowIndex).Cells("ICMS").Value
                            ProdutoNotaDataGridView.Rows(ProdutoNotaDataGridView.CurrentCell.RowIndex).Cells("RECEBIDO").Value =
                                Convert.ToDecimal(Publicas.objAUX.FormatDec("0,00", ProPublicas.iCasasQtd, True))
                            ProdutoNotaDataGridView.Rows(ProdutoNotaDataGridView.CurrentCell.RowIndex).Cells("ICMS").Value =
                                Convert.ToDecimal(Publicas.objAUX.FormatDec("0,00", ProPublicas.iCasasVlr, True))
                            ProdutoNotaDataGridView.Rows(ProdutoNotaDataGridView.CurrentCell.RowIndex).Cells("LIQUIDO").Value =
                                Convert.ToDecimal(Publicas.objAUX.FormatDec("0,00", ProPublicas.iCasasVlr, True))
                            ' The current row goes back to the CFOP held in _sCfop, then
                            ' RefreshEdit redraws the cell's editing control with that value.
                            ProdutoNotaDataGridView.Rows(ProdutoNotaDataGridView.CurrentCell.RowIndex).Cells("CFOP").Value = _sCfop
                            ProdutoNotaDataGridView.Rows(ProdutoNotaDataGridView.CurrentCell.RowIndex).Cells("CFOP").Dispose()
                            ProdutoNotaDataGridView.RefreshEdit()
                            _sCfop = String.Empty
                            _bGridCfop = False
                        Else
                            ProdutoNotaDataGridView.Rows(ProdutoNotaDataGridView.CurrentCell.RowIndex).Cells("CFOP").Value = _sCfop
                            ProdutoNotaDataGridView.Rows(ProdutoNotaDataGridView.CurrentCell.RowIndex).Cells("CFOP").Dispose()
                            ProdutoNotaDataGridView.RefreshEdit()
                            _sCfop = String.Empty
                            _bGridCfop = False
                        End If
                    ElseIf _bGridCfop Then
                        _bGridCfop = False
                    End If
                End If
            End If
            ' Set after every branch, including when no column matched, as long as nothing threw.
            _hasSelection = True
            _iPosicao = 0
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Cell Leave", MessageBoxButtons.OK, MessageBoxIcon.Hand,
                            MessageBoxDefaultButton.Button1)
        End Try
    End Sub

#Region "Eventos"

    ''' <summary>
    ''' Refreshes the note data for whichever row becomes current.
    ''' </summary>
    Private Sub ProdutoNotaDataGridView_SelectionChanged(sender As Object, e As EventArgs) _
        Handles ProdutoNotaDataGridView.SelectionChanged
        Dim iRow As Integer = -1
        Try
            ' One-shot initial focus: the flag is set before CurrentCell is changed, because that
            ' assignment raises SelectionChanged again and the re-entered call must skip this
            ' block.
            If Not _cfopSearched Then
                _cfopSearched = True
                ProdutoNotaDataGridView.Rows(_iRows).Cells("CFOP").Selected = True
                ProdutoNotaDataGridView.CurrentCell = ProdutoNotaDataGridView.Rows(_iRows).Cells("CFOP")
            End If
            iRow = ProdutoNotaDataGridView.CurrentRow.Index
            ' AtualizaGridNota runs only while the grid is enabled, although the CFOP focus above
            ' is applied either way.
            If ProdutoNotaDataGridView.Enabled Then
                AtualizaGridNota(iRow)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ProdutoNotaDataGridView_SelectionChanged", MessageBoxButtons.OK,
                            MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

#End Region

#Region "Metodos"

    ''' <summary>
    ''' Errors raised while closing, for example by closing handlers, are shown instead of
    ''' propagating.
    ''' </summary>
    Private Sub Sair()
        Try
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Each state combo is filled from the UF table, and a blank item is appended at the end so the
    ''' user can choose no state.
    ''' </summary>
    Private Sub FillUfComboBoxes()
        Try
            ProPublicas.FillCombo(UFComboBox, "UF", True, "", Nothing)
            UFComboBox.Items.Add("")
            ProPublicas.FillCombo(UfVeiculoComboBox, "UF", True, "", Nothing)
            UfVeiculoComboBox.Items.Add("")
            ProPublicas.FillCombo(UfEndComboBox, "UF", True, "", Nothing)
            UfEndComboBox.Items.Add("")
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Uf", MessageBoxButtons.OK, MessageBoxIcon.Error,
                            MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Compares grid rows with _dtNotaProd by position and returns True if any received quantity
    ''' differs or the row counts differ. dtAux must come in without these five columns, otherwise
    ''' Columns.Add throws on the duplicate name and the method returns False.
    ''' </summary>
    Private Function VerAlteracao(ByRef dtAux As DataTable) As Boolean
        Dim dQtdeLida As Decimal = 0
        Dim sMovimento As String = String.Empty
        Try
            VerAlteracao = False
            dtAux.Columns.Add("CODIGO")
            dtAux.Columns.Add("RECEBIDO")
            dtAux.Columns.Add("ISEQ")
            dtAux.Columns.Add("QTDE")
            dtAux.Columns.Add("MOVIMENTACAO")
            For iContador = 0 To ProdutoNotaDataGridView.Rows.Count - 1
                ' Stops once the grid has more rows than the stored table; the extra grid rows are
                ' handled after the loop.
                If _dtNotaProd.Rows.Count <= iContador Then Exit For
                If _dtNotaProd.Rows(iContador)("QTD_PEDIDO") <> ProdutoNotaDataGridView.Rows(iContador).Cells("RECEBIDO").Value Then
                    VerAlteracao = True
                    ' Difference = grid received − stored QTD_PEDIDO. Negative is recorded as
                    ' movement S and positive as E. Example: stored 10 and grid 7 gives −3, S;
                    ' grid 12 gives 2, E. Zero cannot reach here because only rows that differ are
                    ' added.
                    dQtdeLida = ProdutoNotaDataGridView.Rows(iContador).Cells("RECEBIDO").Value - _dtNotaProd.Rows(iContador)("QTD_PEDIDO")
                    If dQtdeLida < 0 Then
                        sMovimento = "S"
                    Else
                        sMovimento = "E"
                    End If
                    dtAux.Rows.Add(ProdutoNotaDataGridView.Rows(iContador).Cells("CODIGO").Value,
                                   ProdutoNotaDataGridView.Rows(iContador).Cells("RECEBIDO").Value,
                                   ProdutoNotaDataGridView.Rows(iContador).Cells("ORDEM").Value,
                                   dQtdeLida, sMovimento)
                End If
            Next
            ' Grid rows beyond the stored table are added with quantity 0 and movement E. When the
            ' grid has fewer rows, this loop runs zero times but the result is still True.
            If ProdutoNotaDataGridView.Rows.Count <> _dtNotaProd.Rows.Count Then
                VerAlteracao = True
                For iContador = _dtNotaProd.Rows.Count To ProdutoNotaDataGridView.Rows.Count - 1
                    dtAux.Rows.Add(ProdutoNotaDataGridView.Rows(iContador).Cells("CODIGO").Value,
                                   ProdutoNotaDataGridView.Rows(iContador).Cells("RECEBIDO").Value,
                                   ProdutoNotaDataGridView.Rows(iContador).Cells("ORDEM").Value,
                                   0, "E")
                Next
            End If
        Catch ex As Exception
            ' On error the result is False, but any rows already added to dtAux stay there.
            VerAlteracao = False
            MessageBox.Show(Me, ex.Message, "Erro VerAlteracao", MessageBoxButtons.OK, MessageBoxIcon.Hand,
                            MessageBoxDefaultButton.Button1)
        End Try
    End Function

    Private Function VerificaCFOP() As Boolean
        Try
            VerificaCFOP = False
            For iContador = 0 To ProdutoNotaDataGridView.Rows.Count - 1
            Next
        Catch ex As Exception
            VerificaCFOP = False
            MessageBox.Show(Me, ex.Message, "Erro VerificaCFOP", MessageBoxButtons.OK, MessageBoxIcon.Hand,
                            MessageBoxDefaultButton.Button1)
        End Try
    End Function

    ''' <summary>
    ''' With iRow ≥ 0, returns True when some other row (not iRow) has the same trimmed product code
    ''' and CFOP. Without iRow, any matching row counts, including the row the values came from.
    ''' Errors return False.
    ''' </summary>
    Private Function VerificaCfopB(sCodProd As String, sCfop As String, Optional iRow As Integer = -1) As Boolean
        Dim bRow As Boolean = (iRow >= 0)
        Try
            VerificaCfopB = False
            For iContador = 0 To ProdutoNotaDataGridView.Rows.Count - 1
                If bRow Then
                    If Trim(sCodProd) <> Trim(ProdutoNotaDataGridView.Rows(iContador).Cells("CODIGO").Value) _
                        OrElse Trim(sCfop) <> Trim(ProdutoNotaDataGridView.Rows(iContador).Cells("CFOP").Value) _
                        OrElse iRow = iContador Then
                        Continue For
                    End If
                    VerificaCfopB = True
                    Exit For
                ElseIf Trim(sCodProd) = Trim(ProdutoNotaDataGridView.Rows(iContador).Cells("CODIGO").Value) _
                    AndAlso Trim(sCfop) = Trim(ProdutoNotaDataGridView.Rows(iContador).Cells("CFOP").Value) Then
                    VerificaCfopB = True
                    Exit For
                End If
            Next
        Catch ex As Exception
            VerificaCfopB = False
            MessageBox.Show(Me, ex.Message, "Erro VerificaCfop", MessageBoxButtons.OK, MessageBoxIcon.Hand,
                            MessageBoxDefaultButton.Button1)
        End Try
    End Function

    ''' <summary>
    ''' Same search as VerificaCfopB, but it returns the index of the first matching row, or −1 when
    ''' there is none or an error occurs.
    ''' </summary>
    Private Function VerificaCfopI(sCodProd As String, sCfop As String, Optional iRow As Integer = -1) As Integer
        Dim bRow As Boolean = (iRow >= 0)
        Try
            VerificaCfopI = -1
            For iContador = 0 To ProdutoNotaDataGridView.Rows.Count - 1
                If bRow Then
                    If Trim(sCodProd) <> Trim(ProdutoNotaDataGridView.Rows(iContador).Cells("CODIGO").Value) _
                        OrElse Trim(sCfop) <> Trim(ProdutoNotaDataGridView.Rows(iContador).Cells("CFOP").Value) _
                        OrElse iRow = iContador Then
                        Continue For
                    End If
                    VerificaCfopI = iContador
                    Exit For
                ElseIf Trim(sCodProd) = Trim(ProdutoNotaDataGridView.Rows(iContador).Cells("CODIGO").Value) _
                    AndAlso Trim(sCfop) = Trim(ProdutoNotaDataGridView.Rows(iContador).Cells("CFOP").Value) Then
                    VerificaCfopI = iContador
                    Exit For
                End If
            Next
        Catch ex As Exception
            VerificaCfopI = -1
            MessageBox.Show(Me, ex.Message, "Erro VerificaCfopI", MessageBoxButtons.OK, MessageBoxIcon.Hand,
                            MessageBoxDefaultButton.Button1)
        End Try
    End Function

    ''' <summary>
    ''' Sums net value and ICMS over every row, and substitution only for rows whose tax code is F.
    ''' It compares the result with the note total, shows the summary, and returns the button the
    ''' user picked.
    ''' </summary>
    Private Function VerificaInformacao() As DialogResult
        Dim dProdutos As Decimal = 0
        Dim dSubstituicao As Decimal = 0
        Dim dLiquido As Decimal = 0
        Dim dIcms As Decimal = 0
        Dim dDiferenca As Decimal = 0
        Dim sMsg As SMessages = New SMessages()
        Dim sMes As String = New String(String.Empty)

        Try
            'Todas as Linhas da nota
            For iContador = 0 To ProdutoNotaDataGridView.Rows.Count - 1
                dLiquido += ProdutoNotaDataGridView.Rows(iContador).Cells("LIQUIDO").Value
                If Trim(ProPublicas.GetCodTab(ProdutoNotaDataGridView.Rows(iContador).Cells("TRIBUTADO").Value,
                                              "TRIBUTACAO", "", Nothing)) = "F" Then
                    dSubstituicao += ProdutoNotaDataGridView.Rows(iContador).Cells("SUBSTITUICAO").Value
                End If
                dIcms += ProdutoNotaDataGridView.Rows(iContador).Cells("ICMS").Value
            Next
            ' If the note has both a total and a header substitution, the header substitution
            ' replaces the line sum, and other charges plus freight are added. With a total but no
            ' header substitution, the line sum is used with other charges and freight. With no
            ' total, only the lines count. Example: total 1000, net 900, header substitution 50,
            ' other 20, freight 10 gives 980, so the difference is 20.
            If _strNota.dTotal > 0 AndAlso _strNota.dSubstituicao > 0 Then
                dDiferenca = dLiquido + dProdutos + _strNota.dSubstituicao + _strNota.dOutros + _strNota.dFrete
                dSubstituicao = _strNota.dSubstituicao
            ElseIf _strNota.dTotal > 0 AndAlso _strNota.dSubstituicao = 0 Then
                dDiferenca = dLiquido + dProdutos + dSubstituicao + _strNota.dOutros + _strNota.dFrete
            Else
                dDiferenca = dLiquido + dProdutos + dSubstituicao
            End If
            ' Positive when the note total exceeds the computed lines, negative when the lines
            ' exceed it.
            dDiferenca = _strNota.dTotal - dDiferenca
            sMes = "Nota R$" & Publicas.objAUX.FormatDec(CStr(_strNota.dTotal), 2, True) &
                   ", Produto + Substituição/Ipi/Outros R$"
            sMes += Publicas.objAUX.FormatDec(CStr(dLiquido + dSubstituicao + dProdutos + _strNota.dOutros + _strNota.dFrete), 2, True)
            sMes = sMes & vbNewLine & " Diferença R$" & Publicas.objAUX.FormatDec(CStr(dDiferenca), 2, True) &
                   " - icms " & Publicas.objAUX.FormatDec(CStr(dIcms), 2, True)
            ' The three-button dialog (Acerta, OK, Cancela) returns the caller's choice. Any error
            ' returns DialogResult.None.
            VerificaInformacao = sMsg.SvMsgBox("Atenção", sMes, MessageBoxIcon.Information, 3 & ";" & 1 & ";" & 2 & ";",
                                               "Acerta;OK;Cancela", Me, DialogResult.None,
                                               ContentAlignment.MiddleCenter)
        Catch ex As Exception
            VerificaInformacao = DialogResult.None
            MessageBox.Show(Me, ex.Message, "Erro Verifica Informação", MessageBoxButtons.OK, MessageBoxIcon.Hand,
                            MessageBoxDefaultButton.Button1)
        End Try
    End Function

#End Region

End Class
