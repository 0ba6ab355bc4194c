' Fills the form's product grid either for the current store or for several stores. It keeps the
' selection total label in step with the row check marks, and prunes rows whose quantity cell is
' zero. Loja and Multiloja both run the query in _sSelecao into _dsSelecao and pass each non-empty
' table, as _dtProduto, to a fill routine and a grid routine. They can then read history for the
' collected product codes into _dsHisCpa; when _sSelecao is empty they load from the _sRestore
' file instead, if it exists. The shared alert form _oMsg shows progress and is closed in each
' Finally block, while Marcar and LimpaProdZerado branch on ProPublicas.bMultiloja to choose which
' grid columns to read.
Imports System.IO
Imports System.Text

Imports Auxiliares.Publicas
Imports Conexao
Imports Almevik

Partial Public Class FormCpa002
    Inherits System.Windows.Forms.Form

    Private Sub Loja()
        Dim sCodProduto As New System.Text.StringBuilder
        Dim bTemItem As Boolean = False
        Dim iTableC As Integer = 0
        Try

            If _sSelecao <> String.Empty Then
                _oComando.CommandText = _sSelecao

                _oMsg = New Auxiliares.FrmShowAlert
                _oMsg.lblMSG.Text = "Selecionando Produtos..."
                _oMsg.lblMSG.Refresh()
                _oMsg.Show(Me)
                _oMsg.Refresh()

                ' Parameters are cleared first because _oComando is a form-level command shared by
                ' the other queries in this class.
                With _oComando.Parameters
                    .Clear()
                    .AddWithValue("@CODLOJA", Almevik.ProPublicas.sCodLoja)
                End With

                _dsSelecao = New DataSet
                ' A False result shows the "no items" message, while a True result with zero
                ' tables shows nothing and leaves the alert to the Finally block.
                If _oAdo.GenericReadSql(_dsSelecao, _oComando, "Produto") Then

                    If _dsSelecao.Tables.Count > 0 Then
                        Auxiliares.Auxiliar.FechaShow(_oMsg)
                        ' Each non-empty table in turn becomes _dtProduto and goes through
                        ' Preencher_Loja and Grid_Loja, so a query returning several result sets
                        ' feeds all of them into the same grid.
                        For iTableC = 0 To _dsSelecao.Tables.Count - 1

                            If _dsSelecao.Tables(iTableC).Rows.Count > 0 Then

                                _dtProduto = _dsSelecao.Tables(iTableC)

                                Preencher_Loja(False, sCodProduto, 0)

                                Grid_Loja(True, False)

                            End If

                        Next
                        If Me.ProdutosDataGridView.RowCount > 0 Then

                            Me.ProdutosDataGridView.Select()
                        Else
                            Me.ProdutoTextBox.Select()
                        End If
                    End If
                Else
                    MessageBox.Show(Me, "Não Há Itens Para Esta Seleção !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
                ' History is read only when _sHist is "S" in any letter case and at least one code
                ' was collected; the result lands in _dsHisCpa under the table name "Prod".
                If _sHist.ToUpper = "S" Then
                    If Not sCodProduto.ToString.Trim = String.Empty Then

                        _oMsg = New Auxiliares.FrmShowAlert
                        _oMsg.lblMSG.Text = "Verificando Produtos/Historico..."
                        _oMsg.lblMSG.Refresh()
                        _oMsg.Show(Me)
                        _oMsg.Refresh()
                        _dsHisCpa = New DataSet
                        _oComando.CommandText = Almevik.StringConexao.Historico(Almevik.ProPublicas.sCodLoja, sCodProduto.ToString, String.Empty)
                        _oAdo.GenericReadSql(_dsHisCpa, _oComando, "Prod")
                        Auxiliares.Auxiliar.FechaShow(_oMsg)

                    End If
                End If

                ' After sorting on the first column, the cursor is placed on column index 7 of the
                ' first row, so the grid needs at least eight columns or the exception is caught
                ' below. That row's CODIGO goes to VerificaPosicao, and Grid_Loja runs again on
                ' the sorted grid.
                If Me.ProdutosDataGridView.RowCount > 0 Then

                    Me.ProdutosDataGridView.Sort(Me.ProdutosDataGridView.Columns(0), System.ComponentModel.ListSortDirection.Ascending)

                    Me.ProdutosDataGridView.CurrentCell = Me.ProdutosDataGridView.Rows(0).Cells(7)
                    VerificaPosicao(CStr(Me.ProdutosDataGridView.Rows(0).Cells("CODIGO").Value))

                    Grid_Loja(True, False)

                End If
            Else
                ' With no selection query the grid is loaded from the restore file instead; a
                ' missing file leaves the grid untouched.
                If File.Exists(_sRestore) Then
                    Preenche_Restore()
                    If Me.ProdutosDataGridView.RowCount > 0 Then

                        Me.ProdutosDataGridView.Sort(Me.ProdutosDataGridView.Columns(0), System.ComponentModel.ListSortDirection.Ascending)

                        Grid_Loja(True, False)

                    End If
                End If

            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Loja", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Runs on every path, including after an exception, so whichever alert was shown last
            ' is closed.
            Auxiliares.Auxiliar.FechaShow(_oMsg)

        End Try

    End Sub

    ''' <summary>
    ''' Removes rows whose quantity is zero, reading the "Compra" cell in single-store mode and
    ''' "QTDTOTAL" in multi-store mode.
    ''' </summary>
    Private Sub LimpaProdZerado()
        Try
            ' The For bound is evaluated once, so after removals it overshoots; the guard on the
            ' next line exits then. Stepping i back after each removal makes the loop revisit the
            ' row that slid into the freed slot. Example: values 0, 5, 0 — row 0 is removed, i
            ' returns to 0 and keeps 5, the 0 now at index 1 is removed, and i=1 then meets the
            ' guard against a count of 1.
            For i = 0 To ProdutosDataGridView.Rows.Count - 1
                If i >= ProdutosDataGridView.Rows.Count Then Exit For

                If Not ProPublicas.bMultiloja = True Then
                    If ProdutosDataGridView.Rows(i).Cells("Compra").Value = 0 Then
                        ProdutosDataGridView.Rows.RemoveAt(i)
                        i = i - 1
                    End If
                Else
                    If ProdutosDataGridView.Rows(i).Cells("QTDTOTAL").Value = 0 Then
                        ProdutosDataGridView.Rows.RemoveAt(i)
                        i = i - 1
                    End If
                End If

            Next
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro LimpaProdZerado", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Toggles the "sel" check mark and keeps TotalLabel as the sum of the checked rows' values,
    ''' read from "VALORTOTAL" in multi-store mode and "Total" otherwise. With bF6 every row is set
    ''' at once; without it only the current row flips.
    ''' </summary>
    Private Sub Marcar(ByVal bF6 As Boolean)
        Dim bProdutosel As Boolean = False
        Dim dTotal As Decimal = 0
        Try
            If ProdutosDataGridView.Rows.Count > 0 Then
                'Se for Multiloja
                If Almevik.ProPublicas.bMultiloja Then

                    If bF6 Then
                        ' The new state for every row is the opposite of row 0's mark, so a mixed
                        ' grid becomes all checked if row 0 was unchecked, and all unchecked
                        ' otherwise. The total is then rebuilt from scratch: the sum over all rows
                        ' when checking, and 0 when unchecking.
                        bProdutosel = CBool(Not ProdutosDataGridView.Rows(0).Cells("sel").Value)
                        If Not bProdutosel Then
                            TotalLabel.Text = Auxiliares.Publicas.objAUX.FormatDec("0,00", Almevik.ProPublicas.iCasasVlr, True)
                        End If
                        For i = 0 To ProdutosDataGridView.Rows.Count - 1
                            ProdutosDataGridView.Rows(i).Cells("sel").Value = bProdutosel
                            If bProdutosel Then
                                dTotal = dTotal + ProdutosDataGridView.Rows(i).Cells("VALORTOTAL").Value
                            End If
                        Next
                        TotalLabel.Text = Auxiliares.Publicas.objAUX.FormatDec(CStr(dTotal), Almevik.ProPublicas.iCasasVlr, True)
                    Else

                        ' In the single-row path the label text is parsed back into the running
                        ' total, so it must stay in a form Convert.ToDecimal accepts under the
                        ' current culture. Example: a label showing 150 and a checked row worth 30
                        ' that is unchecked gives 120; a row valued at zero or less never changes
                        ' the total.
                        bProdutosel = CBool(Not ProdutosDataGridView.Rows(ProdutosDataGridView.CurrentCell.RowIndex).Cells("sel").Value)
                        dTotal = Convert.ToDecimal(TotalLabel.Text)

                        ProdutosDataGridView.Rows(ProdutosDataGridView.CurrentCell.RowIndex).Cells("sel").Value = bProdutosel

                        If bProdutosel = False Then
                            If ProdutosDataGridView.Rows(ProdutosDataGridView.CurrentCell.RowIndex).Cells("VALORTOTAL").Value > 0 Then
                                dTotal = dTotal - ProdutosDataGridView.Rows(ProdutosDataGridView.CurrentCell.RowIndex).Cells("VALORTOTAL").Value
                                TotalLabel.Text = Auxiliares.Publicas.objAUX.FormatDec(CStr(dTotal), Almevik.ProPublicas.iCasasVlr, True)

                            End If
                        Else
                            If ProdutosDataGridView.Rows(ProdutosDataGridView.CurrentCell.RowIndex).Cells("VALORTOTAL").Value > 0 Then
                                dTotal = dTotal + ProdutosDataGridView.Rows(ProdutosDataGridView.CurrentCell.RowIndex).Cells("VALORTOTAL").Value
                                TotalLabel.Text = Auxiliares.Publicas.objAUX.FormatDec(CStr(dTotal), Almevik.ProPublicas.iCasasVlr, True)
                            End If
                        End If
                    End If
                Else
                    If bF6 Then
                        bProdutosel = CBool(Not ProdutosDataGridView.Rows(0).Cells("sel").Value)
                        If Not bProdutosel Then
                            TotalLabel.Text = Auxiliares.Publicas.objAUX.FormatDec("0,00", Almevik.ProPublicas.iCasasVlr, True)
                        End If
                        For i = 0 To ProdutosDataGridView.Rows.Count - 1
                            ProdutosDataGridView.Rows(i).Cells("sel").Value = bProdutosel
                            If bProdutosel Then
                                dTotal = dTotal + ProdutosDataGridView.Rows(i).Cells("Total").Value
                            End If
                        Next
                        TotalLabel.Text = Auxiliares.Publicas.objAUX.FormatDec(CStr(dTotal), Almevik.ProPublicas.iCasasVlr, True)
                    Else
                        ' In single-store mode the single-row toggle is skipped while the grid is
                        ' disabled, and the mark is written after the total is adjusted rather
                        ' than before.
                        If ProdutosDataGridView.Enabled Then
                            bProdutosel = CBool(Not ProdutosDataGridView.Rows(ProdutosDataGridView.CurrentCell.RowIndex).Cells("sel").Value)
                            dTotal = Convert.ToDecimal(TotalLabel.Text)
                            If bProdutosel = False Then
                                If ProdutosDataGridView.Rows(ProdutosDataGridView.CurrentCell.RowIndex).Cells("Total").Value > 0 Then
                                    dTotal = dTotal - ProdutosDataGridView.Rows(ProdutosDataGridView.CurrentCell.RowIndex).Cells("Total").Value
                                    TotalLabel.Text = Auxiliares.Publicas.objAUX.FormatDec(CStr(dTotal), Almevik.ProPublicas.iCasasVlr, True)

                                End If
                            Else
                                If ProdutosDataGridView.Rows(ProdutosDataGridView.CurrentCell.RowIndex).Cells("Total").Value > 0 Then
                                    dTotal = dTotal + ProdutosDataGridView.Rows(ProdutosDataGridView.CurrentCell.RowIndex).Cells("Total").Value
                                    TotalLabel.Text = Auxiliares.Publicas.objAUX.FormatDec(CStr(dTotal), Almevik.ProPublicas.iCasasVlr, True)
                                End If
                            End If
                            ProdutosDataGridView.Rows(ProdutosDataGridView.CurrentCell.RowIndex).Cells("sel").Value = bProdutosel

                        End If
                    End If

                End If
            End If
            ProdutosDataGridView.Refresh()

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Marcar", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)

        End Try
    End Sub

    ''' <summary>
    ''' Multi-store load. It follows the same flow as Loja, but the store filter is rewritten into
    ''' an IN list over _arrCodLoja, product codes are collected here rather than in the fill
    ''' routine, and history is queried once per store.
    ''' </summary>
    Private Sub Multiloja()
        Dim sLojas As String = String.Empty
        Dim sCodProduto As New System.Text.StringBuilder
        Dim bTemItem As Boolean = False
        Dim iTableC As Integer = 0
        Try
            If _sSelecao <> String.Empty Then
                _oComando.CommandText = _sSelecao

                _oMsg = New Auxiliares.FrmShowAlert
                _oMsg.lblMSG.Text = "Selecionando Produtos..."
                _oMsg.lblMSG.Refresh()
                _oMsg.Show(Me)
                _oMsg.Refresh()

                ' Each store code is quoted, with embedded single quotes doubled, and the codes
                ' are joined by ", ". Example: stores 01 and 02 give " IN ('01', '02' )", which
                ' replaces the " = @CODLOJA" text so that parameter is no longer referenced. With
                ' no stores, sLojas stays empty and the comparison text is simply removed.
                If _arrCodLoja.Count > 0 Then
                    sLojas = sLojas & " IN ("
                    For i = 0 To _arrCodLoja.Count - 1
                        sLojas = sLojas & "'" & _arrCodLoja(i).ToString.Replace("'", "''") & "'"
                        If i < _arrCodLoja.Count - 1 Then
                            sLojas = sLojas & ", "
                        End If
                    Next
                    sLojas = sLojas & " )"
                End If
                _oComando.CommandText = _oComando.CommandText.Replace(" = @CODLOJA", sLojas)

                _dsSelecao = New DataSet
                If _oAdo.GenericReadSql(_dsSelecao, _oComando, "Produto") Then
                    Desenhar()
                    Auxiliares.Auxiliar.FechaShow(_oMsg)
                    If _dsSelecao.Tables.Count > 0 Then
                        For iTableC = 0 To _dsSelecao.Tables.Count - 1

                            If _dsSelecao.Tables(iTableC).Rows.Count > 0 Then

                                _dtProduto = _dsSelecao.Tables(iTableC)
                                'Cria uma string com os codigos para a verificação do historico ( multilojas fica lento )
                                For i = 0 To _dtProduto.Rows.Count - 1
                                    If Not sCodProduto.ToString.Trim = String.Empty Then
                                        ' Every code is stored quoted, so the quoted code is
                                        ' searched; -1 counts as not listed
                                        ' yet.
                                        If sCodProduto.ToString.IndexOf("'" & _dtProduto.Rows(i)("COD_PRODUTO").ToString.Replace("'", "''") & "'") < 0 Then
                                            sCodProduto.Append(",")
                                        End If
                                    End If

                                    If sCodProduto.ToString.IndexOf("'" & _dtProduto.Rows(i)("COD_PRODUTO").ToString.Replace("'", "''") & "'") < 0 Then
                                        sCodProduto.AppendLine("'" & _dtProduto.Rows(i)("COD_PRODUTO").ToString.Replace("'", "''") & "'")
                                    End If
                                Next


                                ' Unlike Loja, the fill routine here receives no code builder, so
                                ' the list built above is the only input to the history query.
                                Preencher_Multiloja(False, String.Empty)

                                Grid_Multiloja()


                            End If
                        Next


                        If _sHist.ToUpper = "S" Then
                            If Not sCodProduto.ToString.Trim = String.Empty Then
                                _dsHisCpa = New DataSet

                                ' For each store the previous alert is closed and replaced by one
                                ' naming that store. The results for every store are read into the
                                ' same _dsHisCpa under the table name "Prod".
                                For i = 0 To _arrCodLoja.Count - 1
                                    Auxiliares.Auxiliar.FechaShow(_oMsg)
                                    _oMsg = New Auxiliares.FrmShowAlert
                                    _oMsg.lblMSG.Text = "Verificando (" & _arrCodLoja(i).ToString & ") Produtos/Historico..."

                                    _oMsg.lblMSG.Refresh()
                                    _oMsg.Show(Me)
                                    _oMsg.Refresh()
                                    _oComando.CommandText = Almevik.StringConexao.Historico(_arrCodLoja(i).ToString, sCodProduto.ToString, String.Empty)
                                    _oAdo.GenericReadSql(_dsHisCpa, _oComando, "Prod")
                                    Auxiliares.Auxiliar.FechaShow(_oMsg)
                                Next

                            End If
                        End If

                        If Me.ProdutosDataGridView.RowCount > 0 Then

                            Me.ProdutosDataGridView.Select()

                            ' The cursor goes to row 0 in the first column whose name contains
                            ' "COMPRA" in any letter case; if there is no such column, the current
                            ' cell stays where it was. Grid_Multiloja then runs a second time.
                            For i = 0 To Me.ProdutosDataGridView.ColumnCount - 1
                                If Me.ProdutosDataGridView.Columns(i).Name.ToUpper.IndexOf("COMPRA") >= 0 Then
                                    Me.ProdutosDataGridView.CurrentCell = Me.ProdutosDataGridView.Rows(0).Cells(i)
                                    Exit For
                                End If
                            Next

                            Grid_Multiloja()

                        Else
                            Me.ProdutoTextBox.Select()
                        End If


                    End If

                Else
                    MessageBox.Show(Me, "Não Há Itens Para Esta Seleção !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Else
                ' Unlike Loja, the restore path here does not sort the grid or rerun the grid
                ' routine afterwards.
                If File.Exists(_sRestore) Then
                    Preenche_Restore()
                End If

            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Multiloja", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Auxiliares.Auxiliar.FechaShow(_oMsg)
        End Try
    End Sub


End Class
