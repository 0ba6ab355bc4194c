' Keeps the FormInv001 inventory grid in step with the quantity, minimum and demand text boxes. It
' totals the informed and difference values into labels and writes counted products and their
' batches to a semicolon-separated backup file. Desenhar builds the grid columns that the other
' routines read through Colunas. AtualizaGrid edits only the current row, while AtualizaTotais
' recomputes over every row. BuscaLote and CarregaPagina share _oCommando, so each clears its
' parameters before querying through THGenericReadSql. Most routines report errors in a message
' box, while Backup and FinalizaInv wrap and rethrow them to their caller.
Imports Auxiliares.Publicas
Imports Almevik.ProPublicas

Partial Public Class FormInv001
    Inherits System.Windows.Forms.Form

#Region "Declarações Compartilhadas"

#End Region


#Region "Rotinas Compartilhadas"

#Region "Private Sub AtualizaGrid"
    ''' <summary>
    ''' Copies the text-box values into the current grid row. When _bDiferenca is set, it also
    ''' recomputes the difference and final quantities. Passing bQtd = True skips the VerificaQtd
    ''' check, and with False the row is left untouched unless VerificaQtd returns True. An empty
    ''' grid makes the call a no-op.
    ''' </summary>
    Private Sub AtualizaGrid(ByVal bQtd As Boolean)
        Try
            ' A lone comma is replaced by 0 so FormatDec and the later comparisons get a number
            ' instead of a bare decimal separator.
            If QtdTextBox.Text = "," Then QtdTextBox.Text = 0

            If Not bQtd Then
                If VerificaQtd() = False Then Exit Sub
            End If

            If ProdutoDataGridView.RowCount > 0 Then
                ' Every later step reads QTD_INFORMADA back from the cell, so it must be written
                ' first.
                ProdutoDataGridView.CurrentRow.Cells(Colunas.QTD_INFORMADA).Value = objAUX.FormatDec(QtdTextBox.Text, iCasasQtd, True)
                If _bDiferenca Then
                    With ProdutoDataGridView.CurrentRow
                        Dim dDiferenca As Decimal
                        Dim dFinal As Decimal
                        ' The previous stock is refreshed from QTD_ESTOQUE only for a positive
                        ' count. With a zero count, QTD_ESTOQUE_ANT keeps its earlier value.
                        If .Cells(Colunas.QTD_INFORMADA).Value > 0 Then
                            .Cells(Colunas.QTD_ESTOQUE_ANT).Value = objAUX.FormatDec(.Cells(Colunas.QTD_ESTOQUE).Value, iCasasQtd, True)
                        End If
                        ' Worked example: informed 10 and stock 7 give previous 7, difference 10 -
                        ' 7 = 3 and final 3 + 7 = 10. With informed 0 and a previous 7 already
                        ' stored, the difference is -7 and the final is 0 when the stock is still
                        ' 7.
                        dDiferenca = .Cells(Colunas.QTD_INFORMADA).Value - .Cells(Colunas.QTD_ESTOQUE_ANT).Value
                        dFinal = dDiferenca + .Cells(Colunas.QTD_ESTOQUE).Value
                        .Cells(Colunas.QTD_DIFERENCA).Value = objAUX.FormatDec(dDiferenca, iCasasQtd, True)
                        .Cells(Colunas.QTD_FINAL).Value = objAUX.FormatDec(dFinal, iCasasQtd, True)
                        ' Moving the current cell to QTD_FINAL puts the computed result in view
                        ' after each entry.
                        ProdutoDataGridView.CurrentCell = .Cells(Colunas.QTD_FINAL)
                    End With
                End If
                'Para otimizar o tempo de atualização só atualiza as demais colunas se valor estiver diferente
                If ProdutoDataGridView.CurrentRow.Cells(Colunas.QTD_ESTOQUE_MINIMO).Value <> MinTextBox.Text Then
                    ProdutoDataGridView.CurrentRow.Cells(Colunas.QTD_ESTOQUE_MINIMO).Value = objAUX.FormatDec(MinTextBox.Text, iCasasQtd, True)
                End If
                If ProdutoDataGridView.CurrentRow.Cells(Colunas.QTA_DEMANDA_INFORMADA).Value <> DemTextBox.Text Then
                    ProdutoDataGridView.CurrentRow.Cells(Colunas.QTA_DEMANDA_INFORMADA).Value = objAUX.FormatDec(DemTextBox.Text, iCasasQtd, True)
                End If

            End If

        Catch ex As Exception
            ' Errors are only shown, so any cells already written before the failure stay changed.
            MessageBox.Show(Me, ex.Message, "Erro AtualizaGrid", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
#End Region

#Region "Private Sub AtualizaTotais"
    ''' <summary>
    ''' Recomputes both totals from scratch on each call, summing over every grid row, not just the
    ''' edited one.
    ''' </summary>
    Private Sub AtualizaTotais()
        Dim dTotCatalogo As Decimal = 0
        Dim dTotEstoque As Decimal = 0
        Try
            For iCont As Integer = 0 To ProdutoDataGridView.Rows.Count - 1
                Dim oRow As DataGridViewRow
                oRow = ProdutoDataGridView.Rows(iCont)
                ' Convert.ToDecimal turns a Nothing cell into 0, so rows without a difference add
                ' nothing. A value that cannot be converted aborts the loop, and both labels keep
                ' their old text.
                dTotEstoque += Convert.ToDecimal(oRow.Cells(Colunas.QTD_DIFERENCA).Value) * Convert.ToDecimal(oRow.Cells(Colunas.VLR_VENDA).Value)
                ' Worked example: rows (informed 2, difference -1, price 5) and (informed 3,
                ' difference 3, price 10) give an informed total of 10 + 30 = 40 and a difference
                ' total of -5 + 30 = 25.
                dTotCatalogo += Convert.ToDecimal(oRow.Cells(Colunas.QTD_INFORMADA).Value) * Convert.ToDecimal(oRow.Cells(Colunas.VLR_VENDA).Value)
            Next
            VlrInformadoLabel.Text = objAUX.FormatDec(dTotCatalogo, iCasasVlr, True)
            VlrDiferencaLabel.Text = objAUX.FormatDec(dTotEstoque, iCasasVlr, True)

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro AtualizaTotais", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
#End Region

#Region "Private Sub Backup"
    ''' <summary>
    ''' Serialises counted products into "01;code;qty;" lines, each followed by one
    ''' "02;code;batch;qty;expiry;manufacture;" line per batch row. It writes them to a .BKP file
    ''' and copies that file to a second name. Nothing is written when the grid is empty or no row
    ''' qualifies.
    ''' </summary>
    Private Sub Backup()
        Dim sTexto As New String(String.Empty)
        Dim sArquivo As New String(String.Empty)
        Dim sArqBackup As New String(String.Empty)
        Dim sNomeArquivo As New String(String.Empty)
        Dim objWriter As System.IO.StreamWriter = Nothing
        Dim dsDadosLote As New DataSet
        Dim dt As New DataTable

        Try
            If ProdutoDataGridView.Rows.Count > 0 Then

                ' Batches are read from a DataSet.Copy of _dsLote, which duplicates its tables and
                ' rows, taken once for the whole loop.
                dsDadosLote = _dsLote.Copy

                For iCont As Integer = 0 To ProdutoDataGridView.Rows.Count - 1
                    ' Whether the SEL cell of the first row is visible picks the mode for every
                    ' row. In selection mode a row also needs its SEL box ticked, besides a
                    ' positive count.
                    If ProdutoDataGridView.Rows(0).Cells(Colunas.SEL).Visible = True Then
                        If ProdutoDataGridView.Rows(iCont).Cells(Colunas.QTD_INFORMADA).Value > 0 AndAlso ProdutoDataGridView.Rows(iCont).Cells(Colunas.SEL).Value Then
                            sTexto &= "01;"
                            sTexto += ProdutoDataGridView.Rows(iCont).Cells(Colunas.COD_PRODUTO).Value.ToString.Trim + ";"
                            sTexto += Convert.ToDecimal(ProdutoDataGridView.Rows(iCont).Cells(Colunas.QTD_INFORMADA).Value) & ";" & ControlChars.CrLf
                            ' Errors while reading batches are passed on, so no backup file is
                            ' written from partial batch lines.
                                ' Batch tables are looked up by the trimmed product code. A
                                ' product with no table gets only its "01" line.
                                If dsDadosLote.Tables.IndexOf(ProdutoDataGridView.Rows(iCont).Cells(Colunas.COD_PRODUTO).Value.ToString.Trim) >= 0 Then
                                    ' dt is reassigned for each product that has a batch table, so
                                    ' it always holds the current product's batches.
                                    dt = dsDadosLote.Tables(ProdutoDataGridView.Rows(iCont).Cells(Colunas.COD_PRODUTO).Value.ToString.Trim)
                                    For iCont1 As Integer = 0 To dt.Rows.Count - 1
                                        sTexto &= "02;"
                                        sTexto += ProdutoDataGridView.Rows(iCont).Cells(Colunas.COD_PRODUTO).Value.ToString.Trim + ";"
                                        sTexto += dt.Rows(iCont1)("LOTE").ToString & ";"
                                        sTexto += Convert.ToDecimal(dt.Rows(iCont1)("QTD")) & ";"
                                        ' Both dates pass through _oData.CToS before being
                                        ' written, while batch and quantity are written as plain
                                        ' text.
                                        sTexto += _oData.CToS(dt.Rows(iCont1)("VENCIMENTO").ToString) & ";"
                                        sTexto += _oData.CToS(dt.Rows(iCont1)("FABRICACAO").ToString) & ";" & ControlChars.CrLf
                                    Next
                                End If
                        End If
                    Else
                        ' Without the selection column, every row with a positive count is
                        ' exported, followed by the same batch lines as above.
                        If ProdutoDataGridView.Rows(iCont).Cells(Colunas.QTD_INFORMADA).Value > 0 Then
                            sTexto &= "01;"
                            sTexto += ProdutoDataGridView.Rows(iCont).Cells(Colunas.COD_PRODUTO).Value.ToString.Trim + ";"
                            sTexto += Convert.ToDecimal(ProdutoDataGridView.Rows(iCont).Cells(Colunas.QTD_INFORMADA).Value) & ";" & ControlChars.CrLf
                                If dsDadosLote.Tables.IndexOf(ProdutoDataGridView.Rows(iCont).Cells(Colunas.COD_PRODUTO).Value.ToString.Trim) >= 0 Then
                                    dt = dsDadosLote.Tables(ProdutoDataGridView.Rows(iCont).Cells(Colunas.COD_PRODUTO).Value.ToString.Trim)
                                    For iCont1 As Integer = 0 To dt.Rows.Count - 1
                                        sTexto &= "02;"
                                        sTexto += ProdutoDataGridView.Rows(iCont).Cells(Colunas.COD_PRODUTO).Value.ToString.Trim + ";"
                                        sTexto += dt.Rows(iCont1)("LOTE").ToString & ";"
                                        sTexto += Convert.ToDecimal(dt.Rows(iCont1)("QTD")) & ";"
                                        sTexto += _oData.CToS(dt.Rows(iCont1)("VENCIMENTO").ToString) & ";"
                                        sTexto += _oData.CToS(dt.Rows(iCont1)("FABRICACAO").ToString) & ";" & ControlChars.CrLf
                                    Next
                                End If
                        End If
                    End If

                Next

                ' The file names depend on the mode. Example: with _sNroInv "12", _iPage 3 and no
                ' selection column, the files are INV123.BKP and INV12.3 in the current directory.
                ' Selection mode inserts sUser before ".BKP" and before the dot.
                If sTexto <> String.Empty Then
                    If ProdutoDataGridView.Rows(0).Cells(Colunas.SEL).Visible = True Then
                        sArquivo = CurDir() & "\INV" & _sNroInv & _iPage & sUser & ".BKP"
                        sArqBackup = CurDir() & "\INV" & _sNroInv & sUser & "." & _iPage
                    Else
                        sArquivo = CurDir() & "\INV" & _sNroInv & _iPage & ".BKP"
                        sArqBackup = CurDir() & "\INV" & _sNroInv & "." & _iPage
                    End If

                    ' Any earlier backup for the same inventory and page is deleted, so the file
                    ' holds only this run's lines.
                    If System.IO.File.Exists(sArquivo) Then
                        System.IO.File.Delete(sArquivo)
                    End If
                    ' The text is written with the system default encoding. WriteLine adds one
                    ' more line break after the final CrLf already in sTexto.
                    objWriter = New System.IO.StreamWriter(New System.IO.FileStream(sArquivo, IO.FileMode.OpenOrCreate), System.Text.Encoding.Default)
                    objWriter.WriteLine(sTexto)
                    objWriter.Close()

                    ' File.Copy does not overwrite by default, so the old copy must be removed
                    ' first or the copy would fail.
                    If System.IO.File.Exists(sArqBackup) Then
                        System.IO.File.Delete(sArqBackup)
                    End If
                    ' The copy is made only after the writer is closed, so it holds the complete
                    ' text.
                    System.IO.File.Copy(sArquivo, sArqBackup)
                End If
            End If

        Catch ex As Exception
            ' The error is rethrown with a "Erro Backup" prefix instead of being shown, so the
            ' caller decides how to report it.
            Throw New Exception("Erro Backup" & ControlChars.CrLf & ex.Message)
        Finally
            ' The writer is closed here as well so a failure between opening and closing does not
            ' leave the file locked.
            If Not objWriter Is Nothing Then objWriter.Close()
        End Try

    End Sub
#End Region

#Region "Private Sub BuscaLote"
    ''' <summary>
    ''' Returns, through its ByRef arguments, the total batch quantity for a product in _sCodLoja
    ''' and a text listing with one padded line per batch. Both outputs are reset first, so a failed
    ''' or empty query yields 0 and an empty string.
    ''' </summary>
    Private Sub BuscaLote(ByVal sCodProduto As String, ByRef dLoteTotal As Decimal, ByRef sLote As String)
        Dim dt As New DataTable
        Try
            sLote = String.Empty
            dLoteTotal = 0

            _oCommando.CommandText = SQLCommandClass.SelectLote
            With _oCommando.Parameters
                ' _oCommando is shared with other queries, so its parameters are cleared before
                ' this query's two are added.
                .Clear()
                .AddWithValue("@CODLOJA", _sCodLoja)
                .AddWithValue("@CODPRODUTO", sCodProduto)
            End With

            If THGenericReadSql(dt, _oCommando, "Lote", Nothing, True) Then
                For iCont As Integer = 0 To dt.Rows.Count - 1
                    With dt.Rows(iCont)
                        ' The running total adds each row's QTA_LOTE. Example: batches of 4 and 6
                        ' give dLoteTotal = 10 and two listing lines.
                        dLoteTotal += .Item("QTA_LOTE")
                        ' Each line is batch number at width 14, a space, the expiry date
                        ' formatted by _oData.DToC at width 41, then the quantity at width 12. All
                        ' widths go to objSTR.PadL with a space filler.
                        sLote &= objSTR.PadL(.Item("NRO_LOTE").ToString, 14, " ") & Space(1) &
                        objSTR.PadL(_oData.DToC(CDate(.Item("DTA_VENCIMENTO").ToString)), 41, " ") &
                        objSTR.PadL(.Item("QTA_LOTE").ToString, 12, " ") & ControlChars.CrLf
                    End With
                Next
            End If

        Catch ex As Exception
            ' An error midway leaves the outputs holding whatever was added before it.
            MessageBox.Show(Me, ex.Message, "Erro BuscaLote", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
#End Region

#Region "Private Sub CarregaPagina"
    ''' <summary>
    ''' Refills PaginaComboBox with the page numbers of the inventory typed in CatalogoTextBox
    ''' (trimmed) for _sCodLoja.
    ''' </summary>
    Private Sub CarregaPagina()
        Dim dt As New DataTable

        Try
            ' The list is cleared first, so a failed query leaves it empty and keeps the combo's
            ' current Enabled state.
            PaginaComboBox.Items.Clear()

            _oCommando.CommandText = SQLCommandClass.SelectPageInventario
            With _oCommando.Parameters
                .Clear()
                .AddWithValue("@CODLOJA", _sCodLoja)
                .AddWithValue("@NROINVENTARIO", Trim(CatalogoTextBox.Text))
            End With

            If THGenericReadSql(dt, _oCommando, "Pagina", Nothing, True) Then
                For iCont As Integer = 0 To dt.Rows.Count - 1
                    ' The first null page number disables the combo and stops. Pages already added
                    ' stay in the list, and the Enabled = True line below is not reached.
                    If dt.Rows(iCont).Item("NRO_PAGINA") Is DBNull.Value Then
                        PaginaComboBox.Enabled = False
                        Exit Sub
                    End If
                    PaginaComboBox.Items.Add(dt.Rows(iCont).Item("NRO_PAGINA"))
                Next
                ' When the query succeeds with no rows, the combo is enabled with an empty list.
                PaginaComboBox.Enabled = True
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro CarregaPagina", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
#End Region

#Region "Private Sub Desenhar"
    ''' <summary>
    ''' Adds every grid column once, in a fixed order. That order sets each column's index, so
    ''' inserting or moving a column shifts the index of every column after it. bMultiplo together
    ''' with _bFechaInv decides whether the selection column shows.
    ''' </summary>
    Private Sub Desenhar(ByVal bMultiplo As Boolean)
        Dim ColunaChk As New DataGridViewCheckBoxColumn
        Try
            ColunaChk.TrueValue = True
            ColunaChk.FalseValue = False
            ColunaChk.Name = "CHK"
            ColunaChk.HeaderText = "S"
            ' Width is given as a string. It is converted to the integer 20, which matches the 20
            ' taken from Descricao below.
            ColunaChk.Width = "20"

            With ProdutoDataGridView
                .Columns.Add("Codigo", "Código")
                .Columns("Codigo").Width = 130

                .Columns.Add("Descricao", "Descrição")
                .Columns("Descricao").Width = 250

                .Columns.Add("Fabricante", "Fabricante")

                .Columns.Add("Atributo1", "Atributo1")
                .Columns("Atributo1").Visible = False

                .Columns.Add("Atributo2", "Atributo2")
                .Columns("Atributo2").Visible = False

                .Columns.Add("Endereco", "Endereço")
                .Columns("Endereco").Visible = False

                .Columns.Add("QTD_INFORMADA", "Digitado")
                .Columns("QTD_INFORMADA").ValueType = GetType(Decimal)
                .Columns("QTD_INFORMADA").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight

                .Columns.Add("Estoque", "Est. Ant")
                .Columns("Estoque").ValueType = GetType(Decimal)
                .Columns("Estoque").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                ' The previous-stock column is shown only when both _bFechaInv and _bDiferenca are
                ' set.
                If Not _bFechaInv OrElse Not _bDiferenca Then .Columns("Estoque").Visible = False

                ' The catalogue total labels follow _bFechaInv alone, independent of the
                ' difference mode.
                TotCatLabel.Visible = _bFechaInv
                VlrEstoqueLabel.Visible = _bFechaInv

                .Columns.Add("Status", "S")
                .Columns("Status").Visible = False

                .Columns.Add("DIF_QUANTIDADE", "Diferença")
                .Columns("DIF_QUANTIDADE").ValueType = GetType(Decimal)
                .Columns("DIF_QUANTIDADE").Width = 90
                .Columns("DIF_QUANTIDADE").Visible = _bDiferenca
                .Columns("DIF_QUANTIDADE").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight

                .Columns.Add("NROSEQ", "NROSEQ")
                .Columns("NROSEQ").ValueType = GetType(Integer)
                .Columns("NROSEQ").Visible = False

                .Columns.Add("QTAESTOQUEATUAL", "Est. Atual")
                .Columns("QTAESTOQUEATUAL").ValueType = GetType(Decimal)
                .Columns("QTAESTOQUEATUAL").Visible = True
                .Columns("QTAESTOQUEATUAL").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight

                .Columns.Add("QTAESTOQUEMINIMO", "QTAESTOQUEMINIMO")
                .Columns("QTAESTOQUEMINIMO").ValueType = GetType(Decimal)
                .Columns("QTAESTOQUEMINIMO").Visible = False

                .Columns.Add("QTADEMANDAINFORMADA", "QTADEMANDAINFORMADA")
                .Columns("QTADEMANDAINFORMADA").ValueType = GetType(Decimal)
                .Columns("QTADEMANDAINFORMADA").Visible = False

                .Columns.Add("VALORVENDA", "VALORVENDA")
                .Columns("VALORVENDA").ValueType = GetType(Decimal)
                .Columns("VALORVENDA").Visible = False

                .Columns.Add("VALORCOMPRA", "VALORCOMPRA")
                .Columns("VALORCOMPRA").ValueType = GetType(Decimal)
                .Columns("VALORCOMPRA").Visible = False

                .Columns.Add("VALORPMU", "VALORPMU")
                .Columns("VALORPMU").ValueType = GetType(Decimal)
                .Columns("VALORPMU").Visible = False

                .Columns.Add("QTDEMBALAGEM", "QTDEMBALAGEM")
                .Columns("QTDEMBALAGEM").ValueType = GetType(Decimal)
                .Columns("QTDEMBALAGEM").Visible = False

                .Columns.Add("DSCCLASSIFICACAO", "DSCCLASSIFICACAO")
                .Columns("DSCCLASSIFICACAO").Visible = False

                .Columns.Add("CODUNIDADE", "CODUNIDADE")
                .Columns("CODUNIDADE").Visible = False

                .Columns.Add("IDECFOP", "IDECFOP")
                .Columns("IDECFOP").Visible = False

                .Columns.Add("VLRIPI", "VLRIPI")
                .Columns("VLRIPI").ValueType = GetType(Decimal)
                .Columns("VLRIPI").Visible = False

                .Columns.Add("CODTRIBUTACAO", "CODTRIBUTACAO")
                .Columns("CODTRIBUTACAO").Visible = False

                .Columns.Add("CODSITUACAO", "CODSITUACAO")
                .Columns("CODSITUACAO").ValueType = GetType(Decimal)
                .Columns("CODSITUACAO").Visible = False

                .Columns.Add("PERTRIBUTACAO", "PERTRIBUTACAO")
                .Columns("PERTRIBUTACAO").ValueType = GetType(Decimal)
                .Columns("PERTRIBUTACAO").Visible = False

                .Columns.Add("PERSITUACAO", "PERSITUACAO")
                .Columns("PERSITUACAO").ValueType = GetType(Decimal)
                .Columns("PERSITUACAO").Visible = False

                .Columns.Add("CODMVA", "CODMVA")
                .Columns("CODMVA").Visible = False

                .Columns.Add("CODORIGEM", "CODORIGEM")
                .Columns("CODORIGEM").Visible = False

                .Columns.Add("CODCOFINS", "CODCOFINS")
                .Columns("CODCOFINS").Visible = False

                .Columns.Add("FLGCOFINS", "FLGCOFINS")
                .Columns("FLGCOFINS").Visible = False

                .Columns.Add("CODPIS", "CODPIS")
                .Columns("CODPIS").Visible = False

                .Columns.Add("FLGPIS", "FLGPIS")
                .Columns("FLGPIS").Visible = False

                .Columns.Add("FLGCONTROLE", "FLGCONTROLE")
                .Columns("FLGCONTROLE").Visible = False

                .Columns.Add("CODIGOINT", "CODIGOINT")
                .Columns("CODIGOINT").ValueType = GetType(Decimal)
                .Columns("CODIGOINT").Visible = False

                .Columns.Add("QTD_FINAL", "Final")
                .Columns("QTD_FINAL").ValueType = GetType(Decimal)
                .Columns("QTD_FINAL").Visible = _bDiferenca
                .Columns("QTD_FINAL").DefaultCellStyle.ForeColor = Color.Blue
                .Columns("QTD_FINAL").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight

                .Columns.Add("QTAESTOQUE", "QTAESTOQUE")
                .Columns("QTAESTOQUE").ValueType = GetType(Decimal)
                .Columns("QTAESTOQUE").Visible = False

                ' In difference mode, Fabricante, Estoque and QTD_INFORMADA shrink from
                ' 150/105/105 to 80/90/90. This frees room for the visible Diferença and Final
                ' columns.
                If _bDiferenca Then
                    .Columns("Fabricante").Width = 80
                    .Columns("Estoque").Width = 90
                    .Columns("QTD_INFORMADA").Width = 90
                Else
                    .Columns("Fabricante").Width = 150
                    .Columns("Estoque").Width = 105
                    .Columns("QTD_INFORMADA").Width = 105
                End If

                ' The checkbox column is added last, so it takes the highest index in the grid.
                .Columns.Add(ColunaChk)

                If bMultiplo AndAlso _bFechaInv Then
                    .Columns("CHK").Visible = True
                    With .Columns("Descricao")
                        ' When the checkbox column is visible, Descricao goes from 250 to 230 to
                        ' make room for it.
                        .Width -= 20
                    End With
                Else
                    .Columns("CHK").Visible = False
                End If

            End With
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Desenhar", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
#End Region

#Region "Private Sub FinalizaInv"
    ''' <summary>
    ''' Runs FinalizaInventario when bEstoque is True, otherwise SalvaProdInventario. Each is
    ''' wrapped in a _GravaPrd delegate and executed through Me.Invoke.
    ''' </summary>
    Private Sub FinalizaInv(ByVal bEstoque As Boolean)
        Try
            If bEstoque Then
                Dim d As New _GravaPrd(AddressOf FinalizaInventario)
                ' Control.Invoke runs the delegate on the form's UI thread and waits for it to
                ' finish. An exception raised inside comes back here and is rethrown with the
                ' "Erro FinalizaInv" prefix.
                Me.Invoke(d)
            Else
                Dim d As New _GravaPrd(AddressOf SalvaProdInventario)
                Me.Invoke(d)
            End If

        Catch ex As Exception
            Throw New Exception("Erro FinalizaInv" & ControlChars.CrLf & ex.Message)
        End Try
    End Sub
#End Region

#End Region

End Class
