' Loads products for several destination stores, shows one store at a time in
' ProdutosDataGridView, validates transfer quantities and prepares report lines. Carrega runs one
' copy of the selection query per store code and passes each non-empty result table to
' PreencheTable. LojaTabControl_Click uses the selected tab index as the index into
' _dsLoja.Tables, so tab order must match table order. F12Button_Click generates the order through
' MovTrans, disables the finished tab and switches to the next enabled one. _bAltera and _bHabF12
' are shared across these handlers, and AlimentaVariaveis must fill _strRel before AlimentaString
' formats a detail line from it.
Imports System.ComponentModel
Imports Almevik
Imports Auxiliares
Imports Conexao
Imports Conexao.ADOSeven
Imports Sel001

Partial Public Class FormTrans001
    Inherits System.Windows.Forms.Form

    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        Dim iSel As Integer
        Try
            If F12Button.Enabled Then
                ' The order needs more than one entry in _arrCodLoja; with zero or one entries,
                ' the "no products" message is shown instead.
                If _arrCodLoja.Count > 1 Then
                    ' The handler checks Enabled first, so disabling the button here ignores
                    ' repeat clicks while the dialog and generation run. The early return after
                    ' switching tabs leaves F12's state to LojaTabControl_Click, and an exception
                    ' leaves the button disabled.
                    F12Button.Enabled = False
                    If MessageBox.Show(Me, "Confirma Geração de Pedido ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = vbYes Then
                        ' Sorting by origin store puts rows with the same LOJAOR next to each
                        ' other when MovTrans runs.
                        ProdutosDataGridView.Sort(ProdutosDataGridView.Columns("LOJAOR"), ListSortDirection.Ascending)
                        If MovTrans() Then
                            MessageBox.Show(Me, "Pedido de Transferência Gerado com Sucesso !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            ' With several store tables the form stays open and moves to another
                            ' tab; with a single table the form closes through Sair.
                            If _dsLoja.Tables.Count > 1 Then
                                ' _bAltera is cleared first so the tab click simulated below does
                                ' not ask whether to discard changes.
                                _bAltera = False
                                ' iSel then indexes the tab just processed, and disabling that tab
                                ' keeps its order from being generated twice.
                                PegaLoja(iSel)
                                LojaTabControl.TabPages.Item(iSel).Enabled = False
                                ' The first enabled tab is selected and loaded. If every tab is
                                ' disabled, the loop ends and execution falls through to re-enable
                                ' F12.
                                For iCount As Integer = 0 To LojaTabControl.TabPages.Count - 1
                                    If LojaTabControl.TabPages.Item(iCount).Enabled Then
                                        LojaTabControl.SelectTab(iCount)
                                        LojaTabControl_Click(sender, New EventArgs)
                                        Return
                                    End If
                                Next
                            Else
                                Sair()
                            End If
                        Else
                            F12Button.Enabled = True
                            Return
                        End If
                    End If
                    F12Button.Enabled = True
                Else
                    MessageBox.Show(Me, "Não Há Produtos a Serem Transferidos !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub LojaTabControl_Click(sender As Object, e As EventArgs) Handles LojaTabControl.Click
        Dim iSel As Integer = -1
        Try
            ' Pending edits need confirmation; answering No reselects the tab stored in _iLojaSel
            ' and keeps the grid as it is.
            If _bAltera Then
                If MessageBox.Show(Me, "Informações Alteradas Serão Ignoradas Confirma ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = vbNo Then
                    LojaTabControl.SelectTab(_iLojaSel)
                    Return
                End If
            End If
            ' iSel serves both as a tab index and as the _dsLoja table index passed to
            ' AlimentaGrid.
            If _dsLoja.Tables.Count > 1 Then
                PegaLoja(iSel)
                ' A disabled tab is one whose order was already generated, so its fields and grid
                ' rows are cleared instead of reloaded.
                If Not LojaTabControl.TabPages.Item(iSel).Enabled Then
                    LimpaCampo(False)
                    ProdutosDataGridView.Rows.Clear()
                Else
                    AlimentaGrid(iSel, False, TransferirTextBox)
                    PreencheCampos(True, iSel)
                End If
                ' The edit buttons and F8 follow the Enabled state of the tab, so a finished store
                ' cannot be edited or printed from here.
                Botao(LojaTabControl.TabPages.Item(iSel).Enabled)
                F8Button.Enabled = LojaTabControl.TabPages.Item(iSel).Enabled
                ' The text box is found by name inside the tab page. A page without a control of
                ' that name makes this line throw, and the Catch reports it.
                LojaTabControl.TabPages.Item(iSel).Controls("TransferirTextBox").Select()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro LojaTabControl_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub ProdutosDataGridView_Click(sender As Object, e As EventArgs) Handles ProdutosDataGridView.Click
        Try
            ' Index 35 is the position of bHab in the Rows.Add call of AlimentaGrid, so clicking
            ' that selection cell calls Marcar(False).
            If ProdutosDataGridView.CurrentCell.ColumnIndex = 35 Then
                Marcar(False)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro ProdutosDataGridView_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Works in two modes. With bInfo True it validates the quantity typed in txtTransf and applies
    ''' it to grid row iSel. With bInfo False it rebuilds the whole grid from _dsLoja.Tables(iLoja),
    ''' and iSel is ignored.
    ''' </summary>
    Private Sub AlimentaGrid(iLoja As Integer, bInfo As Boolean, txtTransf As TextBox, Optional iSel As Integer = -1)
        Dim dQtdPed As Decimal
        Dim dSaldo As Decimal
        Dim bHab As Boolean
        Dim sCod As String
        Try
            sCod = String.Empty
            bHab = True
            _bHabF12 = False
            dSaldo = 0
            If bInfo Then
                ' A "Descarte/Promoção" row on either side cannot be edited.
                If ProdutosDataGridView.Rows(iSel).Cells(ColunasGrid.LOJAOR).Value.ToString.IndexOf("Descarte/Promoção") >= 0 OrElse ProdutosDataGridView.Rows(iSel).Cells(ColunasGrid.LOJADEST).Value.ToString.IndexOf("Descarte/Promoção") >= 0 Then
                    Return
                End If
                ' A non-numeric entry in txtTransf or ExcessoLabel makes Convert.ToDecimal throw,
                ' and the Catch reports the error.
                If Convert.ToDecimal(txtTransf.Text) > Convert.ToDecimal(ExcessoLabel.Text) Then
                    MessageBox.Show(Me, "Por Favor Informe um Valor Menor ou Igual ao Estoque em Excesso !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return
                ElseIf Convert.ToDecimal(txtTransf.Text) = Convert.ToDecimal(ExcessoLabel.Text) Then
                    ' The Sel column receives the bHab value in Rows.Add. Entering exactly the whole
                    ' excess sets it False. Entering any other quantity on a row where it is False
                    ' sets it True.
                    ProdutosDataGridView.Rows(iSel).Cells(ColunasGrid.Sel).Value = False
                ElseIf Convert.ToDecimal(txtTransf.Text) <> ProdutosDataGridView.Rows(iSel).Cells("QTD_PEDIDO").Value AndAlso Not ProdutosDataGridView.Rows(iSel).Cells(ColunasGrid.Sel).Value Then
                    ProdutosDataGridView.Rows(iSel).Cells(ColunasGrid.Sel).Value = True
                End If

                ' The typed quantity is stored only if it fits in the excess left after the other
                ' selected rows of the same product.
                If ProdutosDataGridView.Columns.Count > 0 Then
                    sCod = ProdutosDataGridView.Rows(iSel).Cells("CODIGO").Value
                    ' Only rows with the same CODIGO and Sel True count, and row iSel itself is
                    ' skipped so its old quantity is not subtracted twice.
                    For r As Integer = 0 To ProdutosDataGridView.Rows.Count - 1
                        If sCod = ProdutosDataGridView.Rows(r).Cells("CODIGO").Value AndAlso ProdutosDataGridView.Rows(r).Cells("Sel").Value AndAlso iSel <> r Then
                            dSaldo += ProdutosDataGridView.Rows(r).Cells("QTD_PEDIDO").Value
                        End If
                    Next
                    ' For example, with an excess of 10 and another selected row of the same code
                    ' holding 4, dQtdPed is 6. Typing 5 stores 5, while typing 7 leaves QTD_PEDIDO
                    ' unchanged without any message.
                    dQtdPed = (Convert.ToDecimal(ExcessoLabel.Text) - dSaldo)
                    If Convert.ToDecimal(txtTransf.Text) <= dQtdPed Then
                        ProdutosDataGridView.Rows(iSel).Cells("QTD_PEDIDO").Value = objAUX.FormatDec(txtTransf.Text, ProPublicas.iCasasQtd, True)
                    End If
                End If
            Else
                ' An empty table leaves the grid's existing rows and the F12 state untouched.
                If _dsLoja.Tables(iLoja).Rows.Count > 0 Then
                    ' The columns are drawn once, when the grid has none. Later loads only clear
                    ' the rows so the column layout is reused.
                    If ProdutosDataGridView.Columns.Count <= 0 Then
                        _oMsg.lblMSG.Text = "Desenhando Grid"
                        _oMsg.lblMSG.Refresh()
                        _oMsg.Refresh()
                        Desenhar()
                    Else
                        ProdutosDataGridView.Rows.Clear()
                    End If
                    ProdutosDataGridView.Enabled = True
                    ' The destination store is taken from the first row only.
                    _sLojaDestino = Trim(_dsLoja.Tables(iLoja).Rows(0)("LOJADEST").ToString)
                    With _dsLoja.Tables(iLoja)
                        For iCount As Integer = 0 To _dsLoja.Tables(iLoja).Rows.Count - 1
                            ' Here the match is an exact, trimmed comparison, while the edit path
                            ' matches the text anywhere in the cell. These rows get Sel False and
                            ' do not count toward _bHabF12.
                            If Trim(.Rows(iCount)("LOJAOR").ToString) = "Descarte/Promoção" Then
                                bHab = False
                            Else
                                bHab = True
                                _bHabF12 = True
                            End If
                            ' Rows.Add fills cells in column order, so this argument order must
                            ' match the columns created by Desenhar.
                            ProdutosDataGridView.Rows.Add(.Rows(iCount)("CODIGO").ToString, .Rows(iCount)("DESCRICAO").ToString,
                                                         .Rows(iCount)("ESTOQUELOJAOR"), .Rows(iCount)("PENDENTELOJAOR"),
                                                         .Rows(iCount)("ESTOQUEMINIMOLOJAOR"), .Rows(iCount)("DEMANDAINFORMADADIALOJAOR"),
                                                         .Rows(iCount)("DEMANDACALCULADADIALOJAOR"), .Rows(iCount)("DEMANDAINFORMADALOJAOR"),
                                                         .Rows(iCount)("DEMANDACALCULADALOJAOR"), .Rows(iCount)("ULTIMACOMPRALOJAOR").ToString,
                                                         .Rows(iCount)("ULTIMAVENDALOJAOR").ToString, .Rows(iCount)("PMULOJAOR"),
                                                         .Rows(iCount)("EMBALAGEMLOJAOR"), .Rows(iCount)("COMPRALOJAOR"),
                                                         .Rows(iCount)("QTD_PEDIDO"), .Rows(iCount)("LOJAOR").ToString,
                                                         .Rows(iCount)("EXCESSOLOJADEST"), .Rows(iCount)("UNITARIOLOJADEST"),
                                                         .Rows(iCount)("COMPRALOJADEST"), .Rows(iCount)("TOTAL").ToString,
                                                         .Rows(iCount)("LINHA").ToString, .Rows(iCount)("FABRICANTE").ToString,
                                                         .Rows(iCount)("TRIBUTACAOLOJADEST").ToString, .Rows(iCount)("ATRIBUTO1").ToString,
                                                         .Rows(iCount)("ATRIBUTO2").ToString, .Rows(iCount)("ABCQTDLOJADEST").ToString,
                                                         .Rows(iCount)("ABCVLRLOJADEST").ToString, .Rows(iCount)("RANKINGQTDLOJADEST").ToString,
                                                         .Rows(iCount)("RANKINGVLRLOJADEST").ToString, .Rows(iCount)("VALORCOMPRALOJADEST").ToString,
                                                         .Rows(iCount)("VALORVENDALOJADEST").ToString, .Rows(iCount)("TRIBUTADO").ToString,
                                                         .Rows(iCount)("SEQ").ToString, .Rows(iCount)("FALTAS"), .Rows(iCount)("PMULOJADEST"),
                                                         bHab, .Rows(iCount)("DEMANDAINFORMADALOJADEST"), .Rows(iCount)("DEMANDACALCULADALOJADEST"),
                                                         .Rows(iCount)("DEMANDAINFORMADADIALOJADEST"), .Rows(iCount)("DEMANDACALCULADADIALOJADEST"),
                                                         .Rows(iCount)("LOJADEST").ToString, .Rows(iCount)("ESTOQUELOJADEST"), .Rows(iCount)("PENDENTELOJADEST"),
                                                         .Rows(iCount)("MARGEMLOJADEST"), .Rows(iCount)("EMBALAGEMLOJADEST"), .Rows(iCount)("ESTOQUEMINIMOLOJADEST"),
                                                         .Rows(iCount)("ULTIMACOMPRALOJADEST").ToString, .Rows(iCount)("ULTIMAVENDALOJADEST").ToString)
                        Next
                    End With
                    ' A fresh load counts as unchanged, and F12 is enabled only if at least one
                    ' row is not "Descarte/Promoção".
                    _bAltera = False
                    F12Button.Enabled = _bHabF12
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro AlimentaGrid", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' FechaShow runs on every path, including edits and errors, so any message window
            ' opened by Carrega or the drawing step is closed.
            FechaShow(_oMsg)
            If ProdutosDataGridView.Enabled Then
                ProdutosDataGridView.Enabled = False
            End If
        End Try
    End Sub

    ''' <summary>
    ''' With bCabecalho True it replaces sAux with four "CAB=" header lines. Otherwise it appends
    ''' one fixed-width detail line built from _strRel, _sLojaDestino and _sLojaOrigem.
    ''' </summary>
    Private Sub AlimentaString(bCabecalho As Boolean, ByRef sAux As String, Optional iPage As Integer = 0)
        Dim iDdemInf As Integer
        Dim iDias As Integer
        Try
            With _strRel
                If bCabecalho Then
                    ' sDias must hold two integers separated by "/". A missing or non-numeric part
                    ' makes CInt throw, and no header is produced.
                    iDdemInf = CInt(objSTR.RetString(.sDias, "/", 1).ToString.Trim)
                    iDias = CInt(objSTR.RetString(.sDias, "/", 2).ToString.Trim)
                    ' The header assigns sAux instead of appending to it, so any text already in
                    ' sAux is discarded.
                    sAux = "CAB=" & .sDscLoja & objSTR.PadL("", 66, " ") & "Posição de: " & _sData & Space(2) & vbCrLf
                    sAux = sAux & "CAB=SISTEMA RALRARO" & objSTR.PadL("", 22, " ") & " EXC002 - Excessos " & objSTR.PadL("", 10, " ") & objSTR.PadL(iDdemInf & " Dias / Não Vendidos a " & iDias & " Dias", 35, " ") & vbCrLf
                    sAux = sAux & "CAB=" & objSTR.PadL("_", 103, "_") & vbCrLf
                    ' The label widths in these two statements add up to 102, the same total as
                    ' the detail line widths, so each label sits over its value.
                    sAux = sAux & "CAB=" & objSTR.PadR("Loja", 5, " ") & objSTR.PadR("Descrição", 29, " ")
                    sAux = sAux & objSTR.PadR("Venda", 9, " ") & objSTR.PadR("Compra", 8, " ") & objSTR.PadL("Estoq", 7, " ") & objSTR.PadL("Penden", 7, " ") & objSTR.PadL("Deman", 7, " ") &
                        objSTR.PadL("Excesso", 8, " ") & objSTR.PadL("Reman", 7, " ") & Space(1) & objSTR.PadL("Loja Origem", 14, " ") & vbCrLf
                Else
                    ' The values come from the last AlimentaVariaveis call, so that call must be
                    ' made for the same row first. Otherwise the line repeats the previous row's
                    ' data.
                    sAux = sAux & objSTR.PadR(_sLojaDestino, 4, " ") & Space(1) & objSTR.PadR(.sDscPrd, 28, " ") & Space(1) & objSTR.PadR(.sDtVenda, 9, " ") &
                        objSTR.PadR(.sDtCompra, 8, " ") & Space(1) & objSTR.PadL(.dQtdEst, 6, " ") & Space(1) & objSTR.PadL(.dQtdPend, 6, " ") & Space(1) & objSTR.PadL(.dQtdDem, 6, " ") &
                        Space(1) & objSTR.PadL(.dQtdExc, 7, " ") & Space(1) & objSTR.PadL(.dQtdTrans, 6, " ") & Space(1) & objSTR.PadL(_sLojaOrigem, 14, " ") & vbCrLf
                End If
            End With
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro AlimentaString", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Copies one product's report values into _strRel and the store fields. With bTodas True they
    ''' come from row iCount of _dsLoja.Tables(iLoja); otherwise they come from grid row iCount, and
    ''' iLoja is ignored.
    ''' </summary>
    Private Sub AlimentaVariaveis(bTodas As Boolean, iCount As Integer, Optional iLoja As Integer = 0)
        Try
            If bTodas Then
                With _dsLoja.Tables(iLoja).Rows(iCount)
                    _strRel.sDtCompra = .Item("ULTIMACOMPRALOJADEST").ToString
                    If (_strRel.sDtCompra) <> String.Empty Then
                        ' Characters at positions 6 and 7 are dropped, so "ab/cd/efgh" becomes
                        ' "ab/cd/gh". A value shorter than 8 characters throws, which leaves the
                        ' later fields holding the previous row's values.
                        _strRel.sDtCompra = _strRel.sDtCompra.Substring(0, 6) & _strRel.sDtCompra.Substring(8)
                    End If
                    _strRel.sDtVenda = .Item("ULTIMAVENDALOJADEST").ToString
                    If (_strRel.sDtVenda) <> String.Empty Then
                        _strRel.sDtVenda = _strRel.sDtVenda.Substring(0, 6) & _strRel.sDtVenda.Substring(8)
                    End If
                    ' These overwrite the shared _sLojaOrigem and _sLojaDestino that
                    ' AlimentaString prints and that Carrega and AlimentaGrid also set.
                    _sLojaOrigem = .Item("LOJAOR").ToString
                    _sLojaDestino = .Item("LOJADEST").ToString
                    _strRel.sDscPrd = .Item("DESCRICAO").ToString
                    ' Quantities are stored already formatted with ProPublicas.iCasasQtd decimal
                    ' places, ready for padding into the report.
                    _strRel.dQtdEst = objAUX.FormatDec(CStr(.Item("ESTOQUELOJADEST")), ProPublicas.iCasasQtd, True)
                    _strRel.dQtdPend = objAUX.FormatDec(CStr(.Item("PENDENTELOJADEST")), ProPublicas.iCasasQtd, True)
                    _strRel.dQtdDem = objAUX.FormatDec(CStr(.Item("DEMANDACALCULADALOJADEST")), ProPublicas.iCasasQtd, True)
                    _strRel.dQtdExc = objAUX.FormatDec(CStr(.Item("EXCESSOLOJADEST")), ProPublicas.iCasasQtd, True)
                    _strRel.dQtdTrans = objAUX.FormatDec(CStr(.Item("QTD_PEDIDO")), ProPublicas.iCasasQtd, True)
                End With
            Else
                With ProdutosDataGridView.Rows(iCount)
                    _strRel.sDtCompra = .Cells("ULTIMACOMPRALOJADEST").Value
                    If (_strRel.sDtCompra) <> String.Empty Then
                        _strRel.sDtCompra = _strRel.sDtCompra.Substring(0, 6) & _strRel.sDtCompra.Substring(8)
                    End If
                    _strRel.sDtVenda = .Cells("ULTIMAVENDALOJADEST").Value
                    If (_strRel.sDtVenda) <> String.Empty Then
                        _strRel.sDtVenda = _strRel.sDtVenda.Substring(0, 6) & _strRel.sDtVenda.Substring(8)
                    End If
                    _sLojaOrigem = .Cells("LOJAOR").Value
                    _sLojaDestino = .Cells("LOJADEST").Value
                    _strRel.sDscPrd = .Cells("DESCRICAO").Value
                    _strRel.dQtdEst = objAUX.FormatDec(CStr(.Cells("ESTOQUELOJADEST").Value), ProPublicas.iCasasQtd, True)
                    _strRel.dQtdPend = objAUX.FormatDec(CStr(.Cells("PENDENTELOJADEST").Value), ProPublicas.iCasasQtd, True)
                    _strRel.dQtdDem = objAUX.FormatDec(CStr(.Cells("DEMANDACALCULADALOJADEST").Value), ProPublicas.iCasasQtd, True)
                    _strRel.dQtdExc = objAUX.FormatDec(CStr(.Cells("EXCESSOLOJADEST").Value), ProPublicas.iCasasQtd, True)
                    _strRel.dQtdTrans = objAUX.FormatDec(CStr(.Cells("QTD_PEDIDO").Value), ProPublicas.iCasasQtd, True)
                End With
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro AlimentaVariaveis", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' When disabling, F12 is forced off as well. When enabling, F12 is left to VerificaLojas,
    ''' because the input box, F7 and F9 are the only controls enabled directly.
    ''' </summary>
    Private Sub Botao(bHab As Boolean)
        Try
            TransferirTextBox.Enabled = bHab
            F7Button.Enabled = bHab
            F9Button.Enabled = bHab
            If bHab Then
                VerificaLojas()
            Else
                F12Button.Enabled = bHab
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Botão", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub Carrega()
        Dim sAux As String = New String(String.Empty)
        Dim sCodigo As String = New String(String.Empty)
        Try
            _sLojaDestino = String.Empty
            ' With an empty _sSelecao nothing is loaded and no message is shown.
            If _sSelecao <> String.Empty Then
                _oMsg = New FrmShowAlert
                _oMsg.lblMSG.Text = "Selecionando Produtos..."
                _oMsg.lblMSG.Refresh()
                _oMsg.Show(Me)
                _oMsg.Refresh()
                Dim count As Integer
                If _arrCodLoja.Count > 0 Then
                    For count = 0 To _arrCodLoja.Count - 1
                        _sLojaDestino = _arrCodLoja(count).ToString
                        ' One copy of the query is added per store code. The code is wrapped in
                        ' quotes with embedded single quotes doubled, so 12 becomes '12' and O'K
                        ' becomes 'O''K'.
                        sAux = sAux & _sSelecao.Replace("@CODLOJA", "'" & _sLojaDestino.Replace("'", "''") & "'")
                    Next
                End If
                ' All the copies are sent as a single command text and read into _dsSelecao in one
                ' call.
                _oComando.CommandText = sAux
                If _oAdo.GenericReadSql(_dsSelecao, _oComando, "Produto", Nothing, True) AndAlso _dsSelecao.Tables.Count > 0 Then
                    FechaShow(_oMsg)
                    For count = 0 To _dsSelecao.Tables.Count - 1
                        ' Empty result tables are skipped. _sLojaDestino ends up holding the
                        ' COD_LOJA of the last non-empty table.
                        If _dsSelecao.Tables(count).Rows.Count > 0 Then
                            _sLojaDestino = _dsSelecao.Tables(count).Rows(0)("COD_LOJA")
                            _arrLojas.Add(_sLojaDestino)
                            PreencheTable(_dsSelecao, count)
                        End If
                    Next
                    If ProdutosDataGridView.Rows.Count > 0 Then
                        ProdutosDataGridView.Select()
                    End If
                    VerificaLojas()
                Else
                    ' The form closes when the read fails or returns no tables.
                    MessageBox.Show(Me, "Não Há Itens Para Esta Seleção !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Sair()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Carrega", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
