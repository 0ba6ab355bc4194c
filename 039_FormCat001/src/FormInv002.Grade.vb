' Partial form code for an inventory count screen, built around a product grid whose column order
' is fixed by Desenhar and then read by index in AtualizaGrid, AtualizaTotais and Backup. Page and
' lot lookups go through the shared command object _oCommando and THGenericReadSql, each resetting
' its parameters before the query. The count typed for the current row feeds the difference and
' final-stock cells, and AtualizaTotais turns these into value totals. Backup writes the counted
' rows and their lots to a semicolon-separated file. FinalizaInv then runs either the closing or
' the saving routine through Invoke.
Imports System.IO

Imports Conexao.TConexao
Imports Conexao.StringConexao
Imports Auxiliares.FuncoesTexto
Imports Auxiliares.UtilData
Imports Auxiliares.Constantes
Imports Auxiliares.Mensagens
Imports Auxiliares.ViewReport
Imports Auxiliares.GenericFunctions
Imports Auxiliares.Publicas

Partial Public Class FormInv002
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills PaginaComboBox with the page numbers stored for this store and the inventory number
    ''' typed in CatalogoTextBox. The list is cleared first, so if the read does not return True the
    ''' combo stays empty and its Enabled state is left as it was. A read that returns True with no
    ''' rows still enables an empty combo.
    ''' </summary>
    Private Sub CarregaPagina()
        Try
            PaginaComboBox.Items.Clear()

            Dim oTable As New DataTable
            ' _oCommando is shared with BuscaLote, so its text and parameters are replaced on
            ' every call rather than added to.
            With _oCommando
                .CommandText = SQLCommandClass.SelectPageInventario
                With .Parameters
                    .Clear()
                    .AddWithValue("@CODLOJA", _sCodLoja)
                    .AddWithValue("@NROINVENTARIO", Trim(CatalogoTextBox.Text))
                End With
                If THGenericReadSql(oTable, _oCommando, "Pagina", Nothing, True) Then
                    For iLinha As Integer = 0 To oTable.Rows.Count - 1
                        ' A null page number disables the combo and stops the loop. Pages added
                        ' before that row stay in the list but cannot be picked.
                        If oTable.Rows(iLinha)("NRO_PAGINA") Is DBNull.Value Then
                            PaginaComboBox.Enabled = False
                            Exit Sub
                        End If
                        PaginaComboBox.Items.Add(oTable.Rows(iLinha)("NRO_PAGINA"))
                    Next
                    PaginaComboBox.Enabled = True
                End If
            End With
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro CarregaPagina", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Returns lot data through its two ByRef arguments: the sum of QTA_LOTE over all lots of the
    ''' product, and one fixed-width text line per lot. Both are reset at the start, so a product
    ''' with no lots yields 0 and an empty string. If an exception is raised partway through, the
    ''' values summed and appended before it are kept.
    ''' </summary>
    Private Sub BuscaLote(sCodProduto As String, ByRef dLoteTotal As Decimal, ByRef sLote As String)
        Dim oTable As New System.Data.DataTable
        Try
            sLote = String.Empty
            dLoteTotal = 0.00

            With _oCommando
                .CommandText = SQLCommandClass.SelectLote
                With .Parameters
                    .Clear()
                    .AddWithValue("@CODLOJA", _sCodLoja)
                    .AddWithValue("@CODPRODUTO", sCodProduto)
                End With
                If THGenericReadSql(oTable, _oCommando, "Lote", Nothing, True) Then
                    For iLinha As Integer = 0 To oTable.Rows.Count - 1
                        With oTable.Rows(iLinha)
                            ' For example, lots of 5 and 3.5 give dLoteTotal = 8.5.
                            dLoteTotal += .Item("QTA_LOTE")
                            ' Each line holds the lot number padded to 14 characters, one space,
                            ' the expiry date padded to 41, and the quantity padded to 12. It ends
                            ' with a newline, so the lines stack into columns.
                            sLote += objSTR.PadL(.Item("NRO_LOTE").ToString(), 14, " "c) & Space(1) _
                                    & objSTR.PadL(_oData.DToC(CDate(.Item("DTA_VENCIMENTO").ToString)), 41, " "c) _
                                    & objSTR.PadL(.Item("QTA_LOTE").ToString(), 12, " "c) & vbNewLine
                        End With
                    Next
                End If
            End With
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro BuscaLote", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Builds all grid columns in a fixed order, which gives them these indices: 0 Codigo, 6
    ''' QTD_INFORMADA, 7 Estoque, 9 DIF_QUANTIDADE, 12 QTAESTOQUEMINIMO, 13 QTADEMANDAINFORMADA, 14
    ''' VALORVENDA, 34 QTD_FINAL, 35 QTAESTOQUE, 36 CHK. Other methods in this class address cells
    ''' by these numbers, so inserting, removing or reordering a column here shifts every later
    ''' index they use.
    ''' </summary>
    Private Sub Desenhar(bMultiplo As Boolean)
        Dim oColunaCheck As New DataGridViewCheckBoxColumn
        Try
            oColunaCheck.TrueValue = True
            oColunaCheck.FalseValue = False
            oColunaCheck.Name = "CHK"
            oColunaCheck.HeaderText = "S"
            ' The string "20" is converted to the integer width when assigned.
            oColunaCheck.Width = "20"

            With ProdutoDataGridView
                .Columns.Add("Codigo", "Código")
                .Columns.Item("Codigo").Width = 130

                .Columns.Add("Descricao", "Descrição")
                .Columns.Item("Descricao").Width = 250

                .Columns.Add("Fabricante", "Fabricante")

                .Columns.Add("Atributo1", "Atributo1")
                .Columns.Item("Atributo1").Visible = False

                .Columns.Add("Atributo2", "Atributo2")
                .Columns.Item("Atributo2").Visible = False
                .Columns.Add("Endereco", "Endereço")
                .Columns.Item("Endereco").Visible = False

                .Columns.Add("QTD_INFORMADA", "Digitado")
                .Columns.Item("QTD_INFORMADA").ValueType = GetType(Decimal)
                .Columns.Item("QTD_INFORMADA").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight

                .Columns.Add("Estoque", "Est. Ant")
                .Columns.Item("Estoque").ValueType = GetType(Decimal)
                .Columns.Item("Estoque").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                ' The previous-stock column shows only when the inventory is being closed and
                ' differences are shown. Either flag being False hides it.
                If Not _bFechaInv OrElse Not _bDiferenca Then
                    .Columns.Item("Estoque").Visible = False
                End If
                ' The catalogue total and stock value labels follow _bFechaInv alone.
                TotCatLabel.Visible = _bFechaInv
                VlrEstoqueLabel.Visible = _bFechaInv

                .Columns.Add("Status", "S")
                .Columns.Item("Status").Visible = False
                .Columns.Add("DIF_QUANTIDADE", "Diferença")
                .Columns.Item("DIF_QUANTIDADE").ValueType = GetType(Decimal)
                .Columns.Item("DIF_QUANTIDADE").Width = 90
                .Columns.Item("DIF_QUANTIDADE").Visible = _bDiferenca
                .Columns.Item("DIF_QUANTIDADE").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight

                .Columns.Add("NROSEQ", "NROSEQ")
                .Columns.Item("NROSEQ").ValueType = GetType(Integer)
                .Columns.Item("NROSEQ").Visible = False

                .Columns.Add("QTAESTOQUEATUAL", "Est. Atual")
                .Columns.Item("QTAESTOQUEATUAL").ValueType = GetType(Decimal)
                .Columns.Item("QTAESTOQUEATUAL").Visible = True
                .Columns.Item("QTAESTOQUEATUAL").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight

                .Columns.Add("QTAESTOQUEMINIMO", "QTAESTOQUEMINIMO")
                .Columns.Item("QTAESTOQUEMINIMO").ValueType = GetType(Decimal)
                .Columns.Item("QTAESTOQUEMINIMO").Visible = False

                .Columns.Add("QTADEMANDAINFORMADA", "QTADEMANDAINFORMADA")
                .Columns.Item("QTADEMANDAINFORMADA").ValueType = GetType(Decimal)
                .Columns.Item("QTADEMANDAINFORMADA").Visible = False

                .Columns.Add("VALORVENDA", "VALORVENDA")
                .Columns.Item("VALORVENDA").ValueType = GetType(Decimal)
                .Columns.Item("VALORVENDA").Visible = False

                .Columns.Add("VALORCOMPRA", "VALORCOMPRA")
                .Columns.Item("VALORCOMPRA").ValueType = GetType(Decimal)
                .Columns.Item("VALORCOMPRA").Visible = False

                .Columns.Add("VALORPMU", "VALORPMU")
                .Columns.Item("VALORPMU").ValueType = GetType(Decimal)
                .Columns.Item("VALORPMU").Visible = False

                .Columns.Add("QTDEMBALAGEM", "QTDEMBALAGEM")
                .Columns.Item("QTDEMBALAGEM").ValueType = GetType(Decimal)
                .Columns.Item("QTDEMBALAGEM").Visible = False

                .Columns.Add("DSCCLASSIFICACAO", "DSCCLASSIFICACAO")
                .Columns.Item("DSCCLASSIFICACAO").Visible = False

                .Columns.Add("CODUNIDADE", "CODUNIDADE")
                .Columns.Item("CODUNIDADE").Visible = False

                .Columns.Add("IDECFOP", "IDECFOP")
                .Columns.Item("IDECFOP").Visible = False

                .Columns.Add("VLRIPI", "VLRIPI")
                .Columns.Item("VLRIPI").ValueType = GetType(Decimal)
                .Columns.Item("VLRIPI").Visible = False

                .Columns.Add("CODTRIBUTACAO", "CODTRIBUTACAO")
                .Columns.Item("CODTRIBUTACAO").Visible = False

                .Columns.Add("CODSITUACAO", "CODSITUACAO")
                .Columns.Item("CODSITUACAO").ValueType = GetType(Decimal)
                .Columns.Item("CODSITUACAO").Visible = False

                .Columns.Add("PERTRIBUTACAO", "PERTRIBUTACAO")
                .Columns.Item("PERTRIBUTACAO").ValueType = GetType(Decimal)
                .Columns.Item("PERTRIBUTACAO").Visible = False

                .Columns.Add("PERSITUACAO", "PERSITUACAO")
                .Columns.Item("PERSITUACAO").ValueType = GetType(Decimal)
                .Columns.Item("PERSITUACAO").Visible = False

                .Columns.Add("CODMVA", "CODMVA")
                .Columns.Item("CODMVA").Visible = False

                .Columns.Add("CODORIGEM", "CODORIGEM")
                .Columns.Item("CODORIGEM").Visible = False

                .Columns.Add("CODCOFINS", "CODCOFINS")
                .Columns.Item("CODCOFINS").Visible = False

                .Columns.Add("FLGCOFINS", "FLGCOFINS")
                .Columns.Item("FLGCOFINS").Visible = False

                .Columns.Add("CODPIS", "CODPIS")
                .Columns.Item("CODPIS").Visible = False

                .Columns.Add("FLGPIS", "FLGPIS")
                .Columns.Item("FLGPIS").Visible = False

                .Columns.Add("FLGCONTROLE", "FLGCONTROLE")
                .Columns.Item("FLGCONTROLE").Visible = False

                .Columns.Add("CODIGOINT", "CODIGOINT")
                .Columns.Item("CODIGOINT").ValueType = GetType(Decimal)
                .Columns.Item("CODIGOINT").Visible = False

                .Columns.Add("QTD_FINAL", "Final")
                .Columns.Item("QTD_FINAL").ValueType = GetType(Decimal)
                .Columns.Item("QTD_FINAL").Visible = _bDiferenca
                .Columns.Item("QTD_FINAL").DefaultCellStyle.ForeColor = Color.Blue
                .Columns.Item("QTD_FINAL").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight

                .Columns.Add("QTAESTOQUE", "QTAESTOQUE")
                .Columns.Item("QTAESTOQUE").ValueType = GetType(Decimal)
                .Columns.Item("QTAESTOQUE").Visible = False

                ' Narrower Fabricante, Estoque and Digitado columns make room for the Diferença
                ' and Final columns, which are visible only when _bDiferenca is set.
                If _bDiferenca Then
                    .Columns.Item("Fabricante").Width = 80
                    .Columns.Item("Estoque").Width = 90
                    .Columns.Item("QTD_INFORMADA").Width = 90
                Else
                    .Columns.Item("Fabricante").Width = 150
                    .Columns.Item("Estoque").Width = 105
                    .Columns.Item("QTD_INFORMADA").Width = 105
                End If

                ' The check column is added last, so it is always index 36. Backup reads its
                ' visibility from row 0 to decide whether rows must be ticked to be saved.
                .Columns.Add(oColunaCheck)
                ' Multi-selection is offered only when closing. Descricao shrinks from 250 to 230,
                ' matching the 20-pixel check column.
                If bMultiplo AndAlso _bFechaInv Then
                    .Columns.Item("CHK").Visible = True
                    With .Columns.Item("Descricao")
                        .Width -= 20
                    End With
                Else
                    .Columns.Item("CHK").Visible = False
                End If

            End With

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Desenhar", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the quantity typed in QtdTextBox into the current row and, when differences are
    ''' shown, recomputes the row's difference and final stock. bQtd True skips the VerificaQtd
    ''' check. When that check is made and fails, nothing in the row changes.
    ''' </summary>
    Private Sub AtualizaGrid(bQtd As Boolean)
        Try
            ' A lone decimal comma is treated as zero so that it can be formatted as a number.
            If QtdTextBox.Text = "," Then QtdTextBox.Text = 0
            If Not bQtd AndAlso Not VerificaQtd() Then Exit Sub

            ' Cell 6 is QTD_INFORMADA, the counted quantity, rounded to iCasasQtd decimals.
            ProdutoDataGridView.CurrentRow.Cells(6).Value = objAUX.FormatDec(QtdTextBox.Text, Almevik.ProPublicas.iCasasQtd, True)

            If _bDiferenca Then
                Dim dDiferenca, dEstoque As Decimal

                With ProdutoDataGridView.CurrentRow
                    ' A positive count reloads Est. Ant (cell 7) from QTAESTOQUE (cell 35). A
                    ' count of zero keeps whatever cell 7 already held.
                    If .Cells(6).Value > 0 Then
                        .Cells(7).Value = _
                            objAUX.FormatDec(.Cells(35).Value, Almevik.ProPublicas.iCasasQtd, True)
                    End If
                    ' Worked case: count 10 with QTAESTOQUE 8 gives cell 7 = 8, difference 10 - 8
                    ' = 2, final 2 + 8 = 10. With count 0 and cell 7 still 8, the difference is -8
                    ' and the final is 0.
                    dDiferenca = (.Cells(6).Value - .Cells(7).Value)
                    dEstoque = dDiferenca + .Cells(35).Value
                    .Cells(9).Value = _
                        objAUX.FormatDec(dDiferenca, Almevik.ProPublicas.iCasasQtd, True)
                    .Cells(34).Value = _
                    objAUX.FormatDec(dEstoque, Almevik.ProPublicas.iCasasQtd, True)
                    ' Moving the current cell to QTD_FINAL leaves focus on the computed final
                    ' quantity.
                    ProdutoDataGridView.CurrentCell = .Cells(34)
                End With
            End If


            ' The minimum (cell 12) and demand (cell 13) cells are overwritten only when the text
            ' box value differs from the cell, and are then stored rounded to iCasasQtd decimals.
            If _
                ProdutoDataGridView.CurrentRow.Cells(12).Value <> _
                MinTextBox.Text Then _
                ProdutoDataGridView.CurrentRow.Cells(12).Value = _
                    objAUX.FormatDec(MinTextBox.Text, Almevik.ProPublicas.iCasasQtd, True)

            If _
                ProdutoDataGridView.CurrentRow.Cells(13).Value <> _
                DemTextBox.Text Then _
                ProdutoDataGridView.CurrentRow.Cells(13).Value = _
                    objAUX.FormatDec(DemTextBox.Text, Almevik.ProPublicas.iCasasQtd, True)

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro AtualizaGrid", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Adds up, over every grid row, the counted quantity (cell 6) and the difference (cell 9),
    ''' each multiplied by VALORVENDA (cell 14). The totals are shown with iCasasVlr decimals. For
    ''' example, a row counted 3 with difference -1 and price 2.50 adds 7.50 to the counted value
    ''' and -2.50 to the difference value. Cells holding Nothing convert to 0.
    ''' </summary>
    Private Sub AtualizaTotais()
        Dim dStock As Decimal = 0
        Dim dAmount As Decimal = 0
        Try
            For iCont As Integer = 0 To ProdutoDataGridView.Rows.Count - 1
                With ProdutoDataGridView.Rows(iCont)
                    dAmount += Convert.ToDecimal(.Cells(9).Value) * Convert.ToDecimal(.Cells(14).Value)
                    dStock += Convert.ToDecimal(.Cells(6).Value) * Convert.ToDecimal(.Cells(14).Value)
                End With
            Next

            VlrInformadoLabel.Text = objAUX.FormatDec(dStock, Almevik.ProPublicas.iCasasVlr, True)
            VlrDiferencaLabel.Text = objAUX.FormatDec(dAmount, Almevik.ProPublicas.iCasasVlr, True)

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro AtualizaTotais", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Saves the counted products to a text backup file, then copies it to a second name. Each
    ''' product is written as a "01;code;qty;" line. Each of its lots is written as a
    ''' "02;code;lot;qty;expiry;manufacture;" line, taken from the table in the copy of _dsLote
    ''' named after the product code. Rows counted 0 or less are skipped, and products with no such
    ''' table get only their 01 line.
    ''' </summary>
    Private Sub Backup()
        Dim sDados As String = New String(CType(String.Empty, Char()))
        Dim sBkpNome As String = New String(CType(String.Empty, Char()))
        Dim sBkpNomeTemp As String = New String(CType(String.Empty, Char()))
        Dim sLoteProduto As String = New String(CType(String.Empty, Char()))
        Dim oSw As StreamWriter = Nothing
        Dim dsLote As New DataSet
        Dim dtLote As New DataTable
        Try
            If ProdutoDataGridView.Rows.Count > 0 Then
                dsLote = _dsLote.Copy
                For iProd As Integer = 0 To ProdutoDataGridView.Rows.Count - 1
                    ' The check column's visibility is read from row 0 for every product, so the
                    ' same branch is taken for all rows. While the column is visible, a row is
                    ' saved only if it has a positive count and is ticked.
                    If ProdutoDataGridView.Rows(0).Cells(36).Visible Then
                        If (ProdutoDataGridView.Rows(iProd).Cells(6).Value > 0 AndAlso _
                            ProdutoDataGridView.Rows(iProd).Cells(36).Value) Then
                            sDados += "01;"
                            sDados += ProdutoDataGridView.Rows(iProd).Cells(0).Value.ToString.Trim & ";"
                            sDados += _
                                Convert.ToDecimal(ProdutoDataGridView.Rows(iProd).Cells(6).Value) & ";" & vbNewLine
                                If dsLote.Tables.IndexOf(ProdutoDataGridView.Rows(iProd).Cells(0).Value.ToString.Trim) >= 0 Then
                                    dtLote = _
                                        dsLote.Tables(ProdutoDataGridView.Rows(iProd).Cells(0).Value.ToString.Trim)
                                    For iLote As Integer = 0 To dtLote.Rows.Count - 1
                                        sDados += "02;"
                                        sDados += ProdutoDataGridView.Rows(iProd).Cells(0).Value.ToString.Trim & ";"
                                        sDados += dtLote.Rows(iLote)("LOTE").ToString & ";"
                                        sDados += _
                                            Convert.ToDecimal(dtLote.Rows(iLote)("QTD")) & ";"
                                        sDados += _oData.CToS(dtLote.Rows(iLote)("VENCIMENTO").ToString) & ";"
                                        sDados += _oData.CToS(dtLote.Rows(iLote)("FABRICACAO").ToString) & ";" & vbNewLine
                                    Next
                                End If
                        End If
                    Else
                        If (ProdutoDataGridView.Rows(iProd).Cells(6).Value > 0) Then
                            sDados += "01;"
                            sDados += ProdutoDataGridView.Rows(iProd).Cells(0).Value.ToString.Trim & ";"
                            sDados += _
                                Convert.ToDecimal(ProdutoDataGridView.Rows(iProd).Cells(6).Value) & ";" & vbNewLine
                                If dsLote.Tables.IndexOf(ProdutoDataGridView.Rows(iProd).Cells(0).Value.ToString.Trim) >= 0 Then
                                    dtLote = _
                                        dsLote.Tables(ProdutoDataGridView.Rows(iProd).Cells(0).Value.ToString.Trim)
                                    For iLote As Integer = 0 To dtLote.Rows.Count - 1
                                        sDados += "02;"
                                        sDados += ProdutoDataGridView.Rows(iProd).Cells(0).Value.ToString.Trim & ";"
                                        sDados += dtLote.Rows(iLote)("LOTE").ToString & ";"
                                        sDados += _
                                            Convert.ToDecimal(dtLote.Rows(iLote)("QTD")) & ";"
                                        sDados += _oData.CToS(dtLote.Rows(iLote)("VENCIMENTO").ToString) & ";"
                                        sDados += _oData.CToS(dtLote.Rows(iLote)("FABRICACAO").ToString) & ";" & vbNewLine
                                    Next
                                End If
                        End If
                    End If
                Next

                ' No file is written or replaced when no row qualifies.
                If sDados <> String.Empty Then
                    ' With the check column visible, the user name is added to both names. For
                    ' example, inventory 123, page 2 and user U1 give INV1232U1.BKP and INV123U1.2
                    ' in the current directory. Without the check column, the names are
                    ' INV1232.BKP and INV123.2.
                    If ProdutoDataGridView.Rows(0).Cells(36).Visible Then
                        sBkpNome = (CurDir() & "\INV" & _sNroInv & _iPage & Almevik.ProPublicas.sUser & ".BKP")
                        sBkpNomeTemp = (CurDir() & "\INV" & _sNroInv & Almevik.ProPublicas.sUser & "." & _iPage)
                    Else
                        sBkpNome = (CurDir() & "\INV" & _sNroInv & _iPage & ".BKP")
                        sBkpNomeTemp = (CurDir() & "\INV" & _sNroInv & "." & _iPage)
                    End If

                    ' Both files are deleted before being written. This lets the
                    ' FileMode.OpenOrCreate writer start empty, and lets File.Copy, which does not
                    ' overwrite here, succeed.
                    If File.Exists(sBkpNome) Then File.Delete(sBkpNome)

                    oSw = New StreamWriter(New FileStream(sBkpNome, FileMode.OpenOrCreate), System.Text.Encoding.Default)
                    oSw.WriteLine(sDados)
                    oSw.Close()
                    If File.Exists(sBkpNomeTemp) Then
                        File.Delete(sBkpNomeTemp)
                    End If
                    File.Copy(sBkpNome, sBkpNomeTemp)
                End If
            End If
        Catch ex As Exception
            ' Errors are not shown here. They are rethrown with the method name prefixed, so the
            ' caller decides how to report them.
            Throw New Exception("Erro Backup" & vbNewLine & ex.Message)
        Finally
            If oSw IsNot Nothing Then oSw.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Runs either FinalizaInventario, when bEstoque is True, or SalvaProdInventario through a
    ''' _GravaPrd delegate passed to Control.Invoke. Control.Invoke executes it synchronously on the
    ''' form's UI thread, even when FinalizaInv itself is called from another thread. Any failure is
    ''' rethrown with this method's name prefixed.
    ''' </summary>
    Private Sub FinalizaInv(bEstoque As Boolean)
        Try
            Dim oGravaPrd As _GravaPrd
            If bEstoque Then
                oGravaPrd = New _GravaPrd(AddressOf FinalizaInventario)
                Invoke(oGravaPrd)
            Else
                oGravaPrd = New _GravaPrd(AddressOf SalvaProdInventario)
                Invoke(oGravaPrd)
            End If
        Catch ex As Exception
            Throw New Exception("Erro FinalizaInv" & vbNewLine & ex.Message)
        End Try
    End Sub

End Class
